Imports Ionic.Zip
Imports Microsoft.Office.Interop.Outlook
Imports StuffItOutlookAddin

<Collection("Outlook add-in")>
Public Class SendTests

    ''' <summary>
    ''' Each file holds "Text of " plus its name, which the encryption test reads back after
    ''' decrypting.
    ''' </summary>
    Private Shared Function MailWith(ByVal outlook As ApplicationClass, ByVal ParamArray files() As String) As MailItemClass
        Dim mail As MailItemClass = outlook.InspectorWindows.NewMail()
        For Each name As String In files
            mail.Attachments.Add(NewFile(name, "Text of " & name))
        Next
        Return mail
    End Function

    ''' <summary>
    ''' Entry names are sorted so the assertion does not depend on the order inside the archive.
    ''' </summary>
    Private Shared Function Entries(ByVal attachment As Attachment) As String()
        Using zip As ZipFile = ZipFile.Read(New MemoryStream(CType(attachment, AttachmentClass).Content))
            Return zip.EntryFileNames.OrderBy(Function(n) n).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub SendingPacksTheAttachmentsIntoOneArchiveInPlaceOfTheOriginals()
        ' AlwaysCompressFiles "1" with ZIP mode packs the attachments on send without asking.
        Dim outlook As ApplicationClass = Start("AlwaysCompressFiles", "1", "CompressionMode", "ZIP")
        Dim mail As MailItemClass = MailWith(outlook, "notes.txt", "plan.doc", "old.zip")
        ' A file left in the copy folder by an earlier message that failed.
        Directory.CreateDirectory(GlobalData.TEMP_STUFFIT_FILES_PATH)
        ' This leftover file must not reach the archive; the expected entries name only the mail's
        ' two files.
        File.WriteAllText(Path.Combine(GlobalData.TEMP_STUFFIT_FILES_PATH, "other.txt"), "Another mail's")

        ' The add-in's dialog disables the host's window while it is open, and gives it back when
        ' it closes, also when OK is pressed for the user before it is shown.
        Using host As New Form()
            host.Show()
            Assert.True(mail.SendMail())
            Assert.True(host.Enabled)
        End Using

        ' old.zip matches .zip in the extensions list and stays as it is, while the other two are
        ' replaced by a single archive, here plan.doc.zip.
        Assert.Equal(New String() {"old.zip", "plan.doc.zip"}, Names(mail).OrderBy(Function(n) n).ToArray())
        Assert.Equal(New String() {"notes.txt", "plan.doc"}, Entries(mail.Attachments.Cast(Of Attachment)().First(Function(a) a.FileName = "plan.doc.zip")))
    End Sub

    <Fact>
    Public Sub CompressedFilesAreKnownByTheExtensionsListAndNotCounted()
        ' With ".rar;.SITX" the match ignores case, and .zip is no longer counted because the list
        ' leaves it out.
        Dim outlook As ApplicationClass = Start("Extensions", ".rar;.SITX")
        MailWith(outlook, "a.txt", "b.sitx", "c.rar", "d.rar.txt")

        Assert.True(GlobalFunctions.FileIsCompressedFile("archive.sitx"))
        Assert.True(GlobalFunctions.FileIsCompressedFile("ARCHIVE.RAR"))
        Assert.False(GlobalFunctions.FileIsCompressedFile("archive.zip"))
        ' A bare "rar" is not a compressed file.
        Assert.False(GlobalFunctions.FileIsCompressedFile("rar"))
        ' Only a.txt and d.rar.txt are counted, so it is the final extension that decides, and the
        ' collection keeps attachment order.
        Assert.Equal(2, GlobalData.MailItemHandlerObject.GetAttachmentCount())
        Assert.Equal(New Object() {"a.txt", "d.rar.txt"}, GlobalData.AttachmentsCollection.Cast(Of Object)().ToArray())
    End Sub

    <Fact>
    Public Sub NothingIsCompressedWhenTheOptionIsOff()
        ' With CompressAttachments "0" the Send handler shows no dialog, so the attachment goes
        ' out under its own name.
        Dim outlook As ApplicationClass = Start("CompressAttachments", "0")
        Dim mail As MailItemClass = MailWith(outlook, "a.txt")

        Assert.True(mail.SendMail())

        Assert.Equal(New String() {"a.txt"}, Names(mail))
    End Sub

    <Fact>
    Public Sub EncryptionUsesThePasswordGivenAndFallsBackToPlainWhenThePromptIsCancelled()
        Dim outlook As ApplicationClass = Start("AlwaysCompressFiles", "1", "AskForPassword", "1", "AlwaysAskPassword", "1")
        Dim mail As MailItemClass = MailWith(outlook, "secret.txt")

        WithWindows(Sub() mail.SendMail(), Sub(window)
                                               ' Only the password prompt is handled; any other
                                               ' window that opens is left alone.
                                               If Not window.Text.StartsWith("Password for") Then Return
                                               window.Controls.OfType(Of TextBox)().Single().Text = "s3cret"
                                               window.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                           End Sub)

        Dim archive As AttachmentClass = CType(mail.Attachments.Item(1), AttachmentClass)
        Assert.Equal("secret.txt.sitx", archive.FileName)
        Using zip As ZipFile = ZipFile.Read(New MemoryStream(archive.Content))
            Assert.True(zip("secret.txt").UsesEncryption)
            Dim text As New MemoryStream()
            zip("secret.txt").ExtractWithPassword(text, "s3cret")
            Assert.Equal("Text of secret.txt", System.Text.Encoding.UTF8.GetString(text.ToArray()))
        End Using

        ' A second mail on the same Outlook instance checks the cancel path: a message box warns
        ' of the missing password, and the archive is still built, only without encryption.
        Dim second As MailItemClass = MailWith(outlook, "other.txt")
        Dim message As String = Nothing
        WithWindows(Sub() second.SendMail(), Sub(window)
                                                 If window.Text.StartsWith("Password for") Then
                                                     window.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick()
                                                 Else
                                                     message = MessageText(window)
                                                     window.Close()
                                                 End If
                                             End Sub)

        Assert.StartsWith("You have not entered a password.", message)
        Using zip As ZipFile = ZipFile.Read(New MemoryStream(CType(second.Attachments.Item(1), AttachmentClass).Content))
            Assert.False(zip("other.txt").UsesEncryption)
        End Using
    End Sub

End Class
