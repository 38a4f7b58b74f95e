' Hosts an Excel ribbon add-in built on Add-in Express. It registers for COM, sets ribbon tooltips
' and the SetID box when the add-in loads, and turns ribbon clicks and a keyboard shortcut into
' ExcelFunctions calls that build or refresh report sheets. Every report handler follows the same
' gate: it does nothing while ApplicationDefine.JSSheetIsRunning is True, refuses with a message
' while a cell is being edited, then calls ExcelFunctions.CreateExcelSheet and blanks the status
' bar in a Finally block. New sheets take their set ID from the registry value that the SetID edit
' box writes, while a refresh rebuilds the active sheet from the argument string in its A1 cell
' and the title in B1. The stop button and the shortcut clear the shared running flag, and
' OnSendMessage switches the ribbon controls in response to posted message values.
Imports AddinExpress
Imports AddinExpress.MSO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

''' <summary>Class definition for the JSsheet Add-In.</summary>
''' <remarks>The JSSheet high level CLASSES and FUNCTION procedures which control the overall
''' logic and executions of the JSSheet Module.</remarks>
<ProgId("JSSheet.AddinModule")> _
<Guid("5A666C81-D170-4FD6-8757-A838700AC2FD")> _
Partial Public Class JSSheetAddin
    Inherits ADXAddinModule

#Region "Global Constants"
    ''' <summary>
    ''' GUID string passed with every ApplicationLog.WriteException call in this class. It is a
    ''' different value from the Guid attribute on the class, which COM registration uses.
    ''' </summary>
    Public Const ID As String = "{FEE0EB89-3E4E-47C3-B5A2-E6B24DBBFA1F}"
#End Region

    ''' <summary>
    ''' Creates the module and its designer components.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Visual styles must be enabled before InitializeComponent or any dialog creates a
        ' control, or those controls keep the unthemed look. This applies to the About, Support
        ' and wait forms opened later.
        System.Windows.Forms.Application.EnableVisualStyles()
        InitializeComponent()

    End Sub

#Region "Add-In Express Automatic Code"

    ' Required by Add-In Express - do not modify
    ' the methods within this region

    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        ' Creates the designer container on the first request and returns that same instance on
        ' every later call.
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        GetContainer = components
    End Function

    ''' <summary>
    ''' Runs when the assembly is registered for COM, for example by regasm, with this class's type.
    ''' The work itself is handed to the Add-in Express ADXRegister helper.
    ''' </summary>
    <ComRegisterFunctionAttribute()> _
    Public Shared Sub AddinRegister(ByVal t As Type)
        ADXRegister(t)
    End Sub

    ''' <summary>
    ''' Counterpart of AddinRegister, run when the assembly is unregistered from COM. It passes the
    ''' type to ADXUnregister.
    ''' </summary>
    <ComUnregisterFunctionAttribute()> _
    Public Shared Sub AddinUnregister(ByVal t As Type)
        ADXUnregister(t)
    End Sub

    ''' <summary>
    ''' Adds no behaviour of its own; it only forwards to the base UninstallControls.
    ''' </summary>
    Public Overrides Sub UninstallControls()
        MyBase.UninstallControls()
    End Sub

    ''' <summary>
    ''' Shadows the base CurrentInstance with a typed version so callers reach the ribbon controls
    ''' and ExcelApp without their own cast. The CType fails at run time if the running module is
    ''' not a JSSheetAddin.
    ''' </summary>
    Public Shared Shadows ReadOnly Property CurrentInstance() As JSSheetAddin
        Get
            Return CType(ADXAddinModule.CurrentInstance, JSSheetAddin)
        End Get
    End Property

    ''' <summary>
    ''' Every handler below reaches the workbook, status bar, window position and DisplayAlerts
    ''' through this cast of HostApplication to the Excel application interface.
    ''' </summary>
    Public ReadOnly Property ExcelApp() As Microsoft.Office.Interop.Excel._Application
        Get
            Return CType(Me.HostApplication, Microsoft.Office.Interop.Excel._Application)
        End Get
    End Property

#End Region

#Region "Addin Startup and Shutdown Events"
    ''' <summary>
    ''' Addin Initilization Event
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">EventArgs</param>
    ''' <remarks>The Add-In Express Addin Initialize call allows for the initial
    ''' setup of the addin which includes setting ToolTips, and reading the initia
    ''' orientation stored in the Windows registry.</remarks>
    Private Sub JSSheetModule_AddinInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.AddinInitialize
        ' READ REGISTRY FOR DEFAULT SETTINGS
        ExcelFunctions.ReadSettingFromRegistry()
        '
        ' Define all Tool Tips
        '
        AdxRibbonButton_TraderSheetEssential.SuperTip = "Create a new trader sheet with the essential JSAnalytic variables using the standard mixed number format."
        ' Tooltips are assigned in code once the registry settings have been read, one SuperTip
        ' per ribbon control, including the menu control and the SetID edit box.
        AdxRibbonMenu_TraderSheetComplete.SuperTip = "Click to select a new trader sheet report with the desired number format."
        AdxRibbonButton_TraderSheetStandard.SuperTip = "Create a new trader sheet with all the JSAnalytic variables using the standard mixed number format."
        AdxRibbonButton_TraderSheetWhole.SuperTip = "Create a new trader sheet with all the JSAnalytic variables using a whole number format."
        AdxRibbonButton_TraderSheetDecimal.SuperTip = "Create a new trader sheet with all the JSAnalytic variables using a decimal number format."
        AdxRibbonButton_AnalystComplete.SuperTip = "Create a new analyst sheet with all the JSAnalytic variables using a decimal number format."
        AdxRibbonButton_Integration.SuperTip = "Create a new generic system integration overlay used to link JSAnalytic data with third party applications."
        AdxRibbonButton_TT.SuperTip = "Create a new TT integration overlay which is formatted to allow direct linking with TT applications."
        AdxRibbonButton_CQG.SuperTip = "Create a new CQG integration overlay which is formatted to allow direct linking with TT applications."
        AdxRibbonButton_Range.SuperTip = "Create a new trader sheet with a historical day range. Currently limited to the previous ten business days."
        AdxRibbonButton_Date.SuperTip = "Create a new trader sheet within specific dates. Currently limited to the previous ten business days."
        AdxRibbonButton_Show.SuperTip = "Create a new trader sheet that filters which contract symbols to include."
        AdxRibbonButton_Hide.SuperTip = "Create a new trader sheet that filters which contract symbols to exclude."
        AdxRibbonButton_RefreshData.SuperTip = "Update the selected spreadsheet with the latest JSAnalytic data."
        AdxRibbonButton_About.SuperTip = "Display JSSheet about information including the terms and conditions policy."
        AdxRibbonEditBox_SetID.SuperTip = "Type in a new SetID to change the JSAnalytic data to download. Contact JSServices to receive new Set ID's."

        ' UPDATE GUI DEFAULTS
        Dim stringDefaultSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
        ' Hides the stored set ID when its first character is "0" or "F", the same two prefixes
        ' the SetID edit box rejects. For example, a stored "00000010" leaves the box empty, while
        ' a stored "A1234567" is shown as is.
        If stringDefaultSetID.Substring(0, 1) = "0" Or stringDefaultSetID.Substring(0, 1) = "F" Then
            AdxRibbonEditBox_SetID.Text = ""
        Else
            AdxRibbonEditBox_SetID.Text = stringDefaultSetID
        End If

    End Sub

    ''' <summary>
    ''' Addin Startup Complete Events
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">EventArgs</param>
    ''' <remarks>The Addin Startup Complete event starts the application log when
    ''' logging is enabled, and otherwise deletes it.</remarks>
    Private Sub JSSheetModule_AddinStartupComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.AddinStartupComplete

        '
        ' LOGGING ENABLED
        '
        If Library.Debug.ApplicationLog.Enabled = True Then
            ' With logging on, each Excel session starts a fresh log: the old content is truncated
            ' before the start banner is written.
            Library.Debug.ApplicationLog.Truncate()
            Library.Debug.ApplicationLog.WriteMessage(Nothing)
            Library.Debug.ApplicationLog.WriteMessage("<< JSSHEET START >>")
            ' This is the working directory of the host process, which need not be the add-in's
            ' own folder.
            Library.Debug.ApplicationLog.WriteMessage("Current Directory: " & System.Environment.CurrentDirectory)
            '
            ' LOGGING DISABLED
            '
        Else
            ' With logging off, the existing log is deleted instead of being left from an earlier
            ' session.
            Library.Debug.ApplicationLog.Delete()
        End If

    End Sub

    ''' <summary>
    ''' Writes the stop banner when the host begins shutting the add-in down. The call is made
    ''' whether or not logging was on at startup, so any check of Enabled is left to WriteMessage.
    ''' </summary>
    Private Sub JSSheetModule_AddinBeginShutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.AddinBeginShutdown
        '
        ' LOG END OF APPLICATION
        '
        Library.Debug.ApplicationLog.WriteMessage("<< JSSHEET STOP >>")

    End Sub
