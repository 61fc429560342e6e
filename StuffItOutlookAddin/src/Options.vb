' Lets the user view and change the attachment options: whether attachments are compressed,
' whether to prompt or always compress, whether to ask for a password and whether to prompt or
' always do so, the archive format, and a list of file extensions held in a list box. Options_Load
' copies the shared settings object into the controls, then runs the two CheckedChanged handlers
' so that the enabled states match. OKButton_Click copies the controls back into that object,
' writes each value to the registry under one Options key, and closes the form. Add, Remove and
' Restore change only the list box, so list edits persist only through OK.
Option Explicit On

Imports System.Drawing.Printing

Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices

''' <summary>
''' Modal-style options form; it reads and writes its settings through
''' GlobalData.ApplicationSettingObject and GlobalFunctions.SetRegistryKeyValue rather than keeping
''' its own copy.
''' </summary>
Public Class Options
    Inherits System.Windows.Forms.Form


#Region " Declarations "
    Private Const DIALOG_CAPTION As String = "Select a folder"
    Private Const WIN98_CLASS_NAME As String = "ThunderXFrame"
    Private Const WIN2K_CLASS_NAME As String = "ThunderDFrame"
    Private Const OPTION_DIALOG_CAPTION As String = "StuffIt Plugin Options"

    ''' <summary>
    ''' One loop counter shared by every loop in the form; each loop resets it at its start, so no
    ''' value carries between methods.
    ''' </summary>
    Private CountInteger As Integer
#End Region

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        'Toggle attachment compression option

        If CompressCheckBox.Checked.Equals(True) Then
            ' Flags are stored as 1 or 0 and written as text through CStr, so the registry holds
            ' "1" or "0"; Options_Load treats any nonzero value as checked.
            GlobalData.ApplicationSettingObject.CompressAttachments = 1
        Else
            GlobalData.ApplicationSettingObject.CompressAttachments = 0
        End If
        GlobalFunctions.SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "CompressAttachments", CStr(GlobalData.ApplicationSettingObject.CompressAttachments))

        'Toggle compress file dialog display option

        If CompressCheckBox.Checked.Equals(True) Then
            ' If neither radio button is checked, the previous value is kept and written again.
            If PromptCompressRadioButton.Checked.Equals(True) Then
                GlobalData.ApplicationSettingObject.AlwaysCompressFiles = 0
            ElseIf AlwaysCompressRadioButton.Checked.Equals(True) Then
                GlobalData.ApplicationSettingObject.AlwaysCompressFiles = 1
            End If
            GlobalFunctions.SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "AlwaysCompressFiles", CStr(GlobalData.ApplicationSettingObject.AlwaysCompressFiles))

            'toggle attachment password protection option
            If PasswordCheckBox.Checked.Equals(True) Then
                GlobalData.ApplicationSettingObject.AskForPasssword = 1
            Else
                GlobalData.ApplicationSettingObject.AskForPasssword = 0
            End If
            GlobalFunctions.SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "AskForPassword", CStr(GlobalData.ApplicationSettingObject.AskForPasssword))

            'Toggle password protect file dialog display option

            If PasswordCheckBox.Checked.Equals(True) Then
                If PromptPasswordRadioButton.Checked.Equals(True) Then
                    GlobalData.ApplicationSettingObject.AlwaysAskPassword = 0
                ElseIf AlwaysPasswordRadioButton.Checked.Equals(True) Then
                    GlobalData.ApplicationSettingObject.AlwaysAskPassword = 1
                End If
                GlobalFunctions.SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "AlwaysAskPassword", CStr(GlobalData.ApplicationSettingObject.AlwaysAskPassword))
            End If
        End If

        'toggle compression mode
        If ZipRadioButton.Checked.Equals(True) Then
            GlobalData.ApplicationSettingObject.CompressionMode = "ZIP"
        ElseIf SitRadioButton.Checked.Equals(True) Then
            GlobalData.ApplicationSettingObject.CompressionMode = "SITX"
        End If
        GlobalFunctions.SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "CompressionMode", GlobalData.ApplicationSettingObject.CompressionMode)

        'write the semicolon delimited file extension list

        If FileTypeListBox.Items.Count = 0 Then
            GlobalData.ApplicationSettingObject.Extensions = ""
            GlobalFunctions.SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "Extensions", String.Empty)
        Else
            GlobalData.ApplicationSettingObject.Extensions = Me.FileTypeListBox.Items(0).ToString()
        End If

        ' With zero or one item this loop body never runs, because the range 1 To Count - 1 is
        ' empty.
        For CountInteger = 1 To Me.FileTypeListBox.Items.Count - 1
            GlobalData.ApplicationSettingObject.Extensions = GlobalData.ApplicationSettingObject.Extensions & ";" & Me.FileTypeListBox.Items(CountInteger).ToString()
        Next

        GlobalFunctions.SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "Extensions", GlobalData.ApplicationSettingObject.Extensions)

        'Close and Dispose Options Form
        Try
            ' Exceptions from closing or disposing are swallowed so that OK never shows an error
            ' after the settings are written.
            Me.Close()
            Me.Dispose()
        Catch ex As Exception
            'no need to display errors
        End Try


    End Sub

    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Try
            Dim FileExtension As String = ExtensionTextBox.Text

            ' The empty test must come before Substring(0, 1), which would throw on an empty
            ' string; each Throw below skips the remaining checks and lands in the Catch.
            If (FileExtension.Length.Equals(0)) Then
                MsgBox("No File Type was entered", MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
                ExtensionTextBox.Focus()
                Throw New StuffItException("File length is ZERO")
            End If

            ' A missing leading dot is added, so "zip" becomes ".zip", while ".zip" is left
            ' unchanged.
            If Not FileExtension.Substring(0, 1).Equals(".") Then
                FileExtension = "." & FileExtension
            End If

            ' A bare "." is refused here, because IsExtensionValid rejects any text whose trimmed
            ' length is 1.
            If IsExtensionValid(FileExtension).Equals(False) Then
                MsgBox("Please enter a valid file extension. The extension " & vbNewLine & _
                "cannot contain any of the following characters:" & vbNewLine & _
                "\ /:*?""<>|", MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
                ExtensionTextBox.Text = ""
                ExtensionTextBox.Focus()
                Throw New StuffItException("File Extension is invalid")
            End If

            ' Duplicates are matched case-insensitively against the extensions in the list.
            If Me.ExtensionExists(FileExtension).Equals(True) Then
                MsgBox("The specified extension already exists in the list." & vbNewLine & _
                "Please enter another file extension.", MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
                ExtensionTextBox.Text = ""
                ExtensionTextBox.Focus()
                Throw New StuffItException("File Extension is already present")
            Else

                ' The item is kept in the case the user typed, and later comparisons upper-case
                ' both sides.
                Me.FileTypeListBox.Items.Add(FileExtension)
                ExtensionTextBox.Text = ""
            End If

        Catch ex As Exception
            ' An exception whose Source is the add-in's own name is not shown again, since a
            ' message box came before it; any other exception is shown with its source and
            ' message.
            If Not ex.Source.Equals("StuffItOutlookAddin") Then
                MsgBox(ex.Source & ":" & ex.Message, MsgBoxStyle.Critical, "StuffIt Plugins for Microsoft Office")

            End If
        End Try
    End Sub

    Private Sub Options_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set selected attributes
        Try
            ' Zero unchecks the box, and any other number checks it.
            Me.CompressCheckBox.Checked = If(GlobalData.ApplicationSettingObject.CompressAttachments = 0, False, True)

            'select Always Compress or Prompt Before Compress radio button
            If Convert.ToString(GlobalData.ApplicationSettingObject.AlwaysCompressFiles) = "1" Then
                Me.AlwaysCompressRadioButton.Checked = True
            Else
                Me.PromptCompressRadioButton.Checked = True
            End If

            'select Password Protect
            If Convert.ToString(GlobalData.ApplicationSettingObject.AskForPasssword) = "1" Then
                Me.PasswordCheckBox.Checked = True
            Else
                Me.PasswordCheckBox.Checked = False
            End If

            'Select Always Password Protect or Prompt Before Password Protect radio button
            If Convert.ToString(GlobalData.ApplicationSettingObject.AlwaysAskPassword) = "0" Then
                Me.PromptPasswordRadioButton.Checked = True
            Else
                Me.AlwaysPasswordRadioButton.Checked = True
            End If

            'Enable/Disable controls

            ' The password check box first, so that compression switched off has the last word.
            Me.PasswordCheckBox_CheckedChanged(sender, e)
            ' When compression is on, this handler sets the password radio buttons to the same
            ' state the previous call chose, so the order matters only when compression is off.
            Me.CompressCheckBox_CheckedChanged(sender, e)

            'Populate extension List
            Me.PopulateExtensionList(GlobalData.ApplicationSettingObject.Extensions)

            ' ToUpper makes "zip" and "Zip" select the ZIP button; every other value selects the
            ' SITX button.
            If (GlobalData.ApplicationSettingObject.CompressionMode.ToUpper().Equals("ZIP")) Then
                Me.ZipRadioButton.Checked = True
            Else
                Me.SitRadioButton.Checked = True
            End If

        Catch ex As Exception
            If Not ex.Source.Equals("StuffItOutlookAddin") Then
                MsgBox(ex.Source & ":" & ex.Message, MsgBoxStyle.Critical, "StuffIt Plugins for Microsoft Office")
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Nothing is written on cancel; list box edits and control changes are discarded because only
    ''' OKButton_Click saves them.
    ''' </summary>
    Private Sub CancelOptionsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelOptionsButton.Click
        'Respond to Cancel Button Click event
        Me.Close()
        Me.Dispose()
    End Sub


    Private Sub ShowHelpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowHelpButton.Click
        'Respond to Show Help Button Click event
        Try
            ' The form is passed as owner and the topic is given as a path inside the help
            ' content; any error is shown only as an information box.
            GlobalFunctions.DisplayHelp(Me, "Office Plugins/Outlook Options.htm")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
        End Try
    End Sub


    ''' <summary>
    ''' The list is cleared first, so the call replaces its contents: ".zip;.gif" fills exactly two
    ''' items.
    ''' </summary>
    Private Sub PopulateExtensionList(ByVal ExtensionsString As String)
        'Populates File Type ListBox with ; Delimited list present in the registry
        Dim ExtensionsArray As Array

        Try
            Me.FileTypeListBox.Items.Clear()
            ExtensionsArray = ExtensionsString.Split(";"c)
            ' Splitting an empty string yields one empty element, which this test skips so the
            ' list stays empty; empty pieces elsewhere, as in ".a;;.b", are still added as blank
            ' items.
            If (ExtensionsArray.Length = 1) And (ExtensionsArray(0).ToString() = String.Empty) Then
                'don't add anything to the file type list

            Else
                For CountInteger = 0 To UBound(ExtensionsArray, 1)
                    Me.FileTypeListBox.Items.Add(ExtensionsArray(CountInteger).ToString())
                Next
            End If

            Me.FileTypeListBox.Refresh()
        Catch
            'no need to show this error
        End Try
    End Sub


    ''' <summary>
    ''' Returns False when the trimmed text is one character long, which after AddButton's prefixing
    ''' means a lone "."; it also returns False when any of the ten forbidden characters appears, or
    ''' when any exception occurs.
    ''' </summary>
    Private Function IsExtensionValid(ByVal FileExtensionString As String) As Boolean
        'Checks if the specified file type is valid.  Cannot contain the characters \, /, :, *, ?, <, >, |
        Dim InvalidCharacterArray As Array

        Try
            ' The semicolon separates the stored setting, so it is refused too, as is the quote.
            InvalidCharacterArray = "*,\,/,:,?,<,>,|,"",;".Split(New Char() {","c}, 10)

            If FileExtensionString.Trim.Length.Equals(1) Then
                Return False
            Else
                For CountInteger = 0 To UBound(InvalidCharacterArray, 1)
                    ' InStr returns a 1-based position or 0, so any value above 0 means the
                    ' character was found.
                    If InStr(FileExtensionString, CStr(InvalidCharacterArray(CountInteger)), CompareMethod.Text) > 0 Then
                        Return False
                    End If
                Next
                Return True
            End If


        Catch
            Return False
        End Try

    End Function


    Private Function ExtensionExists(ByVal FileExtensionString As String) As Boolean
        'Checks if the specified file type already exists in the list
        Dim ExtensionArray As Array

        Try
            ' The items are copied into an array first, and the loop returns True at the first
            ' upper-cased match, so ".Zip" matches ".zip".
            ExtensionArray = New ArrayList(Me.FileTypeListBox.Items).ToArray()

            For CountInteger = 0 To UBound(ExtensionArray, 1)
                If ExtensionArray(CountInteger).ToUpper.Equals(FileExtensionString.ToUpper) Then
                    Return True
                End If
            Next

            Return False
        Catch
            ' An error counts as a match, so AddButton refuses the entry and shows the duplicate
            ' message.
            Return True
        End Try
    End Function

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        'Remove the selected string from the exclusion list
        Try
            If FileTypeListBox.SelectedItems.Count.Equals(0) Then
                MsgBox("No File Types were selected", MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
                Throw New StuffItException("Item is not selected")
            Else
                ' SelectedIndex is the lowest selected index, so each click removes a single item
                ' even when several are selected.
                Me.FileTypeListBox.Items.RemoveAt(FileTypeListBox.SelectedIndex)
            End If

        Catch ex As Exception
            If Not ex.Source.Equals("StuffItOutlookAddin") Then
                MsgBox(ex.Source & ":" & ex.Message, MsgBoxStyle.Critical, "StuffIt Plugins for Microsoft Office")
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Works on the stored settings string, not on the list box; it keeps every piece that differs
    ''' case-insensitively, so removing ".gif" from ".zip;.GIF;.rar" leaves ".zip;.rar". The setting
    ''' is assigned only after the loop, so an exception leaves it unchanged.
    ''' </summary>
    Private Sub RemoveItem(ByVal ItemNameString As String)
        'Remove the selected string from the exclusion list
        Dim CustomExcludeArray As Array
        Dim NewExcludeString As String = New String("")
        Try
            CustomExcludeArray = GlobalData.ApplicationSettingObject.Extensions.Split(";"c)
            For CountInteger = 0 To UBound(CustomExcludeArray, 1)
                If Not CustomExcludeArray(CountInteger).ToUpper.Equals(ItemNameString.ToUpper) Then
                    'item is not removed from items to exclude

                    If NewExcludeString.Length.Equals(0) Then
                        NewExcludeString = CustomExcludeArray(CountInteger).ToString
                    Else
                        NewExcludeString = NewExcludeString & ";" & CustomExcludeArray(CountInteger).ToString
                    End If
                End If
            Next

            GlobalData.ApplicationSettingObject.Extensions = NewExcludeString
        Catch
            'no need to show this error
        End Try
    End Sub


    Private Sub ElladexLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        'Launches the product web site
        Try
            ' Process.Start hands the web address to the shell, which opens it with the default
            ' handler; a failure is reported in an information box.
            System.Diagnostics.Process.Start("http://www.vendor.example/")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the list box contents with a fixed list of 22 extensions through
    ''' PopulateExtensionList; the registry keeps its old value until OK is pressed.
    ''' </summary>
    Private Sub RestoreButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestoreButton.Click
        'Restore the default exclusion list
        PopulateExtensionList(".ace;.arj;.avi;.bmp;.cab;.gif;.gz;.hqx;.lhz;.mov;.mp3;.mpe;.mpeg;.mpg;.msg;.rar;.sit;.sitx;.tar;.taz;.tgz;.zip")
    End Sub

    ''' <summary>
    ''' Turning compression off disables the two compress radio buttons, the password box and both
    ''' password radio buttons, but leaves their Checked values alone. The password radio buttons
    ''' are enabled only when both boxes are checked.
    ''' </summary>
    Private Sub CompressCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompressCheckBox.CheckedChanged
        'Enable/Disable controls when the "Compress Attachments" check box gets clicked
        If CompressCheckBox.Checked.Equals(True) Then
            Me.PromptCompressRadioButton.Enabled = True
            Me.AlwaysCompressRadioButton.Enabled = True
            Me.PasswordCheckBox.Enabled = True

            If PasswordCheckBox.Checked.Equals(True) Then
                PromptPasswordRadioButton.Enabled = True
                AlwaysPasswordRadioButton.Enabled = True
            Else
                PromptPasswordRadioButton.Enabled = False
                AlwaysPasswordRadioButton.Enabled = False
            End If
        Else
            Me.PromptCompressRadioButton.Enabled = False
            Me.AlwaysCompressRadioButton.Enabled = False
            Me.PasswordCheckBox.Enabled = False
            PromptPasswordRadioButton.Enabled = False
            AlwaysPasswordRadioButton.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Only the password radio buttons are touched here; the compression state is enforced by
    ''' CompressCheckBox_CheckedChanged, which also disables this box.
    ''' </summary>
    Private Sub PasswordCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordCheckBox.CheckedChanged
        'Enable/Disable controls when the "Password Protected" check box gets clicked
        If PasswordCheckBox.Checked.Equals(True) Then
            PromptPasswordRadioButton.Enabled = True
            AlwaysPasswordRadioButton.Enabled = True
        Else
            PromptPasswordRadioButton.Enabled = False
            AlwaysPasswordRadioButton.Enabled = False

        End If
    End Sub

End Class
