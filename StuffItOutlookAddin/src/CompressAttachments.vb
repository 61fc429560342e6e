Imports Scripting
Imports StuffItWrapper
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' This dialog lists the message attachments with checkboxes, saves the compress and password
''' choices to the registry on OK, then starts compression.
''' </summary>
Public Class CompressAttachments
    Inherits System.Windows.Forms.Form

    Dim nIconArrayIndex As Integer
    Dim NameIconArray() As String
    Dim SortingColumnHeader As ColumnHeader

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region "Private Sub CompressAttachments_Load"
    ''''''         DESCRIPTION : Form Load 
    ''''''              RETURNS : None

    Private Sub CompressAttachments_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' section to check the registry key options selected and display accordingly..
        If Convert.ToString(ApplicationSettingObject.AlwaysCompressFiles) = "1" Then
            DontShowCheckBox.Checked = True
        Else
            DontShowCheckBox.Checked = False
        End If

        ' Any value other than "0", including an empty one, selects "Always".
        If Convert.ToString(ApplicationSettingObject.AlwaysAskPassword) = "0" Then
            OnlyOnceRadioButton.Checked = True
        Else
            AlwaysRadioButton.Checked = True
        End If

        If Convert.ToString(ApplicationSettingObject.AskForPasssword) = "1" Then
            PasswordCheckBox.Checked = True
        Else
            PasswordCheckBox.Checked = False
        End If

        ' fill the listview with all the attachments
        FillListView()

        ' Reset before the always-compress decision below, so it is True only on the paths that
        ' press OK without showing the dialog.
        DonotPromptBoolean = False

        ' function to check whether encryption checkbox is checked and display..
        PasswordCheckBox_CheckedChanged(sender, e)

        ' With always-compress on, the dialog stays open only when a password is wanted and "Only
        ' this time" was chosen. Otherwise OK is pressed during Load, before the form is shown.
        If Convert.ToString(ApplicationSettingObject.AlwaysCompressFiles) = "1" Then
            'direct compress without prompt

            If Convert.ToString(ApplicationSettingObject.AskForPasssword) = "1" Then

                If Convert.ToString(ApplicationSettingObject.AlwaysAskPassword) = "0" Then
                    DonotPromptBoolean = False
                Else
                    DonotPromptBoolean = True
                    OKButton_Click(sender, e)
                End If
            Else
                DonotPromptBoolean = True
                OKButton_Click(sender, e)
            End If
        End If

    End Sub
#End Region

#Region "Private Sub FillListView"
    ''''''         DESCRIPTION : function to fill the listview with list of attachments
    ''''''           PARAMETERS : None
    ''''''              RETURNS : None

    Private Sub FillListView()
        Dim AttachmentsCount As Integer
        Dim AttachPathString As String
        Dim strExtension As String = ""
        Dim i As Integer
        Dim TempDirectoryPathString As String
        Dim NewItem As ListViewItem

        ' On an error the message is shown, and rows added before it stay in the list.
        Try
            'initialize the Iconarray index to 1
            nIconArrayIndex = 1

            'Clear the listview
            AttachmentsListView.Items.Clear()
            'Set the alignment to left
            AttachmentsListView.Alignment = System.Windows.Forms.ListViewAlignment.Left

            'get the TEMP directory
            TempDirectoryPathString = GetTempDir() & "StuffItOL"

            'get the attachment count 
            AttachmentsCount = MailItemHandlerObject.GetAttachmentCount()

            ' The collection is 1-based, so i runs from 1 to Count.
            For i = 1 To AttachmentsCollection.Count
                'get the Attachment file path 
                AttachPathString = OutlookAttachmentsPathString & AttachmentsCollection(i)

                'If the attachment is not found, try checking it in the StuffItOL folder  
                If Dir(AttachPathString).Equals("") Then
                    ' Second place to look is the StuffItOL folder under the temp directory.
                    AttachPathString = TempDirectoryPathString & "\" & AttachmentsCollection(i)
                End If

                If Dir(AttachPathString).Equals("") Then
                    ' An attachment found in neither folder is left out of the list; the later
                    ' ones are still listed.
                    Continue For
                End If

                If InStr(1, strExtension, ".", CompareMethod.Text).Equals(0) Then
                    strExtension = "noextension"
                Else
                    strExtension = AttachmentsCollection(i).SubString(AttachmentsCollection(i).Length)
                End If

                ' The item text stays empty because column 0 only holds the checkbox. Every item
                ' starts checked.
                NewItem = New ListViewItem("")
                NewItem.Checked = True

                NewItem.SubItems.Add(AttachmentsCollection(i))
                NewItem.SubItems.Add(GetFileType(AttachPathString))
                NewItem.SubItems.Add(GetFileSize(AttachPathString) & " KB")
                AttachmentsListView.Items.Add(NewItem)
            Next i

            AttachmentsListView.Sorting = System.Windows.Forms.SortOrder.Ascending

            AttachmentsListView.Sort()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "StuffIt Plugins for Microsoft Office")
        End Try
    End Sub
