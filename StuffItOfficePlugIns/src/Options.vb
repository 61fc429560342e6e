''' <summary>
''' Runs the options dialog where the user turns integration and the backup-folder feature on or
''' off. It writes the chosen values both into the shared settings object in GlobalData and into a
''' registry key. Load replaces that settings object with a fresh ApplicationSettings and fills the
''' controls from it; Shown then sets the two check boxes again from the settings flags. The OK
''' handler validates the folder and the day count, stores each value, and closes the form. Any
''' failure it raises is shown in a message box and the dialog stays open.
''' </summary>
Public Class Options

#Region " Declarations "

    Private Const DIALOG_CAPTION As String = "Select a folder"
    'Windows98 Version
    Private Const WIN98_CLASS_NAME As String = "ThunderXFrame"
    'Windows2000 Version
    Private Const WIN2K_CLASS_NAME As String = "ThunderDFrame"
    ''' <summary>
    ''' Window title passed to FindWindow, together with one of the two class names, when the browse
    ''' button looks for this dialog's own window.
    ''' </summary>
    Private Const OPTION_DIALOG_CAPTION As String = "StuffIt Plugins for Microsoft Office Options"
#End Region

#Region "Option Form"

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Dim mBackupFolderName As String
        Try
            ' The folder rules apply only while the move-to-backup box is checked; otherwise the
            ' typed path is neither checked nor saved.
            If MoveFileCheckBox.Checked.Equals(True) Then
                If BackupFolderTextBox.Text.Trim.Equals("") Then
                    ' A blank or all-space path is cleared and the cursor is put back in the box
                    ' before the error is raised, so the box is ready for new input after the
                    ' message.
                    BackupFolderTextBox.Text = ""
                    BackupFolderTextBox.Focus()

                    Throw New StuffItException(My.Resources.StuffItResources.BACKUP_FOLDER_MESSAGE)
                Else
                    ' Dir returns an empty string when nothing matches the trimmed path; it also
                    ' matches an ordinary file, which is no folder either.
                    mBackupFolderName = Dir(BackupFolderTextBox.Text.Trim, FileAttribute.Directory)
                    ' The path is kept only if both tests pass; if either one fails, the
                    ' missing-folder message is raised.
                    If mBackupFolderName.Equals("") Or Not System.IO.Directory.Exists(BackupFolderTextBox.Text.Trim) Then
                        ' Copies the text before the box is cleared, so the message can quote what
                        ' the user typed.
                        Dim MissingFolder As String = BackupFolderTextBox.Text
                        BackupFolderTextBox.Text = ""
                        Throw New StuffItException("The folder " & _
                                    MissingFolder & " does not exist." & vbCrLf & _
                                    "Check the folder name and try again.")
                    End If
                End If
            End If

            If IntegrateCheckBox.Checked.Equals(True) Then
                GlobalData.ApplicationSettingObject.Integrate = True
            Else
                GlobalData.ApplicationSettingObject.Integrate = False
            End If

            ' Integrate is written to the registry before the day count is checked, so it is saved
            ' even when a later check rejects the form.
            SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "Integrate", CStr(GlobalData.ApplicationSettingObject.Integrate))

            If DaysNumericUpDown.Text.Equals("") Then
                Throw New StuffItException("Please enter days")
            End If

            ' Val reads a leading number, so text such as "0" or "abc" gives 0 and is rejected
            ' here while backup is on.
            If MoveFileCheckBox.Checked.Equals(True) And Val(DaysNumericUpDown.Text).Equals(0) Then

                Throw New StuffItException(My.Resources.StuffItResources.BACKUP_HISTORY_MESSAGE)

            End If

            If MoveFileCheckBox.Checked.Equals(True) And Not DaysNumericUpDown.Text = "" Then
                ' InStr returns 0 when there is no dot, so any decimal point makes DotPosition
                ' nonzero and fails the next test.
                Dim DotPosition As Integer = InStr(1, DaysNumericUpDown.Text, ".", vbTextCompare)
                ' Only whole numbers from 1 to 365 are accepted: "30" passes, "7.5" fails on the
                ' dot, and "400" fails the upper bound. A rejected value is cleared from the box.
                If Not IsNumeric(DaysNumericUpDown.Text) Or Not DotPosition = 0 Or DaysNumericUpDown.Text < 1 Or DaysNumericUpDown.Text > 365 Then
                    DaysNumericUpDown.Text = ""
                    Throw New StuffItException(My.Resources.StuffItResources.BACKUP_HISTORY_MESSAGE)

                End If
            End If

            ' The path and the period are stored only when backup is on. Turning backup off writes
            ' just the flag, so this code leaves the stored path and period as they were.
            If MoveFileCheckBox.Checked.Equals(True) Then
                GlobalData.ApplicationSettingObject.EnableBackup = True
                SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "EnableBackUp", CStr(GlobalData.ApplicationSettingObject.EnableBackup))

                GlobalData.ApplicationSettingObject.BackUpPath = BackupFolderTextBox.Text.Trim
                SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "BackUpPath", GlobalData.ApplicationSettingObject.BackUpPath)

                ' The validated text is assigned straight to BackUpPeriod, and CStr turns it back
                ' into a string for the registry.
                GlobalData.ApplicationSettingObject.BackUpPeriod = DaysNumericUpDown.Text
                SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "BackUpPeriod", CStr(GlobalData.ApplicationSettingObject.BackUpPeriod))
            Else
                GlobalData.ApplicationSettingObject.EnableBackup = False
                SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "EnableBackUp", CStr(GlobalData.ApplicationSettingObject.EnableBackup))
            End If


            If MoveFileCheckBox.Checked.Equals(True) Then
                ' The same check box drives this flag, which is stored as 1 or 0 rather than as a
                ' Boolean.
                GlobalData.ApplicationSettingObject.MoveFileToBackupFolder = 1
            Else
                GlobalData.ApplicationSettingObject.MoveFileToBackupFolder = 0
            End If

            SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "MoveFileToBackupFolder", CStr(GlobalData.ApplicationSettingObject.MoveFileToBackupFolder))

            ' Errors from closing or disposing the dialog are ignored, so they never show up
            ' as a validation message.
            Try
                Me.Close()
                Me.Dispose()
            Catch ex As Exception
            End Try
        Catch sExce As Exception
            ' Every validation failure lands here as a message box and skips the close, so the
            ' user can correct the form and press OK again.
            MsgBox(sExce.Message, MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
        End Try
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click

        Dim FolderBrowser As BrowseFolder
        Dim BrowseWindowHandle As IntPtr
        Dim SelectedFolder As String = New String("")
        FolderBrowser = New BrowseFolder

        Try
            'If this is Options dialog box
            If InStr(1, GlobalData.ApplicationObject.Caption, "Microsoft Word", vbTextCompare) > 0 Then
                'Is this Windows98?
                If GlobalData.ApplicationObject.Application.Version.Substring(0, 1).Equals("8") Then
                    ' Runs only when the host caption contains the word-processor name. It chooses
                    ' the window class by the first digit of the host version: "8" uses the older
                    ' class name, and any other digit uses the newer one.
                    BrowseWindowHandle = FindWindow(WIN98_CLASS_NAME, OPTION_DIALOG_CAPTION)
                Else
                    BrowseWindowHandle = FindWindow(WIN2K_CLASS_NAME, OPTION_DIALOG_CAPTION)
                End If
                'This is not Options dialog box, may be any document
            End If
            ' An empty string from the picker means nothing was chosen, and the text box keeps its
            ' value.
            SelectedFolder = FolderBrowser.ShowDialog("Select Backup Folder:")
            If Not SelectedFolder.Length.Equals(0) Then
                ' On Vista only, folders under Program Files or under the system root read from
                ' the registry are refused; on other systems any chosen folder is accepted.
                If (GlobalData.OSNameString.ToUpper.Contains("WINDOWS VISTA")) Then
                    Dim strSysPath As String = New String("")
                    Dim key As Microsoft.Win32.RegistryKey
                    key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
                            "SOFTWARE\Microsoft\Windows NT\CurrentVersion")
                    If key IsNot Nothing Then
                        strSysPath = CType(key.GetValue("SystemRoot", 0), String)
                        key.Close()
                    End If
                    key = Nothing

                    ' Contains matches anywhere in the path, so with a system root of C:\Windows a
                    ' choice such as C:\Windows\Temp is refused.
                    If SelectedFolder.Contains(My.Computer.FileSystem.SpecialDirectories.ProgramFiles) Or (SelectedFolder.Contains(strSysPath)) Then
                        MsgBox("Please select another folder", vbInformation, "StuffIt Plugins for Microsoft Office")
                    Else
                        BackupFolderTextBox.Text = SelectedFolder
                    End If
                Else
                    BackupFolderTextBox.Text = SelectedFolder
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
        Finally
            FolderBrowser = Nothing
        End Try

    End Sub

    Private Sub Options_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Replacing the shared settings object drops any values held from earlier use, so the
            ' controls are filled from a new ApplicationSettings.
            GlobalData.ApplicationSettingObject = Nothing 'Clear Object
            GlobalData.ApplicationSettingObject = New ApplicationSettings

            ' Integration can be changed only when the host reports version "11.0"; with any other
            ' version the box is shown but disabled.
            If GlobalData.ApplicationObject.Version = "11.0" Then
                IntegrateCheckBox.Enabled = True
            Else
                IntegrateCheckBox.Enabled = False
            End If

            IntegrateCheckBox.Checked = GlobalData.ApplicationSettingObject.Integrate

            If GlobalData.ApplicationSettingObject.EnableBackup.Equals(True) Then

                MoveFileCheckBox.Checked = True
                DaysNumericUpDown.Enabled = True
                BrowseButton.Enabled = True
                ClearBackupButton.Enabled = True
                BackupFolderTextBox.Enabled = True
                ShowFilesButton.Enabled = True

                ' A stored period of 0 is replaced by BACK_PERIOD in both the box and the settings
                ' object. The new value reaches the registry only when OK saves it.
                If GlobalData.ApplicationSettingObject.BackUpPeriod.Equals(0) Then
                    DaysNumericUpDown.Text = CStr(BACK_PERIOD)
                    GlobalData.ApplicationSettingObject.BackUpPeriod = DaysNumericUpDown.Text
                Else
                    DaysNumericUpDown.Text = GlobalData.ApplicationSettingObject.BackUpPeriod
                End If
                BackupFolderTextBox.Text = GlobalData.ApplicationSettingObject.BackUpPath
                ' This can override the Checked value set above; Options_Shown later sets it again
                ' from EnableBackup.
                MoveFileCheckBox.Checked = GlobalData.ApplicationSettingObject.MoveFileToBackupFolder

            Else
                MoveFileCheckBox.Checked = False
                DaysNumericUpDown.Enabled = False
                BackupFolderTextBox.Enabled = False
                BrowseButton.Enabled = False
                ClearBackupButton.Enabled = False
                ' With backup off, the controls are disabled but still show the stored period and
                ' path, so turning backup back on starts from them.
                DaysNumericUpDown.Text = GlobalData.ApplicationSettingObject.BackUpPeriod
                BackupFolderTextBox.Text = GlobalData.ApplicationSettingObject.BackUpPath
                MoveFileCheckBox.Checked = GlobalData.ApplicationSettingObject.MoveFileToBackupFolder
                ShowFilesButton.Enabled = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
        End Try
    End Sub

    Private Sub CancelOptionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelOptionsButton.Click
        ' Closes without touching the registry or the settings flags.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub ShowHelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowHelpButton.Click
        Try
            DisplayHelp(Me, "Office Plugins/Options.htm")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
        End Try
    End Sub

    Private Sub ShowFilesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowFilesButton.Click
        Try
            ' Starting a folder path opens it in the shell's file browser; a path the shell cannot
            ' open raises an error, which is shown below.
            Process.Start(GlobalData.ApplicationSettingObject.BackUpPath)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
        End Try
    End Sub

    Private Sub ElladexLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Try
            Process.Start("http://www.product.example/")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
        End Try
    End Sub

    Private Sub MoveFileCheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveFileCheckBox.Click
        ' Checking enables the group box and its fields. Unchecking disables only the group box,
        ' which leaves the children's own Enabled flags unchanged but makes them unusable while
        ' the box is disabled.
        If MoveFileCheckBox.Checked Then
            SettingGroupBox.Enabled = True
            BackupFolderTextBox.Enabled = True
            BrowseButton.Enabled = True
            ShowFilesButton.Enabled = True
            DaysNumericUpDown.Enabled = True
        Else
            SettingGroupBox.Enabled = False
        End If
    End Sub

    Private Sub Options_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            ' Runs after Load and sets both check boxes again from the settings flags, so
            ' MoveFileCheckBox ends up matching EnableBackup even where Load set it from
            ' MoveFileToBackupFolder.
            If GlobalData.ApplicationSettingObject.EnableBackup.Equals(True) Then
                MoveFileCheckBox.Checked = True
            Else
                MoveFileCheckBox.Checked = False
            End If

            If GlobalData.ApplicationSettingObject.Integrate.Equals(True) Then
                IntegrateCheckBox.Checked = True
            Else
                IntegrateCheckBox.Checked = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
        End Try
    End Sub

    Private Sub IntegrateCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IntegrateCheckBox.CheckedChanged
    End Sub

#End Region

End Class
