''' <summary>
''' Holds the add-in's user options and edition details, loaded from the current user's registry as
''' soon as an instance is created. The constructor calls a private loader that reads each value
''' through GetRegistryKeyValue and stores it through the matching property. Text settings are kept
''' as returned, and numeric switches are converted with CLng. Nothing in this class writes values
''' back, so changes made through the setters stay in the object only.
''' </summary>
Public Class ApplicationSettings
    Private m_strBackUpPath As String
    ''' <summary>
    ''' Numeric options such as this one are kept as Long after conversion with CLng, not as the raw
    ''' registry text.
    ''' </summary>
    Private m_lngCompressAttachments As Long
    Private m_strCompressionMode As String
    Private m_strExtensions As String
    Private m_strInstallPath As String
    Private m_strBuild As String
    Private m_strVersion As String
    Private m_lngAlwaysCompressFiles As Long
    Private m_lngAskForPassword As Long
    Private m_lngAlwaysAskPassword As Long

    ''' <summary>
    ''' Loaded from the registry value named "Install Path", with a space, unlike the other option
    ''' names.
    ''' </summary>
    Public Property InstallPath() As String
        Get
            Return m_strInstallPath
        End Get
        Set(ByVal Value As String)
            m_strInstallPath = Value
        End Set
    End Property
    Public Property BackUpPath() As String
        Get
            Return m_strBackUpPath
        End Get
        Set(ByVal Value As String)
            m_strBackUpPath = Value
        End Set
    End Property

    Public Property CompressAttachments() As Long
        Get
            Return m_lngCompressAttachments
        End Get
        Set(ByVal Value As Long)
            m_lngCompressAttachments = Value
        End Set
    End Property
    Public Property CompressionMode() As String
        Get
            Return m_strCompressionMode
        End Get
        Set(ByVal Value As String)
            m_strCompressionMode = Value
        End Set
    End Property
    Public Property Extensions() As String
        Get
            Return m_strExtensions
        End Get
        Set(ByVal Value As String)
            m_strExtensions = Value
        End Set
    End Property

    Public Property Build() As String
        Get
            Return m_strBuild
        End Get
        Set(ByVal Value As String)
            m_strBuild = Value
        End Set
    End Property
    Public Property Version() As String
        Get
            Return m_strVersion
        End Get
        Set(ByVal Value As String)
            m_strVersion = Value
        End Set
    End Property
    Public Property AlwaysCompressFiles() As Long
        Get
            Return m_lngAlwaysCompressFiles
        End Get
        Set(ByVal Value As Long)
            m_lngAlwaysCompressFiles = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled from the registry value spelled AskForPassword, so the property name and the value
    ''' name differ.
    ''' </summary>
    Public Property AskForPasssword() As Long
        Get
            Return m_lngAskForPassword
        End Get
        Set(ByVal Value As Long)
            m_lngAskForPassword = Value
        End Set
    End Property
    Public Property AlwaysAskPassword() As Long
        Get
            Return m_lngAlwaysAskPassword
        End Get
        Set(ByVal Value As Long)
            m_lngAlwaysAskPassword = Value
        End Set
    End Property
    ''' <summary>
    ''' Every new instance rereads the registry, so it reflects the stored settings at construction
    ''' time and is not refreshed afterwards.
    ''' </summary>
    Public Sub New()
        ReadApplicationSettingsFromHKCU()

    End Sub

    ''' <summary>
    ''' Eight values come from the Options subkey and two from the Edition subkey, all under
    ''' HKEY_CURRENT_USER, each as a separate lookup.
    ''' </summary>
    Private Sub ReadApplicationSettingsFromHKCU()
        Me.BackUpPath = GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "BackUpPath")
        ' CLng raises an exception if the returned text cannot be read as a number; it is not
        ' caught here, so the constructor fails and no instance is created.
        Me.CompressAttachments = CLng(GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "CompressAttachments"))
        Me.CompressionMode = GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "CompressionMode")
        Me.Extensions = GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "Extensions")
        Me.InstallPath = GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "Install Path")
        Me.AlwaysCompressFiles = CLng(GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "AlwaysCompressFiles"))
        Me.AskForPasssword = CLng(GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "AskForPassword"))
        Me.AlwaysAskPassword = CLng(GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", "AlwaysAskPassword"))
        ' Build and Version come from the Edition subkey, not Options, and are kept as text
        ' without conversion.
        Me.Build = GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Edition", "Build")
        Me.Version = GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Edition", "Version")

    End Sub
End Class
