Imports SELVEREN.Library.Excel.ExcelModule

Public Class ReportTests

    <Fact>
    Public Sub TraderSheetEssentialWritesTitleArgumentsLegendsAndAColumnPerSymbolOfEveryDate()
        ' Each new Host resets the settings and lays out set 00000010 as local data; its three
        ' dates run from 12/09 to 12/11/2026.
        Dim sheet = New Host().Run("click:Trader Sheet Essential").ActiveSheet
        ' A1 holds the full argument string that Refresh later reads back, with the set and the
        ' data's newest and oldest dates filled in.
        Assert.Equal("-outputView 1 -outputStyle 1 -outputSet 00000010 -dateLatest 12/11/2026 -dateOldest 12/09/2026", sheet.Range("A1").Value)
        Assert.Equal({"Trader Sheet Essential", "12/09/2026 - 12/11/2026"}, {sheet.Range("B1").Value, sheet.Range("A2").Value})
        ' C to N is twelve columns: four symbols times three dates, newest date first. So CD, the
        ' fourth symbol, closes both the first date (F1) and the last (N1), and O1 stays empty.
        Assert.Equal({"ES", "YM", "NQ", "CD", "CD", Nothing}, {sheet.Range("C1").Value, sheet.Range("D1").Value, sheet.Range("E1").Value, sheet.Range("F1").Value, sheet.Range("N1").Value, sheet.Range("O1").Value})
        Assert.Equal({"12/11/2026", "12/09/2026"}, {sheet.Range("C2").Value, sheet.Range("N2").Value})
        Assert.Equal(6047.5, sheet.Range("C3").Value)
        ' # ??/?? is Excel's fraction number format, here expected for view 1's prices.
        Assert.Equal("# ??/??", sheet.Range("C3").NumberFormat)
        ' RGB packs red + 256 × green + 65536 × blue. So green RGB(0, 176, 80) is 45056 + 5242880
        ' = 5287936, red is 255 and yellow is 65535.
        Assert.Equal({RGB(0, 176, 80), RGB(255, 0, 0), RGB(255, 255, 0), RGB(255, 255, 0)}, {sheet.Range("C4").Interior.Color, sheet.Range("C5").Interior.Color, sheet.Range("C6").Interior.Color, sheet.Range("C7").Interior.Color})
        Assert.Equal({"High", 6063.75, 6024.25}, {sheet.Range("A8").Value, sheet.Range("C8").Value, sheet.Range("C9").Value})
        ' C10 is above the high of 6063.75 and is filled red; C14 is below the low of 6024.25 and
        ' is filled green.
        Assert.Equal({6100.25, RGB(255, 0, 0), 5997.0, RGB(0, 176, 80)}, {sheet.Range("C10").Value, sheet.Range("C10").Interior.Color, sheet.Range("C14").Value, sheet.Range("C14").Interior.Color})
        ' The ES header appears again at C36, further down the same column.
        Assert.Equal("ES", sheet.Range("C36").Value)
    End Sub

    <Fact>
    Public Sub TraderSheetCompleteMenuWritesEachNumberFormat()
        ' Each triple is the menu caption, the title expected in B1 and the number format expected
        ' for prices at rows 3, 14 and 19.
        For Each report As String() In {({"Standard Number Format", "Trader Sheet Complete", "# ??/??"}), ({"Whole Number Format", "Trader Sheet Complete Whole", "0"}), ({"Decimal Number Format", "Trader Sheet Complete Decimal", "0.00"})}
            Dim sheet = New Host().Run("click:" & report(0)).ActiveSheet
            Assert.Equal(report(1), sheet.Range("B1").Value)
            Assert.Equal({report(2), report(2), report(2)}, {sheet.Range("C3").NumberFormat, sheet.Range("C14").NumberFormat, sheet.Range("C19").NumberFormat})
            Assert.Equal("Resistance", sheet.Range("A19").Value)
        Next
    End Sub

    <Fact>
    Public Sub AnalystSheetCompleteWritesTheBias()
        Dim sheet = New Host().Run("click:Analyst Sheet Complete").ActiveSheet
        Assert.Equal("Analyst Sheet Complete", sheet.Range("B1").Value)
        ' Bias cells hold numbers: 1 is filled green and 0 yellow.
        Assert.Equal({1, RGB(0, 176, 80), 0, RGB(255, 255, 0)}, {sheet.Range("C48").Value, sheet.Range("C48").Interior.Color, sheet.Range("E48").Value, sheet.Range("E48").Interior.Color})
        Assert.Equal("ES", sheet.Range("C50").Value)
    End Sub

    <Fact>
    Public Sub OverlaysWriteTheirViews()
        ' Each triple is the caption, the title, and the number used for both -outputView and
        ' -outputStyle.
        For Each report As String() In {({"Integration", "Integration Overlay", "6"}), ({"TT", "TT Integration Overlay", "7"}), ({"CQG", "CQG Integration Overlay", "8"})}
            Dim sheet = New Host().Run("click:" & report(0)).ActiveSheet
            Assert.Equal(report(1), sheet.Range("B1").Value)
            Assert.Equal("-outputView " & report(2) & " -outputStyle " & report(2) & " -outputSet 00000010 -dateLatest 12/11/2026 -dateOldest 12/09/2026", sheet.Range("A1").Value)
            Assert.Equal("0.00", sheet.Range("C3").NumberFormat)
            ' Row 50 of column F reaches the fourth symbol, CD, just as F1 does at the top.
            Assert.Equal("CD", sheet.Range("F50").Value)
        Next
    End Sub

    <Fact>
    Public Sub CustomTraderSheetsFilterDatesAndSymbols()
        Dim sheet = New Host().Run("click:Range").ActiveSheet
        ' The Range entry gives eight columns, C to J: four symbols times the two dates 12/11 and
        ' 12/10. So J holds CD on 12/10 and K is empty.
        Assert.Equal({"ES", "12/11/2026", "CD", "12/10/2026", Nothing}, {sheet.Range("C1").Value, sheet.Range("C2").Value, sheet.Range("J1").Value, sheet.Range("J2").Value, sheet.Range("K1").Value})
        ' Date asks for today: refused while the data ends before today, a one-day sheet once it holds today.
        Dim today As String = Date.Today.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture)
        Dim host As New Host()
        ' A refused Date run leaves the single sheet and shows one dialog that lists both bounds,
        ' each line ending in a line break.
        Assert.Equal(1, host.Run("click:Date").ActiveWorkbook.Worksheets.Count)
        Assert.Equal({"JSSheet: -dateLatest " & today & " is outside the data's dates 12/09/2026 to 12/11/2026." & vbCrLf & "-dateOldest " & today & " is outside the data's dates 12/09/2026 to 12/11/2026." & vbCrLf}, host.Dialogs)
        host = New Host()
        Dim indicatorFile As String = IO.Path.Combine(host.WorkFolder, "Data", "Indicator.csv")
        ' Replacing the newest date with today in the local indicator file makes today the data's
        ' newest date, so Date writes one date across four columns, C to F.
        IO.File.WriteAllText(indicatorFile, IO.File.ReadAllText(indicatorFile).Replace("12/11/2026", today))
        sheet = host.Run("click:Date").ActiveSheet
        Assert.EndsWith("-dateLatest " & today & " -dateOldest " & today, sheet.Range("A1").Value)
        Assert.Equal({"CD", today, Nothing}, {sheet.Range("F1").Value, sheet.Range("F2").Value, sheet.Range("G1").Value})
        sheet = New Host().Run("click:Show").ActiveSheet
        ' Show keeps three symbols per date (ES, YM and CD) over three dates: nine columns, C to
        ' K.
        Assert.Equal({"ES", "YM", "CD", "ES", "CD", Nothing}, {sheet.Range("C1").Value, sheet.Range("D1").Value, sheet.Range("E1").Value, sheet.Range("F1").Value, sheet.Range("K1").Value, sheet.Range("L1").Value})
        sheet = New Host().Run("click:Hide").ActiveSheet
        ' Hide keeps ES and CD per date: six columns, C to H.
        Assert.Equal({"ES", "CD", "ES", "CD", Nothing}, {sheet.Range("C1").Value, sheet.Range("D1").Value, sheet.Range("E1").Value, sheet.Range("H1").Value, sheet.Range("I1").Value})
    End Sub

    <Fact>
    Public Sub RefreshRebuildsTheSheetFromItsArguments()
        ' Refresh rebuilds from the edited A1. View 3 is Trader Sheet Complete and style 3 gives
        ' format 0. -symbolHide es removes ES despite the case. With -dateLatest 12/10/2026 only
        ' that date is written, so three symbols fill C to E.
        Dim excelApp = New Host().Run("click:Range", "cell:A1=-outputView 3 -outputStyle 3 -outputSet 00000010 -dateLatest 12/10/2026 -symbolHide es", "click:Refresh")
        Dim sheet = excelApp.ActiveSheet
        ' After Refresh the workbook holds two sheets: Sheet1 and the rebuilt report.
        Assert.Equal(2, excelApp.ActiveWorkbook.Worksheets.Count)
        Assert.Equal("Trader Sheet Complete", sheet.Range("B1").Value)
        Assert.Equal({"YM", "12/10/2026", "0", "CD", Nothing}, {sheet.Range("C1").Value, sheet.Range("C2").Value, sheet.Range("C3").NumberFormat, sheet.Range("E1").Value, sheet.Range("F1").Value})
        ' A sheet name that another sheet has stops the write with Excel's message.
        Dim host As New Host()
        ' The Excel model's Name setter compares names without regard to case, so sheet1 collides
        ' with Sheet1. Its exception message is what the dialog shows.
        host.Run("click:Range", "cell:A1=-outputView 2 -outputSet 00000010 -outputExcelSheet sheet1", "click:Refresh")
        Assert.Equal({"JSSheet: The sheet name sheet1 is already in use."}, host.Dialogs)
    End Sub

    <Fact>
    Public Sub RefreshRefusesMissingUnknownAndInvalidArguments()
        Dim host As New Host()
        ' Five refreshes give five dialogs, in order: A1 still empty, an unknown -colour, seven
        ' bad values at once, a non-numeric -dateRange, and a date outside 12/09 to 12/11/2026.
        host.Run("click:Refresh", "cell:A1=-outputView 2 -colour red", "click:Refresh",
                 "cell:A1=-outputView 9 -outputStyle 0 -dateLatest 13/45/2026 -dateOldest x -dateRange 0 -symbolShow ES;YM -symbolHide ,", "click:Refresh",
                 "cell:A1=-outputView 2 -dateRange abc", "click:Refresh", "cell:A1=-outputView 2 -dateLatest 01/05/2026", "click:Refresh")
        ' -dateRange 0 is reported as not positive while abc is reported as not an integer, so
        ' these are two separate checks.
        Assert.Equal({"JSSheet: No arguments were found in cell A1",
                      "JSSheet: Unrecognized argument(s) found: " & vbCrLf & "-colour",
                      "JSSheet: The following error(s) were found:" & vbCrLf & "-outputView value is invalid" & vbCrLf & "-outputStyle value is invalid" & vbCrLf & "-dateLatest value is invalid" & vbCrLf & "-dateOldest value is invalid" & vbCrLf & "-dateRange is not a positive integer" & vbCrLf & "-symbolShow value is invalid" & vbCrLf & "-symbolHide value is invalid",
                      "JSSheet: The following error(s) were found:" & vbCrLf & "-dateRange is not a valid integer",
                      "JSSheet: -dateLatest 01/05/2026 is outside the data's dates 12/09/2026 to 12/11/2026." & vbCrLf}, host.Dialogs)
    End Sub

    <Fact>
    Public Sub CloseSheetDeletesAReportSheetAndRefusesTheLastSheet()
        Dim host As New Host()
        ' Show adds a report sheet. The first Close Sheet deletes it, and the second is refused
        ' because only Sheet1 is left.
        Dim excelApp = host.Run("click:Show", "click:Close Sheet", "click:Close Sheet")
        Assert.Equal(1, excelApp.ActiveWorkbook.Worksheets.Count)
        Assert.Equal("Sheet1", excelApp.ActiveSheet.Name)
        Assert.Equal({"JSSheet: Cannot delete the last worksheet. At least one worksheet must be present in an Excel workbook."}, host.Dialogs)
        ' A failed delete leaves the sheet and Excel's prompts on.
        host = New Host()
        ' With the structure protected, the Excel model's Remove throws and its message is shown.
        ' The report sheet stays, and DisplayAlerts is back to True.
        excelApp = host.Run("click:Show", "protect", "click:Close Sheet")
        Assert.Equal({2, True}, {excelApp.ActiveWorkbook.Worksheets.Count, excelApp.DisplayAlerts})
        Assert.Equal({"JSSheet: The workbook's structure is protected."}, host.Dialogs)
    End Sub

    <Fact>
    Public Sub ReportsAndRefreshRefuseWhileExcelEditsACell()
        Dim host As New Host()
        ' While Excel is editing a cell, the model's Interactive setter and Goto throw a
        ' COMException. Both the report and the Refresh are refused with one dialog each, no sheet
        ' is added and B1 stays empty.
        Dim excelApp = host.Run("cell:A1=-outputView 2", "edit", "click:Trader Sheet Essential", "click:Refresh")
        Assert.Equal(2, host.Dialogs.Count)
        Assert.All(host.Dialogs, Sub(text) Assert.StartsWith("JSSheet: JSSheet cannot run because Excel is editing a cell.", text))
        Assert.Equal(1, excelApp.ActiveWorkbook.Worksheets.Count)
        Assert.Null(excelApp.ActiveSheet.Range("B1").Value)
    End Sub

    <Fact>
    Public Sub ArgumentStringRoundTripsThroughTheCellParser()
        Dim arguments As String = BuildArgumentString(SELVEREN.GlobalDefine.OutputView.OutputViewStandard, SELVEREN.GlobalDefine.OutputStyle.OutputStyleDecimalMixed, "10000020", "12/11/2026", "12/09/2026", "3", "ES,YM", "YM")
        ' errorMessage starts out non-empty, so the Null check proves that ValidArgumentString
        ' clears it on success.
        Dim errorMessage As String = "old"
        Assert.True(SELVEREN.ExcelFunctions.ValidArgumentString(arguments, SELVEREN.Library.Utilities.Utilities.GetValidArgumentList(), errorMessage))
        Assert.Null(errorMessage)
        ' Both enum values come back as 2, and -outputExcelSheet, which was never set, reads as
        ' Nothing.
        Assert.Equal({"2", "2", "10000020", "12/11/2026", "12/09/2026", "3", "ES,YM", "YM", Nothing},
                     {"-outputView", "-outputStyle", "-outputSet", "-dateLatest", "-dateOldest", "-dateRange", "-symbolShow", "-symbolHide", "-outputExcelSheet"}.Select(Function(name) SELVEREN.ExcelFunctions.GetArgumentFromCell(arguments, name)))
    End Sub

    <Fact>
    Public Sub NextColumnCarriesPastZ()
        ' Columns carry like base-26 numbers with no zero digit: Z becomes AA, AZ becomes BA and
        ' ZZ becomes AAA.
        Assert.Equal({"D", "AA", "BA", "AAA"}, {"C", "Z", "AZ", "ZZ"}.Select(AddressOf NextColumn))
    End Sub

End Class