#End Region

#Region "Private Function GetFileType(ByVal FilePathString As String) As String"
    ''''''         DESCRIPTION : function to get the type of the file
    ''''''           PARAMETERS : FilePathString - file path whose type is to be obtained
    ''''''              RETURNS : filetype string

    Private Overloads Function GetFileType(ByVal FilePathString As String) As String
        Dim FileInfo As SHFILEINFO
        Dim fResult As IntPtr

        Try
            ' The buffer lengths match the fixed 260 and 80 character fields of the Win32
            ' SHFILEINFO structure.
            FileInfo.szDisplayName = New String(Chr(0), 260)
            FileInfo.szTypeName = New String(Chr(0), 80)
            ' SHGFI_TYPENAME asks only for the type name, e.g. "Text Document". A nonzero return
            ' means success.
            fResult = SHGetFileInfo(FilePathString, 0, FileInfo, Marshal.SizeOf(FileInfo), SHGFI_TYPENAME)
            If fResult.ToInt32() <> 0 Then
                Return FileInfo.szTypeName
            End If
            ' An empty string is returned on failure or exception, so the File Type cell is left
            ' blank.
            Return ""

        Catch ex As Exception
            Return ""

        End Try
    End Function
#End Region

#Region "Private Function GetFileSize(ByVal FilePathString As String) As Double"
    ''''''         DESCRIPTION : function to get the file size
    ''''''           PARAMETERS : FilePathString - file path whose size is to be found
    ''''''              RETURNS : Double fileSize

    Private Function GetFileSize(ByVal FilePathString As String) As Double

        Dim fileSize As Double
        fileSize = 0

        If DoesFileExist(FilePathString).Equals(True) Then
            ' The size is in KB, rounded to two decimals. Example: 1536 bytes gives 1.5, and 1000
            ' bytes gives 0.98.
            fileSize = FormatNumber(FileLen(FilePathString) / 1024, 2)
        End If

        ' A missing file yields 0.
        Return fileSize

    End Function

#End Region

#Region "Private Function DoesFileExist(ByVal FilePathString As String) As Boolean"
    ''''''         DESCRIPTION : function to check if the file exists
    ''''''              RETURNS : Boolean value ... TRUE - if file exists
    ''''''                                               FALSE - if file does not exist

    Private Function DoesFileExist(ByVal FilePathString As String) As Boolean
        Try
            ' Dir returns an empty string when nothing matches. An invalid path throws, and that
            ' is reported as False.
            If Not Dir(FilePathString) = "" Then
                Return True
            End If
            Return False

        Catch ex As Exception
            Return False

        End Try
    End Function
#End Region

