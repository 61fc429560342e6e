Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Process-wide state shared by the add-in. Strings start empty, flags start False and objects
''' start as Nothing until code assigns them.
''' </summary>
Friend Module GlobalData

#Region "Global Data"

    ''' <summary>
    ''' Microsoft Office COM Add-In Object Reference
    ''' </summary>
    Public ApplicationObject As Object = Nothing

    ''' <summary>
    ''' Options The User Has Selected In The Options Dialog Box
    ''' </summary>
    Public ApplicationSettingObject As ApplicationSettings = Nothing

    ''' <summary>
    ''' StuffIt File Extension
    ''' </summary>
    Public ORStuffItFileExtensionString As String = String.Empty

    ''' <summary>
    ''' The Actual Saved File Path
    ''' </summary>
    Public SavedFilePathString As String = String.Empty

    ''' <summary>
    ''' Alternate Backup File Path
    ''' </summary>
    Public BackUpFolderPathString As String = String.Empty

    ''' <summary>
    ''' StuffIt Archive Open Method
    ''' </summary>
    Public OpenFilePathString As String = String.Empty

    ''' <summary>
    ''' Open File Flag
    ''' </summary>
    Public OpenFileInteger As Integer = 0

    ''' <summary>
    '''  System's Temp Directory Path
    ''' </summary>
    Public TempDirPathString As String = String.Empty

    Public CompressFileName As String = String.Empty

    Public NoFileOpenBoolean As Boolean = False

    Public CancelButtonClickedBoolean As Boolean = False

    ''' <summary>
    ''' A variable despite its constant-style name; it can be assigned at run time.
    ''' </summary>
    Public TEMP_FOLDER_PATH As String = String.Empty

    Public OSNameString As String = String.Empty

#End Region

End Module
