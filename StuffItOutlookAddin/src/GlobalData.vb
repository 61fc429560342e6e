''' <summary>
''' Shared state for the whole add-in process. OutlookApplicationObject is set in OnConnection.
''' ApplicationSettingObject, MailItemHandlerObject and TEMP_STUFFIT_FILES_PATH stay unset until
''' OnStartupComplete runs.
''' </summary>
Module GlobalData

    'This is the Outlook Application objet of the Application Connect file
    Public OutlookApplicationObject As Microsoft.Office.Interop.Outlook.Application
    'This is the ApplicationSetting Object 
    Public ApplicationSettingObject As ApplicationSettings
    'This string variable holds the current outlook version
    Public OLVersionString As String
    'This string variable holds the outlook attachments path
    Public OutlookAttachmentsPathString As String
    'This variable used as the flag to identify the if the user was asked for the password , during the compression .
    Public EncryptionBoolean As Boolean
    'This boolean variable is used as a flag to identify if the user has asked not to be prompted for compression .
    Public DonotPromptBoolean As Boolean
    'Donot wish password is stored at this variable
    Public PasswordString As String
    'Current OS name
    Public OSNameString As String = ""
    'Operating System temp folder
    Public TEMP_STUFFIT_FILES_PATH As String
    'Mailhandler object
    Public MailItemHandlerObject As MailItemHandler = Nothing
    'Collection to hold the attachments
    Public AttachmentsCollection As New Collection
    'Collection to hold the exclusion attachments for compression
    Public ExclusionFilesCollectionObject As New Collection

End Module
