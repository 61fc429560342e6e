' Reads a string value from a subkey under the current user's registry hive and shows any error in
' a message box.
Option Strict On
Option Explicit On

Imports Microsoft.Office.Core
Module DeleteToolBar

#Region "Uninstall"

    Private Function GetRegistryKeyValue(ByVal SubKeyString As String, ByVal SubKeyNameString As String) As String
        Dim objSubKey As Microsoft.Win32.RegistryKey
        Try
            objSubKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(SubKeyString)
            ' If the subkey is missing, no Return runs, so the function yields Nothing.
            If Not (objSubKey Is Nothing) Then
                ' An absent value falls back to the default 0, which converts to "0" rather than
                ' Nothing.
                Dim strTmp As String = CType(objSubKey.GetValue(SubKeyNameString, 0), String)
                objSubKey.Close()
                Return strTmp
            End If

        Catch ex As Exception
            ' After an error the function also returns Nothing.
            MsgBox(ex.Message, MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
        Finally
            ' Also closes the key when the conversion above threw before its own Close.
            If objSubKey IsNot Nothing Then objSubKey.Close()
            objSubKey = Nothing
        End Try

    End Function


#End Region

End Module
