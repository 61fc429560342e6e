Imports Ionic.Zip
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Win32
Imports StuffItOutlookAddin

<Collection("Outlook add-in")>
Public Class ConnectTests

    ''' <summary>
    ''' These libc calls let NativeOutput point file descriptor 1 at a file and back again, so the
    ''' test sees what native code prints there rather than what goes through the managed Console
    ''' writer.
    ''' </summary>
    Private Declare Function dup Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function dup2 Lib "libc" (ByVal fd As Integer, ByVal fd2 As Integer) As Integer
    Private Declare Function close Lib "libc" (ByVal fd As Integer) As Integer

    ''' <summary>
    ''' What native code writes to standard output (file descriptor 1) while the action runs.
    ''' </summary>
    Private Shared Function NativeOutput(ByVal action As Action) As String
        Dim file As String = Path.GetTempFileName()
        ' dup(1) keeps a second descriptor for the real standard output, so it can be put back
        ' after the action.
        Dim saved As Integer = dup(1)
        Using stream As New FileStream(file, FileMode.Create)
            ' The stream's handle value is used as the descriptor number, and dup2 makes
            ' descriptor 1 write into the temp file.
            dup2(CInt(stream.SafeFileHandle.DangerousGetHandle()), 1)
            Try
                action()
            Finally
                ' Restoring in Finally gives standard output back even when the action throws;
                ' close then frees the saved copy, so each call leaves no extra descriptor open.
                dup2(saved, 1)
                close(saved)
            End Try
        End Using
        ' The file is read only after the Using block has closed the stream and descriptor 1
        ' points at standard output again.
        Return IO.File.ReadAllText(file)
    End Function

    ''' <summary>
    ''' Captions come back in control order, so a test can compare a whole menu against one exact
    ''' array.
    ''' </summary>
    Private Shared Function Captions(ByVal bar As CommandBar) As String()
        Return bar.Controls.Cast(Of CommandBarControl)().Select(Function(c) c.Caption).ToArray()
    End Function

    <Fact>
    Public Sub StartUpAddsTheToolsAndHelpItemsAndReadsOutlooksSettings()
        Dim outlook As ApplicationClass = Start()

        ' The expected Tools array places the add-in's options item directly before "&Options...",
        ' and the Help check only requires the add-in's item to be last.
        Assert.Equal(New String() {"&Send/Receive", "Address &Book...", "Rules and Alerts...", "StuffIt Plugins Options...", "&Options..."}, Captions(outlook.CommandBars("Tools")))
        Assert.Equal("StuffIt Plugins Help", Captions(outlook.CommandBars("Help")).Last())
        ' "11.0" is the version Start gives ApplicationClass, and the expected attachments path
        ' keeps the trailing backslash that Start writes into OutlookSecureTempFolder.
        Assert.Equal("11.0", GlobalData.OLVersionString)
        Assert.Equal(AttachmentFolder & "\", GlobalData.OutlookAttachmentsPathString)
    End Sub

    <Fact>
    Public Sub HelpAsksTheViewerForTheOutlookTopicOfTheHelpFileBesideTheAddIn()
        Dim outlook As ApplicationClass = Start()

        ' The Help item leads to a native help viewer, whose single output line is captured; it
        ' must name the .chm in the test's base directory and the topic that HelpMenuButton_Click
        ' passes.
        Dim output As String = NativeOutput(Sub() outlook.CommandBars("Help").Controls("StuffIt Plugins Help").Execute())

        Assert.Equal("HTML Help: help file " & AppDomain.CurrentDomain.BaseDirectory & "\StuffItPluginHelp.chm, topic Office Plugins/StuffIt for Outlook.htm" & vbLf, output)
    End Sub

    <Fact>
    Public Sub ANewMailGetsTheInsertItem()
        Dim outlook As ApplicationClass = Start()

        ' NewMail raises NewInspector, which makes this mail the one the add-in watches; Display
        ' then raises Open, which is where the Insert button is built.
        Dim mail As MailItemClass = outlook.InspectorWindows.NewMail()
        mail.Display()

        Dim insert As CommandBar = CType(outlook.ActiveInspector(), Inspector).CommandBars("Insert")
        ' Index 2 is the slot Before:=2 asks for, and the short caption is used because the
        ' version does not start with "12.0".
        Assert.Equal("File as Compressed &Attachment", insert.Controls(2).Caption)
        Assert.Equal("InsertFileMenuTag", insert.Controls(2).Tag)
        ' Single fails if the Open handler left two buttons with the tag.
        Assert.Single(insert.Controls.Cast(Of CommandBarControl)().Where(Function(c) c.Tag = "InsertFileMenuTag"))
    End Sub

    <Fact>
    Public Sub TheInsertItemAttachesAnArchiveOfTheChosenFile()
        Dim outlook As ApplicationClass = Start()
        Dim mail As MailItemClass = outlook.InspectorWindows.NewMail()
        Dim report As String = NewFile("report.txt", "Quarterly figures")

        ' The click opens a modal file dialog; the handler types the path into the editable combo
        ' box, not the DropDownList one, and presses Open.
        WithWindows(Sub() CType(outlook.ActiveInspector(), Inspector).CommandBars("Insert").Controls("File as Compressed &Attachment").Execute(),
                    Sub(window)
                        window.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = report
                        window.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                    End Sub)

        ' Attachments are 1-based; the .sitx name follows the CompressionMode "SITX" that Start
        ' writes, yet the content is read as a zip archive.
        Dim archive As AttachmentClass = CType(mail.Attachments.Item(1), AttachmentClass)
        Assert.Equal("report.txt.sitx", archive.FileName)
        Using zip As ZipFile = ZipFile.Read(New MemoryStream(archive.Content))
            Assert.Equal(New String() {"report.txt"}, zip.EntryFileNames.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub OptionsChecksNewExtensionsAndSavesTheJoinedList()
        Dim outlook As ApplicationClass = Start()
        ' Every window that is not the Options form is treated as a message box: its text is kept
        ' and it is closed so the dialog can go on.
        Dim messages As New List(Of String)()

        WithWindows(Sub() outlook.CommandBars("Tools").Controls("StuffIt Plugins Options...").Execute(),
                    Sub(window)
                        If Not TypeOf window Is Options Then
                            messages.Add(MessageText(window))
                            window.Close()
                            Return
                        End If
                        ' "" gives the no-type message, "a*b" the invalid one, ".ZIP" clashes with
                        ' .zip regardless of case, "doc" is added as .doc and "DOC" then clashes
                        ' with it, so four messages in all.
                        For Each extension As String In New String() {"", "a*b", ".ZIP", "doc", "DOC"}
                            window.Controls.Find("ExtensionTextBox", True).Single().Text = extension
                            Click(window, "AddButton")
                        Next
                        Dim list = CType(window.Controls.Find("FileTypeListBox", True).Single(), ListBox)
                        ' .rar is removed and re-added with no message, so the duplicate check
                        ' uses the dialog's current list, not the saved one.
                        list.SetSelected(list.Items.IndexOf(".rar"), True)
                        Click(window, "RemoveButton")
                        ' Removed in this dialog, so it may come back.
                        window.Controls.Find("ExtensionTextBox", True).Single().Text = "rar"
                        Click(window, "AddButton")
                        Click(window, "OKButton")
                    End Sub)

        Assert.Equal(4, messages.Count)
        Assert.StartsWith("No File Type was entered", messages(0))
        Assert.StartsWith("Please enter a valid file extension", messages(1))
        Assert.StartsWith("The specified extension already exists", messages(2))
        Assert.StartsWith("The specified extension already exists", messages(3))
        ' The saved value is the dot-prefixed, lower-case list in sorted order, joined by
        ' semicolons.
        Assert.Equal(".doc;.rar;.sitx;.zip", Registry.CurrentUser.OpenSubKey("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options").GetValue("Extensions"))
    End Sub

    <Fact>
    Public Sub OptionsCancelClosesTheDialogAndSavesNothing()
        Dim outlook As ApplicationClass = Start()

        WithWindows(Sub() outlook.CommandBars("Tools").Controls("StuffIt Plugins Options...").Execute(),
                    Sub(window)
                        ' ZIP is chosen and then cancelled, so CompressionMode must still be the
                        ' "SITX" that Start wrote.
                        CType(window.Controls.Find("ZipRadioButton", True).Single(), RadioButton).Checked = True
                        Click(window, "CancelOptionsButton")
                    End Sub)

        Assert.Equal("SITX", Registry.CurrentUser.OpenSubKey("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options").GetValue("CompressionMode"))
    End Sub

End Class