#End Region

#Region "Ribbon - Report Group"

    ''' <summary>
    ''' About Information Message Button Click Event
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="control">IRibbonControl</param>
    ''' <param name="pressed">Boolean</param>
    ''' <remarks>The About Info Message click event handles opening the About
    ''' Form.</remarks>
    Private Sub AdxRibbonButton_AboutInformation_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_About.OnClick
        '
        ' Assembly Info
        '
        Dim assemblyInfo As Library.Assembly.AssemblyInformation = New Library.Assembly.AssemblyInformation(System.Reflection.Assembly.GetExecutingAssembly)
        '
        ' EXECUTE
        '
        Try
            '
            ' DO NOT OPEN WHEN JSSHEET IS RUNNING
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                ' The dialog is built only while no JSSheet job is running. Title, version and
                ' release come from the executing assembly through AssemblyInformation.
                Dim formAbout As New Form.About.AboutForm
                formAbout.StartPosition = Windows.Forms.FormStartPosition.CenterParent
                formAbout.ApplicationTitle = assemblyInfo.Title
                formAbout.ApplicationVersion = assemblyInfo.ApplicationVersion
                formAbout.ApplicationRelease = assemblyInfo.ApplicationRelease
                ' ShowDialog is modal, so the ribbon click does not return until the user closes
                ' the dialog.
                formAbout.ShowDialog()
            End If
        Catch ex As Exception
            ' Failures here are only logged, not shown. The string tag passed with ID differs in
            ' every handler of this class, so log entries can be traced to their handler.
            Library.Debug.ApplicationLog.WriteException(ex, ID, "157")
        End Try

    End Sub
    ''' <summary>
    ''' Technical Support Message Button Click Event
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="control">IRibbonControl</param>
    ''' <param name="pressed">Boolean</param>
    ''' <remarks>The Technical Support Info Message click event handles opening the
    ''' Support Form.</remarks>
    Private Sub AdxRibbonButton_TechnicalSupport_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean) Handles AdxRibbonButton_TechnicalSupport.OnClick
        '
        ' Assembly Info
        '
        Dim assemblyInfo As Library.Assembly.AssemblyInformation = New Library.Assembly.AssemblyInformation(System.Reflection.Assembly.GetExecutingAssembly)
        '
        ' EXECUTE
        '
        Try
            '
            ' DO NOT OPEN WHEN JSSHEET IS RUNNING
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                ' Built the same way as the About dialog: only when no job is running, centred on
                ' its parent and shown modally with the assembly's title, version and release.
                Dim formSupport As New Form.Support.SupportForm
                formSupport.StartPosition = Windows.Forms.FormStartPosition.CenterParent
                formSupport.ApplicationTitle = assemblyInfo.Title
                formSupport.ApplicationVersion = assemblyInfo.ApplicationVersion
                formSupport.ApplicationRelease = assemblyInfo.ApplicationRelease
                formSupport.ShowDialog()
            End If
        Catch ex As Exception
            ' As in the About handler, errors go only to the log, with this handler's own tag.
            Library.Debug.ApplicationLog.WriteException(ex, ID, "176")
        End Try

    End Sub
    ''' <summary>
    ''' Stop Execution Button Click Event
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="control">IRibbonControl</param>
    ''' <param name="pressed">Boolean</param>
    ''' <remarks>The stop execution click event resets the status bar to empty which terminates
    ''' the execution of the Refresh Thread.</remarks>
    Private Sub AdxRibbonButton_StopExecution_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_StopExecution.OnClick
        '
        ' SET JSSheet stop executing
        '
        ApplicationDefine.JSSheetIsRunning = False
        '
        ' IF JSSheet is executing, set JSSheetIsRunning to false to stop execution
        '
        If ExcelApp.StatusBar.ToString.StartsWith("JSSheet") Then
            ' The running flag is cleared first, whatever the status bar shows. The stopping
            ' notice replaces the status text only when that text begins with "JSSheet". When
            ' Excel owns the status bar, the property returns False, whose string "False" fails
            ' this test and leaves the bar untouched.
            ExcelApp.StatusBar = "JSSheet Stopping..."
            ' Pumps pending window messages so Excel repaints the status bar with the stopping
            ' notice before the handler returns.
            System.Windows.Forms.Application.DoEvents()
        End If

    End Sub
    ''' <summary>
    ''' Keyboard Shortcut Stops Execution of JSSheet
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <remarks>The Keyboard shortcut (Ctrl-Q) is configured to Stop Execution of
    ''' JSSheet. From investigation, key words in the Excel status bar can trigger
    ''' unwanted events at an unknown execution times in the software. We found
    ''' that the way to stop this action is to disable the status bar from accepting
    ''' keyboard input which will disable the errors.</remarks>
    Private Sub AdxKeyboardShortcut1_Action(ByVal sender As System.Object) Handles AdxKeyboardShortcut1.Action
        '
        ' SET JSSheet stop executing
        '
        ApplicationDefine.JSSheetIsRunning = False
        '
        ' IF JSSheet is executing, set JSSheetIsRunning to false to stop execution
        '
        If ExcelApp.StatusBar.ToString.StartsWith("JSSheet") Then
            ' Same steps as the Stop Execution button, bound to the Add-in Express keyboard
            ' shortcut component, so a job can be halted without reaching the ribbon.
            ExcelApp.StatusBar = "JSSheet Stopping..."
            System.Windows.Forms.Application.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' Receives message values posted to the add-in module and maps three of them to actions; any
    ''' other value is ignored. Code that starts a long job can post RIBBON_OFF_MESSAGE and later
    ''' RIBBON_ON_MESSAGE so the ribbon follows the job's lifetime.
    ''' </summary>
    Private Sub SheetAddin_OnSendMessage(ByVal sender As Object, ByVal e As ADXSendMessageEventArgs) Handles MyBase.OnSendMessage
        '
        ' Disable Ribbon Buttons and Edit Box
        '
        If e.Message = ApplicationDefine.RIBBON_OFF_MESSAGE Then
            ' Disables every control that could start or change work, including the SetID box and
            ' Close Sheet, so nothing competes with a running job.
            AdxRibbonButton_TraderSheetEssential.Enabled = False
            AdxRibbonMenu_TraderSheetComplete.Enabled = False
            AdxRibbonButton_TraderSheetStandard.Enabled = False
            AdxRibbonButton_TraderSheetWhole.Enabled = False
            AdxRibbonButton_TraderSheetDecimal.Enabled = False
            AdxRibbonButton_AnalystComplete.Enabled = False
            AdxRibbonButton_Integration.Enabled = False
            AdxRibbonButton_TT.Enabled = False
            AdxRibbonButton_CQG.Enabled = False
            AdxRibbonButton_Range.Enabled = False
            AdxRibbonButton_Date.Enabled = False
            AdxRibbonButton_Show.Enabled = False
            AdxRibbonButton_Hide.Enabled = False
            AdxRibbonButton_RefreshData.Enabled = False
            AdxRibbonButton_About.Enabled = False
            AdxRibbonEditBox_SetID.Enabled = False
            AdxRibbonButton_CloseSheet.Enabled = False
            AdxRibbonButton_TechnicalSupport.Enabled = False
            AdxRibbonButton_SupportHelp.Enabled = False
            ' Stop Execution is set enabled in both branches, so it stays usable while everything
            ' else is greyed out.
            AdxRibbonButton_StopExecution.Enabled = True
            '
            ' Enable Ribbon Buttons and Edit Box
            '
        ElseIf e.Message = ApplicationDefine.RIBBON_ON_MESSAGE Then
            ' Restores every control that the branch above disabled.
            AdxRibbonButton_TraderSheetEssential.Enabled = True
            AdxRibbonMenu_TraderSheetComplete.Enabled = True
            AdxRibbonButton_TraderSheetStandard.Enabled = True
            AdxRibbonButton_TraderSheetWhole.Enabled = True
            AdxRibbonButton_TraderSheetDecimal.Enabled = True
            AdxRibbonButton_AnalystComplete.Enabled = True
            AdxRibbonButton_Integration.Enabled = True
            AdxRibbonButton_TT.Enabled = True
            AdxRibbonButton_CQG.Enabled = True
            AdxRibbonButton_Range.Enabled = True
            AdxRibbonButton_Date.Enabled = True
            AdxRibbonButton_Show.Enabled = True
            AdxRibbonButton_Hide.Enabled = True
            AdxRibbonButton_RefreshData.Enabled = True
            AdxRibbonButton_About.Enabled = True
            AdxRibbonEditBox_SetID.Enabled = True
            AdxRibbonButton_RefreshData.Enabled = True
            AdxRibbonButton_CloseSheet.Enabled = True
            AdxRibbonButton_TechnicalSupport.Enabled = True
            AdxRibbonButton_SupportHelp.Enabled = True
            AdxRibbonButton_StopExecution.Enabled = True
            '
            ' Wait for Check For Update
            '
        ElseIf e.Message = ApplicationDefine.WAIT_MESSAGE Then
            ' Blocks for about ten seconds in ten one-second sleeps. After each sleep it pumps
            ' messages, so the host window still repaints and handles input between sleeps.
            For i As Integer = 1 To 10
                System.Threading.Thread.Sleep(1000)
                System.Windows.Forms.Application.DoEvents()
            Next
        End If
    End Sub

