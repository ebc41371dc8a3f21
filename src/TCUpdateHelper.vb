Imports System.Net
Imports System.IO

Public Class TCUpdateHelper
    Private strUserName As String = ""
    Private strPassword As String = ""
    Private strSourceLocation As String = ""
    Private strDestinationLocation As String = ""
    Private strDetailLocation As String = ""
    Private lngFileSize As Long = 0
    Private strWindowCaption As String = "Updating Your Product"
    Private strLabelCaption As String = "Press the Download button when you are ready to begin the update"
    ''' <summary>
    ''' Starts as a zero-length array, so UpdateDetails hands callers an empty array rather than
    ''' Nothing until something fills it.
    ''' </summary>
    Private strUpdateDetails(-1) As String
    ''' <summary>
    ''' Holds the raw body text downloaded by GetDetails; it stays empty when DetailLocation is
    ''' blank.
    ''' </summary>
    Private strUpdateXML As String = ""
    Private verMyVersion As Version
    Private verReleasedVersion As Version

    Public Property UserName() As String
        Get
            Return strUserName
        End Get
        Set(ByVal value As String)
            strUserName = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return strPassword
        End Get
        Set(ByVal value As String)
            strPassword = value
        End Set
    End Property

    Public Property SourceLocation() As String
        Get
            Return strSourceLocation
        End Get
        Set(ByVal value As String)
            strSourceLocation = value
        End Set
    End Property

    Public Property DestinationLocation() As String
        Get
            Return strDestinationLocation
        End Get
        Set(ByVal value As String)
            strDestinationLocation = value
        End Set
    End Property

    Public Property FileSize() As Long
        Get
            Return lngFileSize
        End Get
        Set(ByVal value As Long)
            lngFileSize = value
        End Set
    End Property

    Public Property WindowCaption() As String
        Get
            Return strWindowCaption
        End Get
        Set(ByVal value As String)
            strWindowCaption = value
        End Set
    End Property

    Public Property LabelCaption() As String
        Get
            Return strLabelCaption
        End Get
        Set(ByVal value As String)
            strLabelCaption = value
        End Set
    End Property

    Public ReadOnly Property UpdateDetails() As String()
        Get
            Return strUpdateDetails
        End Get
    End Property

    ''' <summary>
    ''' Runs the update flow. It first downloads the details text, when a detail location is set, so
    ''' that it is already in UpdateXML when the dialog opens. It then shows frmUpdate modally and
    ''' returns True only when the dialog closes with OK. Cancelling or closing the form any other
    ''' way gives False.
    ''' </summary>
    Public Function GetUpdate() As Boolean
        Try

            'test to see if the details are on the server
            If strDetailLocation <> "" Then
                ' A failed request throws here, before the form is created, and the exception
                ' passes out to the caller through the Catch below.
                Call GetDetails()
            End If

            Dim Ufrm As New frmUpdate
            ' The form gets this helper itself, so it can read the captions, locations,
            ' credentials and downloaded details set on it.
            Ufrm.TCU = Me
            Ufrm.ShowDialog()

            If Ufrm.DialogResult = Windows.Forms.DialogResult.OK Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sends a web request to DetailLocation, authenticated with the UserName and Password values,
    ''' and reads the whole response body as one string into strUpdateXML. GetResponse raises a
    ''' WebException on connection failure or an HTTP error status, which leaves strUpdateXML
    ''' unchanged.
    ''' </summary>
    Private Sub GetDetails()
        Dim wRequest As HttpWebRequest = HttpWebRequest.Create(strDetailLocation)
        wRequest.Credentials = New NetworkCredential(strUserName, strPassword)
        Dim wResponse As HttpWebResponse = wRequest.GetResponse()

        Dim sr As New StreamReader(wResponse.GetResponseStream())

        strUpdateXML = sr.ReadToEnd
        sr.Close()

    End Sub

    ''' <summary>
    ''' Returns the text fetched by GetDetails, so it is only filled after GetUpdate has run with a
    ''' non-blank DetailLocation.
    ''' </summary>
    Public ReadOnly Property UpdateXML() As String
        Get
            Return Me.strUpdateXML
        End Get
    End Property

    ''' <summary>
    ''' Setting this to a non-empty value makes GetUpdate download from it before showing the form.
    ''' </summary>
    Public Property DetailLocation() As String
        Get
            Return strDetailLocation
        End Get
        Set(ByVal value As String)
            strDetailLocation = value
        End Set
    End Property

    Public Property MyVersion() As Version
        Get
            Return verMyVersion
        End Get
        Set(ByVal value As Version)
            verMyVersion = value
        End Set
    End Property

    Public Property ReleasedVersion() As Version
        Get
            Return verReleasedVersion
        End Get
        Set(ByVal value As Version)
            verReleasedVersion = value
        End Set
    End Property
End Class
