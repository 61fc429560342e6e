Imports System.IO
Imports System.IO.File
Imports Microsoft.Win32
Imports System.Windows.Forms


''' <summary>
''' Most helpers here catch their own exceptions and return an empty string or False, or leave state
''' unchanged, instead of raising.
''' </summary>
Friend Module GlobalFunctions


    ''' <summary>
    ''' ANSI entry point; Declare marshals the strings as ANSI.
    ''' </summary>
    Private Declare Function HTMLHelp_BaseCall Lib "hhctrl.ocx" Alias "HtmlHelpA" _
        (ByVal hWnd As IntPtr, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As Integer) As Integer


    'Retrieves and sets the path used by Outlook to store attachments
    Public Sub GetOutlookAttachmentsPath()
        Try
            'Get the path of the temporary folder
            Select Case GlobalData.OLVersionString
                ' Each version reads OutlookSecureTempFolder under its own Office key; an
                ' unmatched version leaves the path unchanged.
                Case "12.0"
                    GlobalData.OutlookAttachmentsPathString = GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\Microsoft\Office\12.0\Outlook\Security", "OutlookSecureTempFolder")
                Case "11.0"
                    GlobalData.OutlookAttachmentsPathString = GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\Microsoft\Office\11.0\Outlook\Security", "OutlookSecureTempFolder")
                Case "10.0"
                    GlobalData.OutlookAttachmentsPathString = GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\Microsoft\Office\10.0\Outlook\Security", "OutlookSecureTempFolder")
                Case "9.0"
                    GlobalData.OutlookAttachmentsPathString = GetRegistryKeyValue("HKEY_CURRENT_USER", "Software\Microsoft\Office\9.0\Outlook\Security", "OutlookSecureTempFolder")
                    ' Only this branch falls back to the temp folder when the read gives an empty
                    ' string.
                    If GlobalData.OutlookAttachmentsPathString.Length.Equals(0) Then GlobalData.OutlookAttachmentsPathString = GetTempDir()
                Case "8.0"
                    GlobalData.OutlookAttachmentsPathString = GetTempDir()
            End Select
            ' Ensures a trailing backslash so file names can be appended directly. An empty path
            ' makes Substring(-1) throw, and the catch leaves the path unchanged.
            If Not GlobalData.OutlookAttachmentsPathString.Substring(GlobalData.OutlookAttachmentsPathString.Length - 1, 1).Equals("\") Then
                GlobalData.OutlookAttachmentsPathString &= "\"
            End If
        Catch ex As Exception
        End Try
    End Sub


    'Get a key value from the registry
    Public Function GetRegistryKeyValue(ByVal HiveString As String, ByVal SubKeyString As String, _
                                    ByVal SubKeyNameString As String) As String
        Dim KeyReg As RegistryKey
        Dim KeyValueString As String

        'Currently we only support CurrentUser and ClassRoot registry open for reading
        Try
            If HiveString.Equals("HKEY_CLASSES_ROOT") Then
                KeyReg = Registry.ClassesRoot.OpenSubKey(SubKeyString)
            Else
                KeyReg = Registry.CurrentUser.OpenSubKey(SubKeyString)
            End If
            If Not KeyReg Is Nothing Then
                'Read the key value
                KeyValueString = CStr(KeyReg.GetValue(SubKeyNameString, 0))
                KeyReg.Close()
                Return KeyValueString
            Else
                Return ""
            End If

        Catch ex As Exception
            Return ""
        Finally
            KeyReg = Nothing
        End Try
    End Function


    'Sets a value in the registry
    Public Sub SetRegistryKeyValue(ByVal SubKeyString As String, ByVal KeyNameString As String, _
                               ByVal KeyValueString As String)
        Dim KeyReg As RegistryKey

        'Currently we only support CurrentUser registry open for writing
        Try
            ' CreateSubKey opens or creates the key, so it exists afterwards even when no value is
            ' written.
            KeyReg = Registry.CurrentUser.CreateSubKey(SubKeyString)
            'Set the key value
            If Not KeyNameString.Length.Equals(0) And Not KeyValueString.Length.Equals(0) Then KeyReg.SetValue(KeyNameString, KeyValueString)
            KeyReg.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "StuffIt Plugins for Microsoft Office")
        Finally
            KeyReg = Nothing
        End Try
    End Sub


    'Gets the system temp directory
    Public Function GetTempDir() As String
        ' Both results end in a separator; callers append "StuffItOL" without one.
        If GlobalData.OSNameString.ToUpper.Contains("WINDOWS VISTA") Then
            Return My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\"
        Else
            Return Path.GetTempPath()
        End If
    End Function


    'Clears a collection object
    Public Sub ClearCollection(ByVal CollectionObject As Collection)
        Try
            ' The upper bound is read once, so resetting i to 1 and removing the first item Count
            ' times empties the collection; with 3 items, item 1 is removed three times.
            For i = 1 To CollectionObject.Count
                i = 1
                CollectionObject.Remove(i)
            Next
        Catch ex As Exception
        End Try
    End Sub


    'Checks whether an attachment object qualifies to go into the attachments collection
    Public Function FileQualifiesToGoIntoCollection(ByVal AttachmentObect As Microsoft.Office.Interop.Outlook.Attachment) As Boolean
        Dim FileNameString As String
        Dim TempFilePath As String
        Try
            ' A file already in Outlook's attachment folder is tested in place; otherwise it is
            ' saved into StuffItOL, where CompressAttachments looks for it next.
            FileNameString = AttachmentObect.FileName
            'Check whether the file is in the Outlook attachments location
            If Not Dir(GlobalData.OutlookAttachmentsPathString & FileNameString, FileAttribute.Normal).Equals("") Then
                'Check whether the file is a compressed file. If compressed, then do
                'not let it into the collection, else include it in the collection.
                If FileIsCompressedFile(FileNameString).Equals(False) Then
                    Return True
                Else
                    Return False
                End If
            Else
                'If the file is not in the Outlook attachments location then save it
                TempFilePath = GetTempDir() & "StuffItOL"
                ' Dir of an existing folder gives Nothing under Mono, which = treats as "".
                If Dir(TempFilePath, FileAttribute.Normal) = "" Then
                    Directory.CreateDirectory(TempFilePath)
                End If
                AttachmentObect.SaveAsFile(TempFilePath & "\" & FileNameString)
                'Check whether the file is a compressed file. If compressed, then do
                'not let it into the collection, else include it in the collection.
                If FileIsCompressedFile(FileNameString).Equals(False) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            'Clear all error messages
            Err.Clear()
            Return False
        End Try
    End Function


    'Checks whether the specified file is a compressed file
    Public Function FileIsCompressedFile(ByVal FileNameString As String) As Boolean
        Dim FileExtensionsCollection As New Collection 'Collection containing the file extensions 
        Dim I As Integer    'Looping variable
        Dim ListArray As Array  'Array containing the file extension values

        Try
            'Initialize result
            FileIsCompressedFile = False
            'Populate the collection
            ListArray = GlobalData.ApplicationSettingObject.Extensions.Split(";")
            ' Extensions is a ";"-separated list compared case-insensitively; entries must include
            ' the leading dot to match.
            For I = 0 To UBound(ListArray, 1)
                FileExtensionsCollection.Add(ListArray(I).ToUpper)
            Next
            'Set result to false if a file with the same extension is found
            FileIsCompressedFile = False
            For I = 1 To FileExtensionsCollection.Count
                ' Takes the name from its last "." on, e.g. "a.b.zip": length 7, last "." at 4,
                ' start 7 - (7 - 4 + 1) = 3, giving ".zip". A name without "." makes the start -1,
                ' Substring throws and the result is False.
                If FileExtensionsCollection.Item(I).ToUpper.Equals(FileNameString.Substring(FileNameString.Length - (FileNameString.Length - InStrRev(FileNameString, ".") + 1)).ToUpper) Then
                    FileIsCompressedFile = True
                    Exit Function
                End If
            Next

        Catch ex As Exception
            FileIsCompressedFile = False
        End Try
    End Function

    'Checks whether the specified file does exist
    Public Function DoesFileExist(ByVal FilePathString As String) As Boolean
        Try
            If Not Dir(FilePathString, FileAttribute.Normal).Equals("") Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function


    ' Tests to see if the specified path is accessible
    Public Function IsFileOpen(ByVal FilePathString As String) As Boolean
        Dim FileStreamObject As Stream
        Try
            'attempts to open the file 
            FileStreamObject = System.IO.File.Open(FilePathString, FileMode.Open, FileAccess.Read, FileShare.None)
            FileStreamObject.Close()
            Return False
        Catch ex As Exception
            Return True
        Finally
            FileStreamObject = Nothing
        End Try
    End Function

    'Displays help topic for the specified application.
    Public Sub DisplayHelp(ByVal FormControl As Control, ByVal TargetTopicString As String)
        Dim HelpFile As String = String.Empty '.CHM file 

        Try

            HelpFile = GlobalData.ApplicationSettingObject.InstallPath
            'Always add a \ directory separator before the help filename in order not to break on some machines
            HelpFile = HelpFile & "\StuffItPluginHelp.chm"
            ' Command 0 is HH_DISPLAY_TOPIC and "file::topic" picks the topic inside the .chm;
            ' nothing happens without the .chm, and the result is ignored.
            If File.Exists(HelpFile) Then
                'Show the target topic
                HTMLHelp_BaseCall(CType(0, IntPtr), HelpFile & "::" & TargetTopicString, 0, 0)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Module