#End Region

#Region "Ribbon - Group Refresh"

    ''' <summary>
    ''' Refresh Sheet Button Click Event
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="control">IRibbonControl</param>
    ''' <param name="pressed">Boolean</param>
    ''' <remarks>The refresh sheet mouse click event handles updating with the
    ''' latest JSAnalytic data of the current selected spreadsheet.</remarks>
    Private Sub AdxRibbonButton_RefreshSheet_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_RefreshData.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                ' Excel rejects object-model changes while a cell is being edited, so the refresh
                ' is refused with an information message instead of failing partway.
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then

                    ' Setup error message
                    Dim stringErrorMessage As String = Nothing

                    ' Get Validate JSSheet Arguments
                    If ExcelFunctions.ValidArgumentString(ExcelApp.ActiveSheet.Range("A1").Value, Library.Utilities.Utilities.GetValidArgumentList, stringErrorMessage) Then


                        ' Get Arguments From Spreadsheet
                        Dim stringExcelArguments As String = ExcelApp.ActiveSheet.Range("A1").Value.ToString.Trim
                        ' Each -name switch is pulled separately from the untrimmed A1 text, while
                        ' the full argument string passed on is the trimmed copy above. A switch
                        ' that is absent comes back as Nothing, and the defaulting steps below
                        ' test for that.
                        Dim stringArgumentView As String = ExcelFunctions.GetArgumentFromCell(ExcelApp.ActiveSheet.Range("A1").Value.ToString, "-outputView")
                        Dim stringArgumentStyle As String = ExcelFunctions.GetArgumentFromCell(ExcelApp.ActiveSheet.Range("A1").Value.ToString, "-outputStyle")
                        ' -outputSet becomes the set ID argument of CreateExcelSheet. When the
                        ' cell has no such switch, Nothing is passed in that position.
                        Dim stringArgumentSet As String = ExcelFunctions.GetArgumentFromCell(ExcelApp.ActiveSheet.Range("A1").Value.ToString, "-outputSet")
                        Dim stringArgumentDateLatest As String = ExcelFunctions.GetArgumentFromCell(ExcelApp.ActiveSheet.Range("A1").Value.ToString, "-dateLatest")
                        Dim stringArgumentDateOldest As String = ExcelFunctions.GetArgumentFromCell(ExcelApp.ActiveSheet.Range("A1").Value.ToString, "-dateOldest")
                        Dim stringArgumentDateRange As String = ExcelFunctions.GetArgumentFromCell(ExcelApp.ActiveSheet.Range("A1").Value.ToString, "-dateRange")
                        Dim stringArgumentSymbolShow As String = ExcelFunctions.GetArgumentFromCell(ExcelApp.ActiveSheet.Range("A1").Value.ToString, "-symbolShow")
                        Dim stringArgumentSymbolHide As String = ExcelFunctions.GetArgumentFromCell(ExcelApp.ActiveSheet.Range("A1").Value.ToString, "-symbolHide")
                        ' -outputExcelSheet is passed through exactly as read. Unlike the view,
                        ' style and date range, it gets no default here.
                        Dim stringArgumentOutputExcelSheet As String = ExcelFunctions.GetArgumentFromCell(ExcelApp.ActiveSheet.Range("A1").Value.ToString, "-outputExcelSheet")

                        ' Process Default Arguments
                        Dim ExcelTitle As String = Nothing
                        ' A sheet without -outputView is treated as view "1".
                        If stringArgumentView Is Nothing Then stringArgumentView = "1"
                        ' A missing -outputStyle is replaced by the default for the view. A
                        ' default of "0" is turned into "1", so a defaulted style is never "0". An
                        ' explicit -outputStyle from the cell is kept as written.
                        If stringArgumentStyle Is Nothing Then
                            stringArgumentStyle = Library.Utilities.Utilities.GetDefaultStyle(stringArgumentView)
                            If stringArgumentStyle = "0" Then stringArgumentStyle = "1"
                        End If
                        ' Get Title
                        If ExcelApp.ActiveSheet.Range("B1").Value Is Nothing Then
                            ' An empty B1 falls back to the view's default title. Any other B1
                            ' content becomes the title of the rebuilt sheet.
                            ExcelTitle = Library.Utilities.Utilities.GetDefaultTitle(stringArgumentView)
                        Else
                            ExcelTitle = ExcelApp.ActiveSheet.Range("B1").Value.ToString
                        End If


                        ' Validate Arguments
                        If ExcelFunctions.ValidateRefreshArguments(stringArgumentView, stringArgumentStyle, stringArgumentDateLatest, stringArgumentDateOldest, stringArgumentDateRange, stringArgumentSymbolShow, stringArgumentSymbolHide, True) = True Then

                            ' Correct Oldest Date When specified
                            If Not stringArgumentDateRange Is Nothing Or stringArgumentDateOldest Is Nothing Then
                                ' Reconciles the date switches after validation, so at most one of
                                ' -dateOldest and -dateRange reaches CreateExcelSheet. With
                                ' neither present, the range becomes "1". With both present, the
                                ' oldest date wins and the range is cleared. With only one
                                ' present, it is kept as is.
                                If stringArgumentDateOldest Is Nothing And stringArgumentDateRange Is Nothing Then
                                    stringArgumentDateRange = "1"
                                ElseIf Not stringArgumentDateOldest Is Nothing Then
                                    stringArgumentDateRange = Nothing
                                End If
                            ElseIf Not stringArgumentDateOldest Is Nothing Then
                                ' Only the oldest date was given, so the range stays Nothing and
                                ' the oldest date controls the history.
                                stringArgumentDateRange = Nothing
                            End If

                            ' Set enumerations
                            Dim enumExcelView As GlobalDefine.OutputView = Library.Utilities.Utilities.GetViewEnum(stringArgumentView)
                            ' Converts the view and style strings, which validation has already
                            ' accepted, into the enumerations that CreateExcelSheet expects.
                            Dim enumExcelStyle As GlobalDefine.OutputStyle = Library.Utilities.Utilities.GetStyleEnum(stringArgumentStyle)

                            ' Set other arguments
                            ' Dates read from the cell are converted to US format before being
                            ' passed on, the same conversion the Date button applies.
                            Dim stringArgumentOldestDate As String = Library.Utilities.Utilities.FormatDateStringToUSFormat(stringArgumentDateOldest)
                            Dim stringArgumentLatestDate As String = Library.Utilities.Utilities.FormatDateStringToUSFormat(stringArgumentDateLatest)

                            ' Create Sheet 
                            ' The set ID comes from the sheet's own -outputSet argument, not
                            ' from the registry. A refresh therefore keeps the data set the
                            ' sheet was built with, even after the SetID preference changes.
                            ExcelFunctions.CreateExcelSheet(ExcelApp, False, ExcelTitle, enumExcelView, enumExcelStyle, stringExcelArguments, stringArgumentLatestDate, stringArgumentOldestDate, stringArgumentDateRange, stringArgumentSymbolShow, stringArgumentSymbolHide, stringArgumentOutputExcelSheet, stringArgumentSet, True)

                        End If
                    Else
                        ' Shows the message that ValidArgumentString filled in when A1 does not
                        ' hold a valid argument string. Nothing is rebuilt in that case.
                        System.Windows.Forms.MessageBox.Show(stringErrorMessage, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    End If
                Else
                    ' Refused while a cell is being edited, with the same message the new-sheet
                    ' handlers show.
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Any failure during the rebuild is logged with this handler's tag and also shown to
            ' the user.
            Library.Debug.ApplicationLog.WriteException(ex, ID, "363")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ' Runs on every path, including the early exits, and blanks whatever status text the
            ' sheet build left.
            ExcelApp.StatusBar = ""
        End Try
    End Sub

#End Region

#Region "Ribbon - Group Close Sheet"

    ''' <summary>
    ''' Deletes the active worksheet of the active workbook, but refuses when that workbook has only
    ''' one worksheet. Whether Excel asks for confirmation depends on whether A1 holds a value, as
    ''' traced below.
    ''' </summary>
    Private Sub AdxRibbonButton_CloseSelectedSheet_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_CloseSheet.OnClick
        '
        ' Define worksheet variables
        '
        Dim ExcelWorksheets As Microsoft.Office.Interop.Excel.Sheets = Nothing
        ' These Excel COM references are held in locals so the Finally block can release them
        ' whether or not the delete succeeds.
        Dim ExcelWorksheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim ExcelWorksheetActiveRange As Microsoft.Office.Interop.Excel.Range = Nothing
        Dim stringExcelArguments As String = Nothing
        '
        ' EXECUTE
        '
        Try
            '
            ' ONLY DELETE WHEN JSSHEET IS NOT RUNNING
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                '
                ' Get work sheets in active work book
                '
                ExcelWorksheets = ExcelApp.ActiveWorkbook.Worksheets
                '
                ' PROCEED ONLY WHEN THERE IS MORE THAN ONE WORKSHEET
                '
                If ExcelWorksheets.Count > 1 Then
                    ' ActiveSheet is taken as a Worksheet. The count check above looks only at the
                    ' Worksheets collection.
                    ExcelWorksheet = ExcelApp.ActiveWorkbook.ActiveSheet
                    ExcelWorksheetActiveRange = ExcelWorksheet.Range("A1")
                    ' Any value in A1 marks the sheet as a report, since reports keep their
                    ' argument string there. An empty A1 leaves stringExcelArguments as Nothing.
                    If ExcelWorksheet.Range("A1").Value IsNot Nothing Then
                        stringExcelArguments = ExcelWorksheet.Range("A1").Value.ToString.Trim
                    End If
                    '
                    ' IS THIS A JSSHEET
                    '
                    If Not stringExcelArguments Is Nothing Then
                        ' For a report sheet, Excel's delete confirmation is suppressed so the
                        ' sheet is removed at once, then alerts are switched back on.
                        ExcelApp.DisplayAlerts = False
                        ExcelWorksheet.Delete()
                        ExcelApp.DisplayAlerts = True
                    Else
                        ' A sheet with an empty A1 is deleted with DisplayAlerts unchanged, so
                        ' Excel may ask the user to confirm first.
                        ExcelWorksheet.Delete()
                    End If
                Else
                    ' Reached when the active workbook holds a single worksheet; nothing is
                    ' deleted.
                    System.Windows.Forms.MessageBox.Show("Cannot delete the last worksheet. At least one worksheet must be present in an Excel workbook.", "JSSheet", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                End If
            End If
            '
            ' CATCH ERRORS
            '
        Catch ex As Exception
            '
            ' LOG ERROR
            '
            ' A failed delete must not leave Excel's prompts switched off.
            ExcelApp.DisplayAlerts = True
            ' The error is logged with this handler's tag and then shown. The Finally block still
            ' releases the COM references.
            Library.Debug.ApplicationLog.WriteException(ex, ID, "403")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            '
            ' CLEAN UP MEMORY USED
            '
        Finally
            ' Releases the range, then the sheet, then the collection. Each is released only when
            ' it was assigned and is a COM object, so the runtime wrappers do not keep those Excel
            ' objects alive after the handler.
            If Not ExcelWorksheetActiveRange Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(ExcelWorksheetActiveRange) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(ExcelWorksheetActiveRange)
            If Not ExcelWorksheet Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(ExcelWorksheet) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(ExcelWorksheet)
            If Not ExcelWorksheets Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(ExcelWorksheets) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(ExcelWorksheets)
        End Try
    End Sub

#End Region

#Region "Ribbon - Group Support"

    ''' <summary>
    ''' Passes Excel's top, left, height and width to CenterChildToParent, with Nothing for the
    ''' child and the last argument. The wait form is then created with CenterParent as its start
    ''' position.
    ''' </summary>
    Private Sub AdxRibbonButton_SupportHelp_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_SupportHelp.OnClick

        '
        ' Center Wait Form to Excel
        '
        Library.Utilities.Utilities.CenterChildToParent(Nothing, CInt(ExcelApp.Top), CInt(ExcelApp.Left), CInt(ExcelApp.Height), CInt(ExcelApp.Width), Nothing)
        '
        ' EXECUTE
        '
        Dim formWait As WaitForm = New SELVEREN.WaitForm
        ' Show is modeless, so the handler returns as soon as the form appears and the form stays
        ' open on its own.
        formWait.StartPosition = Windows.Forms.FormStartPosition.CenterParent
        formWait.Show()

    End Sub

#End Region

#Region "New Report Group"

    ''' <summary>
    ''' Builds a new essential trader sheet. Every new-sheet handler passes True as the second
    ''' argument and False as the last, the reverse of the refresh call. The argument string and any
    ''' filter not named by a handler are passed as Nothing.
    ''' </summary>
    Private Sub AdxRibbonButton_Essential_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean) Handles AdxRibbonButton_TraderSheetEssential.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                ' Same edit-mode guard as the refresh: object-model work is refused while a cell
                ' is being edited.
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then
                    ' The set ID is read from the registry on each click, so a value saved from
                    ' the SetID edit box applies to the next new sheet without restarting Excel.
                    Dim stringOutputSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    ' The title is the default title for the view's string form, so it always
                    ' matches the view passed in the same call.
                    ExcelFunctions.CreateExcelSheet(ExcelApp, True, Library.Utilities.Utilities.GetDefaultTitle(Library.Utilities.Utilities.GetViewString(GlobalDefine.OutputView.OutputViewEssential)), GlobalDefine.OutputView.OutputViewEssential, GlobalDefine.OutputStyle.OutputStyleEssential, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, stringOutputSetID, False)
                Else
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Library.Debug.ApplicationLog.WriteException(ex, ID, "453")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ' Blanks the status bar on every path, as the refresh handler does.
            ExcelApp.StatusBar = ""
        End Try
    End Sub

    ''' <summary>
    ''' Full trader sheet with the standard view and the mixed decimal style; otherwise identical to
    ''' the essential handler.
    ''' </summary>
    Private Sub AdxRibbonButton_TraderSheetStandard_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_TraderSheetStandard.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then
                    '
                    ' GET DEFAULT SET FROM REGISTRY
                    '
                    Dim stringOutputSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    ' The Range, Date, Show and Hide handlers reuse this same view and style pair.
                    ' They differ only in the filter arguments they add.
                    ExcelFunctions.CreateExcelSheet(ExcelApp, True, Library.Utilities.Utilities.GetDefaultTitle(Library.Utilities.Utilities.GetViewString(GlobalDefine.OutputView.OutputViewStandard)), GlobalDefine.OutputView.OutputViewStandard, GlobalDefine.OutputStyle.OutputStyleDecimalMixed, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, stringOutputSetID, False)
                Else
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Library.Debug.ApplicationLog.WriteException(ex, ID, "483")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.StatusBar = ""
        End Try

    End Sub

    ''' <summary>
    ''' Same flow, with the standard-whole view and the whole-number style.
    ''' </summary>
    Private Sub AdxRibbonButton_TraderSheetWhole_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_TraderSheetWhole.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then
                    '
                    ' GET DEFAULT SET FROM REGISTRY
                    '
                    Dim stringOutputSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    ExcelFunctions.CreateExcelSheet(ExcelApp, True, Library.Utilities.Utilities.GetDefaultTitle(Library.Utilities.Utilities.GetViewString(GlobalDefine.OutputView.OutputViewStandardWhole)), GlobalDefine.OutputView.OutputViewStandardWhole, GlobalDefine.OutputStyle.OutputStyleWhole, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, stringOutputSetID, False)
                Else
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Library.Debug.ApplicationLog.WriteException(ex, ID, "513")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.StatusBar = ""
        End Try
    End Sub

    ''' <summary>
    ''' Same flow, with the standard-decimal view and the decimal style.
    ''' </summary>
    Private Sub AdxRibbonButton_TraderSheetDecimal_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_TraderSheetDecimal.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then
                    '
                    ' GET DEFAULT SET FROM REGISTRY
                    '
                    Dim stringOutputSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    ExcelFunctions.CreateExcelSheet(ExcelApp, True, Library.Utilities.Utilities.GetDefaultTitle(Library.Utilities.Utilities.GetViewString(GlobalDefine.OutputView.OutputViewStandardDecimal)), GlobalDefine.OutputView.OutputViewStandardDecimal, GlobalDefine.OutputStyle.OutputStyleDecimal, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, stringOutputSetID, False)
                Else
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Library.Debug.ApplicationLog.WriteException(ex, ID, "543")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.StatusBar = ""
        End Try
    End Sub

    ''' <summary>
    ''' Analyst sheet: same flow, with the analyst view and style.
    ''' </summary>
    Private Sub AdxRibbonButton_AnalystComplete_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_AnalystComplete.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then
                    '
                    ' GET DEFAULT SET FROM REGISTRY
                    '
                    Dim stringOutputSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    ExcelFunctions.CreateExcelSheet(ExcelApp, True, Library.Utilities.Utilities.GetDefaultTitle(Library.Utilities.Utilities.GetViewString(GlobalDefine.OutputView.OutputViewAnalyst)), GlobalDefine.OutputView.OutputViewAnalyst, GlobalDefine.OutputStyle.OutputStyleAnalyst, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, stringOutputSetID, False)
                Else
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Library.Debug.ApplicationLog.WriteException(ex, ID, "573")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.StatusBar = ""
        End Try
    End Sub

#End Region

#Region "New Overlay Group"

    ''' <summary>
    ''' Create Integration Overlay Trader Sheet Report
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="control">IRibbonControl</param>
    ''' <param name="pressed">Boolean</param>
    ''' <remarks>The Excel Integration button will create a new trader sheet overlay.
    ''' This is formatted by using a decimal decimal number format and color
    ''' formating used to be integrated with third party applications.</remarks>
    Private Sub AdxRibbonButton_Integration_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_Integration.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then
                    '
                    ' GET DEFAULT SET FROM REGISTRY
                    '
                    Dim stringOutputSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    ' The generic integration overlay uses the integration view and style. Apart
                    ' from those two enumerations, the call matches the trader-sheet handlers.
                    ExcelFunctions.CreateExcelSheet(ExcelApp, True, Library.Utilities.Utilities.GetDefaultTitle(Library.Utilities.Utilities.GetViewString(GlobalDefine.OutputView.OutputViewIntegration)), GlobalDefine.OutputView.OutputViewIntegration, GlobalDefine.OutputStyle.OutputStyleIntegration, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, stringOutputSetID, False)
                Else
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Library.Debug.ApplicationLog.WriteException(ex, ID, "603")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.StatusBar = ""
        End Try
    End Sub
    ''' <summary>
    ''' Create TT Integration Overlay Trader Sheet Report
    ''' </summary>
    ''' <param name="sender">Object</param>
    ''' <param name="control">IRibbonControl</param>
    ''' <param name="pressed">Boolean</param>
    ''' <remarks>The TT button will create a new trader sheet overlay. This is formatted by
    ''' using a decimal decimal number format and color formating used to be
    ''' integrated with TT applications.</remarks>
    Private Sub AdxRibbonButton_TT_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_TT.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then
                    '
                    ' GET DEFAULT SET FROM REGISTRY
                    '
                    Dim stringOutputSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    ' The TT button pairs the OutputViewTransaction view with OutputStyleTT.
                    ExcelFunctions.CreateExcelSheet(ExcelApp, True, Library.Utilities.Utilities.GetDefaultTitle(Library.Utilities.Utilities.GetViewString(GlobalDefine.OutputView.OutputViewTransaction)), GlobalDefine.OutputView.OutputViewTransaction, GlobalDefine.OutputStyle.OutputStyleTT, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, stringOutputSetID, False)
                Else
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Library.Debug.ApplicationLog.WriteException(ex, ID, "633")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.StatusBar = ""
        End Try
    End Sub

    Private Sub AdxRibbonButton_CQG_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_CQG.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then
                    '
                    ' GET DEFAULT SET FROM REGISTRY
                    '
                    Dim stringOutputSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    ' The CQG button pairs OutputCQG with OutputStyleCQG. The rest matches the
                    ' other overlay handlers.
                    ExcelFunctions.CreateExcelSheet(ExcelApp, True, Library.Utilities.Utilities.GetDefaultTitle(Library.Utilities.Utilities.GetViewString(GlobalDefine.OutputView.OutputCQG)), GlobalDefine.OutputView.OutputCQG, GlobalDefine.OutputStyle.OutputStyleCQG, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, stringOutputSetID, False)
                Else
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Library.Debug.ApplicationLog.WriteException(ex, ID, "664")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.StatusBar = ""
        End Try
    End Sub

