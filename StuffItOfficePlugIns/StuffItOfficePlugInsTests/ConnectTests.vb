Imports Microsoft.Office.Core
Imports Microsoft.Win32
Imports OfficeStandIn
Imports StuffItOfficePlugIns

Public Class ConnectTests

    ''' <summary>
    ''' These paths and the bar name match the literals in Connect. OnDisconnection finds the bar by
    ''' exactly this name.
    ''' </summary>
    Private Const OptionsKey As String = "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Options"
    Private Const PluginsKey As String = "Software\PelsaTor\StuffIt Plugins for Microsoft Office\Plugins"
    Private Const BarName As String = "StuffIt Plugins for Microsoft Office"

    ''' <summary>
    ''' The Options key as the installer leaves it, plus the given values, and the add-in started
    ''' in the application as the host example starts it.
    ''' </summary>
    Friend Shared Function Start(ByVal application As OfficeApplication, ByVal ParamArray values() As String) As Connect
        ' Passing False lets a missing key pass without an error. Clearing both keys stops values
        ' such as PluginsVisible or a per-program "False" from leaking in from other tests.
        Registry.CurrentUser.DeleteSubKeyTree(OptionsKey, False)
        Registry.CurrentUser.DeleteSubKeyTree(PluginsKey, False)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(OptionsKey)
            key.SetValue("Install Path", AppDomain.CurrentDomain.BaseDirectory)
            ' Values are read in pairs of name and value. For example, "BackUpPeriod", "30" writes
            ' the string "30". An odd count makes values(i + 1) go out of range.
            For i As Integer = 0 To values.Length - 1 Step 2
                key.SetValue(values(i), values(i + 1))
            Next
        End Using
        Dim addIn As New Connect()
        Dim custom As Array = New Object() {}
        ' With ext_cm_Startup, OnConnection does not call OnStartupComplete, so the next line
        ' calls it the way the host would. Without it, no bars or menus are built.
        addIn.OnConnection(application, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        addIn.OnStartupComplete(custom)
        Return addIn
    End Function

    Private Shared Function Captions(ByVal bar As CommandBar) As String()
        Return bar.Controls.Cast(Of CommandBarControl)().Select(Function(c) c.Caption).ToArray()
    End Function

    <Fact>
    Public Sub StartUpBuildsTheToolbarAndTheMenuItems()
        Dim word As New OfficeApplication("Word", "11.0")
        ' Only the stored value "1" makes the bar visible.
        Start(word, "PluginsVisible", "1")

        Dim bar As CommandBar = word.CommandBars(BarName)
        Assert.True(bar.Visible)
        ' The tags appear in the order of the four CreateAndInitialiseButtonProperties calls.
        Assert.Equal(New String() {"StuffItOpenFileTag", "StuffItSaveFileTag", "StuffItOptionsTag", "StuffItHelpTag"},
                     bar.Controls.Cast(Of CommandBarControl)().Select(Function(c) c.Tag).ToArray())
        ' Each new item sits right after its built-in item, at that item's index + 1. That gives
        ' eight controls, where the untouched File menu has six.
        Assert.Equal(New String() {"&New...", "&Open...", "Open Compressed File...", "&Close", "&Save", "Save as Compressed File...", "Save &As...", "E&xit"}, Captions(word.CommandBars("File")))
        Assert.Equal("StuffIt Plugins Options...", Captions(word.CommandBars("Tools"))(2))
        ' The help item goes in at Count + 1, so it is last.
        Assert.Equal("StuffIt Plugins Help", Captions(word.CommandBars("Help")).Last())
    End Sub

    <Fact>
    Public Sub ThePerProgramSwitchStopsLoading()
        ' Start is not used because it deletes the Plugins key. The switch is written first, and
        ' the add-in is connected by hand.
        Dim excel As New OfficeApplication("Excel", "11.0")
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(PluginsKey)
            key.SetValue("ExcelAddin", "False")
        End Using
        Dim addIn As New Connect()
        Dim custom As Array = New Object() {}
        addIn.OnConnection(excel, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        addIn.OnStartupComplete(custom)

        ' The "Do not load" exception comes from the add-in's own assembly, so OnStartupComplete
        ' only logs it and builds no bar.
        Assert.Throws(Of ArgumentException)(Function() excel.CommandBars(BarName))
        Assert.Equal(6, excel.CommandBars("File").Controls.Count)
        ' GetCustomUI applies the same switch but does not catch the exception.
        Assert.Throws(Of StuffItException)(Function() addIn.GetCustomUI("Microsoft.Excel.Workbook"))
        ' The switch is removed so it cannot stop loading in later tests.
        Registry.CurrentUser.DeleteSubKeyTree(PluginsKey, False)
    End Sub

    <Fact>
    Public Sub IntegrateMovesTheButtonsOntoStandard()
        Dim word As New OfficeApplication("Word", "11.0")
        Start(word, "Integrate", "True")

        Assert.Throws(Of ArgumentException)(Function() word.CommandBars(BarName))
        ' The four buttons follow the four built-ins. Their captions are empty because only the
        ' tooltip and tag are set on them.
        Assert.Equal(New String() {"&New", "&Open...", "&Save", "&Print", "", "", "", ""}, Captions(word.CommandBars("Standard")))
        ' With Integrate set and no PluginsVisible value, the Standard bar keeps its own
        ' visibility.
        Assert.True(word.CommandBars("Standard").Visible)
    End Sub

    <Fact>
    Public Sub EventLogEntriesAreWrittenUnderTheProductsName()
        Assert.True(Logger.WriteToEventLog("StuffIt Plugins started"))
    End Sub

    <Fact>
    Public Sub OnDisconnectionWritesWhetherTheToolbarWasVisible()
        Dim powerPoint As New OfficeApplication("PowerPoint", "11.0")
        Dim addIn As Connect = Start(powerPoint, "PluginsVisible", "1")
        ' Hiding the bar before disconnecting makes OnDisconnection store "0". It then deletes the
        ' bar, which the last check confirms.
        powerPoint.CommandBars(BarName).Visible = False
        Dim custom As Array = New Object() {}

        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)

        Assert.Equal("0", Registry.CurrentUser.OpenSubKey(OptionsKey).GetValue("PluginsVisible"))
        Assert.Throws(Of ArgumentException)(Function() powerPoint.CommandBars(BarName))
    End Sub

    <Fact>
    Public Sub GetCustomUIReturnsTheRibbonWithItsFourCommands()
        ' Version "12.0" skips all command bar work, so the commands come only from the ribbon
        ' XML.
        Dim word As New OfficeApplication("Word", "12.0")
        Dim addIn As Connect = Start(word)

        Dim ribbon As XElement = XElement.Parse(addIn.GetCustomUI("Microsoft.Word.Document"))

        ' The onAction names match Connect's public ribbon handlers, and loadImage names GetImage.
        Assert.Equal(New String() {"OpenEvent", "SaveEvent", "OptionsEvent", "HelpEvent"},
                     ribbon.Descendants().Where(Function(e) e.Name.LocalName = "button").Select(Function(e) CStr(e.Attribute("onAction"))).ToArray())
        Assert.Equal("GetImage", CStr(ribbon.Attribute("loadImage")))
        Assert.Throws(Of ArgumentException)(Function() word.CommandBars(BarName))
    End Sub

    <Fact>
    Public Sub StartUpPrunesOfficeDocumentsOlderThanTheBackupPeriod()
        Dim backup As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        For Each name As String In New String() {"old.doc", "old.txt", "new.xls"}
            File.WriteAllText(Path.Combine(backup, name), name)
        Next
        ' Only old.doc is both older than 30 days and has a pruned extension. old.txt is old but
        ' has the wrong extension, and new.xls is recent.
        File.SetLastAccessTime(Path.Combine(backup, "old.doc"), Date.Now.AddDays(-40))
        File.SetLastAccessTime(Path.Combine(backup, "old.txt"), Date.Now.AddDays(-40))

        Start(New OfficeApplication("Word", "11.0"), "BackUpPath", backup, "BackUpPeriod", "30")

        ' The names are sorted because GetFiles gives no fixed order.
        Assert.Equal(New String() {"new.xls", "old.txt"}, Directory.GetFiles(backup).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
    End Sub

End Class
