' Excel's part and no more: a stand-in Excel with one workbook and sheet loads the add-in,
' performs the actions given as arguments in order, unloads it and prints what Excel shows.
Imports AddinExpress.MSO
Imports Microsoft.Office.Interop.Excel

Public Module ExcelHost

    ''' <summary>
    ''' Registry path under HKEY_CURRENT_USER that the register and unregister actions look up after
    ''' running, to report whether the add-in's key exists.
    ''' </summary>
    Public Const AddinKey As String = "Software\Microsoft\Office\Excel\Addins\JSSheet.AddinModule"

    <STAThread>
    Sub Main(args As String())
        ' Each command-line argument is one action. After Run returns, the status bar and every
        ' used cell of each sheet are printed, with the active sheet marked.
        Dim excelApp As _Application = Run(args, AddressOf Console.WriteLine)
        Console.WriteLine("Status bar: " & excelApp.StatusBar.ToString())
        For Each sheet As Worksheet In excelApp.ActiveWorkbook.Worksheets
            Console.WriteLine("Sheet " & sheet.Name & If(sheet Is excelApp.ActiveSheet, " (active)", ""))
            For Each cell As Range In sheet.UsedCells()
                ' The fill is printed only when Interior.Color is set. Red comes from the low
                ' byte, green from the next byte and blue from the high one, so a color of 255
                ' gives FF, 00 and 00, which prints as fill #FF0000.
                Console.WriteLine("  " & cell.Address & " | " & CStr(cell.Value) & " | " & CStr(cell.NumberFormat) & If(cell.Interior.Color Is Nothing, "", " | fill #" & (CInt(cell.Interior.Color) Mod 256).ToString("X2") & (CInt(cell.Interior.Color) \ 256 Mod 256).ToString("X2") & (CInt(cell.Interior.Color) \ 65536).ToString("X2")))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Loads the add-in into a new stand-in Excel, performs the actions, unloads it and returns
    ''' Excel; each line of what happened goes to report.
    ''' </summary>
    Public Function Run(actions As String(), report As Action(Of String)) As _Application
        Dim excelApp As New Application()
        excelApp.Workbooks.Add()
        Dim addin As New SELVEREN.JSSheetAddin()
        addin.Connect(excelApp)
        ' Holds an action marked @run until the next unmarked action, which posts it to the add-in
        ' and then runs itself. A later @run action replaces an earlier one, and an @run action at
        ' the end is never performed.
        Dim pending As Action = Nothing
        For Each action As String In actions
            Dim duringRun As Boolean = action.EndsWith("@run")
            Dim name As String = action.Split(":"c)(0)
            ' For "cell:A1=5@run" the name is "cell" and the value is "A1=5". An action without a
            ' colon, such as "edit", gets an empty value.
            Dim value As String = action.Substring(name.Length).TrimStart(":"c).Replace("@run", "")
            Dim perform As Action
            Select Case name
                Case "click"
                    ' The button is looked up by caption now, so a missing caption throws while
                    ' parsing, but it is clicked only when perform runs.
                    Dim button As ADXRibbonButton = addin.Controls().OfType(Of ADXRibbonButton)().First(Function(b) b.Caption = value)
                    perform = Sub() If Not button.PerformClick() Then report("Refused: " & value & " is disabled")
                Case "key"
                    perform = AddressOf addin.Controls().OfType(Of ADXKeyboardShortcut)().First(Function(k) k.ShortcutText = value).Press
                Case "type"
                    perform = Sub() addin.Controls().OfType(Of ADXRibbonEditBox)().First().TypeText(value)
                Case "message"
                    perform = Sub() addin.SendMessage(CInt(value))
                Case "edit"
                    perform = Sub() excelApp.EditingCell = True
                Case "cell"
                    ' Only the first = splits the address from the value, so "B2=x=y" writes "x=y"
                    ' into B2.
                    perform = Sub() excelApp.ActiveSheet.Range(value.Split("="c)(0)).Value = value.Substring(value.IndexOf("="c) + 1)
                Case "protect"
                    perform = Sub() excelApp.ActiveWorkbook.ProtectStructure = True
                Case "sheet"
                    perform = Sub() excelApp.ActiveWorkbook.Worksheets(value).Activate()
                Case "register", "unregister"
                    perform = Sub()
                                  If name = "register" Then SELVEREN.JSSheetAddin.AddinRegister(GetType(SELVEREN.JSSheetAddin)) Else SELVEREN.JSSheetAddin.AddinUnregister(GetType(SELVEREN.JSSheetAddin))
                                  report("Add-in key " & If(Microsoft.Win32.Registry.CurrentUser.OpenSubKey(AddinKey) Is Nothing, "absent", "present") & ": HKCU\" & AddinKey)
                              End Sub
                Case Else
                    Throw New ArgumentException("Unknown action: " & action)
            End Select
            If duringRun Then
                pending = perform
            Else
                If pending IsNot Nothing Then addin.Post(pending)
                pending = Nothing
                perform()
            End If
        Next
        ' The reports come after Disconnect, so they show the state the add-in leaves behind. The
        ' disabled list is empty when every control is enabled.
        addin.Disconnect()
        report("SetID box: " & addin.Controls().OfType(Of ADXRibbonEditBox)().First().Text)
        report("Disabled: " & String.Join(", ", addin.Controls().OfType(Of ADXRibbonControl)().Where(Function(c) Not c.Enabled).Select(Function(c) c.Caption)))
        Return excelApp
    End Function

End Module
