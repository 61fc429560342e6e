Imports System
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Extensibility
Imports Microsoft.Office.Core
Imports Microsoft.Win32
Imports System.Reflection
Imports PelsaTor.StuffItPlugIns.ActionUILibrary
Imports System.Drawing

<GuidAttribute("28F5E927-5AA1-465E-96B5-60C26F658D5D"), ProgIdAttribute("StuffItOfficePlugIns.Connect")> _
Public Class Connect
    Implements Extensibility.IDTExtensibility2
    Implements IRibbonExtensibility


#Region "Class Variables"

    ''' <summary>
    ''' Holds either the add-in's own bar or, when Integrate is set, the host's Standard bar.
    ''' </summary>
    Private StandardBarObject As Microsoft.Office.Core.CommandBar = Nothing

    Public m_Ribbon As IRibbonUI

    ''' <summary>
    ''' Menu items use these tags, while toolbar buttons use the resource tags. The
    ''' leftover-removal loops in OnStartupComplete look only for the resource tags.
    ''' </summary>
    Private Const OPEN_FILE_MENU_TAG As String = "OpenFileMenuTag"
    Private Const SAVE_FILE_MENU_TAG As String = "SaveFileMenuTag"
    Private Const OPTIONS_MENU_TAG As String = "OptionsMenuTag"
    Private Const HELP_MENU_TAG As String = "HelpMenuTag"
#End Region

#Region "Designer Generated Code"
    ''' <summary>
    '''  Control used to have the Open button on Toolbar. 
    ''' </summary>
    Private WithEvents OpenFileCommandButton As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    '''  Control used to have the Save button on Toolbar. 
    ''' </summary>
    Private WithEvents SaveFileCommandButton As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    '''  Control used to have the Options button on Toolbar. 
    ''' </summary>
    Private WithEvents OptionCommandButton As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    '''  Control used to have the Help button on Toolbar. 
    ''' </summary>
    Private WithEvents HelpCommandButton As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    '''  Control used to have the Open button on File Menu. 
    ''' </summary>
    Private WithEvents OpenFileMenuButton As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    '''  Control used to have the Save button on File Menu. 
    ''' </summary>
    Private WithEvents SaveFileMenuButton As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    '''  Control used to have the Options button on Options Menu
    ''' </summary>
    Private WithEvents OptionsMenuButton As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    '''Control used to have the Help button on Help Menu
    ''' </summary>
    Private WithEvents HelpMenuButton As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "Extensibility Interface Implementation"
    ''' <summary>
    ''' Called by Office when the host application begins to shut down.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown

    End Sub

    ''' <summary>
    ''' Called by Office when the collection of add-ins changes.
    ''' </summary>
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub

    ''' <summary>
    ''' Implements Office initialisation procedure once the Add-in is Connected to Office
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
        Dim ArrayElement As Integer
        Dim Commandbars As Microsoft.Office.Core.CommandBars = Nothing
        Dim [optional] As Object = System.Reflection.Missing.Value
        Dim commandbar As Microsoft.Office.Core.CommandBar = Nothing
        Try

            'Initialise the ApplicationSettings. Needs to be done on GlobalData Class
            'for accessibility throughout the project.
            GlobalData.ApplicationSettingObject = New ApplicationSettings()

            'Delete files from backup folder based on
            'the BackUpPeriod setting
            DeleteFilesFromBackupFolder()

            ' This is the per-program switch. Only the literal registry value "False" stops
            ' loading; a missing key or any other value lets the add-in load. Caption matching
            ' is case-sensitive, and a host whose caption matches none of these texts is never
            ' checked.
            If GlobalData.ApplicationObject.Caption.ToString().Contains("Microsoft Word") Then
                If GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Plugins", "WordAddin") = "False" Then
                    Throw New StuffItException("Do not load Word Addin")
                End If
            ElseIf GlobalData.ApplicationObject.Caption.ToString().Contains("Microsoft Excel") Then
                If GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Plugins", "ExcelAddin") = "False" Then
                    Throw New StuffItException("Do not load Excel Addin")
                End If
            ElseIf GlobalData.ApplicationObject.Caption.ToString().Contains("Microsoft Office Powerpoint") Or _
                GlobalData.ApplicationObject.Caption.ToString().Contains("Microsoft PowerPoint") Then
                If GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Plugins", "PowerPointAddin") = "False" Then
                    Throw New StuffItException("Do not load Powerpoint Addin")
                End If
            End If

            ' Hosts reporting version "12.0" get no command bars, menus or temporary folder
            ' path from this method. Their commands come from the ribbon XML returned by
            ' GetCustomUI.
            If GlobalData.ApplicationObject.Version.ToString() <> "12.0" Then
                Commandbars = GlobalData.ApplicationObject.CommandBars
                ' Falls back to the active explorer's command bars when the application object
                ' itself exposes none.
                If Commandbars Is Nothing Then
                    Commandbars = GlobalData.ApplicationObject.ActiveExplorer().CommandBars
                End If

                'Initialise the Toolbar as to appear when StuffIt Plugins is activated
                Try
                    ' The CommandBars indexer throws when no bar has this name. The empty
                    ' catch leaves StandardBarObject as Nothing, so the bar is created below.
                    StandardBarObject = Commandbars(My.Resources.StuffItResources.ToolBarNameString)
                Catch exception As Exception
                End Try

                If StandardBarObject Is Nothing Then
                    ' Temporary is False here, so this bar persists in the host after it
                    ' closes. That is why its controls are cleared on every startup.
                    StandardBarObject = Commandbars.Add(My.Resources.StuffItResources.ToolBarNameString, Microsoft.Office.Core.MsoBarPosition.msoBarTop, [optional], False)
                End If

                ' Index 1 is deleted on every pass and ArrayElement never changes, so this
                ' loop runs until the bar is empty. It clears buttons left over from an
                ' earlier session, because the bar is created with Temporary set to False and
                ' so stays in the host between sessions.
                ArrayElement = 1
                While ArrayElement <= StandardBarObject.Controls.Count
                    StandardBarObject.Controls(1).Delete()
                End While

                ' When Integrate is set, the add-in's own bar is deleted and StandardBarObject
                ' is repointed at the host's Standard bar. Every button created below is then
                ' added to the Standard bar instead.
                If GlobalData.ApplicationSettingObject.Integrate Then
                    StandardBarObject.Delete()
                    'Start the Create Toolbar here
                    StandardBarObject = Commandbars("Standard")
                    ArrayElement = 1
                    'iterate until the end of standard toolbar if StuffItOfficePlugIns toolbar should be integrated
                    While (ArrayElement <= StandardBarObject.Controls.Count())
                        ' The index moves on only when nothing was deleted. Deleting a control
                        ' shifts every later control down by one, so advancing after a delete
                        ' would skip the control that moved into this slot. Example: with
                        ' tagged buttons at 3 and 4, deleting 3 moves the one at 4 into 3, and
                        ' the next pass deletes it too.
                        If StandardBarObject.Controls(ArrayElement).Tag.Equals(My.Resources.StuffItResources.OPEN_FILE_TAG) Or StandardBarObject.Controls(ArrayElement).Tag.Equals(My.Resources.StuffItResources.SAVE_FILE_TAG) _
                         Or StandardBarObject.Controls(ArrayElement).Tag.Equals(My.Resources.StuffItResources.OPTIONS_TAG) Or StandardBarObject.Controls(ArrayElement).Tag.Equals(My.Resources.StuffItResources.HELP_TAG) Then
                            StandardBarObject.Controls(ArrayElement).Delete()
                        Else
                            ArrayElement += 1
                        End If
                    End While
                Else
                    ' The Standard bar is only scanned here and is not kept; commandbar is
                    ' cleared afterwards, and StandardBarObject still refers to the add-in's
                    ' own bar.
                    commandbar = Commandbars("Standard")
                    ArrayElement = 1
                    'iterate until the end of standard toolbar if StuffItOfficePlugIns toolbar should be integrated
                    While (ArrayElement <= commandbar.Controls.Count())
                        ' This branch runs when the bar is not integrated. Tagged buttons left
                        ' on the Standard bar from an earlier integrated session are removed
                        ' here, so they do not show up next to the separate bar.
                        If commandbar.Controls(ArrayElement).Tag.Equals(My.Resources.StuffItResources.OPEN_FILE_TAG) Or commandbar.Controls(ArrayElement).Tag.Equals(My.Resources.StuffItResources.SAVE_FILE_TAG) _
                         Or commandbar.Controls(ArrayElement).Tag.Equals(My.Resources.StuffItResources.OPTIONS_TAG) Or commandbar.Controls(ArrayElement).Tag.Equals(My.Resources.StuffItResources.HELP_TAG) Then
                            commandbar.Controls(ArrayElement).Delete()
                        Else
                            ArrayElement += 1
                        End If
                    End While
                    commandbar = Nothing
                End If
                ' Only the stored value "1" shows the bar; a missing value hides it.
                ' OnDisconnection writes this value back from the bar's visibility at unload.
                ' The host's Standard bar, which holds the buttons when integrated, keeps its own.
                Dim strToolbarVisibility As String = GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "PluginsVisible")
                If strToolbarVisibility = "1" Then
                    StandardBarObject.Visible = True
                ElseIf Not GlobalData.ApplicationSettingObject.Integrate Then
                    StandardBarObject.Visible = False
                End If

                CreateAndInitialiseButtonProperties(StandardBarObject, OpenFileCommandButton, My.Resources.StuffItResources.OpenFileTooltipText, My.Resources.StuffItResources.OPEN_FILE_TAG, My.Resources.StuffItResources.Open_Button)

                CreateAndInitialiseButtonProperties(StandardBarObject, SaveFileCommandButton, My.Resources.StuffItResources.SaveFileTooltipText, My.Resources.StuffItResources.SAVE_FILE_TAG, My.Resources.StuffItResources.Save_Button)

                CreateAndInitialiseButtonProperties(StandardBarObject, OptionCommandButton, My.Resources.StuffItResources.OptionsTooltipText, My.Resources.StuffItResources.OPTIONS_TAG, My.Resources.StuffItResources.Options_Button)

                CreateAndInitialiseButtonProperties(StandardBarObject, HelpCommandButton, My.Resources.StuffItResources.HelpTooltipText, My.Resources.StuffItResources.HELP_TAG, My.Resources.StuffItResources.Help_Button)

                CreateFileMenuButton()
                ' TEMP_FOLDER_PATH is set only on this non-"12.0" path.
                GetStuffItTemporaryFolderPath()
            End If
        Catch excep As Exception
            ' Exception.Source is by default the name of the assembly that raised the error.
            ' Exceptions raised inside this add-in, including the "Do not load" ones above,
            ' are therefore only logged. Exceptions from other sources are also shown in a
            ' message box.
            If excep.Source.Equals("StuffItOfficePlugIns") Then
            Else
                MessageBox.Show(String.Format("{0} {1}", excep.Message, excep.Source), My.Resources.StuffItResources.Application_Name, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Logger.WriteToErrorLog(excep, Path.Combine(GlobalData.ApplicationSettingObject?.BackUpPath & "", "StuffitLog.log"))
        Finally
            Commandbars = Nothing
            [optional] = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Called by Office when the add-in is being unloaded from Office.
    ''' </summary>
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As Array) Implements Extensibility.IDTExtensibility2.OnDisconnection

        Try

            For Each commandbar As Microsoft.Office.Core.CommandBar In GlobalData.ApplicationObject.commandbars

                ' The bar is looked up by this literal name, which has to equal the
                ' ToolBarNameString resource used to create it. If no bar with this name
                ' exists, the stored PluginsVisible value is left unchanged.
                If commandbar.Name = "StuffIt Plugins for Microsoft Office" Then
                    If commandbar.Visible = False Then
                        GlobalFunctions.SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "PluginsVisible", "0")
                    Else
                        GlobalFunctions.SetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "PluginsVisible", "1")
                    End If
                    Exit For
                End If
            Next

            If StandardBarObject IsNot Nothing Then
                StandardBarObject.Delete()
            End If
        Catch exception As Exception
        Finally
            StandardBarObject = Nothing
            ' Collecting and then waiting for finalizers releases the COM wrappers dropped
            ' above before the host goes on unloading.
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try

    End Sub

    ''' <summary>
    ''' Called by Office when the add-in is being loaded by Office.
    ''' </summary>
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        Try
            ' Any failure storing the application object is swallowed. Later code reading
            ' GlobalData.ApplicationObject then fails on its first use.
            GlobalData.ApplicationObject = application
        Catch exception As Exception
        End Try

        ' Office calls OnStartupComplete itself only when the add-in loads at host startup.
        ' When it is loaded later, startup work has to be started from here or no buttons
        ' would be built.
        If connectMode <> Extensibility.ext_ConnectMode.ext_cm_Startup Then
            OnStartupComplete(custom)
        End If
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' This applies the same per-program switch as OnStartupComplete. The exception is not
    ''' caught here, so no ribbon XML is returned when the program's add-in is switched off.
    ''' </summary>
    Public Function GetCustomUI(ByVal Ribbon As String) As String Implements Microsoft.Office.Core.IRibbonExtensibility.GetCustomUI
        If GlobalData.ApplicationObject.Caption.ToString().Contains("Microsoft Word") Then
            If GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Plugins", "WordAddin") = "False" Then
                Throw New StuffItException("Do not load Word Addin")
            End If
        ElseIf GlobalData.ApplicationObject.Caption.ToString().Contains("Microsoft Excel") Then
            If GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Plugins", "ExcelAddin") = "False" Then
                Throw New StuffItException("Do not load Excel Addin")
            End If
        ElseIf GlobalData.ApplicationObject.Caption.ToString().Contains("Microsoft Office Powerpoint") Or _
                  GlobalData.ApplicationObject.Caption.ToString().Contains("Microsoft PowerPoint") Then
            If GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Plugins", "PowerPointAddin") = "False" Then
                Throw New StuffItException("Do not load Powerpoint Addin")
            End If
        End If

        Return My.Resources.StuffItResources.Ribbon
    End Function

    ''' <summary>
    ''' Unknown image names fall back to the Open image. If the conversion throws, the error is
    ''' logged and the function returns Nothing.
    ''' </summary>
    Public Function GetImage(ByVal ImageName As String) As stdole.IPictureDisp
        Try
            Select Case ImageName

                Case "Open" : Return PictureConverter.ImageToPictureDisp(My.Resources.StuffItResources.Open_Button)
                Case "Save" : Return PictureConverter.ImageToPictureDisp(My.Resources.StuffItResources.Save_Button)
                Case "Options" : Return PictureConverter.ImageToPictureDisp(My.Resources.StuffItResources.Options_Button)
                Case "Help" : Return PictureConverter.ImageToPictureDisp(My.Resources.StuffItResources.Help_Button)

                Case Else
                    Return PictureConverter.ImageToPictureDisp(My.Resources.StuffItResources.Open_Button)
            End Select
        Catch ex As Exception
            Logger.WriteToErrorLog(ex, Path.Combine(GlobalData.ApplicationSettingObject?.BackUpPath & "", "StuffitLog.log"))
        End Try

    End Function

    ''' <summary>
    ''' Method to implement the Onaction for Open.
    ''' </summary>
    Public Sub OpenEvent(ByVal control As IRibbonControl)
        'to invoke the Openfunctionality as found in StuffitApi library
        EntryPoint.OpenCompressedFile(GlobalData.ApplicationObject)

    End Sub

    ''' <summary>
    ''' Method to implement the Onaction for Save.
    ''' </summary>
    Public Sub SaveEvent(ByVal control As IRibbonControl)
        ' Settings are read into a new ApplicationSettings object on each click, not from
        ' GlobalData.ApplicationSettingObject.
        Dim ApplicationSettingObject As New ApplicationSettings()
        EntryPoint.SaveAsCompressedFile(GlobalData.ApplicationObject, ApplicationSettingObject.EnableBackup, ApplicationSettingObject.BackUpPath)
    End Sub

    ''' <summary>
    ''' Method to implement the Onaction for Options.
    ''' </summary>
    Public Sub OptionsEvent(ByVal control As IRibbonControl)
        GlobalFunctions.ShowOptionsDialogBox()
    End Sub

    ''' <summary>
    ''' Method to implement the Onaction for Help.
    ''' </summary>
    Public Sub HelpEvent(ByVal control As IRibbonControl)
        GlobalFunctions.DisplayHelp(New Control(), "Office Plugins/About Office Plugins.htm")
    End Sub

    ''' <summary>
    ''' method to handle the click events of command buttons under standard tool bar
    ''' Handles OpenFileCommandButton.Click
    ''' </summary>
    Private Sub OpenFileCommandButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OpenFileCommandButton.Click
        'to invoke the Openfunctionality as found in StuffitApi library
        EntryPoint.OpenCompressedFile(GlobalData.ApplicationObject)

    End Sub

    ''' <summary>
    '''  method to handle the click events of command buttons under standard tool bar
    '''  Handles SaveFileCommandButton.Click
    ''' </summary>
    Private Sub SaveFileCommandButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles SaveFileCommandButton.Click
        Dim ApplicationSettingObject As New ApplicationSettings()
        'to invoke the Save as Compress functionality as found in StuffitApi library
        EntryPoint.SaveAsCompressedFile(GlobalData.ApplicationObject, ApplicationSettingObject.EnableBackup, ApplicationSettingObject.BackUpPath)

    End Sub

    ''' <summary>
    '''  method to handle the click events of command buttons under standard tool bar
    '''  Handles OptionCommandButton.Click
    ''' </summary>
    Private Sub OptionCommandButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OptionCommandButton.Click
        GlobalFunctions.ShowOptionsDialogBox()
    End Sub

#Region "Create and Prepare Menu Items"
    ''' <summary>
    ''' Method to create Menu Item for File Menu.
    ''' </summary>

    Private Sub CreateFileMenuButton()
        Dim CommandBarObject As Microsoft.Office.Core.CommandBar
        Dim ButtonIndex As Integer

        Try
            CommandBarObject = Nothing
            ButtonIndex = 0
            Try
                'Initialise the File Menu (i.e. created and plugged the open and save menu buttons on Office Applications.
                'Using the Strings set in Resources.resx file.

                CommandBarObject = GlobalData.ApplicationObject.CommandBars(My.Resources.StuffItResources.FILE_MENUBAR)

                ' Reset returns the menu bar to its built-in state and drops any custom items
                ' added earlier, so the menu buttons below are not duplicated. Excel's main
                ' menu bar is named "Worksheet Menu Bar" instead of the MENUBAR resource name.
                If GlobalData.ApplicationObject.Caption.ToString().Contains("Microsoft Excel") Then
                    GlobalData.ApplicationObject.CommandBars("Worksheet Menu Bar").Reset()
                Else
                    GlobalData.ApplicationObject.CommandBars(My.Resources.StuffItResources.MENUBAR).Reset()
                End If

                ' GetIndexOfBuiltOption returns the 1-based position of the built-in Open
                ' item, and the new button goes right after it. If the caption is not found, 0
                ' + 1 = 1 puts the button at the top of the menu.
                ButtonIndex = GetIndexOfBuiltOption(My.Resources.StuffItResources.FILE_MENUBAR, My.Resources.StuffItResources.FILE_OPEN_CAPTION)

                ButtonIndex = ButtonIndex + 1

                ' The last argument is Temporary = True, so these menu items are not kept by
                ' the host after it closes.
                OpenFileMenuButton = CType(CommandBarObject.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, _
                                            System.Reflection.Missing.Value, System.Reflection.Missing.Value, ButtonIndex, True), Microsoft.Office.Core.CommandBarButton)

                With OpenFileMenuButton
                    'set caption
                    .Caption = My.Resources.StuffItResources.gszOpenButtonCaption

                    'set Tooltip
                    .DescriptionText = My.Resources.StuffItResources.gszOpenButtonDescription

                    'set tag 
                    .Tag = OPEN_FILE_MENU_TAG
                End With

                ' InStr with CompareMethod.Text matches case-insensitively, unlike the
                ' Contains checks elsewhere.
                If InStr(GlobalData.ApplicationObject.Caption, "Microsoft Excel", CompareMethod.Text) > 0 Then
                    If GlobalData.ApplicationObject.Application.Version.Equals("12.0") Then

                        ButtonIndex = GetIndexOfBuiltOption(My.Resources.StuffItResources.FILE_MENUBAR, My.Resources.StuffItResources.FILE_SAVE_CAPTION)

                        ButtonIndex = ButtonIndex + 1

                        SaveFileMenuButton = CType(CommandBarObject.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, _
                                                    System.Reflection.Missing.Value, System.Reflection.Missing.Value, ButtonIndex, True), Microsoft.Office.Core.CommandBarButton)
                        With SaveFileMenuButton
                            'set caption
                            .Caption = My.Resources.StuffItResources.gszSaveCompressButtonCaption

                            'set Tooltip
                            .DescriptionText = My.Resources.StuffItResources.gszUnCompressButtonDescription

                            'set tag 
                            .Tag = SAVE_FILE_MENU_TAG
                        End With
                    Else

                        ButtonIndex = GetIndexOfBuiltOption(My.Resources.StuffItResources.FILE_MENUBAR, My.Resources.StuffItResources.FILE_SAVE_CAPTION)

                        ButtonIndex = ButtonIndex + 1

                        SaveFileMenuButton = CType(CommandBarObject.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, _
                                                    System.Reflection.Missing.Value, System.Reflection.Missing.Value, ButtonIndex, True), Microsoft.Office.Core.CommandBarButton)
                        With SaveFileMenuButton
                            'set caption
                            .Caption = My.Resources.StuffItResources.gszSaveCompressButtonCaption

                            'set Tooltip
                            .DescriptionText = My.Resources.StuffItResources.gszUnCompressButtonDescription

                            'set tag 
                            .Tag = SAVE_FILE_MENU_TAG
                        End With

                    End If

                Else

                    ButtonIndex = GetIndexOfBuiltOption(My.Resources.StuffItResources.FILE_MENUBAR, My.Resources.StuffItResources.FILE_SAVE_CAPTION)

                    ButtonIndex = ButtonIndex + 1

                    SaveFileMenuButton = CType(CommandBarObject.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, _
                                                System.Reflection.Missing.Value, System.Reflection.Missing.Value, ButtonIndex, True), Microsoft.Office.Core.CommandBarButton)
                    With SaveFileMenuButton
                        'set caption
                        .Caption = My.Resources.StuffItResources.gszSaveCompressButtonCaption

                        'set Tooltip
                        .DescriptionText = My.Resources.StuffItResources.gszUnCompressButtonDescription

                        'set tag 
                        .Tag = SAVE_FILE_MENU_TAG
                    End With
                End If

                CommandBarObject = Nothing
                CommandBarObject = GlobalData.ApplicationObject.CommandBars(My.Resources.StuffItResources.TOOL_MENUBAR)

                ' With no +1, the new item takes the position of the built-in Options item and
                ' pushes that item down, so it appears just above it. Without that item, it goes
                ' at the end of the menu.
                ButtonIndex = GetIndexOfBuiltOption(My.Resources.StuffItResources.TOOL_MENUBAR, My.Resources.StuffItResources.TOOLS_OPTIONS_CAPTION)
                If ButtonIndex = 0 Then ButtonIndex = CommandBarObject.Controls.Count + 1

                OptionsMenuButton = CType(CommandBarObject.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, _
                                                        System.Reflection.Missing.Value, System.Reflection.Missing.Value, ButtonIndex, True), Microsoft.Office.Core.CommandBarButton)

                With OptionsMenuButton
                    'set caption
                    .Caption = My.Resources.StuffItResources.gszOptionButtonCaption

                    'set Tooltip
                    .DescriptionText = My.Resources.StuffItResources.gszOptionButtonDescription

                    'set tag 
                    .Tag = OPTIONS_MENU_TAG
                End With

                CommandBarObject = Nothing
                CommandBarObject = GlobalData.ApplicationObject.CommandBars(My.Resources.StuffItResources.HELP_MENUBAR)

                ' Count + 1 appends the help item at the end of the Help menu.
                ButtonIndex = CommandBarObject.Controls.Count + 1

                HelpMenuButton = CType(CommandBarObject.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, _
                                                            System.Reflection.Missing.Value, System.Reflection.Missing.Value, ButtonIndex, True), Microsoft.Office.Core.CommandBarButton)

                With HelpMenuButton
                    'set caption
                    .Caption = My.Resources.StuffItResources.gszHelpButtonCaption

                    'set Tooltip
                    .DescriptionText = My.Resources.StuffItResources.gszHelpButtonDescription

                    'set tag 
                    .Tag = HELP_MENU_TAG
                End With

            Catch EX As Exception
                MessageBox.Show(EX.Message, My.Resources.StuffItResources.Application_Name, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                CommandBarObject = Nothing
            End Try
        Catch exception As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the first control whose caption equals
    ''' ButtonCaptionString exactly, compared case-sensitively against the caption as the host
    ''' reports it. Returns 0 when no control matches, or when an error occurs after its message
    ''' is shown.
    ''' </summary>
    Private Function GetIndexOfBuiltOption(ByVal MenubarNameString As String, ByVal ButtonCaptionString As String) As Integer
        Dim ControlIndex As Integer = 0
        Dim CommandBarObject As Object = Nothing
        Dim ReturnValueInt As Integer
        Dim FoundAtInt As Integer = 0

        Try
            CommandBarObject = GlobalData.ApplicationObject.CommandBars(MenubarNameString)
            FoundAtInt = 0

            For ControlIndex = 1 To CommandBarObject.Controls.Count

                If CommandBarObject.Controls(ControlIndex).Caption = ButtonCaptionString Then
                    FoundAtInt = ControlIndex
                    Exit For
                End If

            Next
            ReturnValueInt = FoundAtInt

        Catch EX As Exception
            MessageBox.Show(EX.Message, My.Resources.StuffItResources.Application_Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ReturnValueInt = 0
        Finally
            CommandBarObject = Nothing
        End Try
        Return ReturnValueInt
    End Function
#End Region

#Region "Menu Items events"
    ''' <summary>
    '''  method to handle the click events of Options button under Options menu
    '''Handles OptionsMenuButton.Click
    ''' </summary>
    Private Sub OptionsMenuButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OptionsMenuButton.Click
        GlobalFunctions.ShowOptionsDialogBox()
    End Sub

    ''' <summary>
    ''' Menthod to handle the click events of Open menu button under File menu.
    ''' </summary>
    Private Sub OpenFileMenuButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles OpenFileMenuButton.Click
        'to invoke the Open Compress File Dialog Box functionality as found in StuffitApi library
        EntryPoint.OpenCompressedFile(GlobalData.ApplicationObject)
    End Sub

    ''' <summary>
    ''' Method to handle the click events of Save menu button under File menu.
    ''' </summary>
    Private Sub SaveFileMenuButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles SaveFileMenuButton.Click
        Dim ApplicationSettingObject As ApplicationSettings = Nothing
        ApplicationSettingObject = New ApplicationSettings()
        'to invoke the Save as Compress File Dialog Box functionality as found in StuffitApi library
        EntryPoint.SaveAsCompressedFile(GlobalData.ApplicationObject, ApplicationSettingObject.EnableBackup, ApplicationSettingObject.BackUpPath)
    End Sub

    ''' <summary>
    ''' Method to handle the click events of Help Command Button.
    ''' Handles HelpCommandButton.Click
    ''' </summary>
    Private Sub HelpCommandButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles HelpCommandButton.Click
        GlobalFunctions.DisplayHelp(New Control(), "Office Plugins/About Office Plugins.htm")
    End Sub

    ''' <summary>
    '''  Method to handle the click events of Help menu button under Help menu.
    ''' </summary>
    Private Sub HelpMenuButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles HelpMenuButton.Click
        GlobalFunctions.DisplayHelp(New Control(), "Office Plugins/About Office Plugins.htm")
    End Sub
#End Region

#Region "Common function to Create and Initialise Command Buttons"

    ''' <summary>
    ''' Method to create and initialise the comand Buttons for Toolbar
    ''' </summary>
    ''' <param name="CommandBarObject"></param>
    ''' <param name="CommandButton"></param>
    ''' <param name="TooltipString"></param>
    ''' <param name="TagString"></param>
    ''' <param name="ImageButton"></param>
    ''' <remarks></remarks>
    Private Sub CreateAndInitialiseButtonProperties(ByRef CommandBarObject As Microsoft.Office.Core.CommandBar, ByRef CommandButton As Microsoft.Office.Core.CommandBarButton, ByVal TooltipString As String, ByVal TagString As String, ByVal ImageButton As Image)
        Dim ImageData As Image
        Try
            Try
                ' Buttons appear on the bar in the order this method is called.
                CommandButton = CType(CommandBarObject.Controls.Add(Type:=Microsoft.Office.Core.MsoControlType.msoControlButton), Microsoft.Office.Core.CommandBarButton)

                With CommandButton

                    'Buttons have a style of image and caption
                    .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
                    'set Tooltip
                    .TooltipText = TooltipString
                    'set tag
                    .Tag = TagString
                    Try
                        ' PasteFace takes the button image from the clipboard, so the image
                        ' must be placed there first. Whatever the user had copied is
                        ' replaced. If this step fails, the error is swallowed and the button
                        ' stays without an icon.
                        Clipboard.SetDataObject(New DataObject())

                        Thread.Sleep(100)
                        'Initialise the image to the button on Toolbar.
                        ImageData = ImageButton
                        Clipboard.SetDataObject(ImageData, False)
                        'paste image on command button
                        .PasteFace()
                    Catch EX As Exception
                    Finally
                        ImageData = Nothing
                    End Try

                    'set Onaction for the ToolbarButton
                    .OnAction = "!<StuffItOfficePlugIns.Connect>"
                    'button is visible.
                    .Visible = True

                    'button is enable.
                    .Enabled = True

                End With

            Catch EX As Exception
                MessageBox.Show(EX.Message, My.Resources.StuffItResources.Application_Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        Catch exception As Exception
        End Try

    End Sub
#End Region

#Region "Delete Old Files from StuffIt Temp Folder"
    ''' <summary>
    ''' Method to delete the old files from the backup folder
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteFilesFromBackupFolder()
        Dim FileCounter As Integer = 0
        Dim FileInformationCollection As FileInfo()
        Dim FileAccessDate As Date
        Dim CurrentDate As Date
        ' The DirectoryInfo is built outside the Try block. An invalid BackUpPath therefore
        ' throws to the caller's handler rather than being swallowed here.
        Dim BackUpFolderInfo As New DirectoryInfo(GlobalData.ApplicationSettingObject.BackUpPath)
        ' An exception on any file ends the loop silently, and the files after it are left for
        ' the next startup.
        Try

            If Directory.Exists(GlobalData.ApplicationSettingObject.BackUpPath) Then

                FileInformationCollection = BackUpFolderInfo.GetFiles("*.*")

                For FileCounter = 0 To FileInformationCollection.Length - 1
                    CurrentDate = Date.Now()
                    FileAccessDate = FileInformationCollection(FileCounter).LastAccessTime()

                    ' Age is measured from the last access time, in whole days. Example: with
                    ' BackUpPeriod 7, a file last accessed 7 days 3 hours ago has Days = 7 and
                    ' is deleted, while one accessed 6 days 23 hours ago has Days = 6 and is
                    ' kept. A period of 0 deletes every matching file. Only .doc, .xls and
                    ' .ppt files are affected, compared case-insensitively.
                    If (CurrentDate.Subtract(FileAccessDate).Days >= GlobalData.ApplicationSettingObject.BackUpPeriod) AndAlso _
                        (FileInformationCollection(FileCounter).Extension.ToLower().Equals(".doc") Or FileInformationCollection(FileCounter).Extension.ToLower().Equals(".xls") _
                        Or FileInformationCollection(FileCounter).Extension.ToLower().Equals(".ppt")) Then
                        ' if file is olderthan defined days
                        FileInformationCollection(FileCounter).Delete()

                    End If
                Next
            End If
        Catch exception As Exception
        End Try

    End Sub
#End Region

#Region "Get StuffIt temporary folder path"
    Private Sub GetStuffItTemporaryFolderPath()
        ' On hosts reporting "Windows Vista" in the OS name, My Documents is used as the
        ' temporary folder. Everywhere else the system temp directory is used.
        If My.Computer.Info.OSFullName.Contains("Windows Vista") Then
            GlobalData.TEMP_FOLDER_PATH = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        Else
            GlobalData.TEMP_FOLDER_PATH = My.Computer.FileSystem.SpecialDirectories.Temp
        End If
    End Sub
#End Region

#End Region


End Class
