''' <summary>
''' Friend module, so its Public members are reachable unqualified anywhere in this assembly but not
''' from outside it. The REG_*_PATH keys below are relative paths; GlobalFunctions opens them under
''' HKEY_CURRENT_USER, so the options they hold are per user.
''' </summary>
Friend Module Constants

#Region "Constants"

    ''' <summary>
    ''' Microsoft Word Application
    ''' </summary>
    Public Const MS_WORD As String = "Microsoft Word"

    ''' <summary>
    ''' Microsoft Excel Application
    ''' </summary>
    Public Const MS_EXCEL As String = "Microsoft Excel"

    ''' <summary>
    ''' Microsoft PowerPoint Application
    ''' </summary>
    Public Const MS_POWERPOINT As String = "Microsoft Office Powerpoint"

    ''' <summary>
    ''' Differs from MS_POWERPOINT in wording and casing, so the two never match each other in an
    ''' exact string comparison.
    ''' </summary>
    Public Const MS_PPT As String = "Microsoft PowerPoint"

    ''' <summary>
    ''' Microsoft Outlook Application
    ''' </summary>
    Public Const MS_OUTLOOK As String = "Microsoft Outlook"

    ''' <summary>
    ''' Application Product Name
    ''' </summary>
    Public Const AppNameString As String = "StuffIt Plugins for Microsoft Office"

    ''' <summary>
    ''' Microsoft Office MS Word Document File Extension
    ''' </summary>
    Public Const WORD_FILE_EXTENSION As String = ".doc"

    ''' <summary>
    ''' Microsoft Office MS Excel Document File Extension
    ''' </summary>
    Public Const EXCEL_FILE_EXTENSION As String = ".xls"

    ''' <summary>
    ''' Microsoft Office MS PowerPoint File Extension
    ''' </summary>
    Public Const POWERPOINT_FILE_EXTENSION As String = ".ppt"

    ''' <summary>
    ''' Microsoft Windows Registry Personal Hive
    ''' </summary>
    Public Const PERSONAL_HIVE As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"

    ''' <summary>
    ''' Microsoft Windows Version Information
    ''' </summary>
    Public Const WINDOWS_CURRENTVERSION As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion"

    ''' <summary>
    ''' Microsoft Windows System Root
    ''' </summary>
    Public Const SYSTEM_ROOT As String = "SystemRoot"

    ''' <summary>
    ''' My Documents Key
    ''' </summary>
    Public Const PERSONAL_KEY As String = "Personal"

    ''' <summary>
    ''' The Value Zero
    ''' </summary>
    Public Const ZERO As Long = 0

    ''' <summary>
    ''' The Value One
    ''' </summary>
    Public Const ONE As Long = 1

    ''' <summary>
    ''' The Value Two
    ''' </summary>
    Public Const TWO As Long = 2

#End Region

#Region "My Edition Constants"

    ''' <summary>
    ''' Registry Key That Stores Options
    ''' </summary>
    Public Const REG_OPTIONS_PATH As String = "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options"

    ''' <summary>
    ''' Registry Key that Stores Edition
    ''' </summary>
    Public Const REG_EDITION_PATH As String = "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Edition"

    ''' <summary>
    ''' Registry Key that Stores Help Location
    ''' </summary>
    Public Const REG_HELP_PATH As String = "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Help"

    ''' <summary>
    ''' Regsitry Key that Stores Edition and Install Information
    ''' </summary>
    Public Const REG_PLUGINS_PATH As String = "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Plugins"

#End Region

#Region "Options Constants"

    ''' <summary>
    ''' Option to Compress File Attachments
    ''' </summary>
    Public Const REG_COMPRESS_ATTACHMENTS As String = "CompressAttachments"

    ''' <summary>
    ''' Compression Mode Option
    ''' </summary>
    Public Const REG_COMPRESS_MODE As String = "CompressionMode"

    ''' <summary>
    ''' File Extensions
    ''' </summary>
    Public Const REG_EXTENTIONS As String = "Extensions"

    ''' <summary>
    ''' StuffIt Installation Path
    ''' </summary>
    Public Const REG_INSTALL_PATH As String = "Install Path"

    ''' <summary>
    ''' Integrate Option
    ''' </summary>
    Public Const REG_INTEGRATE As String = "Integrate"

    ''' <summary>
    ''' Backup Period
    ''' </summary>
    Public Const REG_BACKUP_PERIOD As String = "BackUpPeriod"

    ''' <summary>
    ''' Enable Backup Option
    ''' </summary>
    Public Const REG_ENABLE_BACKUP As String = "EnableBackUp"

    ''' <summary>
    ''' Backup Path
    ''' </summary>
    Public Const REG_BACKUP_PATH As String = "BackUpPath"

    ''' <summary>
    ''' Move to Backup Folder
    ''' </summary>
    Public Const REG_MOVE_FILE As String = "MoveFileToBackupFolder"

    ''' <summary>
    ''' Build
    ''' </summary>
    Public Const REG_BUILD As String = "Build"

    ''' <summary>
    ''' Version
    ''' </summary>
    Public Const REG_VERSION As String = "Version"

#End Region

#Region "Global Timers"

    ''' <summary>
    ''' Backup Period
    ''' </summary>
    Public Const BACK_PERIOD As Integer = 92

#End Region

#Region "Operating Systems Constants"

    ''' <summary>
    ''' Microsoft Windows Vista
    ''' </summary>
    Public Const WINDOWS_VISTA As String = "Windows Vista"

    ''' <summary>
    ''' Microsoft Office 2003
    ''' </summary>
    Public Const OFFICE_2003 As String = "11.0"

#End Region

#Region "API Constants"

    ''' <summary>
    ''' Alias ends in "A", so the path is passed as an ANSI string. Returns nonzero on success.
    ''' </summary>
    Public Declare Function SetCurrentDirectory Lib "kernel32" Alias "SetCurrentDirectoryA" ( _
                            ByVal lpPathName As String) As Integer

    ''' <summary>
    ''' Either argument may be Nothing to match any class or title. Returns IntPtr.Zero when no
    ''' top-level window matches.
    ''' </summary>
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" ( _
                             ByVal lpClassName As String, _
                             ByVal lpWindowName As String) As IntPtr

    ''' <summary>
    ''' The caller must pass lpBuffer already padded to at least nBufferLength characters, because
    ''' the API writes into it. The return value is the number of characters written, or the size
    ''' required when the buffer is too small.
    ''' </summary>
    Public Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" ( _
                            ByVal nBufferLength As Integer, _
                            ByVal lpBuffer As String) As Integer

#End Region

End Module
