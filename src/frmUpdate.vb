Imports System.IO
Imports System.Xml
Public Class frmUpdate

    Friend TCU As TCUpdateHelper

    Private CancelDownload As Boolean = False

    Private Sub btnDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownload.Click
        Try

            Dim strmResponse As Stream
            Dim strmLarge As FileStream

            'disable the download button and set the cursor
            btnDownload.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            'create our web request and response objects
            Dim wRequest As Net.HttpWebRequest = Net.HttpWebRequest.Create(TCU.SourceLocation)
            wRequest.Credentials = New Net.NetworkCredential(TCU.UserName, TCU.Password)
            Dim wResponse As Net.HttpWebResponse = wRequest.GetResponse()

            strmResponse = wResponse.GetResponseStream()

            If TCU.FileSize = 0 Then
                'get the file size from the web response
                TCU.FileSize = wResponse.ContentLength
            End If
            If TCU.FileSize < 0 Then
                'the server sent no length (chunked reply): read the whole reply first to learn it
                Dim msResponse As New MemoryStream()
                strmResponse.CopyTo(msResponse)
                strmResponse.Close()
                msResponse.Position = 0
                strmResponse = msResponse
                TCU.FileSize = msResponse.Length
            End If

            'create a byte holding array to store the file's bytes as we download
            Dim bBuffer(TCU.FileSize) As Byte
            'create some temp vars to hold the buffer size while downloading
            Dim iBytesToRead As Integer = bBuffer.Length
            Dim iTotalBytesRead As Integer = 0

            'setup the progress bar
            P1.Maximum = TCU.FileSize
            P1.Value = 0

            'loop through the download as long as we have bytes to retrieve
            Do While iBytesToRead > 0 And CancelDownload = False
                System.Windows.Forms.Application.DoEvents()
                'read the web response stream
                'returns the number of bytes read from the stream
                Dim iBytesRead As Integer = strmResponse.Read(bBuffer, iTotalBytesRead, iBytesToRead)
                'increment the bytes read for the progress bar
                If P1.Value + iBytesRead <= P1.Maximum Then
                    P1.Value += iBytesRead
                Else
                    P1.Value = P1.Maximum
                End If
                System.Windows.Forms.Application.DoEvents()
                Me.Label2.Text = "Download Progress: " & Math.Round(P1.Value / P1.Maximum * 100) & "%   (" & P1.Value & " bytes of " & P1.Maximum & " bytes completed)"
                'if there are no bytes to read, then  our download is complete
                If iBytesRead = 0 Or CancelDownload = True Then
                    Exit Do
                End If
                System.Windows.Forms.Application.DoEvents()
                'increment the total bytes read
                iTotalBytesRead += iBytesRead
                'decrement the total buffer size by the number of bytes
                iBytesToRead -= iBytesRead
            Loop
            If CancelDownload = True Then
                'cancelled: leave the destination file as it was
                strmResponse.Close()
                Exit Sub
            End If

            P1.Value = P1.Maximum

            'now we have all the bytes, write them to disk using a Filestream
            strmLarge = New FileStream(TCU.DestinationLocation, FileMode.Create, FileAccess.Write)
            strmLarge.Write(bBuffer, 0, iTotalBytesRead)

            strmResponse.Close()
            strmLarge.Close()

            Me.Label2.Text = "Download Complete"
            Me.btnCancel.Text = "Install Updates"
            'set the cursor back to default
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Throw ex
        End Try
    End Sub

    Private Sub frmUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = TCU.WindowCaption
        Me.Label1.Text = TCU.LabelCaption
        Me.lvDetails.Columns.Item(0).Width = Me.lvDetails.Width
        Me.lvDetails.View = View.Details
        If TCU.UpdateXML = "" Then Exit Sub

        Dim MS As New IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(TCU.UpdateXML))
        Dim settings As New System.Xml.XmlReaderSettings()
        settings.CloseInput = True
        settings.IgnoreComments = True
        settings.IgnoreWhitespace = True

        Dim FeatureType As String = ""
        Dim FeatureVersion As String = ""
        Dim FeatureName As String = ""
        Dim reader = XmlReader.Create(MS, settings)
        Do While reader.Read
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    Select Case reader.Name.ToLower
                        Case "item"
                            Do While reader.MoveToNextAttribute
                                Select Case reader.Name.ToLower
                                    Case "version"
                                        Dim FileVersion As New Version(reader.Value)
                                        If TCU.MyVersion >= FileVersion Then
                                            'ignore files with the same version as the last update
                                            reader.Skip()
                                        ElseIf FileVersion > TCU.ReleasedVersion Then
                                            'ignore files that have not yet been released
                                            reader.Skip()
                                        Else
                                            FeatureVersion = reader.Value
                                        End If
                                    Case "skip"
                                        If reader.Value.ToLower = "true" Then
                                            reader.Skip()
                                        End If
                                End Select
                            Loop
                        Case "feature"
                            Do While reader.MoveToNextAttribute
                                Select Case reader.Name.ToLower
                                    Case "name"
                                        FeatureName = reader.Value
                                    Case "type"
                                        FeatureType = reader.Value.ToLower
                                        Me.lvDetails.Groups.Add(FeatureType & FeatureVersion, FeatureName & " (v " & FeatureVersion & ")")

                                End Select
                            Loop
                    End Select
                Case XmlNodeType.Text
                    Dim strDelimiter As String = ControlChars.Lf + ControlChars.Tab + ControlChars.Tab
                    Dim strOriginal As String = reader.Value
                    Dim strNew As String = ""
                    Dim strLines() As String

                    strNew = strOriginal.Replace(strDelimiter, "")

                    strLines = strNew.Split(ControlChars.Tab)
                    For x As Integer = 0 To strLines.GetUpperBound(0)
                        Dim lvl As New System.Windows.Forms.ListViewItem(strLines(x))
                        Me.lvDetails.Groups.Item(FeatureType & FeatureVersion).Items.Add(lvl)
                        Me.lvDetails.Items.Add(lvl)
                    Next
                Case XmlNodeType.EndElement

            End Select
        Loop

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CancelDownload = True
        If Me.btnCancel.Text = "Install Updates" Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
    End Sub
End Class
