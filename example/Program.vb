'Calls TCUpdate as a program does: Example DetailLocation SourceLocation DestinationLocation MyVersion ReleasedVersion
Module Program
    Sub Main(ByVal args() As String)
        Windows.Forms.Application.EnableVisualStyles()
        Dim TCU As New TCUpdateHelper
        TCU.DetailLocation = args(0)
        TCU.SourceLocation = args(1)
        TCU.DestinationLocation = args(2)
        TCU.MyVersion = New Version(args(3))
        TCU.ReleasedVersion = New Version(args(4))
        Console.WriteLine(TCU.GetUpdate())
    End Sub
End Module
