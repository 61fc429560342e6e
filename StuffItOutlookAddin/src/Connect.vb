Imports Extensibility.ext_ConnectMode
Imports Scripting
Imports System.IO
Imports Microsoft.Office.Interop

<System.Runtime.InteropServices.Guid("F2E3D7E3-1292-4934-BED2-266128CEE292"), _
        System.Runtime.InteropServices.ProgId("StuffItOutlookAddin.Connect")> _
Partial Public Class Connect : Implements Extensibility.IDTExtensibility2
#Region "VARIABLES"
    ''' <summary>
    ''' Kept as Object; OnConnection casts the application to Outlook.Application separately.
    ''' </summary>
    Private ApplicationObject As Object
    Private AddInInstanceObject As Object
    ''' <summary>
    ''' Set on every button this class creates. The caption changes with the Outlook version, but
    ''' the tag does not.
    ''' </summary>
    Private Const INSERT_FILE_MENU_TAG As String = "InsertFileMenuTag"
    'Create an instance of the Outlook application Object 
    Private WithEvents m_Obj_Outlook As Microsoft.Office.Interop.Outlook.Application
    'Create an instance of the Add_in Compress Attachment Menu item
    Private WithEvents InsertFileMenuButton As Microsoft.Office.Core.CommandBarButton
    'Create an instance of the Options Menubutton
    Private WithEvents OptionsMenuButton As Microsoft.Office.Core.CommandBarButton
    'Create an instnce of the Help Menubutton
    Private WithEvents HelpMenuButton As Microsoft.Office.Core.CommandBarButton
    'Create an instance of the Outlook Inspectors object
    Private WithEvents OutlookInspectorsObject As Microsoft.Office.Interop.Outlook.Inspectors
    'Create an instance of the Inspector Object to hold the currently selected Inspector 
    Private WithEvents OutlookInspectorObject As Microsoft.Office.Interop.Outlook.Inspector
    'Subscribe to the Outlook's Application Object Events
    Private WithEvents m_olInspectors As Microsoft.Office.Interop.Outlook.InspectorsClass
    ' Subscribe to Outlook application events.
    Private WithEvents m_olMailItem As Microsoft.Office.Interop.Outlook.MailItem

#End Region

#Region "EVENTS"
    ' Handle new inspectors.
    Private Sub OutlookInspectorsObject_NewInspector(ByVal Inspector As Microsoft.Office.Interop.Outlook.Inspector) Handles OutlookInspectorsObject.NewInspector
        Try
            ' The latest inspector is always remembered. m_olMailItem is replaced only for mail
            ' items, so opening any other item type leaves the previous mail item's events hooked.
            OutlookInspectorObject = Inspector
            If TypeOf Inspector.CurrentItem Is Outlook.MailItem Then
                m_olMailItem = CType(Inspector.CurrentItem, Outlook.MailItem)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the 1-based index of the first control whose caption matches. With no match, the For
    ''' loop ends one past the count (5 controls give 6). Any error, such as no active explorer,
    ''' returns 0.
    ''' </summary>
    Private Function GetIndexOfBuiltOptionInExplorer(ByVal MenubarNameString As String, ByVal ButtonCaptionString As String) As Integer
        'Create an instance of the Outlook ActiveExplorer commandbars
        Dim OutlookActiveExplorerCommandBarObject As Object
        Dim Count As Integer

        Try
            'Collect all the Menu bar names
            OutlookActiveExplorerCommandBarObject = GlobalData.OutlookApplicationObject.ActiveExplorer.CommandBars.Item(MenubarNameString)
            'Loop through the Collection and pick the index of the Menu button
            For Count = 1 To OutlookActiveExplorerCommandBarObject.Controls.Count
                'now check if the caption name collected is matching with our menu caption name
                If OutlookActiveExplorerCommandBarObject.Controls(Count).Caption = ButtonCaptionString Then
                    'Loop is exited with the exact index of the Menu button where it should be built on.
                    Exit For
                End If
            Next Count
            Return Count
        Catch ExceptionObject As Exception
            Return 0
        Finally
            OutlookActiveExplorerCommandBarObject = Nothing
        End Try
    End Function

    'Builds the Insert File menu button when a mail item is opened
    Private Sub m_olMailItem_Open(ByRef Cancel As Boolean) Handles m_olMailItem.Open
        Try
            Dim InsertCommandBarObject As Microsoft.Office.Core.CommandBar
            Dim CaptionName As String = String.Empty

            ' Version strings starting with "12.0" get the longer caption; every other version
            ' gets the shorter one. The & marks A as the access key.
            If Not GlobalData.OutlookApplicationObject.Version.ToString.StartsWith("12.0") Then
                CaptionName = "File as Compressed &Attachment"
            Else
                CaptionName = "Insert File as Compressed &Attachment"
            End If

            'Create a Library Command Bar  for the Add_InC_Compress Attachment Menu 
            InsertCommandBarObject = OutlookInspectorObject.CommandBars.Item("Insert")
            'Create a Reference to the Library CommandBarButton named Add_In_Compress_Attachment_Menu_Button
            Try
                ' Looking up a control by a caption that does not exist throws. The surrounding
                ' Try treats that as the normal case.
                InsertFileMenuButton = CType(OutlookInspectorObject.CommandBars.Item("Insert").Controls.Item(CaptionName), Microsoft.Office.Core.CommandBarButton)
                If (InsertFileMenuButton.Caption.Equals(CaptionName)) Then
                    'Delete the menu as it is part of the older version
                    OutlookInspectorObject.CommandBars.Item("Insert").Controls.Item(CaptionName).Delete()
                End If
            Catch exceptionObject As Exception
                'Do Nothing
            End Try
            ' Temporary:=True means Office does not keep the button after the host closes.
            ' Before:=2 places it second in the Insert menu. A new button is added on every Open,
            ' in place of the one deleted above.
            InsertFileMenuButton = CType(InsertCommandBarObject.Controls.Add(Type:=Microsoft.Office.Core.MsoControlType.msoControlButton, Before:=2, Temporary:=True), Microsoft.Office.Core.CommandBarButton)
            'Set the Caption of this New Button to the Caption Name
            InsertFileMenuButton.Caption = CaptionName
            ' Set Insert File Menu Tag
            InsertFileMenuButton.Tag = INSERT_FILE_MENU_TAG
            'Set the visibility of this New button to True
            InsertFileMenuButton.Visible = True
            'Clear the instance of the Create_Menu Object
            InsertCommandBarObject = Nothing
        Catch ExceptionObject As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Cancel is never set, so the message is always sent after the dialog closes. The dialog
    ''' appears only when the setting is 1 and the handler reports attachments.
    ''' </summary>
    Private Sub m_olMailItem_Send(ByRef Cancel As Boolean) Handles m_olMailItem.Send
        Dim iIndex As Integer
        Dim frmObject As CompressAttachments
        'Incase of any unterminated procedures
        Err.Clear()
        'Restrict the ability to compress when the user choosed to compress the attachments dynamicaly
        If ApplicationSettingObject.CompressAttachments = 1 Then
            'Check the attachments collection
            iIndex = GlobalData.MailItemHandlerObject.GetAttachmentCount
            If (iIndex > 0) Then
                Try
                    'Create an instance of the CompressAttachments Form
                    frmObject = New CompressAttachments()
                    frmObject.ShowDialog()
                Catch ExceptionObject As Exception
                    MsgBox(ExceptionObject.Message, MsgBoxStyle.Critical, Constants.AppNameString)
                Finally
                    frmObject.Dispose()
                End Try
            End If
        End If
    End Sub

    'Options Menu Button Clicking Event 
    Private Sub OptionsMenuButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OptionsMenuButton.Click
        'Create an instance of the OptionForm
        Dim OptionsFormObject As Options = New Options
        Try
            'Show the Options Form
            OptionsFormObject.ShowDialog()
        Catch ExceptionObject As Exception
            MsgBox(ExceptionObject.Message, MsgBoxStyle.Critical, Constants.AppNameString)
        Finally
            OptionsFormObject.Dispose()
        End Try
    End Sub

    'Compress Attachment  Menu Button Clicking Event 
    Private Sub InsertFileMenuButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles InsertFileMenuButton.Click
        Dim NewFilePathString As String
        Dim FileSystemObject As Scripting.FileSystemObject
        'Create an instance of the Open File Dialog form 
        Dim OpenFileDialogObject As OpenFileDialog = New OpenFileDialog
        Dim CompressEncryptObject As StuffItWrapper.CompressEncryptClass
        Dim ReturnCode As Integer
        Dim FilePathName As String
        Dim CompressMode As String
        Dim TempFilePath As String

        'Initiate the variables
        CompressMode = New String(CType("", Char()))
        'Create an instance of the FileSystemObject for handling file and folder manipulation
        FileSystemObject = New Scripting.FileSystemObject
        Try
            'Create a filter for the specific file types
            OpenFileDialogObject.Filter = "All Files (*.*)|*.*"
            'Set the default directory as mydocuments
            OpenFileDialogObject.InitialDirectory = GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", "Personal")
            'Show the Open File Dialog
            If OpenFileDialogObject.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                'Allow the user to continue only when a valid file name 
                If OpenFileDialogObject.FileName.Length > 0 Then
                    'Create a new subdirectory under  TempFile Path 
                    Directory.CreateDirectory(GetTempDir() + "StuffItOL")
                    'Set up the temp file path here 
                    TempFilePath = GetTempDir() + "StuffItOL\" + FileSystemObject.GetFileName(OpenFileDialogObject.FileName)
                    'Check for the compression mode selected by the user 
                    If ApplicationSettingObject.CompressionMode.ToUpper.Equals(Constants.ZIP) Then
                        ' The original extension is kept: report.doc becomes report.doc.zip.
                        NewFilePathString = TempFilePath + ".zip"
                        CompressMode = Constants.ZIP
                    Else
                        'Default mode is sit
                        NewFilePathString = TempFilePath + ".sitx"
                        CompressMode = Constants.SITX
                    End If

                    FilePathName = OpenFileDialogObject.FileName
                    'Create an instance of the CompressEncrypt class in the StuffItWrapper library
                    CompressEncryptObject = New StuffItWrapper.CompressEncryptClass(FilePathName, NewFilePathString, CompressMode, "")

                    'Compress the attachment on the same path 
                    CompressEncryptObject.Compress()

                    'Attach this compressed document back to the Mail Item
                    If Convert.ToString(ReturnCode) = Constants.SUCCESS Then
                        ' The archive is attached before the folder is removed. The delete then
                        ' removes the whole StuffItOL folder, and any failure there is ignored.
                        GlobalData.MailItemHandlerObject.AttachFile(NewFilePathString)

                        Try
                            'Delete the folder if exists 
                            If Not Dir(GetTempDir() + "StuffItOL", FileAttribute.Directory) = "" Then
                                Directory.Delete(GetTempDir() + "StuffItOL\", True)
                            End If
                        Catch ExceptionObject As Exception
                        End Try
                    End If
                End If
            End If
            'Catch exceptions as they occur
        Catch ExceptionObject As Exception
            MsgBox(ExceptionObject.Message, MsgBoxStyle.Critical, Constants.AppNameString)
            'Deallocate all reference objects 
        Finally
            FileSystemObject = Nothing
        End Try
    End Sub

    Private Sub HelpMenuButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles HelpMenuButton.Click
        Try
            GlobalFunctions.DisplayHelp(New Control, "Office Plugins/StuffIt for Outlook.htm")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Constants.AppNameString)
        End Try

    End Sub

    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub

    ' 
    ' Fired after the host application has completed loading.
    '
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
        ' Settings and the mail handler are created here rather than in OnConnection. The Send
        ' handler dereferences both.
        Try
            'ApplicationSettings ApplicationSettingObject With latest settings
            ApplicationSettingObject = New ApplicationSettings
            MailItemHandlerObject = New MailItemHandler

            'Create File menu Button
            CreateFileMenuButton()
            'Create a Reference Registry Key Class for Windows-Current Version
            Dim registryKey As Microsoft.Win32.RegistryKey
            ''Assign Window Current Version Registry key to Registry Key Class
            registryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(WINDOWS_CURRENTVERSION)
            ' 
            ' The following try block retreives the OS name based on the version
            '
            If Not registryKey Is Nothing Then
                ' The default of 0 turns a missing value into "0", which takes the non-Vista
                ' branch.
                OSNameString = registryKey.GetValue("ProductName", 0).ToString
                registryKey.Close()
            End If

            '
            ' Find out if the OS is Windows Vista
            '
            If (InStr(OSNameString, WINDOWS_VISTA, CompareMethod.Text)) > 0 Then
                ' Example: "Windows Vista Business" gives Documents\StuffItFiles. Every other
                ' product name uses the system's temporary folder.
                TEMP_STUFFIT_FILES_PATH = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\StuffItFiles"
            Else
                TEMP_STUFFIT_FILES_PATH = GetTempDir() & "StuffItFiles"
            End If

        Catch exceptionObject As Exception
            MsgBox(exceptionObject.Message, MsgBoxStyle.Critical, Constants.AppNameString)
        End Try
    End Sub

    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
    End Sub

    ''' <summary>
    ''' Only stores references. Inspectors are hooked here, so NewInspector fires for every window
    ''' opened after load, but not for windows already open.
    ''' </summary>
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        ApplicationObject = application
        AddInInstanceObject = addInInst

        GlobalData.OutlookApplicationObject = CType(ApplicationObject, Outlook.Application)

        'Reference to the Outlook applications Inspectors object
        OutlookInspectorsObject = GlobalData.OutlookApplicationObject.Inspectors

    End Sub

#End Region

#Region "METHODS"

#End Region

End Class
