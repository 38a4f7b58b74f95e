Imports Microsoft.Win32
Imports SELVEREN.Library.Debug
Imports SELVEREN.Library.Registry.ApplicationSetting

Public Class AddinTests

    <Fact>
    Public Sub StartAndStopShowDefaultSetAsEmptyBoxAndLogTheSession()
        ' Host's constructor deletes the add-in's settings tree and makes a fresh temporary folder
        ' the current directory. That is why the log must name host.WorkFolder and why the SetID
        ' box starts empty.
        Dim host As New Host()
        host.Run()
        Assert.Contains("SetID box: ", host.Lines)
        Dim log As String() = IO.File.ReadAllLines(ApplicationLog.FilePath)
        Assert.Contains(log, Function(line) line.EndsWith("<< JSSHEET START >>"))
        Assert.Contains(log, Function(line) line.EndsWith("Current Directory: " & host.WorkFolder))
        ' The stop marker must be the log's very last line, so nothing may be logged after the
        ' session ends.
        Assert.EndsWith("<< JSSHEET STOP >>", log.Last())
    End Sub

    <Fact>
    Public Sub StartWithLoggingOffDeletesTheLog()
        Dim host As New Host()
        ' Logging is switched off and an old log is planted before the run, so the assertion
        ' proves the run deletes the log rather than just not writing to it.
        Save(RegistryPath.ToolSetRegistry, RegistryValue.LoggingEnabled, "False")
        IO.File.WriteAllText(ApplicationLog.FilePath, "old session")
        host.Run()
        Assert.False(IO.File.Exists(ApplicationLog.FilePath))
    End Sub

    <Fact>
    Public Sub RegisterWritesTheAddinKeyAndUnregisterRemovesIt()
        Dim host As New Host()
        host.Run("register")
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(ExcelHost.AddinKey)
            Assert.Equal("JSSheet", key.GetValue("FriendlyName"))
            ' LoadBehavior 3 is Office's value for an add-in that loads at startup.
            Assert.Equal(3, key.GetValue("LoadBehavior"))
        End Using
        host.Run("unregister")
        Assert.Null(Registry.CurrentUser.OpenSubKey(ExcelHost.AddinKey))
    End Sub

    <Fact>
    Public Sub TypedSetIDIsSavedAndShownAtNextStart()
        Dim host As New Host()
        host.Run("type:12345678")
        ' This run has no actions and no new Host clears the settings in between, so the box it
        ' reports can only come from what the first run saved.
        host.Run()
        Assert.Equal("SetID box: 12345678", host.Lines.Last(Function(line) line.StartsWith("SetID box")))
    End Sub

    <Fact>
    Public Sub RejectedSetIDShowsItsErrorAndTheBoxReturnsToTheStoredID()
        Dim host As New Host()
        Save(RegistryPath.PreferencesExport, RegistryValue.PreferencesExportDefaultOutputSet, "12345678")
        ' The three IDs fail three different checks in turn: seven characters, a leading zero and
        ' a leading F. Each gives its own dialog, and none of them replaces the stored 12345678.
        host.Run("type:1234567", "type:01234567", "type:F1234567")
        Assert.Equal({"JSSheet: Error Saving Preferences: Output SetID must be 8 characters.",
                      "JSSheet: Error Saving Preferences: Output SetID cannot start with a ""0"" character.",
                      "JSSheet: Error Saving Preferences: Output SetID cannot start with an ""F"" character."}, host.Dialogs)
        Assert.Contains("SetID box: 12345678", host.Lines)
        Assert.Equal("12345678", Load(RegistryPath.PreferencesExport, RegistryValue.PreferencesExportDefaultOutputSet))
    End Sub

    <Fact>
    Public Sub EmptyOrBlankSetIDBoxSavesTheDefaultSet()
        For Each text As String In {"", "   "}
            ' Each pass needs its own Host so the settings are reset and the pass starts from the
            ' saved 12345678.
            Dim host As New Host()
            Save(RegistryPath.PreferencesExport, RegistryValue.PreferencesExportDefaultOutputSet, "12345678")
            host.Run("type:" & text)
            ' Both an empty and an all-space box store 00000010 rather than the typed text, yet
            ' the box shows empty at the next start.
            Assert.Equal("00000010", Load(RegistryPath.PreferencesExport, RegistryValue.PreferencesExportDefaultOutputSet))
            host.Run()
            Assert.Equal("SetID box: ", host.Lines.Last(Function(line) line.StartsWith("SetID box")))
        Next
    End Sub

    <Fact>
    Public Sub StopDuringAReportLeavesThePartlyWrittenSheet()
        For Each stopInput As String In {"key:Ctrl+Q@run", "click:Stop Execution@run"}
            ' Both stop inputs must end the Range report partway. A4 of the first column is
            ' written, while J1, the last column a full Range sheet fills, stays empty, and the
            ' status bar is left as an empty string.
            Dim excelApp = New Host().Run(stopInput, "click:Range")
            Assert.Equal("Bullish", excelApp.ActiveSheet.Range("A4").Value)
            Assert.Null(excelApp.ActiveSheet.Range("J1").Value)
            Assert.Equal("", excelApp.StatusBar)
        Next
    End Sub

    <Fact>
    Public Sub Message2025DisablesTheRibbonButStopExecutionAnd2026EnablesIt()
        Dim host As New Host()
        ' After message 2025, ribbon clicks other than Stop Execution are reported as refused, and
        ' the workbook keeps its single sheet because no report ran.
        Dim excelApp = host.Run("message:2025", "click:Trader Sheet Essential", "click:Help", "click:Stop Execution")
        Assert.Contains("Refused: Trader Sheet Essential is disabled", host.Lines)
        Assert.Contains("Refused: Help is disabled", host.Lines)
        Assert.DoesNotContain("Refused: Stop Execution is disabled", host.Lines)
        Assert.Equal(1, excelApp.ActiveWorkbook.Worksheets.Count)
        ' In this second run of the same Host, 2026 after 2025 enables the ribbon again: the
        ' report adds a second sheet and the last Disabled line names nothing.
        excelApp = host.Run("message:2025", "message:2026", "click:Trader Sheet Essential")
        Assert.Equal("Disabled: ", host.Lines.Last())
        Assert.Equal(2, excelApp.ActiveWorkbook.Worksheets.Count)
    End Sub

End Class
