Imports Microsoft.Office.Core
Imports Microsoft.Win32
Imports OfficeStandIn
Imports StuffItOfficePlugIns

Public Class CommandTests

    ''' <summary>
    ''' Toolbar buttons are matched by their resource tag, such as "StuffItSaveFileTag", and menu
    ''' items by caption, so both are compared. First throws when nothing matches, which fails the
    ''' test.
    ''' </summary>
    Private Shared Function Control(ByVal application As OfficeApplication, ByVal bar As String, ByVal caption As String) As CommandBarControl
        Return application.CommandBars(bar).Controls.Cast(Of CommandBarControl)().First(Function(c) c.Caption = caption OrElse c.Tag = caption)
    End Function

    <Fact>
    Public Sub SaveButtonArchivesTheOpenDocumentsAndBacksThemUp()
        ' Each test works in a new random folder under the temp path, so files from earlier runs
        ' cannot satisfy or break the checks.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.WriteAllText(Path.Combine(folder, "memo.doc"), "Memo")
        Dim backup As String = Path.Combine(folder, "backup")
        ' Version "11.0" is not "12.0", so OnStartupComplete builds the command bars and menu
        ' items that Control looks up.
        Dim word As New OfficeApplication("Word", "11.0")
        word.Documents.Open(Path.Combine(folder, "memo.doc"))
        ' The backup folder does not exist yet. The check at the end expects the save to create a
        ' subfolder inside it.
        ConnectTests.Start(word, "EnableBackUp", "True", "BackUpPath", backup, "BackUpPeriod", "30")

        ' Executing the toolbar save button runs SaveFileCommandButton_Click, which reads new
        ' settings from the registry just written. Each window that opens during the click is
        ' handed to the callback.
        WithWindows(Sub() Control(word, "StuffIt Plugins for Microsoft Office", "StuffItSaveFileTag").Execute(), Sub(window)
            Dim fields = window.Controls.OfType(Of TextBox)().ToArray()
            ' Only the save dialog has text boxes. Any other window is closed so the click can
            ' finish.
            If fields.Length > 0 Then
                ' The first box takes the archive name and the second takes the target folder.
                fields(0).Text = "memo archive"
                fields(1).Text = folder
                window.Controls.OfType(Of ComboBox)()(0).SelectedIndex = 0
                window.Controls.OfType(Of ComboBox)()(1).SelectedIndex = 0
                window.Controls.OfType(Of CheckBox)().Single().Checked = False
                window.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
            Else
                window.Close()
            End If
        End Sub)

        ' The archive name typed above gets the .sitx extension and lands in the chosen folder.
        Assert.True(File.Exists(Path.Combine(folder, "memo archive.sitx")))
        ' Single on both calls requires exactly one dated subfolder under backup, holding exactly
        ' one copy of memo.doc.
        Assert.Single(Directory.GetFiles(Directory.GetDirectories(backup).Single(), "memo.doc"))
    End Sub

    <Fact>
    Public Sub OptionsOkRefusesAMissingBackupFolderAndDaysOutOfRangeThenSaves()
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim word As New OfficeApplication("Word", "11.0")
        ' Integrate "False" keeps the separate bar, and the Tools menu item is found by its
        ' caption.
        ConnectTests.Start(word, "EnableBackUp", "True", "MoveFileToBackupFolder", "1", "BackUpPath", folder, "BackUpPeriod", "30", "Integrate", "False")
        Dim messages As New List(Of String)()
        Dim options As Form = Nothing

        WithWindows(Sub() Control(word, "Tools", "StuffIt Plugins Options...").Execute(), Sub(window)
            ' Message boxes have their text recorded and are closed. Returning early means only
            ' the Options form is driven.
            If Not TypeOf window Is Options Then
                messages.Add(MessageText(window))
                window.Close()
                Return
            End If
            options = window
            Dim folderBox = window.Controls.Find("BackupFolderTextBox", True).Single()
            Dim days = window.Controls.Find("DaysNumericUpDown", True).Single()
            ' Four OK attempts follow: an empty folder, a missing folder, 400 days (outside 1 to
            ' 365), and then valid values. Each of the first three should add one message, in the
            ' order checked below.
            folderBox.Text = ""
            Click(window, "OKButton")
            folderBox.Text = "/no/such/folder"
            Click(window, "OKButton")
            folderBox.Text = folder
            days.Text = "400"
            Click(window, "OKButton")
            days.Text = "10"
            Click(window, "OKButton")
            ' A dialog that the last OK leaves open is closed here, so the check below fails instead of hanging.
            If Not window.IsDisposed Then window.Close()
        End Sub)

        Assert.True(options.IsDisposed)
        ' Exactly three messages means the final, valid OK showed none.
        Assert.Equal(3, messages.Count)
        Assert.Equal("Please choose an existing backup folder.", messages(0))
        Assert.Contains("/no/such/folder does not exist", messages(1))
        Assert.Equal("Please enter a backup history between 1 and 365 days.", messages(2))
        ' Reading the key back shows that only the last OK wrote the values, stored as strings.
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options")
        Assert.Equal(folder, key.GetValue("BackUpPath"))
        Assert.Equal("10", key.GetValue("BackUpPeriod"))
    End Sub

    <Fact>
    Public Sub OptionsCancelClosesTheDialogAndSavesNothing()
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim word As New OfficeApplication("Word", "11.0")
        ConnectTests.Start(word, "EnableBackUp", "True", "BackUpPath", folder, "BackUpPeriod", "30")

        WithWindows(Sub() Control(word, "Tools", "StuffIt Plugins Options...").Execute(), Sub(window)
            window.Controls.Find("DaysNumericUpDown", True).Single().Text = "10"
            Click(window, "CancelOptionsButton")
        End Sub)

        ' BackUpPeriod is still the "30" that Start wrote, so Cancel discarded the typed 10.
        Assert.Equal("30", Registry.CurrentUser.OpenSubKey("Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options").GetValue("BackUpPeriod"))
    End Sub

End Class
