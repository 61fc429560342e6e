''' <summary>
''' Loads the plug-in's per-user settings from the current user's registry hive when an instance is
''' constructed, and exposes them through plain get/set properties backed by private fields. The
''' constructor calls one reader that fills the properties from two subkeys, Options and Edition,
''' through GlobalFunctions.GetRegistryKeyValue. The properties only hold values in memory. No code
''' here writes changes back to the registry, so a new instance is needed to see later registry
''' edits.
''' </summary>
Public Class ApplicationSettings


    ''' <summary>
    ''' These starting values last only until the constructor's registry read overwrites the field.
    ''' </summary>
    Private BackUpPathString As String = String.Empty
    Private BackUpPeriodInteger As Integer = 0
    Private CompressAttachmentsInteger As Integer = 0
    Private CompressionModeString As String = String.Empty
    Private EnableBackupBoolean As Boolean = False
    Private ExtensionsString As String = String.Empty
    Private InstallPathString As String = String.Empty
    Private IntegrateBoolean As Boolean = False
    Private BuildString As String = String.Empty
    Private VersionString As String = String.Empty
    ''' <summary>
    ''' This field is not read from the registry, so it stays 0 unless a caller sets it.
    ''' </summary>
    Private MoveFileToBackupFolderInteger As Integer = 0

    Public Property InstallPath() As String
        Get
            Return InstallPathString
        End Get
        Set(ByVal value As String)
            InstallPathString = value
        End Set
    End Property

    Public Property BackUpPath() As String
        Get
            Return BackUpPathString
        End Get
        Set(ByVal value As String)
            BackUpPathString = value
        End Set
    End Property

    Public Property BackUpPeriod() As Integer
        Get
            Return BackUpPeriodInteger
        End Get
        Set(ByVal value As Integer)
            BackUpPeriodInteger = value
        End Set
    End Property

    Public Property CompressAttachments() As Integer
        Get
            Return CompressAttachmentsInteger
        End Get
        Set(ByVal value As Integer)
            CompressAttachmentsInteger = value
        End Set
    End Property

    Public Property CompressionMode() As String
        Get
            Return CompressionModeString
        End Get
        Set(ByVal value As String)
            CompressionModeString = value
        End Set
    End Property

    Public Property Extensions() As String
        Get
            Return ExtensionsString
        End Get
        Set(ByVal value As String)
            ExtensionsString = value
        End Set
    End Property

    Public Property EnableBackup() As Boolean
        Get
            Return EnableBackupBoolean
        End Get
        Set(ByVal value As Boolean)
            EnableBackupBoolean = value
        End Set
    End Property

    Public Property Integrate() As Boolean
        Get
            Return IntegrateBoolean
        End Get
        Set(ByVal value As Boolean)
            IntegrateBoolean = value
        End Set
    End Property

    Public Property Build() As String
        Get
            Return BuildString
        End Get
        Set(ByVal value As String)
            BuildString = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return VersionString
        End Get
        Set(ByVal value As String)
            VersionString = value
        End Set
    End Property

    Public Property MoveFileToBackupFolder() As Integer
        Get
            Return MoveFileToBackupFolderInteger
        End Get
        Set(ByVal value As Integer)
            MoveFileToBackupFolderInteger = value
        End Set
    End Property


    ''' <summary>
    ''' All settings are read eagerly here, one registry lookup per setting, so every new instance
    ''' rereads the registry.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ReadApplicationSettingsFromHKCU()
    End Sub

    'This method reads data from HKCU\Software\PelsaTor\StuffIt Plugins for Microsoft Office
    Private Sub ReadApplicationSettingsFromHKCU()
        'HKEY_CURRENT_USER\Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options
        BackUpPath = GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "BackUpPath")
        ' The lookup result is stored in an Integer property, so Visual Basic's implicit
        ' conversion to Integer decides the stored number.
        BackUpPeriod = GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "BackUpPeriod")
        ' This writes the backing field directly. Because the setter only stores the value, the
        ' effect is the same as assigning CompressAttachments.
        CompressAttachmentsInteger = GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "CompressAttachments")
        CompressionMode = GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "CompressionMode")
        ' Backup is enabled only when the stored value compares equal to the text "True". A
        ' missing, empty or any other value leaves it False.
        If GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "EnableBackUp") = "True" Then
            EnableBackup = True
        Else
            EnableBackup = False
        End If
        Extensions = GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "Extensions")
        InstallPath = GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "Install Path")
        ' Unlike EnableBackUp, this value is not compared with "True" but goes through Visual
        ' Basic's implicit Boolean conversion. The two settings can therefore read the same stored
        ' text differently.
        Integrate = GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "Integrate")


        'HKEY_CURRENT_USER\Software\PelsaTor\StuffIt Plugins for Microsoft Office\Edition
        Build = GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Edition", "Build")
        Version = GlobalFunctions.GetRegistryKeyValue("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Edition", "Version")
    End Sub

End Class
