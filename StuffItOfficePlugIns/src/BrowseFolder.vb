' Shows a folder picker limited to file-system folders, starting at My Computer and captioned with
' the given title, and returns the chosen directory path. It inherits FolderNameEditor to use that
' class's nested FolderBrowser type.
Imports System.Windows.Forms.Design.FolderNameEditor

Public Class BrowseFolder
    Inherits Design.FolderNameEditor

    Private MyBrowseFolder As New FolderBrowser

    Public Function ShowDialog(ByVal BrowseFolderTitleString As String) As String
        With MyBrowseFolder
            .Style = FolderBrowserStyles.RestrictToFilesystem
            .StartLocation = FolderBrowserFolder.MyComputer
            .Description = BrowseFolderTitleString
            .ShowDialog()
            Return .DirectoryPath
        End With
    End Function
End Class