#Region "Private Sub OKButton_Click"
    ''''''         DESCRIPTION : call compressattachments and close the form
    ''''''              RETURNS : None

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Dim ii As Integer
        Dim nCompressReturn As Long

        Try

            ' clear the attachments collection
            If AttachmentsCollection.Count > 0 Then
                ' The collection is rebuilt from the checked rows only. Unchecked or unlisted
                ' attachments are not in it when compression runs.
                ClearCollection(AttachmentsCollection)
            End If

            ' check only for checked attachments
            For ii = 0 To AttachmentsListView.Items.Count - 1
                If AttachmentsListView.Items.Item(ii).Checked Then
                    ' SubItems(1) is the file name column, because the item's own text is the
                    ' empty checkbox column.
                    AttachmentsCollection.Add(AttachmentsListView.Items.Item(ii).SubItems(1).Text.ToString)
                End If
            Next

            ' This exception is caught below. Because its Source is compared there, the dialog
            ' either closes silently or shows the message and stays open.
            If AttachmentsCollection.Count = 0 Then
                Throw New StuffItException("No attachments selected")
            End If

            If DontShowCheckBox.Checked.Equals(True) Then
                ' Settings are saved before compressing, so they persist even when compression
                ' reports open attachments.
                ApplicationSettingObject.AlwaysCompressFiles = 1
            Else
                ApplicationSettingObject.AlwaysCompressFiles = 0
            End If

            ' set the registry keys based on the user settings
            SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "AlwaysCompressFiles", ApplicationSettingObject.AlwaysCompressFiles)

            If PasswordCheckBox.Checked.Equals(True) Then
                If OnlyOnceRadioButton.Checked.Equals(True) Then
                    ApplicationSettingObject.AlwaysAskPassword = 0
                ElseIf AlwaysRadioButton.Checked.Equals(True) Then
                    ApplicationSettingObject.AlwaysAskPassword = 1
                End If
                ' AlwaysAskPassword is written only when a password is requested. Otherwise the
                ' stored value is kept as it was.
                SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "AlwaysAskPassword", ApplicationSettingObject.AlwaysAskPassword)
            End If

            If PasswordCheckBox.Checked.Equals(True) Then
                ApplicationSettingObject.AskForPasssword = 1
            Else
                ApplicationSettingObject.AskForPasssword = 0
            End If
            SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "AskForPassword", ApplicationSettingObject.AskForPasssword)

            nCompressReturn = MailItemHandlerObject.CompressAttachments()

            ' SUCCESS and any code other than ATTACHMENTS_ARE_OPEN close the dialog.
            If nCompressReturn = SUCCESS Then
                'Close the form
                Me.Close()
            ElseIf nCompressReturn = ATTACHMENTS_ARE_OPEN Then
                ' The dialog stays open with the settings already saved, so the user can close the
                ' attachments and press OK again.
                MsgBox("One or more attachments are open." & vbCrLf & "Please close the attachments and proceed.", MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
                Exit Sub
            Else
                'Close the form
                Me.Close()
            End If

        Catch exc As Exception
            ' Exceptions whose Source is "StuffItOutlookAddin" close the dialog without a message.
            ' Any other exception shows its text and leaves the dialog open.
            If Not exc.Source.Equals("StuffItOutlookAddin") Then
                MsgBox(exc.Message, MsgBoxStyle.Critical, "StuffIt Plugins for Microsoft Office")
            Else
                Me.Close()
            End If

        End Try

    End Sub
#End Region

#Region "Private Sub HelpButton_Click"
    ''''''         DESCRIPTION : display help
    ''''''              RETURNS : None

    Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpButton.Click
        Try
            DisplayHelp(Me, "Office Plugins/StuffIt for Outlook.htm")

        Catch exc As Exception
            MsgBox(exc.Message, MsgBoxStyle.Critical, "StuffIt Plugins for Microsoft Office")

        End Try

    End Sub
#End Region

#Region "Private Sub CancelButton_Click"
    ''''''         DESCRIPTION : cancel button to close the form
    ''''''              RETURNS : None

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        System.Windows.Forms.Form.ActiveForm.Close()
        System.Windows.Forms.Form.ActiveForm.Dispose()
    End Sub
#End Region

#Region "Private Sub ClearAllButton_Click"
    ''''''         DESCRIPTION : clear all button to uncheck all checkboxes from listview
    ''''''              RETURNS : None

    Private Sub ClearAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllButton.Click
        Dim ii As Integer

        For ii = 0 To AttachmentsListView.Items.Count - 1
            AttachmentsListView.Items.Item(ii).Checked = False
        Next
    End Sub
#End Region

#Region "Private Sub PasswordCheckBox_CheckedChanged"
    ''''''         DESCRIPTION : enable or disable radio buttons
    ''''''              RETURNS : None

    Private Sub PasswordCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordCheckBox.CheckedChanged

        'If the password checkbox is checked, black out the option buttons
        'otherwise gray them out.

        If PasswordCheckBox.Checked.Equals(True) Then
            EncryptionBoolean = True
            OnlyOnceRadioButton.Enabled = True
            AlwaysRadioButton.Enabled = True
        Else
            EncryptionBoolean = False
            OnlyOnceRadioButton.Enabled = False
            AlwaysRadioButton.Enabled = False
        End If

    End Sub
#End Region

#Region "Private Sub AttachmentsListView_ColumnClick"
    ''''''         DESCRIPTION : sorting by column header
    ''''''              RETURNS : None

    Private Sub AttachmentsListView_ColumnClick(ByVal sender As Object, _
                ByVal e As ColumnClickEventArgs) Handles AttachmentsListView.ColumnClick

        Dim clickedCol As ColumnHeader = AttachmentsListView.Columns(e.Column)

        Dim Order As SortOrder
        If SortingColumnHeader Is Nothing Then
            Order = SortOrder.Ascending
        Else
            ' See If this Is the same column .
            If clickedCol.Equals(SortingColumnHeader) Then
                ' Same column .
                If SortingColumnHeader.Text.StartsWith("> ") Then
                    Order = SortOrder.Descending
                Else
                    Order = SortOrder.Ascending
                End If
            Else
                Order = SortOrder.Ascending
            End If

            ' The old header drops its two-character "> " or "< " marker. Every
            ' SortingColumnHeader got one when it was assigned below.
            SortingColumnHeader.Text = SortingColumnHeader.Text.Substring(2)
        End If

        SortingColumnHeader = clickedCol
        If Order = Windows.Forms.SortOrder.Ascending Then
            SortingColumnHeader.Text = "> " & SortingColumnHeader.Text
        Else
            SortingColumnHeader.Text = "< " & SortingColumnHeader.Text
        End If

        ' A new comparer is built on each click with the clicked column index and order.
        AttachmentsListView.ListViewItemSorter = New ListViewComparer(e.Column, Order)
        AttachmentsListView.Sort()
    End Sub
#End Region

#Region "Private Sub AttachmentsListView_ItemChecked"
    ''''''         DESCRIPTION : item checked handler from listview
    ''''''              RETURNS : None

    Private Sub AttachmentsListView_ItemChecked(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles AttachmentsListView.ItemChecked

        Dim ii As Integer
        Dim FlagBoolean As Boolean

        'Check to see if any one item is ckecked in the listview
        'if not gray out all the options in the dialog box

        For ii = 0 To AttachmentsListView.Items.Count - 1
            If AttachmentsListView.Items.Item(ii).Checked.Equals(True) Then
                FlagBoolean = True
                Exit For
            Else
                FlagBoolean = False
            End If
        Next

        ' At least one checked file enables the options. The radio buttons still follow the
        ' password checkbox.
        If FlagBoolean.Equals(True) Then
            DontShowCheckBox.Enabled = True
            PasswordCheckBox.Enabled = True

            ' function to check whether encryption checkbox is checked and display..
            If PasswordCheckBox.Checked.Equals(True) Then
                OnlyOnceRadioButton.Enabled = True
                AlwaysRadioButton.Enabled = True
            Else
                OnlyOnceRadioButton.Enabled = False
                AlwaysRadioButton.Enabled = False
            End If
        Else
            DontShowCheckBox.Enabled = False
            PasswordCheckBox.Enabled = False
            OnlyOnceRadioButton.Enabled = False
            AlwaysRadioButton.Enabled = False
        End If

    End Sub
#End Region

#Region "Private Sub CompressAttachments_Activated"
    ''''''         DESCRIPTION : UI Refresh function
    ''''''              RETURNS : None

    Private Sub CompressAttachments_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' Re-applied on each activation, so EncryptionBoolean and the radio buttons follow the
        ' password checkbox.
        PasswordCheckBox_CheckedChanged(sender, e)

    End Sub
#End Region

#Region "Private Sub CancelButton1_Click"
    ''''''         DESCRIPTION : shutdown
    ''''''              RETURNS : None

    Private Sub CancelButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelOptionButton1.Click
        ' This button is also the form's CancelButton, so Esc runs this too. No setting is written
        ' on this path.
        Me.Close()
        Me.Dispose()
    End Sub
#End Region

#Region "Private Sub CancelOptionsButton_Click"
    ''''''         DESCRIPTION : shutdown
    ''''''              RETURNS : None

    Private Sub CancelOptionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelOptionsButton.Click
        System.Windows.Forms.Form.ActiveForm.Close()
        System.Windows.Forms.Form.ActiveForm.Dispose()
    End Sub
#End Region

End Class
