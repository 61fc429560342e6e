<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Options
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GeneralTabPage As System.Windows.Forms.TabPage
    Friend WithEvents BackupTabPage As System.Windows.Forms.TabPage
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents SettingGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents OptionsTabControl As System.Windows.Forms.TabControl
    Friend WithEvents DaysLabel As System.Windows.Forms.Label
    Friend WithEvents CompressGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ZipRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SitRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ShowHelpButton As System.Windows.Forms.Button
    Friend WithEvents CancelOptionsButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents FileTypeListBox As System.Windows.Forms.ListBox
    Friend WithEvents ExtensionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompressCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RestoreButton As System.Windows.Forms.Button
    Friend WithEvents PasswordCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents AlwaysPasswordRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PromptPasswordRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AlwaysCompressRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PromptCompressRadioButton As System.Windows.Forms.RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OptionsTabControl = New System.Windows.Forms.TabControl
        Me.GeneralTabPage = New System.Windows.Forms.TabPage
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.AlwaysPasswordRadioButton = New System.Windows.Forms.RadioButton
        Me.PromptPasswordRadioButton = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.AlwaysCompressRadioButton = New System.Windows.Forms.RadioButton
        Me.PromptCompressRadioButton = New System.Windows.Forms.RadioButton
        Me.PasswordCheckBox = New System.Windows.Forms.CheckBox
        Me.CompressGroupBox = New System.Windows.Forms.GroupBox
        Me.SitRadioButton = New System.Windows.Forms.RadioButton
        Me.ZipRadioButton = New System.Windows.Forms.RadioButton
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.CompressCheckBox = New System.Windows.Forms.CheckBox
        Me.BackupTabPage = New System.Windows.Forms.TabPage
        Me.SettingGroupBox = New System.Windows.Forms.GroupBox
        Me.RestoreButton = New System.Windows.Forms.Button
        Me.FileTypeListBox = New System.Windows.Forms.ListBox
        Me.DaysLabel = New System.Windows.Forms.Label
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.AddButton = New System.Windows.Forms.Button
        Me.ExtensionTextBox = New System.Windows.Forms.TextBox
        Me.ShowHelpButton = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.CancelOptionsButton = New System.Windows.Forms.Button
        Me.OptionsTabControl.SuspendLayout()
        Me.GeneralTabPage.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.CompressGroupBox.SuspendLayout()
        Me.BackupTabPage.SuspendLayout()
        Me.SettingGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'OptionsTabControl
        '
        Me.OptionsTabControl.Controls.Add(Me.GeneralTabPage)
        Me.OptionsTabControl.Controls.Add(Me.BackupTabPage)
        Me.OptionsTabControl.Location = New System.Drawing.Point(12, 10)
        Me.OptionsTabControl.Name = "OptionsTabControl"
        Me.OptionsTabControl.SelectedIndex = 0
        Me.OptionsTabControl.Size = New System.Drawing.Size(373, 198)
        Me.OptionsTabControl.TabIndex = 0
        '
        'GeneralTabPage
        '
        Me.GeneralTabPage.Controls.Add(Me.Panel2)
        Me.GeneralTabPage.Controls.Add(Me.Panel1)
        Me.GeneralTabPage.Controls.Add(Me.PasswordCheckBox)
        Me.GeneralTabPage.Controls.Add(Me.CompressGroupBox)
        Me.GeneralTabPage.Controls.Add(Me.CompressCheckBox)
        Me.GeneralTabPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GeneralTabPage.Location = New System.Drawing.Point(4, 22)
        Me.GeneralTabPage.Name = "GeneralTabPage"
        Me.GeneralTabPage.Size = New System.Drawing.Size(363, 172)
        Me.GeneralTabPage.TabIndex = 0
        Me.GeneralTabPage.Text = "General"
        Me.GeneralTabPage.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.AlwaysPasswordRadioButton)
        Me.Panel2.Controls.Add(Me.PromptPasswordRadioButton)
        Me.Panel2.Location = New System.Drawing.Point(15, 61)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(344, 18)
        Me.Panel2.TabIndex = 5
        '
        'AlwaysPasswordRadioButton
        '
        Me.AlwaysPasswordRadioButton.Location = New System.Drawing.Point(200, 0)
        Me.AlwaysPasswordRadioButton.Name = "AlwaysPasswordRadioButton"
        Me.AlwaysPasswordRadioButton.Size = New System.Drawing.Size(168, 17)
        Me.AlwaysPasswordRadioButton.TabIndex = 5
        Me.AlwaysPasswordRadioButton.Text = "Always password protect"
        '
        'PromptPasswordRadioButton
        '
        Me.PromptPasswordRadioButton.Location = New System.Drawing.Point(9, 0)
        Me.PromptPasswordRadioButton.Name = "PromptPasswordRadioButton"
        Me.PromptPasswordRadioButton.Size = New System.Drawing.Size(207, 17)
        Me.PromptPasswordRadioButton.TabIndex = 4
        Me.PromptPasswordRadioButton.Text = "Prompt before password protecting"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.AlwaysCompressRadioButton)
        Me.Panel1.Controls.Add(Me.PromptCompressRadioButton)
        Me.Panel1.Location = New System.Drawing.Point(16, 22)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(344, 18)
        Me.Panel1.TabIndex = 4
        '
        'AlwaysCompressRadioButton
        '
        Me.AlwaysCompressRadioButton.Location = New System.Drawing.Point(199, 0)
        Me.AlwaysCompressRadioButton.Name = "AlwaysCompressRadioButton"
        Me.AlwaysCompressRadioButton.Size = New System.Drawing.Size(168, 17)
        Me.AlwaysCompressRadioButton.TabIndex = 5
        Me.AlwaysCompressRadioButton.Text = "Always compress"
        '
        'PromptCompressRadioButton
        '
        Me.PromptCompressRadioButton.Location = New System.Drawing.Point(8, 0)
        Me.PromptCompressRadioButton.Name = "PromptCompressRadioButton"
        Me.PromptCompressRadioButton.Size = New System.Drawing.Size(168, 17)
        Me.PromptCompressRadioButton.TabIndex = 1
        Me.PromptCompressRadioButton.Text = "Prompt before compressing"
        '
        'PasswordCheckBox
        '
        Me.PasswordCheckBox.Location = New System.Drawing.Point(16, 39)
        Me.PasswordCheckBox.Name = "PasswordCheckBox"
        Me.PasswordCheckBox.Size = New System.Drawing.Size(183, 17)
        Me.PasswordCheckBox.TabIndex = 1
        Me.PasswordCheckBox.Text = "Make file(s) password protected"
        '
        'CompressGroupBox
        '
        Me.CompressGroupBox.Controls.Add(Me.SitRadioButton)
        Me.CompressGroupBox.Controls.Add(Me.ZipRadioButton)
        Me.CompressGroupBox.Controls.Add(Me.DescriptionLabel)
        Me.CompressGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CompressGroupBox.Location = New System.Drawing.Point(16, 80)
        Me.CompressGroupBox.Name = "CompressGroupBox"
        Me.CompressGroupBox.Size = New System.Drawing.Size(336, 83)
        Me.CompressGroupBox.TabIndex = 1
        Me.CompressGroupBox.TabStop = False
        Me.CompressGroupBox.Text = "Compression Method"
        '
        'SitRadioButton
        '
        Me.SitRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SitRadioButton.Location = New System.Drawing.Point(8, 42)
        Me.SitRadioButton.Name = "SitRadioButton"
        Me.SitRadioButton.Size = New System.Drawing.Size(112, 17)
        Me.SitRadioButton.TabIndex = 2
        Me.SitRadioButton.Text = "StuffIt (.sitx files)"
        '
        'ZipRadioButton
        '
        Me.ZipRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ZipRadioButton.Location = New System.Drawing.Point(8, 60)
        Me.ZipRadioButton.Name = "ZipRadioButton"
        Me.ZipRadioButton.Size = New System.Drawing.Size(96, 17)
        Me.ZipRadioButton.TabIndex = 1
        Me.ZipRadioButton.Text = "Zip (.zip files)"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.Color.Transparent
        Me.DescriptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionLabel.Location = New System.Drawing.Point(8, 11)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(336, 32)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = "You can select the compression method used when compressing attachments using the" & _
            " options below."
        '
        'CompressCheckBox
        '
        Me.CompressCheckBox.Location = New System.Drawing.Point(16, 3)
        Me.CompressCheckBox.Name = "CompressCheckBox"
        Me.CompressCheckBox.Size = New System.Drawing.Size(328, 17)
        Me.CompressCheckBox.TabIndex = 0
        Me.CompressCheckBox.Text = "Compress attachments when mail is sent"
        '
        'BackupTabPage
        '
        Me.BackupTabPage.Controls.Add(Me.SettingGroupBox)
        Me.BackupTabPage.Location = New System.Drawing.Point(4, 22)
        Me.BackupTabPage.Name = "BackupTabPage"
        Me.BackupTabPage.Size = New System.Drawing.Size(365, 172)
        Me.BackupTabPage.TabIndex = 1
        Me.BackupTabPage.Text = "Exclusions"
        Me.BackupTabPage.UseVisualStyleBackColor = True
        '
        'SettingGroupBox
        '
        Me.SettingGroupBox.Controls.Add(Me.RestoreButton)
        Me.SettingGroupBox.Controls.Add(Me.FileTypeListBox)
        Me.SettingGroupBox.Controls.Add(Me.DaysLabel)
        Me.SettingGroupBox.Controls.Add(Me.RemoveButton)
        Me.SettingGroupBox.Controls.Add(Me.AddButton)
        Me.SettingGroupBox.Controls.Add(Me.ExtensionTextBox)
        Me.SettingGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SettingGroupBox.Location = New System.Drawing.Point(10, 7)
        Me.SettingGroupBox.Name = "SettingGroupBox"
        Me.SettingGroupBox.Size = New System.Drawing.Size(352, 153)
        Me.SettingGroupBox.TabIndex = 5
        Me.SettingGroupBox.TabStop = False
        Me.SettingGroupBox.Text = "File Type Exclusions"
        '
        'RestoreButton
        '
        Me.RestoreButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RestoreButton.Location = New System.Drawing.Point(224, 124)
        Me.RestoreButton.Name = "RestoreButton"
        Me.RestoreButton.Size = New System.Drawing.Size(104, 24)
        Me.RestoreButton.TabIndex = 6
        Me.RestoreButton.Text = "Restore &Default"
        '
        'FileTypeListBox
        '
        Me.FileTypeListBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileTypeListBox.Location = New System.Drawing.Point(9, 62)
        Me.FileTypeListBox.Name = "FileTypeListBox"
        Me.FileTypeListBox.Size = New System.Drawing.Size(80, 82)
        Me.FileTypeListBox.Sorted = True
        Me.FileTypeListBox.TabIndex = 5
        '
        'DaysLabel
        '
        Me.DaysLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DaysLabel.Location = New System.Drawing.Point(8, 16)
        Me.DaysLabel.Name = "DaysLabel"
        Me.DaysLabel.Size = New System.Drawing.Size(338, 32)
        Me.DaysLabel.TabIndex = 4
        Me.DaysLabel.Text = "You can configure StuffIt Plugins to not compress/encrypt files based on their ext" & _
            "ensions by editing the list of extensions below."
        '
        'RemoveButton
        '
        Me.RemoveButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemoveButton.Location = New System.Drawing.Point(98, 124)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(64, 24)
        Me.RemoveButton.TabIndex = 2
        Me.RemoveButton.Text = "&Remove"
        '
        'AddButton
        '
        Me.AddButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddButton.Location = New System.Drawing.Point(98, 94)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(64, 24)
        Me.AddButton.TabIndex = 1
        Me.AddButton.Text = "&Add"
        '
        'ExtensionTextBox
        '
        Me.ExtensionTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExtensionTextBox.Location = New System.Drawing.Point(98, 62)
        Me.ExtensionTextBox.Name = "ExtensionTextBox"
        Me.ExtensionTextBox.Size = New System.Drawing.Size(64, 20)
        Me.ExtensionTextBox.TabIndex = 0
        '
        'ShowHelpButton
        '
        Me.ShowHelpButton.Location = New System.Drawing.Point(13, 220)
        Me.ShowHelpButton.Name = "ShowHelpButton"
        Me.ShowHelpButton.Size = New System.Drawing.Size(80, 24)
        Me.ShowHelpButton.TabIndex = 5
        Me.ShowHelpButton.Text = "&Help"
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(223, 221)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 3
        Me.OKButton.Text = "&OK"
        '
        'CancelOptionsButton
        '
        Me.CancelOptionsButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelOptionsButton.Location = New System.Drawing.Point(304, 221)
        Me.CancelOptionsButton.Name = "CancelOptionsButton"
        Me.CancelOptionsButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelOptionsButton.TabIndex = 4
        Me.CancelOptionsButton.Text = "&Cancel"
        '
        'Options
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CancelOptionsButton
        Me.ClientSize = New System.Drawing.Size(397, 253)
        Me.Controls.Add(Me.CancelOptionsButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.ShowHelpButton)
        Me.Controls.Add(Me.OptionsTabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Options"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "StuffIt Plug-Ins for Microsoft Outlook Options"
        Me.OptionsTabControl.ResumeLayout(False)
        Me.GeneralTabPage.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.CompressGroupBox.ResumeLayout(False)
        Me.BackupTabPage.ResumeLayout(False)
        Me.SettingGroupBox.ResumeLayout(False)
        Me.SettingGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
