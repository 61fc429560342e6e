Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Win32
Imports StuffItOutlookAddin

''' <summary>
''' What the tests share: Outlook and the installer's registry values, the add-in started as the
''' host example starts it.
''' </summary>
Friend Module OutlookHost

    ''' <summary>
    ''' Start sets this to a new random folder each time.
    ''' </summary>
    Public AttachmentFolder As String

    ''' <summary>
    ''' values must come in name/value pairs; they are written after the defaults, so repeating a
    ''' default's name, such as "CompressionMode", overrides it.
    ''' </summary>
    Public Function Start(ByVal ParamArray values() As String) As ApplicationClass
        ' The False argument makes a missing key no error, and the delete keeps settings from an
        ' earlier test from leaking into this one.
        Registry.CurrentUser.DeleteSubKeyTree("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options", False)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options")
            key.SetValue("Install Path", AppDomain.CurrentDomain.BaseDirectory)
            key.SetValue("CompressAttachments", "1")
            key.SetValue("CompressionMode", "SITX")
            key.SetValue("Extensions", ".rar;.sitx;.zip")
            key.SetValue("AlwaysCompressFiles", "0")
            key.SetValue("AskForPassword", "0")
            key.SetValue("AlwaysAskPassword", "0")
            For i As Integer = 0 To values.Length - 1 Step 2
                key.SetValue(values(i), values(i + 1))
            Next
        End Using
        Registry.ClassesRoot.CreateSubKey("Outlook.Application\CurVer").SetValue("", "Outlook.Application.11")
        AttachmentFolder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\11.0\Outlook\Security").SetValue("OutlookSecureTempFolder", AttachmentFolder & "\")
        ' With this product name OnStartupComplete puts the copy folder under Documents instead of
        ' the temporary folder.
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion").SetValue("ProductName", "Windows Vista")

        Dim outlook As New ApplicationClass("11.0")
        Dim addIn As New Connect()
        Dim custom As Array = New Object() {}
        ' OnConnection must come before OnStartupComplete: the first stores the application and
        ' hooks Inspectors, the second creates the settings and mail handler that the Send handler
        ' uses.
        addIn.OnConnection(outlook, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        addIn.OnStartupComplete(custom)
        Return outlook
    End Function

    ''' <summary>
    ''' A file with the given name and text in a fresh folder.
    ''' </summary>
    Public Function NewFile(ByVal name As String, ByVal text As String) As String
        ' A fresh folder per file lets tests reuse a file name and keeps the archive entry name to
        ' the bare file name.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.WriteAllText(Path.Combine(folder, name), text)
        Return Path.Combine(folder, name)
    End Function

    Public Function Names(ByVal mail As MailItem) As String()
        Return mail.Attachments.Cast(Of Attachment)().Select(Function(a) a.FileName).ToArray()
    End Function

End Module
