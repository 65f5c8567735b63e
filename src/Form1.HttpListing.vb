' Builds a list of file names from an HTML page of links, either downloaded over HTTP or read from
' a cached copy. get_http reports progress through rtupd. It reads ~templist.txt in uccpath when
' that file exists; otherwise it downloads rurl with WebClient1 and, if cacheans is set, saves the
' text there. It then scans each A HREF tag and keeps those whose text before the closing '>'
' matches compext. From each kept name it strips any path and decodes a fixed set of percent
' escapes. Failures set errflag to 1 and return early.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Names are stored in mdata from index tcount upward. This method only ever sets errflag to 1
    ''' and never clears it.
    ''' </summary>
    Public Sub get_http(ByRef tcount As Integer, ByRef mdata() As String, ByRef offset As Integer, ByRef compext As String, ByRef errflag As Integer, ByRef cacheans As Boolean)
        Dim escpos As Object, z As Object, indx As Object, chk As Object, chk2 As Object, frstr As Object, unknown As Object
        Dim y As Object
        Dim rslt As Object
        Dim tstream As StreamReader
        Dim retdata() As Byte
        Dim fname As Object
        rtupd("Getting file listing via HTTP, please wait...", False, True)
        ' Once written, the cache file is used on every later call while it exists, even when
        ' cacheans is False.
        If System.IO.File.Exists(uccpath & "\~templist.txt") Then
            rtupd("Using cached look up..", False, True)
            tstream = System.IO.File.OpenText(uccpath & "\~templist.txt")
            rslt = tstream.ReadToEnd()
            tstream.Close()
        Else
            ' Download failures are caught through Err rather than exceptions, and the method
            ' returns before anything is parsed.
            On Error Resume Next
            retdata = WebClient1.DownloadData(rurl)
            If Err.Number > 0 Then
                rtupd("Error--" & Err.Description, False, True)
                Err.Clear()
                On Error GoTo 0
                errflag = 1
                Exit Sub
            End If
            On Error GoTo 0
            ' ASCII decoding turns each byte above 127 into '?', so such characters in names
            ' arrive as '?'.
            rslt = System.Text.ASCIIEncoding.ASCII.GetString(retdata)
            If cacheans Then
                FileOpen(1, uccpath & "\~templist.txt", OpenMode.Output)
                PrintLine(1, rslt)
                rtupd("File listing cached.", False, True)
                FileClose(1)
            End If
        End If
        If rslt = "" Then
            rtupd("Nothing returned from server, check URL.  Server may be down.", True, True)
            errflag = 1
            Exit Sub
        End If
        rtupd("Got file list, parsing data.....", False, True)
        escpos = -1
        ReDim mdata(0)
Starthere:
        For z = 1 To Len(rslt) - 6
            If UCase(Mid(rslt, z, 6)) = "A HREF" Then
                indx = 0
                chk = ""
                Do While chk <> ">"
                    indx = indx + 1
                    chk = Mid(rslt, z + indx, 1)
                    ' Past the end Mid gives "": a tag left open ends the parse.
                    If chk = "" Then Exit For
                Loop
                ' With offset 0 and the tag A HREF="a.zip">, indx is 14. The check therefore reads
                ' from z+10, which is "zip", and the next line takes indx-13=1 character from z+8,
                ' giving "a": the quoted name minus its last four characters. offset moves the
                ' compare start and the kept length together.
                If Mid(rslt, z + indx - 4 + offset, Len(compext)) = compext Then
                    mdata(tcount) = Mid(rslt, z + 8, indx - 13 + offset)
                    If Not cscomp Then mdata(tcount) = UCase(mdata(tcount))
Startover:
                    ' Cutting through the first '/' and repeating leaves only the text after the
                    ' last one, so "dir/sub/a" becomes "a".
                    y = InStr(1, mdata(tcount), "/")
                    If y <> 0 Then
                        mdata(tcount) = Microsoft.VisualBasic.Right(mdata(tcount), Len(mdata(tcount)) - y)
                        GoTo Startover
                    End If
                    escpos = 0
Startover2:
                    ' Each search starts after the last decoded character, so a "%" that "%25" gave
                    ' is not decoded again.
                    If InStr(escpos + 1, mdata(tcount), "%", CompareMethod.Text) Then
                        escpos = InStr(escpos + 1, mdata(tcount), "%", CompareMethod.Text)
                        chk2 = Mid(mdata(tcount), escpos, 3)
                        Select Case LCase(chk2)
                            Case "%20"
                                frstr = " "
                            Case "%5d"
                                frstr = "]"
                            Case "%5b"
                                frstr = "["
                            Case "%7b"
                                frstr = "{"
                            Case "%7d"
                                frstr = "}"
                            Case "%60"
                                frstr = "`"
                            Case "%5c"
                                frstr = "\"
                            Case "%fc"
                                frstr = "ü"
                            Case "%23"
                                frstr = "#"
                            Case "%25"
                                frstr = "%"
                            Case "%5e"
                                frstr = "^"
                            Case "%7e"
                                frstr = "~"
                            Case "%2b"
                                frstr = "+"
                            Case Else
                                frstr = chk2
                                unknown = True
                        End Select
                        fname = mdata(tcount)
                        ' Keeps the text after the three-character escape: "a%20b" with escpos 2
                        ' gives "a" & " " & "b"; an escape cut short at the end keeps nothing after it.
                        mdata(tcount) = Microsoft.VisualBasic.Left(fname, escpos - 1) & frstr & Mid(fname, escpos + 3)
                        ' An unknown escape is left as is and decoding stops.
                        If unknown = False Then GoTo Startover2
                        unknown = False
                    End If
                    ' Each kept name grows mdata by one, so a spare empty slot always follows the
                    ' last entry.
                    tcount = tcount + 1
                    ReDim Preserve mdata(tcount)
                End If
            End If
        Next
        ' Drops the spare slot from the count: two matches starting from tcount 0 fill slots 0 and
        ' 1 and leave tcount at 1.
        tcount = tcount - 1
    End Sub


End Class
