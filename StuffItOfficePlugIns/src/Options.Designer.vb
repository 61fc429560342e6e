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

    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents MoveFileCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SettingGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents BackupFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ShowFilesButton As System.Windows.Forms.Button
    Friend WithEvents OpenLabel As System.Windows.Forms.Label
    Friend WithEvents DaysLabel As System.Windows.Forms.Label
    Friend WithEvents DaysNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ShowHelpButton As System.Windows.Forms.Button
    Friend WithEvents CancelOptionsButton As System.Windows.Forms.Button
    Friend WithEvents ClearBackupButton As System.Windows.Forms.Button
    Friend WithEvents IntegrateCheckBox As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.IntegrateCheckBox = New System.Windows.Forms.CheckBox
        Me.ClearBackupButton = New System.Windows.Forms.Button
        Me.SettingGroupBox = New System.Windows.Forms.GroupBox
        Me.DaysNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.ShowFilesButton = New System.Windows.Forms.Button
        Me.DaysLabel = New System.Windows.Forms.Label
        Me.OpenLabel = New System.Windows.Forms.Label
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.BackupFolderTextBox = New System.Windows.Forms.TextBox
        Me.MoveFileCheckBox = New System.Windows.Forms.CheckBox
        Me.ShowHelpButton = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.CancelOptionsButton = New System.Windows.Forms.Button
        Me.SettingGroupBox.SuspendLayout()
        CType(Me.DaysNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'IntegrateCheckBox
        '
        Me.IntegrateCheckBox.AutoSize = True
        Me.IntegrateCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.IntegrateCheckBox.Location = New System.Drawing.Point(17, 12)
        Me.IntegrateCheckBox.Name = "IntegrateCheckBox"
        Me.IntegrateCheckBox.Size = New System.Drawing.Size(366, 17)
        Me.IntegrateCheckBox.TabIndex = 1
        Me.IntegrateCheckBox.Text = "&Integrate StuffIt Plugins for Microsoft Office toolbar with Standard toolbar"
        Me.IntegrateCheckBox.UseVisualStyleBackColor = False
        '
        'ClearBackupButton
        '
        Me.ClearBackupButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClearBackupButton.Location = New System.Drawing.Point(303, 34)
        Me.ClearBackupButton.Name = "ClearBackupButton"
        Me.ClearBackupButton.Size = New System.Drawing.Size(75, 24)
        Me.ClearBackupButton.TabIndex = 3
        Me.ClearBackupButton.Text = "Clear &Now"
        Me.ClearBackupButton.Visible = False
        '
        'SettingGroupBox
        '
        Me.SettingGroupBox.Controls.Add(Me.DaysNumericUpDown)
        Me.SettingGroupBox.Controls.Add(Me.ShowFilesButton)
        Me.SettingGroupBox.Controls.Add(Me.DaysLabel)
        Me.SettingGroupBox.Controls.Add(Me.OpenLabel)
        Me.SettingGroupBox.Controls.Add(Me.BrowseButton)
        Me.SettingGroupBox.Controls.Add(Me.BackupFolderTextBox)
        Me.SettingGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SettingGroupBox.Location = New System.Drawing.Point(17, 63)
        Me.SettingGroupBox.Name = "SettingGroupBox"
        Me.SettingGroupBox.Size = New System.Drawing.Size(361, 112)
        Me.SettingGroupBox.TabIndex = 5
        Me.SettingGroupBox.TabStop = False
        Me.SettingGroupBox.Text = "Backup Folder"
        '
        'DaysNumericUpDown
        '
        Me.DaysNumericUpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DaysNumericUpDown.Location = New System.Drawing.Point(279, 83)
        Me.DaysNumericUpDown.Maximum = New Decimal(New Integer() {365, 0, 0, 0})
        Me.DaysNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.DaysNumericUpDown.Name = "DaysNumericUpDown"
        Me.DaysNumericUpDown.Size = New System.Drawing.Size(48, 20)
        Me.DaysNumericUpDown.TabIndex = 7
        Me.DaysNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ShowFilesButton
        '
        Me.ShowFilesButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShowFilesButton.Location = New System.Drawing.Point(279, 51)
        Me.ShowFilesButton.Name = "ShowFilesButton"
        Me.ShowFilesButton.Size = New System.Drawing.Size(75, 24)
        Me.ShowFilesButton.TabIndex = 6
        Me.ShowFilesButton.Text = "&Open..."
        '
        'DaysLabel
        '
        Me.DaysLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DaysLabel.Location = New System.Drawing.Point(97, 85)
        Me.DaysLabel.Name = "DaysLabel"
        Me.DaysLabel.Size = New System.Drawing.Size(176, 16)
        Me.DaysLabel.TabIndex = 4
        Me.DaysLabel.Text = "&Days to keep files in backup folder"
        '
        'OpenLabel
        '
        Me.OpenLabel.BackColor = System.Drawing.Color.Transparent
        Me.OpenLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OpenLabel.Location = New System.Drawing.Point(168, 57)
        Me.OpenLabel.Name = "OpenLabel"
        Me.OpenLabel.Size = New System.Drawing.Size(105, 16)
        Me.OpenLabel.TabIndex = 3
        Me.OpenLabel.Text = "Open backup folder"
        '
        'BrowseButton
        '
        Me.BrowseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseButton.Location = New System.Drawing.Point(279, 19)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(76, 24)
        Me.BrowseButton.TabIndex = 5
        Me.BrowseButton.Text = "&Browse..."
        '
        'BackupFolderTextBox
        '
        Me.BackupFolderTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.BackupFolderTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystemDirectories
        Me.BackupFolderTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BackupFolderTextBox.Location = New System.Drawing.Point(5, 22)
        Me.BackupFolderTextBox.Name = "BackupFolderTextBox"
        Me.BackupFolderTextBox.Size = New System.Drawing.Size(256, 20)
        Me.BackupFolderTextBox.TabIndex = 4
        '
        'MoveFileCheckBox
        '
        Me.MoveFileCheckBox.Location = New System.Drawing.Point(17, 35)
        Me.MoveFileCheckBox.Name = "MoveFileCheckBox"
        Me.MoveFileCheckBox.Size = New System.Drawing.Size(280, 24)
        Me.MoveFileCheckBox.TabIndex = 2
        Me.MoveFileCheckBox.Text = "&Move Uncompressed Document to Backup Folder"
        '
        'ShowHelpButton
        '
        Me.ShowHelpButton.Location = New System.Drawing.Point(17, 181)
        Me.ShowHelpButton.Name = "ShowHelpButton"
        Me.ShowHelpButton.Size = New System.Drawing.Size(80, 24)
        Me.ShowHelpButton.TabIndex = 1
        Me.ShowHelpButton.Text = "&Help"
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(222, 181)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 8
        Me.OKButton.Text = "&OK"
        '
        'CancelOptionsButton
        '
        Me.CancelOptionsButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelOptionsButton.Location = New System.Drawing.Point(303, 181)
        Me.CancelOptionsButton.Name = "CancelOptionsButton"
        Me.CancelOptionsButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelOptionsButton.TabIndex = 9
        Me.CancelOptionsButton.Text = "&Cancel"
        '
        'Options
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CancelOptionsButton
        Me.ClientSize = New System.Drawing.Size(403, 215)
        Me.Controls.Add(Me.IntegrateCheckBox)
        Me.Controls.Add(Me.ClearBackupButton)
        Me.Controls.Add(Me.CancelOptionsButton)
        Me.Controls.Add(Me.SettingGroupBox)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.MoveFileCheckBox)
        Me.Controls.Add(Me.ShowHelpButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Options"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = OPTION_DIALOG_CAPTION
        Me.SettingGroupBox.ResumeLayout(False)
        Me.SettingGroupBox.PerformLayout()
        CType(Me.DaysNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