#End Region

#Region "New Custom Trader Sheet Report Group"

    Private Sub AdxRibbonButton_Range_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_Range.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then
                    Dim stringOutputSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    ' Passes 2 in the date-range position, the ninth argument, which matches
                    ' stringArgumentDateRange in the refresh call. Both dates stay Nothing.
                    ExcelFunctions.CreateExcelSheet(ExcelApp, True, Library.Utilities.Utilities.GetDefaultTitle(Library.Utilities.Utilities.GetViewString(GlobalDefine.OutputView.OutputViewStandard)), GlobalDefine.OutputView.OutputViewStandard, GlobalDefine.OutputStyle.OutputStyleDecimalMixed, Nothing, Nothing, Nothing, 2, Nothing, Nothing, Nothing, stringOutputSetID, False)
                Else
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Library.Debug.ApplicationLog.WriteException(ex, ID, "695")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.StatusBar = ""
        End Try
    End Sub

    Private Sub AdxRibbonButton_Date_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_Date.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then
                    Dim stringOutputSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    ' Passes today's date as both the latest and the oldest date, formatted as
                    ' MM/dd/yyyy and run through FormatDateStringToUSFormat. In a .NET custom
                    ' format the "/" stands for the current culture's date separator, so the
                    ' string handed to the converter carries that separator.
                    ExcelFunctions.CreateExcelSheet(ExcelApp, True, Library.Utilities.Utilities.GetDefaultTitle(Library.Utilities.Utilities.GetViewString(GlobalDefine.OutputView.OutputViewStandard)), GlobalDefine.OutputView.OutputViewStandard, GlobalDefine.OutputStyle.OutputStyleDecimalMixed, Nothing, Library.Utilities.Utilities.FormatDateStringToUSFormat(DateTime.Today.ToString("MM/dd/yyyy")), Library.Utilities.Utilities.FormatDateStringToUSFormat(DateTime.Today.ToString("MM/dd/yyyy")), Nothing, Nothing, Nothing, Nothing, stringOutputSetID, False)
                Else
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Library.Debug.ApplicationLog.WriteException(ex, ID, "729")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.StatusBar = ""
        End Try
    End Sub

    Private Sub AdxRibbonButton_Show_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_Show.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then
                    Dim stringOutputSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    ' Passes the comma-separated list "ES,YM,CD" in the symbol-show position, the
                    ' tenth argument, with no hide list.
                    ExcelFunctions.CreateExcelSheet(ExcelApp, True, Library.Utilities.Utilities.GetDefaultTitle(Library.Utilities.Utilities.GetViewString(GlobalDefine.OutputView.OutputViewStandard)), GlobalDefine.OutputView.OutputViewStandard, GlobalDefine.OutputStyle.OutputStyleDecimalMixed, Nothing, Nothing, Nothing, Nothing, "ES,YM,CD", Nothing, Nothing, stringOutputSetID, False)
                Else
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Library.Debug.ApplicationLog.WriteException(ex, ID, "257")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.StatusBar = ""
        End Try
    End Sub

    Private Sub AdxRibbonButton_Hide_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AdxRibbonButton_Hide.OnClick
        '
        ' EXECUTE
        '
        Try
            '
            ' RESTRICT MULTIPLE DOWNLOADS
            '
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                If Not ExcelFunctions.ExcelInEditMode(ExcelApp) Then
                    Dim stringOutputSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    ' Passes the same show list, plus "YM" in the symbol-hide position, the
                    ' eleventh argument.
                    ExcelFunctions.CreateExcelSheet(ExcelApp, True, Library.Utilities.Utilities.GetDefaultTitle(Library.Utilities.Utilities.GetViewString(GlobalDefine.OutputView.OutputViewStandard)), GlobalDefine.OutputView.OutputViewStandard, GlobalDefine.OutputStyle.OutputStyleDecimalMixed, Nothing, Nothing, Nothing, Nothing, "ES,YM,CD", "YM", Nothing, stringOutputSetID, False)
                Else
                    System.Windows.Forms.MessageBox.Show(ExcelFunctions.ExcelInEditModeErrorMessage(), "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            Library.Debug.ApplicationLog.WriteException(ex, ID, "318")
            System.Windows.Forms.MessageBox.Show(ex.Message, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.StatusBar = ""
        End Try
    End Sub

#End Region

#Region "Preferences Group"

    ''' <summary>
    ''' Checks the set ID typed into the ribbon edit box and saves it to the registry value the
    ''' new-sheet handlers read. An accepted entry is saved trimmed, an empty one saves the default,
    ''' and a rejected one is logged, shown and replaced by the stored value. Nothing at all happens
    ''' while a job is running.
    ''' </summary>
    Private Sub AdxRibbonEditBox_SetID_OnChange(ByVal sender As Object, ByVal Control As AddinExpress.MSO.IRibbonControl, ByVal text As String) Handles AdxRibbonEditBox_SetID.OnChange
        '
        ' VERIFY MULTIPLE DOWNLOADS ARE NOT OCCURING
        '
        Dim boolErrorMessagePresent As Boolean = False
        ' Only one of the checks below can fire for each change, so the message holds a single
        ' reason even though it is built with +=.
        Dim stringErrorMessage As String = ""
        Try
            If Not ApplicationDefine.JSSheetIsRunning = True Then
                '
                ' VALIDATE WHEN SOMETHING IS TYPED INTO THE EDIT BOX
                '
                If AdxRibbonEditBox_SetID.Text.Trim <> "" Then
                    ' Length is measured on the trimmed text: " ABCD1234 " passes, while "ABC123"
                    ' fails with the eight-character message.
                    If AdxRibbonEditBox_SetID.Text.Trim.Length <> 8 Then
                        boolErrorMessagePresent = True
                        stringErrorMessage += "Output SetID must be 8 characters."
                    ElseIf AdxRibbonEditBox_SetID.Text.Trim.Substring(0, 1) = "0" Then
                        ' The prefix checks run only for eight-character entries, so "0123"
                        ' reports the length error rather than the "0" error.
                        boolErrorMessagePresent = True
                        stringErrorMessage += "Output SetID cannot start with a ""0"" character."
                    ElseIf AdxRibbonEditBox_SetID.Text.Trim.Substring(0, 1) = "F" Then
                        boolErrorMessagePresent = True
                        stringErrorMessage += "Output SetID cannot start with an ""F"" character."
                    End If
                End If
                '
                ' REPORT ERROR MESSAGE IF NEEDED
                '
                If boolErrorMessagePresent = True Then
                    '
                    ' LOG ERROR
                    '
                    Library.Debug.ApplicationLog.WriteMessage("Error Saving Preferences: " + stringErrorMessage, Library.Debug.ApplicationLog.LogEntryType.ErrorMessage)
                    '
                    ' DISPLAY ERROR MESSAGE
                    '
                    System.Windows.Forms.MessageBox.Show("Error Saving Preferences: " + stringErrorMessage, "JSSheet", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)

                ElseIf AdxRibbonEditBox_SetID.Text.Trim <> "" Then
                    ' Saves the trimmed text. A failed save is logged but not shown, and the box
                    ' keeps what was typed.
                    If Not Library.Registry.ApplicationSetting.Save(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet, AdxRibbonEditBox_SetID.Text.Trim) Then
                        Library.Debug.ApplicationLog.WriteMessage("JSSheet Preferences: Could not save OutputSet registry value.", Library.Debug.ApplicationLog.LogEntryType.ErrorMessage)
                    End If
                Else
                    ' An empty or blank edit box stores "00000010" as the set ID. No typed ID may start
                    ' with "0", so the load code recognizes this value as the default and
                    ' shows an empty box again.
                    If Not Library.Registry.ApplicationSetting.Save(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet, "00000010") Then
                        ' A failure to save the default is likewise only logged.
                        Library.Debug.ApplicationLog.WriteMessage("JSSheet Preferences: Could not save OutputSet registry value.", Library.Debug.ApplicationLog.LogEntryType.ErrorMessage)
                    End If

                End If

                ' After a rejected entry, the box is reset from the registry using the same
                ' "0"/"F" rule as at load. It then shows the last accepted ID, or stays empty when
                ' the stored value is the default.
                If boolErrorMessagePresent Then
                    Dim stringDefaultSetID As String = Library.Registry.ApplicationSetting.Load(Library.Registry.ApplicationSetting.RegistryPath.PreferencesExport, Library.Registry.ApplicationSetting.RegistryValue.PreferencesExportDefaultOutputSet)
                    If stringDefaultSetID.Substring(0, 1) = "0" Or stringDefaultSetID.Substring(0, 1) = "F" Then
                        AdxRibbonEditBox_SetID.Text = ""
                    Else
                        AdxRibbonEditBox_SetID.Text = stringDefaultSetID
                    End If
                End If

            End If

        Catch ex As Exception
            ' Exceptions are logged only, and the box keeps whatever text it had at that point.
            Library.Debug.ApplicationLog.WriteException(ex, ID, "851")
        End Try
    End Sub

#End Region


End Class
