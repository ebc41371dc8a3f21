''' <summary>
''' Tests the update helper end to end against a local HTTP server that requires Basic
''' authentication and serves an update details XML and a 5000-byte update file. StartServer and
''' NewHelper set up each test. GetUpdateDriven calls GetUpdate, which shows its dialog and returns
''' only after that dialog closes, and uses a form timer to find the open dialog and drive it. The
''' tests check the dialog's text and rows, the downloaded bytes, the returned value, and that a
''' refused details request surfaces as a WebException.
''' </summary>
Public Class TCUpdateHelperTests
    Private Const Details As String = "<updates>" &
        "<item version=""1.0.0.0""><feature name=""Installed"" type=""new"">Old row</feature></item>" &
        "<item version=""1.1.0.0"" skip=""true""><feature name=""Skipped"" type=""new"">Skipped row</feature></item>" &
        "<item version=""1.2.0.0""><feature name=""Reports"" type=""new"">Monthly totals" & vbTab & "Export to CSV</feature>" &
        "<feature name=""Login"" type=""fix"">Remembers the user</feature></item>" &
        "<item version=""2.0.0.0""><feature name=""Future"" type=""new"">Unreleased row</feature></item></updates>"

    ''' <summary>
    ''' The bytes run 0 to 250 and repeat, so a download that drops or repeats a block fails the
    ''' byte comparison.
    ''' </summary>
    Private ReadOnly UpdateFile As Byte() = Enumerable.Range(0, 5000).Select(Function(i) CByte(i Mod 251)).ToArray()

    'serves the details and the update file to the user "updater" with the password "secret"
    Private Function StartServer() As HttpListener
        ' Port 0 lets the OS pick a free port, and the probe is stopped so HttpListener can bind
        ' to it.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' Basic authentication makes context.User an HttpListenerBasicIdentity, which carries the
        ' password checked below.
        Dim listener As New HttpListener With {.AuthenticationSchemes = AuthenticationSchemes.Basic}
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Dim serve As New Thread(
            Sub()
                Try
                    Do
                        ' GetContext blocks until a request arrives and throws once the test's
                        ' Using disposes the listener, which ends the loop through the Catch.
                        Dim context As HttpListenerContext = listener.GetContext()
                        Dim user = CType(context.User.Identity, HttpListenerBasicIdentity)
                        Dim body As Byte() = Nothing
                        ' Wrong credentials get a 401 with no body.
                        If user.Name <> "updater" OrElse user.Password <> "secret" Then
                            context.Response.StatusCode = 401
                        ElseIf context.Request.Url.AbsolutePath = "/details.xml" Then
                            body = Text.Encoding.ASCII.GetBytes(Details)
                        ElseIf context.Request.Url.AbsolutePath = "/update.bin" Then
                            body = UpdateFile
                        ElseIf context.Request.Url.AbsolutePath = "/chunked.bin" Then
                            'the same file without a content length
                            body = UpdateFile
                            context.Response.SendChunked = True
                        Else
                            context.Response.StatusCode = 404
                        End If
                        If body IsNot Nothing Then
                            ' The chunked response sends no length, so the client has to read to
                            ' the end of the stream.
                            If Not context.Response.SendChunked Then context.Response.ContentLength64 = body.Length
                            context.Response.OutputStream.Write(body, 0, body.Length)
                        End If
                        context.Response.Close()
                    Loop
                Catch ex As Exception
                    'the listener was stopped
                End Try
            End Sub) With {.IsBackground = True}
        ' A background thread does not keep the test process alive if the listener is never
        ' stopped.
        serve.Start()
        Return listener
    End Function

    Private Function NewHelper(listener As HttpListener, password As String) As TCUpdateHelper
        Dim url As String = listener.Prefixes.First()
        ' Each helper gets a new GUID-named temp file, so no test sees another test's download.
        Return New TCUpdateHelper With {
            .UserName = "updater", .Password = password,
            .DetailLocation = url & "details.xml", .SourceLocation = url & "update.bin",
            .DestinationLocation = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".bin"),
            .MyVersion = New Version("1.0.0.0"), .ReleasedVersion = New Version("1.2.0.0"),
            .WindowCaption = "Updating Reports", .LabelCaption = "Press Download"}
    End Function

    'calls GetUpdate() and, once the dialog is open, hands it to drive
    Private Function GetUpdateDriven(helper As TCUpdateHelper, drive As Action(Of Form)) As Boolean
        Dim failure As Exception = Nothing
        ' A Forms timer ticks on the thread pumping messages, which is GetUpdate's dialog loop, so
        ' drive runs on the dialog's thread every 100 ms until frmUpdate is open.
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms("frmUpdate")
                If dialog Is Nothing Then Return
                ' The timer is stopped before drive runs, so drive runs once even while it pumps
                ' messages itself.
                timer.Stop()
                Try
                    drive(dialog)
                Catch ex As Exception
                    ' A failed step is kept and the dialog closed so GetUpdate returns, and the
                    ' failure is rethrown on the test thread.
                    failure = ex
                    dialog.Close()
                End Try
            End Sub
        timer.Start()
        Try
            Dim result As Boolean = helper.GetUpdate()
            If failure IsNot Nothing Then Throw failure
            Return result
        Finally
            ' Disposing the timer keeps it from ticking into later tests.
            timer.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Runs once with a content length and once chunked.
    ''' </summary>
    <Theory, InlineData("update.bin"), InlineData("chunked.bin")>
    Public Sub ShowsReleasedDetailsDownloadsAndInstalls(source As String)
        Using listener As HttpListener = StartServer()
            Dim helper As TCUpdateHelper = NewHelper(listener, "secret")
            helper.SourceLocation = listener.Prefixes.First() & source
            Dim caption As String = "", label As String = "", rows As String() = {}, progress As String = "", button As String = ""
            Dim result As Boolean = GetUpdateDriven(helper,
                Sub(dialog)
                    caption = dialog.Text
                    label = dialog.Controls("Label1").Text
                    rows = CType(dialog.Controls("lvDetails"), ListView).Items.Cast(Of ListViewItem)().
                        Select(Function(row) row.Group.Header & ": " & row.Text).ToArray()
                    ' Label2 is read straight after the click, so the download must finish within
                    ' the click.
                    CType(dialog.Controls("btnDownload"), Button).PerformClick()
                    progress = dialog.Controls("Label2").Text
                    button = dialog.Controls("btnCancel").Text
                    ' After a download this button reads "Install Updates", and clicking it makes
                    ' GetUpdate return True.
                    CType(dialog.Controls("btnCancel"), Button).PerformClick()
                End Sub)

            Assert.Equal("Updating Reports", caption)
            Assert.Equal("Press Download", label)
            Assert.Equal({"Reports (v 1.2.0.0): Monthly totals", "Reports (v 1.2.0.0): Export to CSV",
                          "Login (v 1.2.0.0): Remembers the user"}, rows)
            Assert.Equal(UpdateFile, File.ReadAllBytes(helper.DestinationLocation))
            Assert.Equal("Download Complete", progress)
            Assert.Equal("Install Updates", button)
            Assert.True(result)
            File.Delete(helper.DestinationLocation)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutDetailsOpensAnEmptyListAndCancelReturnsFalse()
        Using listener As HttpListener = StartServer()
            Dim helper As TCUpdateHelper = NewHelper(listener, "secret")
            ' An empty detail location still opens the dialog, just with no rows.
            helper.DetailLocation = ""
            Dim rowCount As Integer = -1
            Dim result As Boolean = GetUpdateDriven(helper,
                Sub(dialog)
                    rowCount = CType(dialog.Controls("lvDetails"), ListView).Items.Count
                    CType(dialog.Controls("btnCancel"), Button).PerformClick()
                End Sub)

            Assert.Equal(0, rowCount)
            Assert.False(result)
            ' Without a Download click, nothing is written.
            Assert.False(File.Exists(helper.DestinationLocation))
        End Using
    End Sub

    <Fact>
    Public Sub RefusedDetailsThrowTheWebException()
        Using listener As HttpListener = StartServer()
            Dim helper As TCUpdateHelper = NewHelper(listener, "wrong")
            ' No driver is attached, so the 401 must throw before any dialog opens, or the test
            ' would hang.
            Assert.Throws(Of WebException)(Function() helper.GetUpdate())
        End Using
    End Sub
End Class
