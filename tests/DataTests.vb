Imports SELVEREN
Imports SELVEREN.Data.Indicator
Imports SELVEREN.Data.PriceMap
Imports SELVEREN.Library.Registry.ApplicationSetting

Public Class DataTests

    ''' <summary>
    ''' xUnit makes a new instance of the test class for each test, so every test loads into a
    ''' fresh, empty indicator and price map.
    ''' </summary>
    Private ReadOnly _indicator As New MarketIndicator(GlobalDefine.ApplicationName.SigmaSheet)
    Private ReadOnly _priceMap As New MarketPriceMap(GlobalDefine.ApplicationName.SigmaSheet)

    <Fact>
    Public Sub LocalDataFilesLoadBothFilesOfTheSet()
        ' Host copies 10000020_indicator.csv and 10000020_pmap.csv into the work folder's Data
        ' folder as Indicator.csv and Pmap.csv, so the load reads local files. The last assertion
        ' checks that the local indicator file is still there after loading.
        Dim host As New Host("10000020")
        Assert.True(ExcelFunctions.LoadMarketData(_indicator, _priceMap, "10000020"))
        Assert.Equal({13, 78}, {_indicator.Count(), _priceMap.Count()})
        ' DisplayDateFirst is the newest date and DisplayDateLast the oldest.
        Assert.Equal({"12/11/2026", "12/09/2026"}, {_indicator.DisplayDateFirst, _indicator.DisplayDateLast})
        Assert.True(IO.File.Exists(IO.Path.Combine(host.WorkFolder, "Data", "Indicator.csv")))
    End Sub

    <Fact>
    Public Sub ManagedToolSetFolderHoldsTheSetsFiles()
        ' With Nothing, no local files are laid out, so the set can only come from the
        ' ManagedToolSet folder, which holds the files under their set-prefixed names.
        Dim host As New Host(Nothing)
        Save(RegistryPath.ToolSetRegistry, RegistryValue.ManagedToolSet, Host.DataFolder)
        Assert.True(ExcelFunctions.LoadMarketData(_indicator, _priceMap, "10000020"))
        Assert.Equal("GC", _indicator.MarketSymbol(4, GlobalDefine.OutputStyle.SYMBOL))
    End Sub

    <Fact>
    Public Sub DateRangeAndSymbolFiltersSelectRows()
        Dim host As New Host()
        ExcelFunctions.LoadMarketData(_indicator, _priceMap, "00000010")
        ' Worked through the three-date sample: with no arguments the result is the newest date,
        ' 12/11. Going two days back from 12/11 gives 12/10, and from 12/10 gives 12/09. A range
        ' of 9 from the newest date still stops at the oldest date, 12/09.
        Assert.Equal({"12/11/2026", "12/10/2026", "12/09/2026", "12/09/2026"}, {_indicator.GetOldestDateFromRange(Nothing, Nothing), _indicator.GetOldestDateFromRange("12/11/2026", "2"), _indicator.GetOldestDateFromRange("12/10/2026", "2"), _indicator.GetOldestDateFromRange(Nothing, "9")})
        Assert.Equal({5, 6, 7, 8, 9}, _indicator.GetFilteredSymbolList("12/10/2026", "12/09/2026", Nothing, Nothing).Take(5))
        ' Symbol lists match without regard to case and allow a space after each comma, so es, cd
        ' is accepted as a list of two symbols.
        Assert.Equal({1, 4, 5, 8}, _indicator.GetFilteredSymbolList(Nothing, "12/10/2026", "es, cd", Nothing))
        Assert.Equal({2, 3}, _indicator.GetFilteredSymbolList(Nothing, "12/11/2026", Nothing, "ES,CD"))
        ' Hiding ES out of the shown ES,CD leaves a single index, so a symbol that is both shown
        ' and hidden is left out.
        Assert.Equal({4}, _indicator.GetFilteredSymbolList(Nothing, "12/11/2026", "ES,CD", "ES"))
    End Sub

    <Fact>
    Public Sub EmptyDataFileIsRefused()
        Dim host As New Host()
        ' A Pmap.csv with only its header line counts as empty. LoadMarketData then throws instead
        ' of returning False, and the message names the price map.
        IO.File.WriteAllText(IO.Path.Combine(host.WorkFolder, "Data", "Pmap.csv"), "Symbol,Date,Type,Price" & vbCrLf)
        Dim failure = Assert.Throws(Of Exception)(Function() ExcelFunctions.LoadMarketData(_indicator, _priceMap, "00000010"))
        Assert.Equal("Empty data file(s): Market PriceMap", failure.Message)
    End Sub

    <Fact>
    Public Sub MissingPriceMapGroupIsFoundAndShownAsNotAvailable()
        Dim host As New Host()
        ExcelFunctions.LoadMarketData(_indicator, _priceMap, "00000010")
        ' In this set CD has no price-map group starting on 12/09/2026 while NQ has one. NQ's
        ' group gives a low of 21423 and a first level of 21771.
        Assert.False(_priceMap.SetPriceMapStartIndex("CD", "12/09/2026"))
        Assert.True(_priceMap.SetPriceMapStartIndex("NQ", "12/09/2026"))
        Assert.Equal({21423.0, 21771.0}, {_priceMap.GroupPrice("Low"), _priceMap.GroupLevels().First().Value})
        ' The 12/09/2026 report places CD in column N. Its price-map cells at rows 14 and 19 read
        ' N/A, and row 20 stays empty.
        Dim sheet = host.Run("cell:A1=-outputView 2 -dateOldest 12/09/2026", "click:Refresh").ActiveSheet
        Assert.Equal({"CD", "12/09/2026", "N/A", "N/A", Nothing}, {sheet.Range("N1").Value, sheet.Range("N2").Value, sheet.Range("N14").Value, sheet.Range("N19").Value, sheet.Range("N20").Value})
    End Sub

    ''' <summary>
    ''' Fills in the form's fields and presses the named button with PerformClick. Host runs each
    ''' step through BeginInvoke, so this code runs on the form's own thread.
    ''' </summary>
    Private Shared Sub Login(form As SELVEREN.Form.Login.LoginForm, username As String, password As String, button As String)
        form.Username = username
        form.Password = password
        CType(form.Controls(button), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub LoginDownloadsTheSetAndStoresTheCredentials()
        Dim host As New Host(Nothing)
        Dim prefilled As String = Nothing
        Save(RegistryPath.ToolSetRegistry, RegistryValue.LoginUsername, "trader")
        ' The step records what the form shows before typing, so the test can check the form was
        ' prefilled from the saved LoginUsername and from the ServerAddress that StartServer
        ' writes.
        host.LoginSteps.Enqueue(Sub(form)
                                    prefilled = form.Username & " " & form.ServerAddress
                                    Login(form, form.Username, "secret", "buttonOK")
                                End Sub)
        ' StartServer picks a free loopback port and serves the sample folder to trader with
        ' password secret. Disposing the listener at End Using stops it.
        Using server = host.StartServer()
            Dim sheet = host.Run("click:Trader Sheet Essential").ActiveSheet
            Assert.Equal({"ES", "-outputView 1 -outputStyle 1 -outputSet 00000010 -dateLatest 12/11/2026 -dateOldest 12/09/2026"}, {sheet.Range("C1").Value, sheet.Range("A1").Value})
            Assert.Equal("trader " & Load(RegistryPath.ToolSetRegistry, RegistryValue.ServerAddress), prefilled)
        End Using
        ' Load gives back the plain password while the raw registry value differs, so the password
        ' is stored in a transformed form.
        Assert.Equal("secret", Load(RegistryPath.ToolSetRegistry, RegistryValue.LoginPassword))
        Assert.NotEqual("secret", Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\JSSheet\ToolSetRegistry", "LoginPassword", Nothing))
        ' No file named after this set and profile may remain in the download temp folder once the
        ' download is done.
        Assert.Empty(IO.Directory.GetFiles(GlobalDefine.DownloadTmpDirectory, "00000010_" & GlobalDefine.ProfileID & "_*"))
    End Sub

    <Fact>
    Public Sub RefusedLoginKeepsTheFormAndUnknownSetFallsBackToTheDefaultSet()
        Dim host As New Host(Nothing)
        ' The first step's wrong password must leave the form open so the second step can cancel
        ' it. The refused login then adds no sheet and shows exactly one dialog.
        host.LoginSteps.Enqueue(Sub(form) Login(form, "trader", "wrong", "buttonOK"))
        host.LoginSteps.Enqueue(Sub(form) Login(form, "trader", "wrong", "buttonCancel"))
        ' An unknown saved default set, 99999999, is expected to be replaced by 00000010 in the A1
        ' string once a login succeeds.
        Save(RegistryPath.PreferencesExport, RegistryValue.PreferencesExportDefaultOutputSet, "99999999")
        Using server = host.StartServer()
            Assert.Equal(1, host.Run("click:Trader Sheet Essential").ActiveWorkbook.Worksheets.Count)
            Assert.Equal({"JSSheet: Login failed: the user name or password is not valid."}, host.Dialogs)
            host.LoginSteps.Enqueue(Sub(form) Login(form, "trader", "secret", "buttonOK"))
            Dim sheet = host.Run("click:Trader Sheet Essential").ActiveSheet
            Assert.Equal({"ES", "-outputView 1 -outputStyle 1 -outputSet 00000010 -dateLatest 12/11/2026 -dateOldest 12/09/2026"}, {sheet.Range("C1").Value, sheet.Range("A1").Value})
        End Using
    End Sub

End Class
