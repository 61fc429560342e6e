' Shared helpers that read and write string values under the current user's registry hive, open
' the modal options dialog and open a topic in the product's compiled help file. Registry failures
' are reported to the user in a message box, while help display fails silently.
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports StuffItOfficePlugIns.GlobalData

Friend Module GlobalFunctions

  Public Function GetRegistryKeyValue(ByVal SubKeyString As String, _
                                      ByVal SubKeyNameString As String) As String

    Dim SubKey As RegistryKey
    Dim SubKeyValueString As String = String.Empty

    Try

      SubKey = Registry.CurrentUser.OpenSubKey(SubKeyString)

      If Not SubKey Is Nothing Then

        ' A missing value yields "0" because of the default given here, while a missing key skips
        ' this block and the function returns Nothing rather than an empty string.
        SubKeyValueString = SubKey.GetValue(SubKeyNameString, 0).ToString()

        SubKey.Close()

        Return SubKeyValueString

      End If

    Catch ex As Exception

      MessageBox.Show(ex.Message, My.Resources.StuffItResources.Application_Name, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

      Return String.Empty

    Finally

      SubKey = Nothing

    End Try

  End Function

  Private Declare Function HTMLHelp_BaseCall Lib "hhctrl.ocx" Alias "HtmlHelpA" ( _
                          ByVal hWnd As IntPtr, _
                          ByVal lpHelpFile As String, _
                          ByVal wCommand As Integer, _
                          ByVal dwData As Integer) As Integer

  ''' <summary>
  ''' Any exception raised by the dialog is shown in a message box.
  ''' </summary>
  Public Sub ShowOptionsDialogBox()

    Try

      Using optionsFormObject As New Options()

        optionsFormObject.ShowDialog()

      End Using

    Catch ex As Exception

      MessageBox.Show(ex.Message, My.Resources.StuffItResources.Application_Name, MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Try

  End Sub

  Public Sub SetRegistryKeyValue(ByVal SubKeyString As String, _
                                 ByVal KeyNameString As String, _
                                 ByVal KeyValueString As String)

    Dim SubKey As RegistryKey

    Try

      ' CreateSubKey opens the key or creates it, so the key exists afterwards even when no value
      ' is written.
      SubKey = Registry.CurrentUser.CreateSubKey(SubKeyString)

      ' A value is stored only when both name and value are non-empty; a null argument throws here
      ' and is reported in the message box.
      If ((KeyNameString.Length() <> 0) And (KeyValueString.Length() <> 0)) Then

        SubKey.SetValue(KeyNameString, KeyValueString)

      End If

      SubKey.Close()

    Catch ex As Exception

      MessageBox.Show( _
               ex.Message, _
               My.Resources.StuffItResources.Application_Name, _
               MessageBoxButtons.OK, _
               MessageBoxIcon.Asterisk)

    Finally

      SubKey = Nothing

    End Try

  End Sub

  Public Sub DisplayHelp(ByVal FormControl As Control, _
                         ByVal TargetTopicString As String)

    Dim HelpFilePathString As String = String.Empty

    Try

      HelpFilePathString = GlobalData.ApplicationSettingObject.InstallPath

      HelpFilePathString += "\StuffItPluginHelp.chm"

      If File.Exists(HelpFilePathString) Then

        ' The name::topic form asks HTML Help for a page inside the .chm file and command 0
        ' displays it; when the file is missing nothing is shown.
        HTMLHelp_BaseCall(0, HelpFilePathString & "::" & TargetTopicString, 0, 0)

      End If
    Catch ex As Exception

    End Try

  End Sub

End Module
