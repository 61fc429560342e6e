Imports System.IO
Imports System.Windows.Forms
Imports StuffItWrapper

''' <summary>
''' Works on the item in Outlook's active inspector; every Outlook call here goes through
''' ActiveInspector.CurrentItem, so with no open inspector the calls throw and end in each method's
''' catch.
''' </summary>
Public Class MailItemHandler


    Private x As Integer = 10


    'Constructor for the class
    Public Sub New()
        'Initialize variables
        GlobalData.OLVersionString = GetOutlookVersion()
        ' Must follow the version lookup, since the attachments path is chosen by OLVersionString.
        GetOutlookAttachmentsPath()
    End Sub

    'Tests whether the attachment qualifies and can be included in the collection
    'of attachments to zip up
    Public Function GetAttachmentCount() As Integer
        Dim MailItemObect As Microsoft.Office.Interop.Outlook.MailItem
        Dim AttachmentsObect As Microsoft.Office.Interop.Outlook.Attachments
        Dim AttachmentObect As Microsoft.Office.Interop.Outlook.Attachment
        Dim I As Integer
        Dim FileCount As Integer
        Dim FileNameString As String
        Try
            'Initialize output
            FileCount = GlobalData.AttachmentsCollection.Count
            If FileCount > 0 Then
                ' Rebuilt on each call, so the collection only holds the current message's
                ' qualifying names.
                ClearCollection(GlobalData.AttachmentsCollection)
            End If
            'Initialize objects
            MailItemObect = GlobalData.OutlookApplicationObject.ActiveInspector.CurrentItem
            AttachmentsObect = MailItemObect.Attachments
            'Get the attachments count
            FileCount = 0
            For I = 1 To AttachmentsObect.Count
                AttachmentObect = AttachmentsObect.Item(I)
                ' The stored name has []&+=, removed; every later lookup in the attachment folders
                ' and on the message uses this form.
                FileNameString = ReplaceSpecialCharactersInFileName(AttachmentObect.FileName)
                If FileQualifiesToGoIntoCollection(AttachmentObect).Equals(True) Then
                    GlobalData.AttachmentsCollection.Add(FileNameString)
                    FileCount = FileCount + 1
                End If
            Next
            'Return the final count
            Return FileCount
        Catch ex As Exception
            ' Any failure reports 0, leaving names added before the failure in the collection.
            Return 0
        Finally
            MailItemObect = Nothing
            AttachmentsObect = Nothing
            AttachmentObect = Nothing
        End Try
    End Function


    'Encrypts and/or compresses the selected attachmends into a zip file.
    Public Function CompressAttachments() As Long
        ' Flow: copy every collected attachment into TEMP_STUFFIT_FILES_PATH, pack that folder
        ' into one archive in StuffItOL, attach it, remove the originals, then delete both temp
        ' folders. The originals are removed only after the archive is attached and exists on
        ' disk.
        Dim SourceAttachmentName As String = New String("")
        Dim SourceAttachmentPath As String = New String("")
        Dim TempFolderPath As String = New String("")
        Dim OutputFilePathString As String = New String("")
        Dim CompressedAttachmentsFilePathString As String = New String("")
        Dim NewCompressedAttachmentPathString As String = String.Empty
        Dim CompressionModeString As String = New String("")
        Dim EncryptCompleteString As String = String.Empty
        Dim CompressEncryptFileObject As CompressEncryptClass = Nothing
        Dim EncryptFileObject As CompressEncryptClass = Nothing
        Dim MailItemObect As Microsoft.Office.Interop.Outlook.MailItem
        Dim I As Integer

        Try

            'Check whether an attachment is open.
            If AreAttachmentsOpen().Equals(True) Then
                CompressAttachments = ATTACHMENTS_ARE_OPEN
                Throw New StuffItException("Attachments are already opened")
            End If

            'Get active mail item object.
            MailItemObect = GlobalData.OutlookApplicationObject.ActiveInspector.CurrentItem


            'Set the output path.
            TempFolderPath = GetTempDir() & "StuffItOL"

            'Check whether there is at least one file to compress.
            If GlobalData.AttachmentsCollection.Count > 0 Then
                ' StuffItOL is created only when there is something to compress.
                Directory.CreateDirectory(TempFolderPath)
            Else
                'End custom error
                CompressAttachments = 0
                Throw New StuffItException("No attachments are present to compress")
            End If

            'Ensure the temporal directory exist, without files left there by an earlier message
            If Directory.Exists(GlobalData.TEMP_STUFFIT_FILES_PATH) Then Directory.Delete(GlobalData.TEMP_STUFFIT_FILES_PATH, True)
            Directory.CreateDirectory(GlobalData.TEMP_STUFFIT_FILES_PATH)
            'Loop through the collection for each selected attachment file name.
            For I = 1 To GlobalData.AttachmentsCollection.Count
                'Get the current attachment name
                SourceAttachmentName = CStr(GlobalData.AttachmentsCollection(I))
                'The location of the file as set in the attachments collection. If the attachment is...
                'already saved on the system the combinatio of the path and filename will be used
                SourceAttachmentPath = GlobalData.OutlookAttachmentsPathString & SourceAttachmentName

                'If the attachment is not already saved in the system...
                If Dir(SourceAttachmentPath, FileAttribute.Normal).Equals("") Then
                    ' Falls back to StuffItOL, where FileQualifiesToGoIntoCollection saved
                    ' attachments not found in Outlook's folder.
                    SourceAttachmentPath = TempFolderPath & "\" & SourceAttachmentName
                End If
                'Copy the source attachment to a temp stuffit  directory
                FileCopy(SourceAttachmentPath, GlobalData.TEMP_STUFFIT_FILES_PATH & "\" & SourceAttachmentName)

            Next


            'Set the output compressed file name.
            CompressedAttachmentsFilePathString = TempFolderPath & "\" & SourceAttachmentName

            'The output compression format
            If GlobalData.ApplicationSettingObject.CompressionMode.ToUpper.Equals("SITX") Then
                'Set the output file path
                CompressedAttachmentsFilePathString += ".sitx"
                ' Any mode other than "SITX", case-insensitive, produces a ZIP.
                CompressionModeString = "SITX"
            Else
                'Set the output file path
                CompressedAttachmentsFilePathString += ".zip"
                CompressionModeString = "ZIP"
            End If

            'Check whether file already exists
            If DoesFileExist(SourceAttachmentPath).Equals(True) Then

                '...1.0.3253 duplicating attachemnt name for file and files out puts
                Dim FilesPath As String = GlobalData.TEMP_STUFFIT_FILES_PATH & "\"

                ' Reached only when the last attachment's source file exists; otherwise nothing is
                ' packed or attached and only cleanup runs. With DonotPromptBoolean set, the
                ' password dialog appears only when AlwaysAskPassword is "1" and EncryptionBoolean
                ' is True; otherwise EncryptionBoolean alone decides.
                If GlobalData.DonotPromptBoolean.Equals(True) Then
                    If Convert.ToString(GlobalData.ApplicationSettingObject.AlwaysAskPassword) = "1" Then
                        If GlobalData.EncryptionBoolean.Equals(True) Then
                            ' FilesPath is the whole copy folder, so every file copied above goes
                            ' into the one archive. Encrypt returns an empty string when the
                            ' dialog is canceled.
                            EncryptFileObject = New CompressEncryptClass(FilesPath, CompressedAttachmentsFilePathString, CompressionModeString, "")
                            EncryptCompleteString = EncryptFileObject.Encrypt()

                            NewCompressedAttachmentPathString = GlobalData.OutlookAttachmentsPathString & SourceAttachmentName
                            ' Deletes any file named like the last attachment from Outlook's
                            ' attachment folder; every branch below repeats this.
                            If IO.File.Exists(NewCompressedAttachmentPathString) Then IO.File.Delete(NewCompressedAttachmentPathString)

                            'We call compress if the cancel button was pressed in the Encrypt dialog.
                            If EncryptCompleteString = "" Then
                                MessageBox.Show("You have not entered a password." & Environment.NewLine & " The email attachment(s) will be sent without being encrypted.", "StuffIt Plugins for Microsoft Office", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ' Falls back to plain compression into the same output path.
                                CompressEncryptFileObject = New CompressEncryptClass(FilesPath, CompressedAttachmentsFilePathString, CompressionModeString, "")
                                EncryptCompleteString = CompressEncryptFileObject.Compress()

                                NewCompressedAttachmentPathString = GlobalData.OutlookAttachmentsPathString & SourceAttachmentName
                                If IO.File.Exists(NewCompressedAttachmentPathString) Then IO.File.Delete(NewCompressedAttachmentPathString)
                            End If

                        Else
                            'Compress files without being encrypted
                            CompressEncryptFileObject = New CompressEncryptClass(FilesPath, CompressedAttachmentsFilePathString, CompressionModeString, "")
                            CompressEncryptFileObject.Compress()

                            NewCompressedAttachmentPathString = GlobalData.OutlookAttachmentsPathString & SourceAttachmentName
                            If IO.File.Exists(NewCompressedAttachmentPathString) Then IO.File.Delete(NewCompressedAttachmentPathString)
                        End If
                    Else
                        'Compress files without being encrypted
                        CompressEncryptFileObject = New CompressEncryptClass(FilesPath, CompressedAttachmentsFilePathString, CompressionModeString, "")
                        CompressEncryptFileObject.Compress()

                        NewCompressedAttachmentPathString = GlobalData.OutlookAttachmentsPathString & SourceAttachmentName
                        If IO.File.Exists(NewCompressedAttachmentPathString) Then IO.File.Delete(NewCompressedAttachmentPathString)
                    End If
                Else
                    'Display the encrypt/comrpess dialog sequence
                    If GlobalData.EncryptionBoolean.Equals(True) Then

                        'Set compression & encryption parameters
                        EncryptFileObject = New CompressEncryptClass(FilesPath, CompressedAttachmentsFilePathString, CompressionModeString, "")
                        EncryptCompleteString = EncryptFileObject.Encrypt()

                        NewCompressedAttachmentPathString = GlobalData.OutlookAttachmentsPathString & SourceAttachmentName
                        If IO.File.Exists(NewCompressedAttachmentPathString) Then IO.File.Delete(NewCompressedAttachmentPathString)

                        'We call compress if the cancel button was pressed in the Encrypt dialog.
                        If EncryptCompleteString = "" Then
                            MessageBox.Show("You have not entered a password." & Environment.NewLine & "The email attachment(s) will be sent without being encrypted.", "StuffIt Plugins for Microsoft Office", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            CompressEncryptFileObject = New CompressEncryptClass(FilesPath, CompressedAttachmentsFilePathString, CompressionModeString, "")
                            EncryptCompleteString = CompressEncryptFileObject.Compress()

                            NewCompressedAttachmentPathString = GlobalData.OutlookAttachmentsPathString & SourceAttachmentName
                            If IO.File.Exists(NewCompressedAttachmentPathString) Then IO.File.Delete(NewCompressedAttachmentPathString)
                        End If
                    Else
                        'Compress files without being encrypted
                        CompressEncryptFileObject = New CompressEncryptClass(FilesPath, CompressedAttachmentsFilePathString, CompressionModeString, "")
                        CompressEncryptFileObject.Compress()

                        NewCompressedAttachmentPathString = GlobalData.OutlookAttachmentsPathString & SourceAttachmentName
                        If IO.File.Exists(NewCompressedAttachmentPathString) Then IO.File.Delete(NewCompressedAttachmentPathString)
                    End If
                End If
                'Set the default encryption option to false.
                GlobalData.EncryptionBoolean = False

                'Attach the files
                If AttachFile(CompressedAttachmentsFilePathString).Equals(True) Then
                    'Remove selected files that were attached
                    If DoesFileExist(CompressedAttachmentsFilePathString).Equals(True) Then
                        ' Each original is matched on the message by its stripped name; only the
                        ' first attachment with that name is removed.
                        For I = 1 To GlobalData.AttachmentsCollection.Count
                            'Get the current file name and path
                            SourceAttachmentName = CStr(GlobalData.AttachmentsCollection(I))
                            SourceAttachmentPath = GlobalData.OutlookAttachmentsPathString & SourceAttachmentName
                            'Remove the file from the attachments collection
                            If RemoveAttachment(SourceAttachmentName).Equals(True) Then
                            End If
                        Next
                    End If
                End If
            End If

            'Clean up the deleted files (whatever they may be)
            SourceAttachmentName = ""
            SourceAttachmentPath = ""
            TempFolderPath = ""
            CompressedAttachmentsFilePathString = ""
            Try
                ' Both temp folders are deleted recursively, StuffItOL first; if that throws, the
                ' catch skips the second and its files stay in place.
                If Not Dir(GetTempDir() & "StuffItOL", FileAttribute.Directory).Equals("") Then
                    IO.Directory.Delete(GetTempDir() & "StuffItOL\", True)
                    IO.Directory.Delete(GlobalData.TEMP_STUFFIT_FILES_PATH & "\", True)
                End If
            Catch ex As Exception
            End Try
            'Check whether mail item was saved before removing attachments
            If MailItemObect.Saved.Equals(True) Then
                ' Unsaved items keep their uncompressed attachments here.
                RemoveUncompressedAttachments()
            End If
            'Return result to caller
            Return SUCCESS
        Catch ex As Exception
            ' Every exception, including the two raised above, lands here, so each failure path
            ' returns FAILURE and only the normal path returns SUCCESS.
            CompressAttachments = FAILURE
            ' Exceptions whose Source is "StuffItOutlookAddin" are not shown to the user.
            If Not ex.Source.Equals("StuffItOutlookAddin") Then
                MsgBox(ex.Message, MsgBoxStyle.Critical, "StuffIt Plugins for Microsoft Office")
            End If
        Finally
            MailItemObect = Nothing
        End Try
    End Function


    'Checks whether there are already opened attachments.
    Public Function AreAttachmentsOpen() As Boolean
        Dim I As Integer    'Looping variable
        Try
            For I = 1 To GlobalData.AttachmentsCollection.Count
                'Initialize result
                AreAttachmentsOpen = False
            Next
        Catch ex As Exception
            AreAttachmentsOpen = False
        End Try
    End Function

    'Attaches a file to the active email message
    Public Function AttachFile(ByVal FilePathString As String) As Boolean
        Dim MailItemObect As Microsoft.Office.Interop.Outlook.MailItem 'Outlook MailItem object

        Try
            'Initialize objects
            MailItemObect = GlobalData.OutlookApplicationObject.ActiveInspector.CurrentItem
            ' Count + 1 appends after the last existing attachment; type 1 is olByValue, which
            ' embeds a copy of the file.
            Dim AttachmentPosition As Integer
            'Get the next position to insert the attachment at
            AttachmentPosition = MailItemObect.Attachments.Count + 1
            'Insert the attachment
            MailItemObect.Attachments.Add(FilePathString, 1, AttachmentPosition)
            'Return results
            AttachFile = True
        Catch ex As Exception
            AttachFile = False
        Finally
            MailItemObect = Nothing
        End Try
    End Function

#Region "Private Subs and Functions"


    'Get the version of Outlook installed
    Private Function GetOutlookVersion() As String
        Dim RegistryKeyValueString As String   'Key value
        Dim ValuesArray As Array 'Array containing key value elements

        Try
            ' Reads the default value of CurVer, e.g. "Outlook.Application.12": splitting on "."
            ' gives "Outlook", "Application", "12", and index 2 becomes "12.0". A value with fewer
            ' than three parts, including the "0" returned for a missing value, throws on index 2
            ' and returns "".
            RegistryKeyValueString = GetRegistryKeyValue("HKEY_CLASSES_ROOT", "Outlook.Application\CurVer", "")
            ValuesArray = RegistryKeyValueString.Split(".", 4, StringSplitOptions.None)
            If UBound(ValuesArray, 1) <> -1 Then
                ValuesArray(2) = ValuesArray(2) & ".0"
                Return ValuesArray(2)
            Else
                Return ""
            End If
        Catch ex As Exception
            Err.Clear()
            Return ""
        End Try
    End Function


    'Removes a specified attachment from an active email message
    Private Function RemoveAttachment(ByVal FilePathString As String) As Boolean
        Dim MailItemObect As Microsoft.Office.Interop.Outlook.MailItem 'Outlook MailItem object
        Dim AttachmentsObect As Microsoft.Office.Interop.Outlook.Attachments  'Attachments collection object
        Dim AttachmentObect As Microsoft.Office.Interop.Outlook.Attachment 'Attachment object
        Dim I As Integer    'Loop variable
        Dim FileNameString As String   'Attachment file name
        Dim FilePathWithoutFileNameString As String    'Attachment file path

        Try
            ' Keeps the part after the last "\", e.g. "C:\a\b.txt": length 10, last "\" at 5,
            ' Right(…, 5) gives "b.txt". Without a "\" the whole string is kept.
            FilePathWithoutFileNameString = Right(FilePathString, FilePathString.Length - InStrRev(FilePathString, "\"))
            'Initialize objects
            MailItemObect = GlobalData.OutlookApplicationObject.ActiveInspector.CurrentItem
            AttachmentsObect = MailItemObect.Attachments
            'Enumerate attachments
            For I = 1 To AttachmentsObect.Count
                AttachmentObect = AttachmentsObect.Item(I)
                FileNameString = ReplaceSpecialCharactersInFileName(AttachmentObect.FileName)
                ' Case-insensitive; returns after the first match, False when nothing matches.
                If FileNameString.ToUpper.Equals(FilePathWithoutFileNameString.ToUpper) Then
                    'Remove the attachment
                    AttachmentObect.Delete()
                    Return True
                End If
                RemoveAttachment = False
            Next
        Catch ex As Exception
            RemoveAttachment = False
        Finally
            MailItemObect = Nothing
            AttachmentsObect = Nothing
            AttachmentObect = Nothing
        End Try
    End Function


    'Removes uncompressed attachents form an active email message
    Private Function RemoveUncompressedAttachments() As Boolean
        Dim AttachmentObect As Microsoft.Office.Interop.Outlook.Attachment 'Attachment object
        Dim AttachmentsObect As Microsoft.Office.Interop.Outlook.Attachments  'Attachments collection object
        Dim I As Integer    'Looping variable
        Dim FileNameString As String   'File name string
        Dim FilePathString As String   'File path string
        Dim MailItemObect As Microsoft.Office.Interop.Outlook.MailItem 'MS Outlook mail item object

        Try

            'Initialize objects
            MailItemObect = GlobalData.OutlookApplicationObject.ActiveInspector.CurrentItem
            AttachmentsObect = MailItemObect.Attachments
            'Enumerate attachments, from the last, so that a deletion moves none still to come
            For I = AttachmentsObect.Count To 1 Step -1
                AttachmentObect = AttachmentsObect.Item(I)
                FileNameString = ReplaceSpecialCharactersInFileName(AttachmentObect.FileName)
                'Ensure file exists
                If DoesFileExist(GlobalData.OutlookAttachmentsPathString & FileNameString).Equals(False) Or FileIsCompressedFile(FileNameString).Equals(True) Then
                    Continue For
                Else
                    'Return results
                    If DoesFileExist(GlobalData.OutlookAttachmentsPathString & FileNameString).Equals(True) Then
                        'Remove the file
                        AttachmentObect.Delete()
                        RemoveUncompressedAttachments = True

                    End If
                    RemoveUncompressedAttachments = False
                End If
            Next
        Catch ex As Exception
            RemoveUncompressedAttachments = False
        Finally
            MailItemObect = Nothing
            AttachmentsObect = Nothing
            AttachmentObect = Nothing
        End Try
    End Function

    'Replaces the following characters "[]&+=," from a file name so as make 
    'file availbale for opening in MS Outlook
    Private Function ReplaceSpecialCharactersInFileName(ByVal FileNameString As String) As String
        ' Characters are removed, not replaced: "a[1],b.txt" becomes "a1b.txt". Names differing
        ' only in these characters become equal.
        FileNameString = FileNameString.Replace("[", "")
        FileNameString = FileNameString.Replace("]", "")
        FileNameString = FileNameString.Replace("&", "")
        FileNameString = FileNameString.Replace("+", "")
        FileNameString = FileNameString.Replace("=", "")
        FileNameString = FileNameString.Replace(",", "")
        Return FileNameString
    End Function


#End Region

End Class
