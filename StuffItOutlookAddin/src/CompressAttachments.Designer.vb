<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompressAttachments
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CancelOptionsButton As System.Windows.Forms.Button
    Friend WithEvents CancelOptionButton1 As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.AttachmentsListView = New System.Windows.Forms.ListView()
        Me.CheckBoxColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.FileNameColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.FileTypeColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.FileSizeColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.CloseFormTimer = New System.Windows.Forms.Timer(Me.components)
        Me.DontShowCheckBox = New System.Windows.Forms.CheckBox()
        Me.HelpButton = New System.Windows.Forms.Button()
        Me.ClearAllButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.PasswordCheckBox = New System.Windows.Forms.CheckBox()
        Me.OnlyOnceRadioButton = New System.Windows.Forms.RadioButton()
        Me.AlwaysRadioButton = New System.Windows.Forms.RadioButton()
        Me.CancelOptionButton1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'InfoLabel
        '
        Me.InfoLabel.Location = New System.Drawing.Point(8, 8)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(408, 48)
        Me.InfoLabel.TabIndex = 0
        Me.InfoLabel.Text = "Please Check the files you want to compress. If a file is Unchecked, it will be s" & _
            "ent with your email, but without being compressed. Press OK to proceed sending y" & _
            "our email."
        '
        'AttachmentsListView
        '
        Me.AttachmentsListView.CheckBoxes = True
        Me.AttachmentsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CheckBoxColumnHeader, Me.FileNameColumnHeader, Me.FileTypeColumnHeader, Me.FileSizeColumnHeader})
        Me.AttachmentsListView.Location = New System.Drawing.Point(8, 64)
        Me.AttachmentsListView.Name = "AttachmentsListView"
        Me.AttachmentsListView.Size = New System.Drawing.Size(400, 88)
        Me.AttachmentsListView.TabIndex = 0
        Me.AttachmentsListView.UseCompatibleStateImageBehavior = False
        Me.AttachmentsListView.View = System.Windows.Forms.View.Details
        '
        'CheckBoxColumnHeader
        '
        Me.CheckBoxColumnHeader.Text = ""
        Me.CheckBoxColumnHeader.Width = 19
        '
        'FileNameColumnHeader
        '
        Me.FileNameColumnHeader.Text = "File Name"
        Me.FileNameColumnHeader.Width = 200
        '
        'FileTypeColumnHeader
        '
        Me.FileTypeColumnHeader.Text = "File Type"
        Me.FileTypeColumnHeader.Width = 100
        '
        'FileSizeColumnHeader
        '
        Me.FileSizeColumnHeader.Text = "File Size"
        '
        'CloseFormTimer
        '
        Me.CloseFormTimer.Interval = 15000
        '
        'DontShowCheckBox
        '
        Me.DontShowCheckBox.Location = New System.Drawing.Point(8, 152)
        Me.DontShowCheckBox.Name = "DontShowCheckBox"
        Me.DontShowCheckBox.Size = New System.Drawing.Size(280, 24)
        Me.DontShowCheckBox.TabIndex = 1
        Me.DontShowCheckBox.Text = "Do not ask me again. Always compress all files"
        '
        'HelpButton
        '
        Me.HelpButton.Location = New System.Drawing.Point(8, 224)
        Me.HelpButton.Name = "HelpButton"
        Me.HelpButton.Size = New System.Drawing.Size(75, 23)
        Me.HelpButton.TabIndex = 5
        Me.HelpButton.Text = "&Help"
        '
        'ClearAllButton
        '
        Me.ClearAllButton.Location = New System.Drawing.Point(94, 224)
        Me.ClearAllButton.Name = "ClearAllButton"
        Me.ClearAllButton.Size = New System.Drawing.Size(75, 23)
        Me.ClearAllButton.TabIndex = 4
        Me.ClearAllButton.Text = "Clear &All"
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(328, 224)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 3
        Me.OKButton.Text = "&OK"
        '
        'PasswordCheckBox
        '
        Me.PasswordCheckBox.Location = New System.Drawing.Point(8, 176)
        Me.PasswordCheckBox.Name = "PasswordCheckBox"
        Me.PasswordCheckBox.Size = New System.Drawing.Size(240, 16)
        Me.PasswordCheckBox.TabIndex = 2
        Me.PasswordCheckBox.Text = "Make this file Password Protected"
        '
        'OnlyOnceRadioButton
        '
        Me.OnlyOnceRadioButton.Location = New System.Drawing.Point(24, 200)
        Me.OnlyOnceRadioButton.Name = "OnlyOnceRadioButton"
        Me.OnlyOnceRadioButton.Size = New System.Drawing.Size(96, 16)
        Me.OnlyOnceRadioButton.TabIndex = 8
        Me.OnlyOnceRadioButton.Text = "Only this time"
        '
        'AlwaysRadioButton
        '
        Me.AlwaysRadioButton.Location = New System.Drawing.Point(128, 200)
        Me.AlwaysRadioButton.Name = "AlwaysRadioButton"
        Me.AlwaysRadioButton.Size = New System.Drawing.Size(96, 16)
        Me.AlwaysRadioButton.TabIndex = 9
        Me.AlwaysRadioButton.Text = "Always"
        '
        'CancelOptionButton1
        '
        Me.CancelOptionButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelOptionButton1.Location = New System.Drawing.Point(242, 224)
        Me.CancelOptionButton1.Name = "CancelOptionButton1"
        Me.CancelOptionButton1.Size = New System.Drawing.Size(75, 23)
        Me.CancelOptionButton1.TabIndex = 10
        Me.CancelOptionButton1.Text = "Cancel"
        Me.CancelOptionButton1.UseVisualStyleBackColor = True
        '
        'CompressAttachments
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CancelOptionButton1
        Me.ClientSize = New System.Drawing.Size(418, 255)
        Me.Controls.Add(Me.AlwaysRadioButton)
        Me.Controls.Add(Me.OnlyOnceRadioButton)
        Me.Controls.Add(Me.PasswordCheckBox)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.ClearAllButton)
        Me.Controls.Add(Me.HelpButton)
        Me.Controls.Add(Me.DontShowCheckBox)
        Me.Controls.Add(Me.InfoLabel)
        Me.Controls.Add(Me.AttachmentsListView)
        Me.Controls.Add(Me.CancelOptionButton1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CompressAttachments"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "StuffIt Plug-Ins Compressing Attachments"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents DontShowCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HelpButton As System.Windows.Forms.Button
    Friend WithEvents ClearAllButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CloseFormTimer As System.Windows.Forms.Timer
    Friend WithEvents AttachmentsListView As System.Windows.Forms.ListView
    Friend WithEvents CheckBoxColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileNameColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileTypeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileSizeColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents PasswordCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OnlyOnceRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AlwaysRadioButton As System.Windows.Forms.RadioButton
End Class
