' Stand-in for the Internet Transfer Control (the ActiveX control AxInetCtlsObjects.AxInet), which
' this machine lacks. It carries out the FTP commands TORRATIA sends with .NET's FtpWebRequest:
' CD path, DIR, PUT "local" "remote" and CLOSE. Each command runs to its end inside Execute, then
' StateChanged reports state 12 (response completed), so StillExecuting is always False.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Windows.Forms

Public Class DInetEvents_StateChangedEvent
    Public state As Short

    Public Sub New(ByVal state As Short)
        Me.state = state
    End Sub
End Class

Public Delegate Sub DInetEvents_StateChangedEventHandler(ByVal sender As Object, ByVal e As DInetEvents_StateChangedEvent)

Public Class AxInet
    Inherits Control
    Implements ISupportInitialize

    Public Event StateChanged As DInetEvents_StateChangedEventHandler

    Public Property OcxState As AxHost.State
    Public Property URL As String
    Public Property RemotePort As Integer = 21
    Public Property UserName As String
    Public Property Password As String
    Public ReadOnly Property StillExecuting As Boolean = False
    ' 0 when the last command succeeded, otherwise the server's reply code.
    Public Property ResponseCode As Integer
    Public Property ResponseInfo As String

    Private folder As String = ""
    Private reply As String = ""

    Public Sub New()
        Visible = False
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

    Public Sub Execute(Optional ByVal url As Object = Nothing, Optional ByVal operation As Object = Nothing)
        Dim command As String = CStr(operation).Trim()
        Dim verb As String = command.Split(" "c)(0).ToUpperInvariant()
        Dim argument As String = command.Substring(verb.Length).Trim()
        ResponseCode = 0
        ResponseInfo = ""
        reply = ""
        Try
            Select Case verb
                Case "CD"
                    If argument.StartsWith("/") Then folder = ""
                    folder = (folder & argument.Trim("/"c) & "/").TrimStart("/"c)
                Case "DIR"
                    Using listing As New StreamReader(Send(WebRequestMethods.Ftp.ListDirectory, "", Nothing).GetResponseStream())
                        reply = listing.ReadToEnd()
                    End Using
                Case "PUT"
                    ' PUT "local" "remote": the split gives "", local, " ", remote, "".
                    Dim names() As String = argument.Split(""""c)
                    Send(WebRequestMethods.Ftp.UploadFile, names(3), File.ReadAllBytes(names(1))).Close()
                Case "CLOSE"
                    folder = ""
            End Select
        Catch ex As WebException
            Dim response As FtpWebResponse = TryCast(ex.Response, FtpWebResponse)
            If response Is Nothing Then
                ResponseCode = CInt(ex.Status)
                ResponseInfo = ex.Message
            Else
                ResponseCode = CInt(response.StatusCode)
                ResponseInfo = response.StatusDescription
            End If
        End Try
        RaiseEvent StateChanged(Me, New DInetEvents_StateChangedEvent(12))
    End Sub

    ' Hands out the last command's reply in pieces of at most size characters, then "".
    Public Function GetChunk(ByVal size As Integer, Optional ByRef dataType As Object = Nothing) As Object
        Dim piece As String = reply.Substring(0, Math.Min(size, reply.Length))
        reply = reply.Substring(piece.Length)
        Return piece
    End Function

    Private Function Send(ByVal method As String, ByVal name As String, ByVal data() As Byte) As FtpWebResponse
        Dim server As String = URL
        If Not server.Contains("://") Then server = "ftp://" & server
        Dim request As FtpWebRequest = CType(WebRequest.Create(server & ":" & RemotePort & "/" & folder & name), FtpWebRequest)
        request.Method = method
        request.Credentials = New NetworkCredential(UserName, Password)
        request.KeepAlive = False
        If data IsNot Nothing Then
            Using upload As Stream = request.GetRequestStream()
                upload.Write(data, 0, data.Length)
            End Using
        End If
        Return CType(request.GetResponse(), FtpWebResponse)
    End Function
End Class
