' Builds report worksheets in Excel from market indicator and price map data, and provides helpers
' for argument strings, edit-mode checks and sheet housekeeping. CreateExcelSheet is the entry
' point. It sets the shared JSSheetIsRunning flag, then calls LoadMarketData to fill a
' MarketIndicator and a MarketPriceMap from local CSV files or a login-form download. It then
' validates the dates, filters the symbols and hands everything to WriteExcelSheet, which writes
' the legends and one column per symbol. The same flag lets a run stop between symbols and stops a
' second call from starting while one is active. COM references taken here are released explicitly
' in Finally blocks.
Imports Excel = Microsoft.Office.Interop.Excel

Imports SELVEREN.Data
Imports SELVEREN.Data.Indicator.MarketIndicator
Imports SELVEREN.Data.PriceMap.MarketPriceMap
Imports SELVEREN.Library
Imports SELVEREN.Library.Debug.ApplicationLog
Imports SELVEREN.Library.Excel.ExcelModule
Imports SELVEREN.Library.Registry
Imports SELVEREN.Library.Registry.ApplicationSetting
Imports SELVEREN.Library.Utilities.Utilities

Module ExcelFunctions
    ' Read and set global application settings from the registry
    Public Sub ReadSettingFromRegistry()
        ' Set option to encrypt and save username/password
        Dim saveLoginCredentialsSetting As String = Load(RegistryPath.ToolSetRegistry, RegistryValue.SaveLoginCredentials)
        ' The setting changes only when the registry value is present and non-empty; otherwise
        ' SaveLoginCredentialsSetting keeps whatever value it already held.
        If Not saveLoginCredentialsSetting Is Nothing And saveLoginCredentialsSetting <> "" Then
            ' CBool accepts True or False text and numeric strings, where 0 gives False and any
            ' other number gives True; other text throws InvalidCastException, which this Sub does
            ' not catch.
            ApplicationDefine.SaveLoginCredentialsSetting = CBool(saveLoginCredentialsSetting)
        End If
    End Sub ' ReadSettingFromRegistry

    ' Load market indicator and pricemap data from csv file on server, external, or local
    Public Function LoadMarketData(ByRef marketIndicator As SELVEREN.Data.Indicator.MarketIndicator, _
            ByRef marketPriceMap As SELVEREN.Data.PriceMap.MarketPriceMap, _
            ByRef outputSet As String, _
            Optional ByVal reloadFlag As Boolean = False, _
            Optional ByRef quitFlag As Boolean = False) As Boolean

        ' Declare variables
        Dim downloadTmpDirectory As String = Nothing  ' Used for downloaded indicator/pricemap data
        Dim downloadTmpIndicatorFilename As String = Nothing    ' download tmp data file for indicator
        Dim downloadTmpPriceMapFilename As String = Nothing    ' download tmp data file for pricemap data
        ' downloadData is True only when both files were found on disk in one of the two local
        ' folders. It guards every deletion below, so files read in place are never removed and
        ' only temporary files from the login path can be.
        Dim downloadData As Boolean = False
        Dim setID As String

        ' Initialize variables
        setID = outputSet
        ' A Nothing set ID falls back to the default literal for lookups and filenames; outputSet
        ' itself is written back only by the download branch.
        If setID Is Nothing Then setID = "00000010"

        ' Determine expected name of downloaded set files
        Dim managedToolSet As String = ExpandPath(Load(RegistryPath.ToolSetRegistry, RegistryValue.ManagedToolSet))
        ' Server filenames come from the set ID. The same two names are looked for in the managed
        ' tool set folder and are also given to the login form.
        Dim serverIndicatorFilename As String = CreateServerFilename(setID, "indicator")
        Dim serverPriceMapFilename As String = CreateServerFilename(setID, "pmap")

        ' This start marker goes to the application log. Each later exit either returns a Boolean
        ' or throws a generic exception after logging the original one with WriteException.
        WriteMessage(">> LOADING APPLICATION DATA START", LogEntryType.EventMsg, False)

        ' First, check if a local csv text file exist
        If (IO.File.Exists(".\Data\Indicator.csv") And IO.File.Exists(".\Data\Pmap.csv")) Then
            ' First source: both files in the relative .\Data folder, resolved against the
            ' process's current directory. Both must exist; one file alone is ignored and the next
            ' source is tried.
            WriteMessage("Loading local data files in: " + managedToolSet, LogEntryType.EventMsg, False)
            downloadData = True
            downloadTmpDirectory = ".\Data\"
            downloadTmpIndicatorFilename = "Indicator.csv"
            downloadTmpPriceMapFilename = "Pmap.csv"

            ' Second, check if a local csv text file exist
        ElseIf (IO.File.Exists(managedToolSet & "\" & serverIndicatorFilename) And IO.File.Exists(managedToolSet & "\" & serverPriceMapFilename)) Then
            ' Second source: both set-specific files already present in the managed tool set
            ' folder, read in place under their server names.
            WriteMessage("Loading local data files in: " + managedToolSet, LogEntryType.EventMsg, False)
            downloadData = True
            downloadTmpDirectory = managedToolSet
            downloadTmpIndicatorFilename = serverIndicatorFilename
            downloadTmpPriceMapFilename = serverPriceMapFilename
        Else
            ' Third source: no local pair was found, so the login form is used, with temporary
            ' per-profile filenames in the global download directory. Any exception in this block
            ' is logged and replaced by a generic error, so callers see only that message text.
            Try
                ' Download new set of data
                downloadData = False
                WriteMessage("Loading Set: " + outputSet, LogEntryType.EventMsg, False)
                ' Temporary download location
                downloadTmpDirectory = GlobalDefine.DownloadTmpDirectory
                ' Indicator filename
                downloadTmpIndicatorFilename = CreateTmpFilename(setID, GlobalDefine.ProfileID, "indicator")
                ' PriceMap filename
                downloadTmpPriceMapFilename = CreateTmpFilename(setID, GlobalDefine.ProfileID, "pmap")
                ' Show login form to validate authentication
                Dim loginForm As New SELVEREN.Form.Login.LoginForm(GlobalDefine.ApplicationName.SigmaSheet)
                ' The form is prefilled with the stored username, password and server address.
                ' After a non-quit close they are written back only if SaveLoginCredentialsSetting
                ' is True.
                loginForm.Username = Load(RegistryPath.ToolSetRegistry, RegistryValue.LoginUsername)
                loginForm.Password = Load(RegistryPath.ToolSetRegistry, RegistryValue.LoginPassword)
                loginForm.ServerAddress = Load(RegistryPath.ToolSetRegistry, RegistryValue.ServerAddress)
                loginForm.IndicatorFilename = CreateServerFilename(setID, "indicator")
                loginForm.PriceMapFilename = CreateServerFilename(setID, "pmap")
                loginForm.DownloadTmpDirectory = downloadTmpDirectory
                loginForm.DownloadTmpIndicatorFilename = downloadTmpIndicatorFilename
                loginForm.DownloadTmpPriceMapFilename = downloadTmpPriceMapFilename
                ' Disable the cancel button ***
                If reloadFlag Then
                    ' reloadFlag is passed straight through, so a reload run gets the form with
                    ' its buttons disabled and ReloadFlag set, and an initial run gets the normal
                    ' form.
                    loginForm.DisableButtons()
                    loginForm.ReloadFlag = True
                Else
                    loginForm.EnableButtons()
                    loginForm.ReloadFlag = False
                End If
                loginForm.StartPosition = FormStartPosition.CenterScreen
                ' ShowDialog blocks until the form closes. The temporary filenames are read back
                ' afterwards, so whatever names the form ends with are the ones parsed below.
                loginForm.ShowDialog()
                downloadTmpIndicatorFilename = loginForm.DownloadTmpIndicatorFilename
                downloadTmpPriceMapFilename = loginForm.DownloadTmpPriceMapFilename

                ' Check if ESC key was pressed
                If loginForm.QuitButtonPressed Then
                    ' quitFlag is ByRef, so CreateExcelSheet sees the quit and skips its error
                    ' message when this function then returns False.
                    quitFlag = True
                End If

                ' User just clicked OK
                If Not quitFlag Then
                    ' Save login credential settings
                    If ApplicationDefine.SaveLoginCredentialsSetting Then
                        Save(RegistryPath.ToolSetRegistry, RegistryValue.LoginUsername, loginForm.Username)
                        Save(RegistryPath.ToolSetRegistry, RegistryValue.LoginPassword, loginForm.Password)
                    End If

                    ' Invalid set ID was selected
                    If loginForm.InvalidSetID Then
                        ' When the form reports an invalid set ID, both the caller's outputSet and
                        ' the indicator's SetID are set to the default literal instead of the
                        ' requested ID.
                        outputSet = "00000010"
                        marketIndicator.SetID = "00000010"
                    Else
                        ' Valid set ID was selected
                        outputSet = setID
                        marketIndicator.SetID = setID
                    End If
                    ' Exit Try jumps past End Try, so a normal close continues into the loading
                    ' block below with the temporary directory and filenames set above.
                    Exit Try
                End If

                ' Delete client data file if option is false
                If Not CBool(Load(RegistryPath.ToolSetRegistry, RegistryValue.CacheDataOnly)) Then
                    If Not downloadData Then
                        RemoveFile(downloadTmpDirectory & "\" & downloadTmpIndicatorFilename)
                        RemoveFile(downloadTmpDirectory & "\" & downloadTmpPriceMapFilename)
                    End If
                End If

                Return False

            Catch ex As Exception
                ' The original exception is logged with its own code before it is replaced, so the
                ' details are in the log while the thrown message only says the download failed.
                WriteException(ex, JSSheetModule.ID, "129", Nothing, False)
                Throw New Exception("Error downloading data.")
            End Try
        End If

        ' Both files are parsed as CSV from the directory and names picked by whichever branch
        ' ran. The indicator must load before the price map, and a failure in either is logged and
        ' rethrown as a generic processing error.
        Try
            ' Load client data
            ' Load new set of data from csv indicator data file; using array list
            marketIndicator.Load(downloadTmpDirectory & "\" & downloadTmpIndicatorFilename, SELVEREN.Data.Indicator.MarketIndicator.FileType.Csv)
            ' DoEvents between the two loads lets pending window messages run, so the host stays
            ' responsive while large files are read.
            Application.DoEvents()
            ' Load new set of data from csv pricemap data file; using array list
            marketPriceMap.Load(downloadTmpDirectory & "\" & downloadTmpPriceMapFilename, SELVEREN.Data.PriceMap.MarketPriceMap.FileType.Csv)

            ' Delete client data file
            If Not CBool(Load(RegistryPath.ToolSetRegistry, RegistryValue.CacheDataOnly)) Then
                ' This is the same rule as on the quit path: temporary downloads are deleted after
                ' parsing unless CacheDataOnly is set, and locally found files are kept.
                If Not downloadData Then
                    RemoveFile(downloadTmpDirectory & "\" & downloadTmpIndicatorFilename)
                    RemoveFile(downloadTmpDirectory & "\" & downloadTmpPriceMapFilename)
                End If
            End If
        Catch ex As Exception
            WriteException(ex, JSSheetModule.ID, "148", Nothing, False)
            Throw New Exception("Error processing downloaded data.")
        End Try

        ' Check that client data has been downloaded successfully
        Dim emptyDataFile As String = Nothing
        ' A count of one or less counts as empty. If both are empty the names join into "Empty
        ' data file(s): Market Indicator Market PriceMap". If only the price map is empty, += on
        ' the Nothing string yields just "Market PriceMap".
        If marketIndicator.Count() <= 1 Then
            emptyDataFile = "Market Indicator "
        End If
        If marketPriceMap.Count() <= 1 Then
            emptyDataFile += "Market PriceMap"
        End If
        If Not emptyDataFile Is Nothing Then
            Throw New Exception("Empty data file(s): " & emptyDataFile)
        End If

        ' True means both objects passed the count check, and CreateExcelSheet then reads display
        ' dates and symbol lists from them.
        Return True
    End Function ' LoadMarketData

    ' Test create spreadsheet (simple version)
    Public Sub CreateTestSpreadsheet()
        ' Each COM object in the chain gets its own variable so the Finally block can release it.
        ' Starting at Nothing means a step that never ran is skipped during release.
        Dim app As Excel._Application = Nothing
        Dim book As Excel.Workbook = Nothing
        Dim books As Excel.Workbooks = Nothing
        Dim sheet As Excel.Worksheet = Nothing
        Dim sheets As Excel.Sheets = Nothing

        Try
            ' New Excel.Application starts a separate Excel instance, and Quit below closes it
            ' when no error comes first.
            app = New Excel.Application
            books = app.Workbooks
            book = books.Add
            sheets = book.Sheets
            ' The new sheet receives the test content. The book is then saved under a name built
            ' from the millisecond part of the clock, 0 to 999, so a save at 12.042 seconds writes
            ' C:\ExcelBook42.xlsx and names repeat across runs.
            sheet = sheets.Add

            ' Write data and formatting into the sheet
            SELVEREN.Library.Excel.ExcelModule.WriteCell(sheet)

            ' Save the book, a messagebox will apear asking if the file should be replaced
            book.SaveAs("C:\ExcelBook" + DateTime.Now.Millisecond.ToString() + ".xlsx")
            book.Close()
            app.Quit()

        Catch ex As Exception
            ' Errors only show a message box. The Finally block still releases whatever was
            ' created, but an exception before Quit means Quit is not called.
            MessageBox.Show("Error: " + ex.Message, "JSSheet", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Release all used com objects
            ' Released child-first, in reverse order of acquisition, ending with the application.
            If Not sheet Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(sheet)
            If Not sheets Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(sheets)
            If Not book Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(book)
            If Not books Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(books)
            If Not app Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(app)
        End Try
    End Sub  ' CreateTestSpreadsheet

    ' Main procedure for creating an excel sheet
    Public Function CreateExcelSheet(ByRef app As Microsoft.Office.Interop.Excel._Application, _
                                     ByVal newSheet As Boolean, _
                                     ByVal title As String, _
                                     ByVal outputView As GlobalDefine.OutputView, _
                                     ByVal outputStyle As GlobalDefine.OutputStyle, _
                                     Optional ByVal inputArguments As String = Nothing, _
                                     Optional ByVal dateLatest As String = Nothing, _
                                     Optional ByVal dateOldest As String = Nothing, _
                                     Optional ByVal dateRange As String = Nothing, _
                                     Optional ByVal symbolShow As String = Nothing, _
                                     Optional ByVal symbolHide As String = Nothing, _
                                     Optional ByVal excelSheetName As String = Nothing, _
                                     Optional ByVal outputSet As String = Nothing, _
                                     Optional ByVal reloadFlag As Boolean = False) As Boolean
        ' LoadMarketData fills quitFlag, which is how a deliberate quit from the login form is
        ' told apart from a load failure.
        Dim quitFlag As Boolean = False
        ' The wait form is created before the guard so the Finally block can always Close it, even
        ' on paths where it was never shown.
        Dim waitForm As New WaitForm()
        ' returnValue starts True. Only a date validation failure, a non-quit load failure or the
        ' result of WriteExcelSheet changes it.
        Dim returnValue As Boolean = True

        ' A call made while the flag is set does no work, returns True and leaves the running
        ' call's settings alone.
        If ApplicationDefine.JSSheetIsRunning Then Return True
        Try
            ' **** JSSHEET RUNNING ****
            If Not ApplicationDefine.JSSheetIsRunning Then
                ' From here on, the Finally block handles cleanup whether the run succeeds, fails
                ' or throws. It turns editing and screen updating back on, closes the wait form,
                ' restores the cursor and clears the running flag.
                ApplicationDefine.JSSheetIsRunning = True
                app.Cursor = Excel.XlMousePointer.xlWait
                app.StatusBar = "JSSheet Running..."
                ' Screen updating stays off for the whole write so that each cell change does not
                ' repaint, and in-cell editing is disabled until Finally.
                app.ScreenUpdating = False
                app.EditDirectlyInCell = False

                ' Create new indicator object
                Dim marketIndicator As New SELVEREN.Data.Indicator.MarketIndicator(GlobalDefine.ApplicationName.SigmaSheet)
                ' Each run gets fresh data objects. LoadMarketData fills them by reference and
                ' they go out of scope when the run ends.
                Dim marketPriceMap As New SELVEREN.Data.PriceMap.MarketPriceMap(GlobalDefine.ApplicationName.SigmaSheet)
                Dim errorMessage As String = Nothing

                ' Load application data
                If LoadMarketData(marketIndicator, marketPriceMap, outputSet, reloadFlag, quitFlag) Then
                    ' On an initial run without date arguments, stretch date range over all dates
                    If Not reloadFlag AndAlso dateLatest Is Nothing And dateOldest Is Nothing And dateRange Is Nothing Then
                        ' And binds tighter than AndAlso, so this runs only when it is not a
                        ' reload and all three date arguments are Nothing. DisplayDateFirst
                        ' becomes the latest date and DisplayDateLast the oldest, and
                        ' ValidDateRange then checks them against those same two bounds.
                        dateLatest = marketIndicator.DisplayDateFirst
                        dateOldest = marketIndicator.DisplayDateLast
                    End If

                    ' Initialize and set default argument values if they are not specified
                    ' Validate data
                    If ValidDateRange(dateLatest, dateOldest, marketIndicator.DisplayDateFirst, marketIndicator.DisplayDateLast, errorMessage) Then
                        ' Show waitform
                        waitForm.StartPosition = FormStartPosition.CenterScreen
                        ' The wait form appears only after validation passes, and DoEvents lets it
                        ' paint before the long write starts.
                        waitForm.Show()
                        Application.DoEvents()

                        ' Setup argument string
                        If inputArguments Is Nothing Then
                            ' The argument string is built before dateOldest is derived from
                            ' dateRange below. It therefore records the arguments as given, plus
                            ' only the defaulted dates of an initial run.
                            inputArguments = BuildArgumentString(outputView, outputStyle, outputSet, dateLatest, dateOldest, dateRange, _
                                                                 symbolShow, symbolHide)
                        End If

                        ' Set oldest date using date range 
                        If dateOldest Is Nothing Then
                            ' If neither the caller nor the initial-run default supplied an oldest
                            ' date, it is derived from dateLatest and dateRange. The filtered
                            ' symbol list below is computed for that final window.
                            dateOldest = marketIndicator.GetOldestDateFromRange(dateLatest, dateRange)
                        End If

                        ' Get filter list of symbols
                        Dim symbolSortedList As List(Of Integer) = marketIndicator.GetFilteredSymbolList(dateLatest, dateOldest, symbolShow, symbolHide)

                        ' Write data into spreadsheet 
                        returnValue = WriteExcelSheet(app, title, inputArguments, _
                                    symbolSortedList, outputView, outputStyle, _
                                        marketIndicator, marketPriceMap, _
                                    newSheet, excelSheetName, dateLatest, dateOldest)
                    Else
                        ' A validation failure shows the message from ValidDateRange and returns
                        ' False without loading anything into the sheet.
                        MessageBox.Show(errorMessage, "JSSheet", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        returnValue = False
                    End If
                Else
                    ' Error in loading application data
                    If Not quitFlag Then
                        ' When LoadMarketData returns False with quitFlag set, the user quit: no
                        ' message is shown and returnValue stays True.
                        MessageBox.Show("Error loading application data.", "JSSheet", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        returnValue = False
                    End If
                End If
            End If

            ' Returning inside Try still runs Finally, so the Excel settings are restored before
            ' the caller sees the result.
            Return returnValue
        Catch ex As Exception
            ' Exceptions from loading or writing end here, and their generic messages, such as the
            ' download or processing errors from LoadMarketData, are what the user sees.
            WriteException(ex, JSSheetAddin.ID, "297", Nothing, False)
            MessageBox.Show(ex.Message, "JSSheet", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            ' Restore excel environment settings
            app.EditDirectlyInCell = True
            app.ScreenUpdating = True
            waitForm.Close()
            app.Cursor = Excel.XlMousePointer.xlDefault
            ApplicationDefine.JSSheetIsRunning = False  ' Allow JSSheet to run again
        End Try
    End Function ' CreateExcelSheet

    ' Write final data into spreadsheet
    Public Function WriteExcelSheet(ByRef app As Microsoft.Office.Interop.Excel._Application, _
                                    ByVal title As String, _
                                    ByVal inputArguments As String, _
                                    ByVal outputList As List(Of Integer), _
                                    ByVal outputView As GlobalDefine.OutputView, _
                                    ByVal outputStyle As GlobalDefine.OutputStyle, _
                                    ByVal marketIndicator As SELVEREN.Data.Indicator.MarketIndicator, _
                                    ByVal marketPriceMap As SELVEREN.Data.PriceMap.MarketPriceMap, _
                                    Optional ByVal newSheet As Boolean = True, _
                                    Optional ByVal excelSheetName As String = Nothing, _
                                    Optional ByVal argDateLatest As String = Nothing, _
                                    Optional ByVal argDateOldest As String = Nothing) As Boolean
        ' targetSheet is released in Finally. count is the 1-based position of the symbol being
        ' written and feeds the progress text.
        Dim targetSheet As Excel.Worksheet = Nothing
        Dim count As Integer = 1
        Dim dateLatest As String = Nothing
        Dim dateOldest As String = Nothing

        ' Set oldest and latest display dates for output
        If Not argDateLatest Is Nothing Then
            dateLatest = argDateLatest
        Else
            ' A missing date defaults to today, formatted month/day/year and passed through
            ' FormatDateStringToUSFormat, so the date legend always receives two values.
            dateLatest = FormatDateStringToUSFormat(DateTime.Today.ToString("MM/dd/yyyy"))
        End If
        If Not argDateOldest Is Nothing Then
            dateOldest = argDateOldest
        Else
            dateOldest = FormatDateStringToUSFormat(DateTime.Today.ToString("MM/dd/yyyy"))
        End If

        ' Any exception below is logged and shown, and the function returns False.
        Try
            ' Relocate to new sheet to store indicator values
            If newSheet Then
                ' Note, if new sheet is not created, then existing activesheet is cleared
                targetSheet = app.ActiveWorkbook.Worksheets.Add()
            Else
                ' Reusing the active sheet clears its used range first, so old output does not mix
                ' with the new columns.
                ClearActiveWorksheet(app)
                ' Both branches leave targetSheet as the active sheet. Worksheets.Add with no
                ' arguments inserts before the current sheet and activates the new one, so the
                ' ActiveWindow zoom set below lands on the output sheet.
                targetSheet = app.ActiveWorkbook.ActiveSheet
            End If

            ' Set excel sheet name
            If Not excelSheetName Is Nothing And excelSheetName <> "" Then
                ' Setting Name throws if another sheet already has that name or it contains
                ' characters Excel rejects. The Catch below then logs it, shows it and returns
                ' False before any data is written.
                targetSheet.Name = excelSheetName
            End If

            ' Setup page layout of active worksheet
            With targetSheet.PageSetup
                ' Set margins A4 210 x 297 mm
                .Orientation = Excel.XlPageOrientation.xlLandscape ' Set to landscape

                ' The four views that add a market bias block down to row 50 get the smaller top
                ' margin: 0.25 inch, or 18 points at 72 points per inch. The others get 0.65 inch,
                ' or 46.8 points.
                If outputView = GlobalDefine.OutputView.IndicatorSectors Or _
                    outputView = GlobalDefine.OutputView.IndicatorMRD10DMA Or _
                    outputView = GlobalDefine.OutputView.IndicatorMRD10DMASPY Or _
                    outputView = GlobalDefine.OutputView.IndicatorMRD20DMA Then
                    .TopMargin = app.InchesToPoints(0.25)
                Else
                    .TopMargin = app.InchesToPoints(0.65)
                End If
                .BottomMargin = app.InchesToPoints(0.1)
                .LeftMargin = app.InchesToPoints(0.01)
                .RightMargin = app.InchesToPoints(0.01)
                .HeaderMargin = app.InchesToPoints(0.01)
                .FooterMargin = app.InchesToPoints(0.01)
                ' The page zoom of 80 percent affects printing only; the on-screen window zoom is
                ' set separately in each view below.
                .Zoom = 80
                .CenterHorizontally = True ' Center print area
                .PrintTitleColumns = "$A:$B" ' Allow columns A and B to repeat for cont'd pages

                ' Apply printer footer and header 
                .CenterFooter = "Copyright © " & DateTime.Today.Year.ToString() & " Example Market Analytics Inc."
                ' &P and &N are Excel header codes for the current page and the page count, so the
                ' second of five printed pages reads Page 2 of 5.
                .RightHeader = "Page &P of &N"
                .CenterHeader = title
            End With

            ' By default do not show page breaks
            targetSheet.DisplayPageBreaks = False

            ' Write data into excel spreadsheet, depending on the selected view
            Select Case outputView
                ' Every view follows one pattern: fixed legends in column A with the title at B1,
                ' then one column per symbol starting at C. In this view the market state block
                ' starts at row 4, metrics at row 8, structure at row 10 and footer at row 36.
                Case GlobalDefine.OutputView.IndicatorSummary
                    app.ActiveWindow.Zoom = 85 ' Override sheet zoom level

                    ' Reserved cells for arguments, title, and market state legend
                    WriteSheetArguments(targetSheet, "A", "1", outputView, outputStyle, Nothing, inputArguments)
                    WriteSheetTitle(targetSheet, "B", "1", outputView, outputStyle, title, 16, True)
                    WriteMarketColorLegend(targetSheet, "A", "4", outputView, outputStyle, "MarketState")
                    WritePriceMapMetricsLegend(targetSheet, "A", "8", outputView, outputStyle, "MarketMetrics")
                    WritePriceMapLegend(targetSheet, "A", "10", outputView, outputStyle, "MarketStructure")
                    WriteFooterLegend(targetSheet, "A", "36", outputView, outputStyle, "")

                    ' Write output data into target spreadsheet
                    If Not marketIndicator Is Nothing Then
                        ' Display bottom max date as date in A2
                        If marketIndicator.Count() > 1 Then
                            ' The Count() check above one mirrors the emptiness check in
                            ' LoadMarketData. With one entry or fewer, only the legends are
                            ' written and the status bar is not updated.
                            WriteDateLegend(targetSheet, "A", "2", outputView, outputStyle, dateLatest, dateOldest)

                            '' Row 2 is date, starts at column C
                            Dim columnPriceMap As String = "C"
                            ' outputList holds indicator row indexes in the order
                            ' GetFilteredSymbolList returned them. Each index becomes one column,
                            ' C then D then E and so on, through NextColumn.
                            For Each indicatorRow As Integer In outputList
                                ' Write price data
                                If ApplicationDefine.JSSheetIsRunning Then
                                    ' The flag is checked before each symbol. If it is cleared
                                    ' while DoEvents runs, the next pass takes the Exit Select
                                    ' branch, which leaves the whole Select, skips the 100% status
                                    ' line and returns True with the columns written so far.
                                    WriteMarketColorData(targetSheet, columnPriceMap, "1", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    ' And evaluates both operands, so SetPriceMapStartIndex runs
                                    ' for every symbol even when PmapStatus is False. Full metric
                                    ' and structure blocks are written only when both are True;
                                    ' otherwise the empty variants fill the same rows so the
                                    ' column still lines up.
                                    If marketIndicator.PmapStatus(indicatorRow) And marketPriceMap.SetPriceMapStartIndex(marketIndicator.MarketSymbol(indicatorRow, GlobalDefine.OutputStyle.SYMBOL, True), marketIndicator.DisplayDate(indicatorRow)) Then
                                        WriteMarketPriceMapMetricData(targetSheet, columnPriceMap, "8", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                        WriteMarketPriceMapData(targetSheet, columnPriceMap, "10", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    Else
                                        WriteEmptyMarketPriceMapMetricData(targetSheet, columnPriceMap, "8", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                        WriteEmptyMarketPriceMapData(targetSheet, columnPriceMap, "10", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    End If
                                    ' With 4 symbols, the third column reports
                                    ' PercentComplete(3, 4).
                                    app.StatusBar = "JSSheet Running...  (Press Ctrl+Q to stop)  Total: " & outputList.Count.ToString() & "  Completed: " & PercentComplete(count, outputList.Count)
                                    ' The per-symbol footer sits on the same row as the footer
                                    ' legend written above, row 36 in this view.
                                    WriteFooter(targetSheet, columnPriceMap, "36", outputView, outputStyle, "", 11)
                                    count += 1
                                    ' The column advances only after the footer, so every block
                                    ' for one symbol lands in the same column.
                                    columnPriceMap = NextColumn(columnPriceMap)
                                    Application.DoEvents()
                                Else
                                    Exit Select
                                End If
                            Next
                            ' This line runs only when the loop finishes normally; an empty
                            ' outputList also reports 100% without calling PercentComplete.
                            app.StatusBar = "JSSheet Running...  (Press Ctrl+Q to stop)  Total: " & outputList.Count.ToString() & "  Completed: " & "100%"
                        End If
                    End If

                    ' End of MARKET INDICATOR SUMMARY ***************
                Case GlobalDefine.OutputView.IndicatorMNA, GlobalDefine.OutputView.IndicatorMNA10DMA, GlobalDefine.OutputView.IndicatorIndustry
                    ' This group has the same structure as the summary view but with more rows
                    ' under the market state legend: metrics start at row 14, structure at row 19
                    ' and the footer at row 45.
                    app.ActiveWindow.Zoom = 85 ' Override sheet zoom level

                    ' Reserved cells for arguments, title, and market state legend
                    WriteSheetArguments(targetSheet, "A", "1", outputView, outputStyle, Nothing, inputArguments)
                    WriteSheetTitle(targetSheet, "B", "1", outputView, outputStyle, title, 16, True)
                    WriteMarketColorLegend(targetSheet, "A", "4", outputView, outputStyle, "MarketState")
                    WritePriceMapMetricsLegend(targetSheet, "A", "14", outputView, outputStyle, "MarketMetrics")
                    WritePriceMapLegend(targetSheet, "A", "19", outputView, outputStyle, "MarketStructure")
                    WriteFooterLegend(targetSheet, "A", "45", outputView, outputStyle, "")

                    ' Write output data into target spreadsheet
                    If Not marketIndicator Is Nothing Then
                        ' Display bottom max date as date in A2
                        If marketIndicator.Count() > 1 Then
                            WriteDateLegend(targetSheet, "A", "2", outputView, outputStyle, dateLatest, dateOldest)

                            ' Row 2 is date, starts at column C
                            Dim columnPriceMap As String = "C"
                            For Each indicatorRow As Integer In outputList
                                ' Write price data
                                If ApplicationDefine.JSSheetIsRunning Then
                                    WriteMarketColorData(targetSheet, columnPriceMap, "1", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    ' This is the same non-short-circuit check as in the summary
                                    ' view. Here the metric rows start at 14 and the structure
                                    ' rows at 19.
                                    If marketIndicator.PmapStatus(indicatorRow) And marketPriceMap.SetPriceMapStartIndex(marketIndicator.MarketSymbol(indicatorRow, GlobalDefine.OutputStyle.SYMBOL, True), marketIndicator.DisplayDate(indicatorRow)) Then
                                        WriteMarketPriceMapMetricData(targetSheet, columnPriceMap, "14", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                        WriteMarketPriceMapData(targetSheet, columnPriceMap, "19", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    Else
                                        WriteEmptyMarketPriceMapMetricData(targetSheet, columnPriceMap, "14", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                        WriteEmptyMarketPriceMapData(targetSheet, columnPriceMap, "19", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    End If
                                    app.StatusBar = "JSSheet Running...  (Press Ctrl+Q to stop)  Total: " & outputList.Count.ToString() & "  Completed: " & PercentComplete(count, outputList.Count)
                                    WriteFooter(targetSheet, columnPriceMap, "45", outputView, outputStyle, "", 11)
                                    count += 1
                                    columnPriceMap = NextColumn(columnPriceMap)
                                    Application.DoEvents()
                                Else
                                    Exit Select
                                End If
                            Next
                            app.StatusBar = "JSSheet Running...  (Press Ctrl+Q to stop)  Total: " & outputList.Count.ToString() & "  Completed: " & "100%"
                        End If
                    End If

                    ' End of M&A, M&A 10 Day Moving Average, Industry Group ***************
                Case GlobalDefine.OutputView.IndicatorSectors
                    ' Sectors use the rows of the previous group plus a market bias block from row
                    ' 48, which moves the footer to row 50.
                    app.ActiveWindow.Zoom = 80 ' Override sheet zoom level

                    ' Reserved cells for arguments, title, and market state legend
                    WriteSheetArguments(targetSheet, "A", "1", outputView, outputStyle, Nothing, inputArguments)
                    WriteSheetTitle(targetSheet, "B", "1", outputView, outputStyle, title, 16, True)
                    WriteMarketColorLegend(targetSheet, "A", "4", outputView, outputStyle, "MarketState")
                    WritePriceMapMetricsLegend(targetSheet, "A", "14", outputView, outputStyle, "MarketMetrics")
                    WritePriceMapLegend(targetSheet, "A", "19", outputView, outputStyle, "MarketStructure")
                    WriteMarketBiasLegend(targetSheet, "A", "48", outputView, outputStyle, "MarketBias") ' A48 to A50 are legends for market bias
                    WriteFooterLegend(targetSheet, "A", "50", outputView, outputStyle, "")

                    ' Write output data into target spreadsheet
                    If Not marketIndicator Is Nothing Then
                        ' Display bottom max date as date in A2
                        If marketIndicator.Count() > 1 Then
                            WriteDateLegend(targetSheet, "A", "2", outputView, outputStyle, dateLatest, dateOldest)

                            ' Row 2 is date, starts at column C
                            Dim columnPriceMap As String = "C"
                            For Each indicatorRow As Integer In outputList
                                ' Write price data
                                If ApplicationDefine.JSSheetIsRunning Then
                                    WriteMarketColorData(targetSheet, columnPriceMap, "1", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    If marketIndicator.PmapStatus(indicatorRow) And marketPriceMap.SetPriceMapStartIndex(marketIndicator.MarketSymbol(indicatorRow, GlobalDefine.OutputStyle.SYMBOL, True), marketIndicator.DisplayDate(indicatorRow)) Then
                                        WriteMarketPriceMapMetricData(targetSheet, columnPriceMap, "14", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                        WriteMarketPriceMapData(targetSheet, columnPriceMap, "19", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    Else
                                        WriteEmptyMarketPriceMapMetricData(targetSheet, columnPriceMap, "14", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                        WriteEmptyMarketPriceMapData(targetSheet, columnPriceMap, "19", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    End If
                                    app.StatusBar = "JSSheet Running...  (Press Ctrl+Q to stop)  Total: " & outputList.Count.ToString() & "  Completed: " & PercentComplete(count, outputList.Count)
                                    ' Bias data is written for every symbol whatever its price map
                                    ' status, after the progress text is updated for that column.
                                    WriteMarketBiasData(targetSheet, columnPriceMap, "48", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    WriteFooter(targetSheet, columnPriceMap, "50", outputView, outputStyle, "", 11)
                                    count += 1
                                    columnPriceMap = NextColumn(columnPriceMap)
                                    Application.DoEvents()
                                Else
                                    Exit Select
                                End If
                            Next
                            app.StatusBar = "JSSheet Running...  (Press Ctrl+Q to stop)  Total: " & outputList.Count.ToString() & "  Completed: " & "100%"
                        End If
                    End If

                    ' End of Sectors Views **********
                Case GlobalDefine.OutputView.IndicatorMRD10DMA, GlobalDefine.OutputView.IndicatorMRD10DMASPY, GlobalDefine.OutputView.IndicatorMRD20DMA
                    ' These moving-average views use the sectors layout unchanged, including the
                    ' bias block at row 48 and the footer at row 50.
                    app.ActiveWindow.Zoom = 80 ' Override sheet zoom level

                    ' Reserved cells for arguments, title, and market state legend
                    WriteSheetArguments(targetSheet, "A", "1", outputView, outputStyle, Nothing, inputArguments)
                    WriteSheetTitle(targetSheet, "B", "1", outputView, outputStyle, title, 16, True)
                    WriteMarketColorLegend(targetSheet, "A", "4", outputView, outputStyle, "MarketState")
                    WritePriceMapMetricsLegend(targetSheet, "A", "14", outputView, outputStyle, "MarketMetrics")
                    WritePriceMapLegend(targetSheet, "A", "19", outputView, outputStyle, "MarketStructure")
                    WriteMarketBiasLegend(targetSheet, "A", "48", outputView, outputStyle, "MarketBias") ' A48 to A50 are legends for market bias
                    WriteFooterLegend(targetSheet, "A", "50", outputView, outputStyle, "")

                    ' Write output data into target spreadsheet
                    If Not marketIndicator Is Nothing Then
                        ' Display bottom max date as date in A2
                        If marketIndicator.Count() > 1 Then
                            WriteDateLegend(targetSheet, "A", "2", outputView, outputStyle, dateLatest, dateOldest)

                            ' Row 2 is date, starts at column C
                            Dim columnPriceMap As String = "C"
                            For Each indicatorRow As Integer In outputList
                                ' Write price data
                                If ApplicationDefine.JSSheetIsRunning Then
                                    WriteMarketColorData(targetSheet, columnPriceMap, "1", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    If marketIndicator.PmapStatus(indicatorRow) And marketPriceMap.SetPriceMapStartIndex(marketIndicator.MarketSymbol(indicatorRow, GlobalDefine.OutputStyle.SYMBOL, True), marketIndicator.DisplayDate(indicatorRow)) Then
                                        WriteMarketPriceMapMetricData(targetSheet, columnPriceMap, "14", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                        WriteMarketPriceMapData(targetSheet, columnPriceMap, "19", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    Else
                                        WriteEmptyMarketPriceMapMetricData(targetSheet, columnPriceMap, "14", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                        WriteEmptyMarketPriceMapData(targetSheet, columnPriceMap, "19", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    End If
                                    app.StatusBar = "JSSheet Running...  (Press Ctrl+Q to stop)  Total: " & outputList.Count.ToString() & "  Completed: " & PercentComplete(count, outputList.Count)
                                    WriteMarketBiasData(targetSheet, columnPriceMap, "48", indicatorRow, marketIndicator, marketPriceMap, outputView, outputStyle)
                                    WriteFooter(targetSheet, columnPriceMap, "50", outputView, outputStyle, "", 11)
                                    count += 1
                                    columnPriceMap = NextColumn(columnPriceMap)
                                    Application.DoEvents()
                                Else
                                    Exit Select
                                End If
                            Next
                            app.StatusBar = "JSSheet Running...  (Press Ctrl+Q to stop)  Total: " & outputList.Count.ToString() & "  Completed: " & "100%"
                        End If
                    End If
                Case Else
                    ' Any other view gets only the page setup done above. A warning is logged, a
                    ' message is shown, and the function still returns True.
                    WriteMessage("WriteExcelSheet detected unsupported view: " + GetViewString(outputView), LogEntryType.WarningMsg, False)
                    MessageBox.Show("Unsupported view detected: " + GetViewString(outputView), "JSSheet", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Select

        Catch ex As Exception
            ' A failure partway through the loop leaves the columns already written in place, and
            ' the caller receives False.
            WriteException(ex, JSSheetModule.ID, "399", Nothing, False)
            MessageBox.Show(ex.Message, "JSSheet", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            ' Release objects
            ' Only the sheet reference is released. The sheet itself stays in the workbook.
            If Not targetSheet Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(targetSheet) Then Runtime.InteropServices.Marshal.ReleaseComObject(targetSheet)
        End Try

        ' True also after a stopped run.
        Return True
    End Function ' WriteExcelSheet

    ' Clear active worksheet
    Public Function ClearActiveWorksheet(ByVal app As Microsoft.Office.Interop.Excel._Application) As Boolean
        ' Clear worksheet
        Dim targetSheets As Excel.Sheets = Nothing
        Dim targetSheet As Excel.Worksheet = Nothing

        Try
            ' Find all used range and entire rows
            targetSheets = app.ActiveWorkbook.Worksheets
            ' ActiveSheet may be a chart sheet. Assigning it to a Worksheet variable then throws,
            ' which is logged, and the function returns False.
            targetSheet = app.ActiveWorkbook.ActiveSheet
            app.DisplayAlerts = False

            ' Clear used range
            targetSheet.UsedRange.Clear()

            app.DisplayAlerts = True

            ' UsedRange.Clear removes values, formulas and formatting but keeps the sheet, its
            ' name and its position in the workbook.
            Return True
        Catch ex As Exception
            WriteException(ex, JSSheetModule.ID, "426", Nothing, False)
            Return False
        Finally
            ' Release objects
            If Not targetSheet Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(targetSheet) Then Runtime.InteropServices.Marshal.ReleaseComObject(targetSheet)
            If Not targetSheets Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(targetSheets) Then Runtime.InteropServices.Marshal.ReleaseComObject(targetSheets)
        End Try
    End Function 

    ' Validate option arguments for refresh
    Public Function ValidateRefreshArguments(ByVal outputView As String, _
                                             ByVal outputStyle As String, _
                                             ByVal dateLatest As String, _
                                             ByVal dateOldest As String, _
                                             ByVal dateRange As String, _
                                             ByVal symbolShow As String, _
                                             ByVal symbolHide As String, _
                                             Optional ByVal showErrorMessage As Boolean = False) As Boolean
        ' errMessage gets one line per failed check and stays Nothing when all pass. Every check
        ' runs, so all problems are reported together in a single box.
        Dim errMessage As String
        Dim returnValue As Boolean = True

        Try
            ' Initialize
            errMessage = Nothing

            ' Convert form and style settings to null or enumerated value
            Dim viewEnum As GlobalDefine.OutputView = GetViewEnum(outputView) ' Output View
            Dim styleEnum As GlobalDefine.OutputStyle = GetStyleEnum(outputStyle) ' Output Style

            ' Validate arguments
            If viewEnum = 0 Then
                ' A zero enum value is treated as an unrecognised view or style name.
                errMessage += vbCrLf + "-outputView value is invalid"
                returnValue = False
            End If
            If styleEnum = 0 Then
                errMessage += vbCrLf + "-outputStyle value is invalid"
                returnValue = False
            End If
            If Not dateLatest Is Nothing Then
                If Not ValidDateString(dateLatest) Then
                    errMessage += vbCrLf + "-dateLatest value is invalid"
                    returnValue = False
                End If
            End If
            If Not dateOldest Is Nothing Then
                If Not ValidDateString(dateOldest) Then
                    errMessage += vbCrLf + "-dateOldest value is invalid"
                    returnValue = False
                End If
            End If
            If Not dateRange Is Nothing Then
                ' A Nothing argument skips its check. A present dateRange must pass IsInteger and
                ' then be above zero, so 0 or -5 gets the positive-integer message.
                If IsInteger(dateRange) Then
                    If CInt(dateRange) <= 0 Then
                        errMessage += vbCrLf + "-dateRange is not a positive integer"
                        returnValue = False
                    End If
                Else
                    errMessage += vbCrLf + "-dateRange is not a valid integer"
                    returnValue = False
                End If
            End If
            If Not symbolShow Is Nothing Then
                If Not ValidSymbolString(symbolShow) Then
                    errMessage += vbCrLf + "-symbolShow value is invalid"
                    returnValue = False
                End If
            End If
            If Not symbolHide Is Nothing Then
                If Not ValidSymbolString(symbolHide) Then
                    errMessage += vbCrLf + "-symbolHide value is invalid"
                    returnValue = False
                End If
            End If
            If Not errMessage Is Nothing Then
                ' For a bad view and a range of 0, the box reads "The following error(s) were
                ' found:" followed by "-outputView value is invalid" and "-dateRange is not a
                ' positive integer", each on its own line because every entry starts with a line
                ' break.
                errMessage = "The following error(s) were found:" & errMessage
                MessageBox.Show(errMessage, "JSSheet", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            Return returnValue
        Catch ex As Exception
            ' An exception here is only logged: no message box is shown and the result is False.
            WriteException(ex, JSSheetModule.ID, "501", Nothing, False)
            Return False
        End Try
    End Function ' ValidateRefreshArguments

    ' Validate argument string
    Public Function ValidArgumentString(ByVal argumentString As String, _
                                        ByVal validArgumentList As List(Of String), _
                                        ByRef errorMessage As String) As Boolean

        Dim argumentArray() As String
        Dim splitList() As String
        Dim invalidArgument As String
        Dim argName As String

        Try
            ' Check for an empty argument string
            If argumentString Is Nothing Or argumentString = "" Then
                ' Nothing and the empty string both fail here. The message points at cell A1,
                ' where WriteExcelSheet places the argument text through WriteSheetArguments.
                errorMessage = "No arguments were found in cell A1"
                Return False
            End If

            ' Since some arguments may have " -" in the value, we are limted in our delim options
            '   "--" may be reserved in the future for arguments that are supported.
            '   Now we run through all argument names and check if the are legit/allowed returning 
            '   errorstring with all invliad arguments
            splitList = New String() {" -"}
            ' Splitting "-view A -style B" on space-dash gives "-view A" and "style B". The first
            ' piece keeps its leading dash because nothing comes before it, and a value containing
            ' " -" is cut as if a new argument began there.
            argumentArray = argumentString.Split(splitList, StringSplitOptions.None)
            invalidArgument = Nothing

            ' Check if any arguments are invalid
            If argumentArray.Length > 0 Then
                For Each arg As String In argumentArray
                    ' An empty or Nothing name is skipped, because Nothing compares equal to the
                    ' empty string in Visual Basic.
                    argName = GetArgName(arg)
                    ' Skip empty arguments
                    If argName <> "" Then
                        ' Argument is invalid
                        If Not validArgumentList.Contains(argName.ToLower()) Then
                            ' Names are lowercased before the lookup, so validArgumentList must
                            ' hold lowercase names. Each unknown name is trimmed and added on its
                            ' own line, once for every time it appears.
                            invalidArgument += vbCrLf & argName.Trim()
                        End If
                    End If
                Next
            End If

            ' Are there any invalid arguments?
            If Not invalidArgument Is Nothing Then
                errorMessage = "Unrecognized argument(s) found: " & invalidArgument
                Return False
            End If

            ' errorMessage is ByRef and is cleared on success, so text left from an earlier failed
            ' call does not survive into this result.
            errorMessage = Nothing
            Return True

        Catch ex As Exception
            WriteException(ex, JSSheetAddin.ID, "550", Nothing, False)
            MessageBox.Show(ex.Message, "JSSheet", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function ' ValidArgumentString

    ' Check if excel is in edit mode
    Public Function ExcelInEditMode(ByRef app As Microsoft.Office.Interop.Excel._Application) As Boolean
        ' When Interactive is already False there is nothing to probe, and the result is False
        ' without touching the setting.
        If app.Interactive = False Then Return False ' Not in interactive mode
        Try
            ' Excel rejects changes to Interactive while a cell is being edited, so a throw here
            ' is taken as edit mode and Interactive keeps its current value.
            app.Interactive = False ' If in edit mode, then error occurs
        Catch ex As Exception
            Return True ' In edit mode
        End Try
        ' A successful probe switched Interactive off, so it is switched back on before reporting
        ' that no cell is being edited.
        app.Interactive = True
        Return False
    End Function ' ExcelInEditMode

    ' Error message to return if editmode is active
    Public Function ExcelInEditModeErrorMessage() As String
        Return "JSSheet cannot run because Excel is editing a cell. " & _
               "Press OK to close this dialog box then press the Enter key to accept changes or the Esc key to undo changes and run JSSheet again."
    End Function ' ExcelInEditModeErrorMessage

    ' Get argument from cell
    Public Function GetArgumentFromCell(ByVal argumentString As String, _
                                        ByVal argumentName As String) As String
        Dim argumentArray() As String
        Dim splitList() As String

        Try
            ' Retrieve arguments
            splitList = New String() {" -"}
            ' The split is the same space-dash split as in ValidArgumentString. The first piece
            ' whose name matches ignoring case wins; its value is trimmed, and Nothing is returned
            ' when the name is absent or has no value.
            argumentArray = argumentString.Split(splitList, StringSplitOptions.None)

            ' Look for the requested argument
            Dim name As String
            Dim value As String
            If argumentArray.Length > 0 Then
                For Each arg As String In argumentArray
                    name = GetArgName(arg)
                    value = GetArgValue(arg)
                    If name.ToLower() = argumentName.ToLower() Then
                        If Not value Is Nothing Then
                            Return value.Trim()
                        Else
                            Return Nothing
                        End If
                    End If
                Next
                Return Nothing
            Else
                Return Nothing
            End If

        Catch ex As Exception
            ' A Nothing argumentString fails at Split with NullReferenceException and ends here:
            ' it is logged and shown, and Nothing is returned just as for a missing argument.
            WriteException(ex, JSSheetAddin.ID, "615", Nothing, False)
            MessageBox.Show(ex.Message, "JSSheet", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function 'GetArgumentFromCell

    ' Delete sheet in workbook
    Public Sub DeleteSheet(ByVal app As Microsoft.Office.Interop.Excel._Application, _
                            ByVal sheetName As String)
        ' The Catch is empty, so any failure, including having no active workbook, is swallowed. A
        ' name that matches no sheet simply deletes nothing.
        Dim sheets As Excel.Sheets = Nothing
        Dim sheet As Excel.Worksheet

        Try
            ' Turning alerts off suppresses Excel's delete confirmation, and the Finally block
            ' turns them back on on every path.
            app.DisplayAlerts = False
            sheets = app.ActiveWorkbook.Worksheets
            ' Worksheets is 1-based. Only the first sheet whose name matches is deleted before the
            ' loop ends, and each non-matching sheet reference is released as the loop passes it.
            For index As Integer = 1 To sheets.Count
                sheet = TryCast(sheets(index), Excel.Worksheet)

                If sheet.Name = sheetName Then
                    sheet.Delete()
                    Exit For
                Else
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(sheet)
                End If
            Next
        Catch ex As Exception
        Finally
            ' Restore reporting alerts
            app.DisplayAlerts = True

            ' Release object
            If Not sheets Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(sheets)
        End Try
    End Sub 'DeleteSheet

    ' Used to find out if the named range already exists in the Active Workbook
    Private Function RangeExists(ByRef workbook As Excel.Workbook, _
                                    ByVal rangeName As String) As Boolean
        Dim rng As Excel.Range

        Try
            ' Evaluate resolves a name or address, and the result must convert to a Range. An
            ' unknown name comes back as an error value whose conversion throws, so it and any
            ' other failure land in the Catch and give False.
            rng = workbook.Application.Evaluate(rangeName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function ' RangeExists

    ' Excel exit edit mode
    Public Function ExitEditMode(ByRef app As Microsoft.Office.Interop.Excel._Application) As Boolean
        Dim sheet As Excel.Worksheet = Nothing
        Try
            ' Check if there is a workbook loaded
            sheet = app.ActiveSheet
            If Not app.ActiveWorkbook Is Nothing Then
                ' Select first worksheet if there are mulitple worksheets
                If app.Worksheets.Count > 1 Then
                    ' With two or more sheets, a different sheet is activated and then the
                    ' original one again, so the view returns to where it was. This path returns
                    ' True without probing edit mode.
                    If sheet.Name = app.ActiveWorkbook.Worksheets(1).Name Then
                        app.ActiveWorkbook.Worksheets(2).Activate()
                    Else
                        app.ActiveWorkbook.Worksheets(1).Activate()
                    End If
                    sheet.Activate() ' Return screen update to active sheet
                    Return True
                Else
                    ' With a single sheet there is nothing to switch to, so the Interactive probe
                    ' decides. Edit mode prompts the user and returns False, and the caller is
                    ' expected to try again.
                    If ExcelInEditMode(app) Then
                        MessageBox.Show("Press enter or esc to exit cell edit mode", "JSSheet", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    Else
                        Return True
                    End If
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            WriteException(ex, JSSheetModule.ID, "1102", Nothing, False)
            Return False
        Finally
            ' Only the sheet reference taken at the start is released; the sheets used for
            ' switching were never held in variables.
            If Not sheet Is Nothing Then Runtime.InteropServices.Marshal.ReleaseComObject(sheet)
        End Try
    End Function ' ExitEditMode

    ' Test if excel is edit mode
    Public Function IsEditMode(app As Microsoft.Office.Interop.Excel._Application) As Boolean
        Dim isEdit As Boolean = False

        Try
            ' The Goto target is passed exactly as written. Only an exception whose message starts
            ' with the word Exception counts as edit mode; success or any other exception gives
            ' False.
            app.Goto("###")
        Catch ex As Exception
            If ex.Message.StartsWith("Exception") Then
                isEdit = True
            End If
        End Try
        Return isEdit
    End Function ' IsEditMode

End Module ' End of module ExcelFunctions
