''' <summary>
''' Holds the shared constants for the add-in: message-box title, registry paths and value names,
''' compression mode names, result codes, and Win32 declarations with their marshalling structure.
''' Connect uses several of them at startup and when inserting a file. WINDOWS_CURRENTVERSION is
''' read under HKEY_LOCAL_MACHINE to get the OS product name. WINDOWS_VISTA is matched against that
''' name case-insensitively to pick the StuffItFiles folder. ZIP chooses the archive extension.
''' </summary>
Module Constants

    'Application Name
    Public Const AppNameString As String = "StuffIt Plugins for Microsoft Office"

    'Software Paths
    Public Const REG_OPTIONS_PATH As String = "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options"
    Public Const REG_EDITION_PATH As String = "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Edition"
    Public Const REG_HELP_PATH As String = "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Help"
    Public Const REG_PLUGINS_PATH As String = "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Plugins"

    'Registry Locations
    Public Const PERSONAL_HIVE As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"
    ''' <summary>
    ''' OnStartupComplete opens this key under LocalMachine and copies its ProductName value into
    ''' OSNameString; if the key is missing, OSNameString keeps its empty default.
    ''' </summary>
    Public Const WINDOWS_CURRENTVERSION As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion"
    Public Const PRODUCT_NAME As String = "ProductName"
    Public Const PERSONAL_KEY As String = "Personal"
    ''' <summary>
    ''' These four paths differ only in the Office version segment, 12.0 down to 9.0.
    ''' </summary>
    Public Const OL12_TEMP_FOLDER_PATH As String = "Software\Microsoft\Office\12.0\Outlook\Security"
    Public Const OL11_TEMP_FOLDER_PATH As String = "Software\Microsoft\Office\11.0\Outlook\Security"
    Public Const OL10_TEMP_FOLDER_PATH As String = "Software\Microsoft\Office\10.0\Outlook\Security"
    Public Const OL9_TEMP_FOLDER_PATH As String = "Software\Microsoft\Office\9.0\Outlook\Security"
    Public Const OL_SECURE_TEMP_FOLDER_STRING As String = "OutlookSecureTempFolder"
    Public Const OL_APP_CURRENT_VERSION As String = "Outlook.Application\CurVer"

    'Common Words Used
    Public Const MS_OUTLOOK As String = "Microsoft Outlook"
    ''' <summary>
    ''' The insert-file handler upper-cases the CompressionMode setting and compares it to ZIP,
    ''' giving a ".zip" file. Any other value, such as "sitx" or "", falls through to SITX and a
    ''' ".sitx" file.
    ''' </summary>
    Public Const ZIP As String = "ZIP"
    Public Const SITX As String = "SITX"

    'Win32 API
    Public Const SHGFI_TYPENAME As Long = &H400
    ''' <summary>
    ''' The ANSI entry point fills a caller-allocated buffer of nBufferLength characters and returns
    ''' the number of characters written.
    ''' </summary>
    Public Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
    Public Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
    ''' <summary>
    ''' CharSet Auto matches the Auto declaration of SHGetFileInfo, so the string fields marshal in
    ''' the same character width.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Public Structure SHFILEINFO
        Dim hIcon As Integer '  : icon
        Dim iIcon As Integer '  : icoIndex
        Dim dwAttributes As Integer '  : SFGAO_ flags
        ''' <summary>
        ''' ByValTStr lays these fields out as fixed inline character arrays of 260 and 80, as the
        ''' native structure expects.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Dim szDisplayName As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)> Dim szTypeName As String
    End Structure

    'Registry Key Constants
    Public Const REG_COMPRESS_ATTACHMENTS As String = "CompressAttachments"
    Public Const REG_COMPRESS_MODE As String = "CompressionMode"
    Public Const REG_EXTENTIONS As String = "Extensions"
    Public Const REG_INSTALL_PATH As String = "Install Path"
    Public Const REG_INTEGRATE As String = "Integrate"
    Public Const REG_BACKUP_PERIOD As String = "BackUpPeriod"
    Public Const REG_ENABLE_BACKUP As String = "EnableBackUp"
    Public Const REG_BACKUP_PATH As String = "BackUpPath"
    Public Const REG_ALWAYS_COMPRESS_FILES As String = "AlwaysCompressFiles"
    Public Const REG_ASK_FOR_PASSWORD As String = "AskForPassword"
    Public Const REG_ALWYAS_ASK_PASSWORD As String = "AlwaysAskPassword"
    Public Const REG_BUILD As String = "Build"
    Public Const REG_VERSION As String = "Version"

    'Attachment Enable 
    Public Const ATTACHMENTS_ARE_OPEN As Integer = 102

    'Success and Failure indicators
    Public Const SUCCESS As Integer = 0
    Public Const FAILURE As Integer = 1

    'Windows Vista 
    Public Const WINDOWS_VISTA As String = "WINDOWS VISTA"

End Module
