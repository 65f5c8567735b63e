''' <summary>
''' The program's start. "-auto N" runs the query unattended in game mode N (1 UT1, 2 UT2K3,
''' 3 U2XMP, 4 UT2K4); "-ftp" also uploads the compressed files.
''' </summary>
Public Class frmSplash
    Public Shared automated As Boolean
    Public Shared automode As Integer
    Public Shared autoftp As Boolean
    Public Shared beta As Boolean = False

    Public Shared Sub Main(ByVal args() As String)
        For i As Integer = 0 To args.Length - 1
            If LCase(args(i)) = "-auto" And i < args.Length - 1 Then
                automated = True
                automode = CInt(args(i + 1))
            End If
            If LCase(args(i)) = "-ftp" Then autoftp = True
        Next
        Application.Run(New Form1)
    End Sub

    Public Sub goodbye()
        End
    End Sub
End Class
