Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")>  _
    Friend Class StuffItResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("StuffItOfficePlugIns.StuffItResources", GetType(StuffItResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property Application_Name() As String
            Get
                Return ResourceManager.GetString("Application_Name", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property BACKUP_FOLDER_MESSAGE() As String
            Get
                Return ResourceManager.GetString("BACKUP_FOLDER_MESSAGE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property BACKUP_HISTORY_MESSAGE() As String
            Get
                Return ResourceManager.GetString("BACKUP_HISTORY_MESSAGE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DIALOG_CAPTION() As String
            Get
                Return ResourceManager.GetString("DIALOG_CAPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FILE_MENUBAR() As String
            Get
                Return ResourceManager.GetString("FILE_MENUBAR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FILE_OPEN_CAPTION() As String
            Get
                Return ResourceManager.GetString("FILE_OPEN_CAPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FILE_SAVE_CAPTION() As String
            Get
                Return ResourceManager.GetString("FILE_SAVE_CAPTION", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property gszHelpButtonCaption() As String
            Get
                Return ResourceManager.GetString("gszHelpButtonCaption", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property gszHelpButtonDescription() As String
            Get
                Return ResourceManager.GetString("gszHelpButtonDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property gszOpenButtonCaption() As String
            Get
                Return ResourceManager.GetString("gszOpenButtonCaption", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property gszOpenButtonDescription() As String
            Get
                Return ResourceManager.GetString("gszOpenButtonDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property gszOptionButtonCaption() As String
            Get
                Return ResourceManager.GetString("gszOptionButtonCaption", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property gszOptionButtonDescription() As String
            Get
                Return ResourceManager.GetString("gszOptionButtonDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property gszSaveCompressButtonCaption() As String
            Get
                Return ResourceManager.GetString("gszSaveCompressButtonCaption", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property gszUnCompressButtonDescription() As String
            Get
                Return ResourceManager.GetString("gszUnCompressButtonDescription", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property Help_Button() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Help_Button", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property HELP_MENUBAR() As String
            Get
                Return ResourceManager.GetString("HELP_MENUBAR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property HELP_TAG() As String
            Get
                Return ResourceManager.GetString("HELP_TAG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property HelpTooltipText() As String
            Get
                Return ResourceManager.GetString("HelpTooltipText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MENUBAR() As String
            Get
                Return ResourceManager.GetString("MENUBAR", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property Open_Button() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Open_Button", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OPEN_FILE_MENU_TAG() As String
            Get
                Return ResourceManager.GetString("OPEN_FILE_MENU_TAG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OPEN_FILE_TAG() As String
            Get
                Return ResourceManager.GetString("OPEN_FILE_TAG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OpenFileTooltipText() As String
            Get
                Return ResourceManager.GetString("OpenFileTooltipText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property Options_Button() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Options_Button", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OPTIONS_TAG() As String
            Get
                Return ResourceManager.GetString("OPTIONS_TAG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property OptionsTooltipText() As String
            Get
                Return ResourceManager.GetString("OptionsTooltipText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Ribbon() As String
            Get
                Return ResourceManager.GetString("Ribbon", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend Shared ReadOnly Property Save_Button() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Save_Button", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SAVE_FILE_TAG() As String
            Get
                Return ResourceManager.GetString("SAVE_FILE_TAG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SaveFileTooltipText() As String
            Get
                Return ResourceManager.GetString("SaveFileTooltipText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TOOL_MENUBAR() As String
            Get
                Return ResourceManager.GetString("TOOL_MENUBAR", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ToolBarNameString() As String
            Get
                Return ResourceManager.GetString("ToolBarNameString", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TOOLS_OPTIONS_CAPTION() As String
            Get
                Return ResourceManager.GetString("TOOLS_OPTIONS_CAPTION", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
