Public Class BrowseDirectorysOnly
    ''' <summary>
    ''' Returns the folder picked, or "" when the dialog is cancelled.
    ''' </summary>
    Public Shared Function BrowseForFolder(ByVal owner As IWin32Window, ByVal title As String, ByVal startFolder As String) As String
        Dim dialog As New FolderBrowserDialog
        dialog.Description = title
        dialog.SelectedPath = startFolder
        If dialog.ShowDialog(owner) = DialogResult.OK Then Return dialog.SelectedPath
        Return ""
    End Function
End Class
