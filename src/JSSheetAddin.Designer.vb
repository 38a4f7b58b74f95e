Partial Class JSSheetAddin
    Inherits AddinExpress.MSO.ADXAddinModule

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JSSheetAddin))
        Me.AdxRibbonTab1 = New AddinExpress.MSO.ADXRibbonTab(Me.components)
        Me.AdxRibbonGroup_Report = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.AdxRibbonButton_TraderSheetEssential = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.AdxRibbonMenu_TraderSheetComplete = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
        Me.AdxRibbonButton_TraderSheetStandard = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonButton_TraderSheetWhole = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonButton_TraderSheetDecimal = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonButton_AnalystComplete = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonGroup_Overlay = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.AdxRibbonButton_Integration = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonButton_TT = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonButton_CQG = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonGroup_Custom = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.AdxRibbonButton_Range = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonButton_Date = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonButton_Show = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonButton_Hide = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonGroup2 = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.AdxRibbonButton_RefreshData = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonGroup5 = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.AdxRibbonButton_StopExecution = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonGroup3 = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.AdxRibbonButton_CloseSheet = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonGroup4 = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.AdxRibbonButton_TechnicalSupport = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonButton_About = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonButton_SupportHelp = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonGroup_SetID = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.AdxRibbonEditBox_SetID = New AddinExpress.MSO.ADXRibbonEditBox(Me.components)
        Me.AdxKeyboardShortcut1 = New AddinExpress.MSO.ADXKeyboardShortcut(Me.components)
        Me.AdxRibbonButton1 = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        '
        'AdxRibbonTab1
        '
        Me.AdxRibbonTab1.Caption = "JSSHEET"
        Me.AdxRibbonTab1.Controls.Add(Me.AdxRibbonGroup_Report)
        Me.AdxRibbonTab1.Controls.Add(Me.AdxRibbonGroup_Overlay)
        Me.AdxRibbonTab1.Controls.Add(Me.AdxRibbonGroup_Custom)
        Me.AdxRibbonTab1.Controls.Add(Me.AdxRibbonGroup2)
        Me.AdxRibbonTab1.Controls.Add(Me.AdxRibbonGroup5)
        Me.AdxRibbonTab1.Controls.Add(Me.AdxRibbonGroup3)
        Me.AdxRibbonTab1.Controls.Add(Me.AdxRibbonGroup4)
        Me.AdxRibbonTab1.Controls.Add(Me.AdxRibbonGroup_SetID)
        Me.AdxRibbonTab1.Id = "adxRibbonTab_fa90c28f836b45ddbab5aa713604b00c"
        Me.AdxRibbonTab1.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        '
        'AdxRibbonGroup_Report
        '
        Me.AdxRibbonGroup_Report.AutoScale = True
        Me.AdxRibbonGroup_Report.Caption = "New Report"
        Me.AdxRibbonGroup_Report.CenterVertically = True
        Me.AdxRibbonGroup_Report.Controls.Add(Me.AdxRibbonButton_TraderSheetEssential)
        Me.AdxRibbonGroup_Report.Controls.Add(Me.AdxRibbonMenu_TraderSheetComplete)
        Me.AdxRibbonGroup_Report.Controls.Add(Me.AdxRibbonButton_AnalystComplete)
        Me.AdxRibbonGroup_Report.Id = "adxRibbonGroup_caa6e3546f2c4ed0a962ce497bfe4e04"
        Me.AdxRibbonGroup_Report.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonGroup_Report.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        '
        'AdxRibbonButton_TraderSheetEssential
        '
        Me.AdxRibbonButton_TraderSheetEssential.Caption = "Trader Sheet Essential"
        Me.AdxRibbonButton_TraderSheetEssential.Id = "adxRibbonButton_8ae63b86ad4c412bac5399d4a33465a8"
        Me.AdxRibbonButton_TraderSheetEssential.Image = 6
        Me.AdxRibbonButton_TraderSheetEssential.ImageList = Me.ImageList1
        Me.AdxRibbonButton_TraderSheetEssential.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_TraderSheetEssential.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_TraderSheetEssential.ScreenTip = "New Trader Sheet Essential Report"
        Me.AdxRibbonButton_TraderSheetEssential.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "document_flat-add.ico")
        Me.ImageList1.Images.SetKeyName(1, "document_flat-add2.ico")
        Me.ImageList1.Images.SetKeyName(2, "document_flat-add3.ico")
        Me.ImageList1.Images.SetKeyName(3, "document_flat-update.ico")
        Me.ImageList1.Images.SetKeyName(4, "delete.ico")
        Me.ImageList1.Images.SetKeyName(5, "document_color_blue-add2.ico")
        Me.ImageList1.Images.SetKeyName(6, "document_color_green-add2.ico")
        Me.ImageList1.Images.SetKeyName(7, "document_color_red-add2.ico")
        Me.ImageList1.Images.SetKeyName(8, "document-add2.ico")
        Me.ImageList1.Images.SetKeyName(9, "help.ico")
        Me.ImageList1.Images.SetKeyName(10, "help2.ico")
        Me.ImageList1.Images.SetKeyName(11, "refresh_update.ico")
        Me.ImageList1.Images.SetKeyName(12, "application.ico")
        Me.ImageList1.Images.SetKeyName(13, "cancel.ico")
        Me.ImageList1.Images.SetKeyName(14, "delete_button_errors.ico")
        '
        'AdxRibbonMenu_TraderSheetComplete
        '
        Me.AdxRibbonMenu_TraderSheetComplete.Caption = "Trader Sheet Complete"
        Me.AdxRibbonMenu_TraderSheetComplete.Controls.Add(Me.AdxRibbonButton_TraderSheetStandard)
        Me.AdxRibbonMenu_TraderSheetComplete.Controls.Add(Me.AdxRibbonButton_TraderSheetWhole)
        Me.AdxRibbonMenu_TraderSheetComplete.Controls.Add(Me.AdxRibbonButton_TraderSheetDecimal)
        Me.AdxRibbonMenu_TraderSheetComplete.Id = "adxRibbonMenu_4636aecc58194b288c967067915878b9"
        Me.AdxRibbonMenu_TraderSheetComplete.Image = 6
        Me.AdxRibbonMenu_TraderSheetComplete.ImageList = Me.ImageList1
        Me.AdxRibbonMenu_TraderSheetComplete.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonMenu_TraderSheetComplete.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonMenu_TraderSheetComplete.ScreenTip = "New Trader Sheet Complete Report"
        Me.AdxRibbonMenu_TraderSheetComplete.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonButton_TraderSheetStandard
        '
        Me.AdxRibbonButton_TraderSheetStandard.Caption = "Standard Number Format"
        Me.AdxRibbonButton_TraderSheetStandard.Id = "adxRibbonButton_d7f2e66de1494345b2701878188ccf10"
        Me.AdxRibbonButton_TraderSheetStandard.Image = 6
        Me.AdxRibbonButton_TraderSheetStandard.ImageList = Me.ImageList1
        Me.AdxRibbonButton_TraderSheetStandard.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_TraderSheetStandard.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_TraderSheetStandard.ScreenTip = "New Trader Sheet Complete Report"
        '
        'AdxRibbonButton_TraderSheetWhole
        '
        Me.AdxRibbonButton_TraderSheetWhole.Caption = "Whole Number Format"
        Me.AdxRibbonButton_TraderSheetWhole.Id = "adxRibbonButton_3ea6fbd24f484bd7b56445d04ca18619"
        Me.AdxRibbonButton_TraderSheetWhole.Image = 6
        Me.AdxRibbonButton_TraderSheetWhole.ImageList = Me.ImageList1
        Me.AdxRibbonButton_TraderSheetWhole.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_TraderSheetWhole.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_TraderSheetWhole.ScreenTip = "New Trader Sheet Complete Report"
        '
        'AdxRibbonButton_TraderSheetDecimal
        '
        Me.AdxRibbonButton_TraderSheetDecimal.Caption = "Decimal Number Format"
        Me.AdxRibbonButton_TraderSheetDecimal.Id = "adxRibbonButton_0cf3d519f0cd4e9bb03e46080f7943ed"
        Me.AdxRibbonButton_TraderSheetDecimal.Image = 6
        Me.AdxRibbonButton_TraderSheetDecimal.ImageList = Me.ImageList1
        Me.AdxRibbonButton_TraderSheetDecimal.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_TraderSheetDecimal.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_TraderSheetDecimal.ScreenTip = "New Trader Sheet Complete Report"
        '
        'AdxRibbonButton_AnalystComplete
        '
        Me.AdxRibbonButton_AnalystComplete.Caption = "Analyst Sheet Complete"
        Me.AdxRibbonButton_AnalystComplete.Id = "adxRibbonButton_65fbba53a279470a83efaaa96a15dbc5"
        Me.AdxRibbonButton_AnalystComplete.Image = 6
        Me.AdxRibbonButton_AnalystComplete.ImageList = Me.ImageList1
        Me.AdxRibbonButton_AnalystComplete.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_AnalystComplete.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_AnalystComplete.ScreenTip = "New Analyst Sheet Complete Report"
        Me.AdxRibbonButton_AnalystComplete.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonGroup_Overlay
        '
        Me.AdxRibbonGroup_Overlay.AutoScale = True
        Me.AdxRibbonGroup_Overlay.Caption = "New Overlay"
        Me.AdxRibbonGroup_Overlay.CenterVertically = True
        Me.AdxRibbonGroup_Overlay.Controls.Add(Me.AdxRibbonButton_Integration)
        Me.AdxRibbonGroup_Overlay.Controls.Add(Me.AdxRibbonButton_TT)
        Me.AdxRibbonGroup_Overlay.Controls.Add(Me.AdxRibbonButton_CQG)
        Me.AdxRibbonGroup_Overlay.Id = "adxRibbonGroup_29613d063f4a488b8258e052433304ff"
        Me.AdxRibbonGroup_Overlay.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonGroup_Overlay.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        '
        'AdxRibbonButton_Integration
        '
        Me.AdxRibbonButton_Integration.Caption = "Integration"
        Me.AdxRibbonButton_Integration.Id = "adxRibbonButton_0d95b7ff5d2f42a9b1da553db3c84570"
        Me.AdxRibbonButton_Integration.Image = 5
        Me.AdxRibbonButton_Integration.ImageList = Me.ImageList1
        Me.AdxRibbonButton_Integration.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_Integration.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_Integration.ScreenTip = "New System Integration Overlay"
        Me.AdxRibbonButton_Integration.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonButton_TT
        '
        Me.AdxRibbonButton_TT.Caption = "TT"
        Me.AdxRibbonButton_TT.Id = "adxRibbonButton_334581e202ec41229e004d2823324955"
        Me.AdxRibbonButton_TT.Image = 5
        Me.AdxRibbonButton_TT.ImageList = Me.ImageList1
        Me.AdxRibbonButton_TT.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_TT.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_TT.ScreenTip = "New TT Integration Overlay"
        Me.AdxRibbonButton_TT.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonButton_CQG
        '
        Me.AdxRibbonButton_CQG.Caption = "CQG"
        Me.AdxRibbonButton_CQG.Id = "adxRibbonButton_d9a54cdc95834060a57e0c1e2dc43e01"
        Me.AdxRibbonButton_CQG.Image = 5
        Me.AdxRibbonButton_CQG.ImageList = Me.ImageList1
        Me.AdxRibbonButton_CQG.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_CQG.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_CQG.ScreenTip = "New CQG Integration Overlay"
        Me.AdxRibbonButton_CQG.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonGroup_Custom
        '
        Me.AdxRibbonGroup_Custom.AutoScale = True
        Me.AdxRibbonGroup_Custom.Caption = "New Custom Trader Sheet"
        Me.AdxRibbonGroup_Custom.CenterVertically = True
        Me.AdxRibbonGroup_Custom.Controls.Add(Me.AdxRibbonButton_Range)
        Me.AdxRibbonGroup_Custom.Controls.Add(Me.AdxRibbonButton_Date)
        Me.AdxRibbonGroup_Custom.Controls.Add(Me.AdxRibbonButton_Show)
        Me.AdxRibbonGroup_Custom.Controls.Add(Me.AdxRibbonButton_Hide)
        Me.AdxRibbonGroup_Custom.Id = "adxRibbonGroup_e4fa00ab7279418494718c235b8d11e8"
        Me.AdxRibbonGroup_Custom.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonGroup_Custom.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        '
        'AdxRibbonButton_Range
        '
        Me.AdxRibbonButton_Range.Caption = "Range"
        Me.AdxRibbonButton_Range.Id = "adxRibbonButton_ec751016f8af41f89d5d43cf62294e43"
        Me.AdxRibbonButton_Range.Image = 7
        Me.AdxRibbonButton_Range.ImageList = Me.ImageList1
        Me.AdxRibbonButton_Range.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_Range.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_Range.ScreenTip = "New Historical Data Trader Sheet"
        Me.AdxRibbonButton_Range.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonButton_Date
        '
        Me.AdxRibbonButton_Date.Caption = "Date"
        Me.AdxRibbonButton_Date.Id = "adxRibbonButton_62a4eeb0f8e44f22a917b02a87a469d1"
        Me.AdxRibbonButton_Date.Image = 7
        Me.AdxRibbonButton_Date.ImageList = Me.ImageList1
        Me.AdxRibbonButton_Date.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_Date.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_Date.ScreenTip = "New Date Range Trader Sheet"
        Me.AdxRibbonButton_Date.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonButton_Show
        '
        Me.AdxRibbonButton_Show.Caption = "Show"
        Me.AdxRibbonButton_Show.Id = "adxRibbonButton_d0b8e06837c04733a675f740f419adf5"
        Me.AdxRibbonButton_Show.Image = 7
        Me.AdxRibbonButton_Show.ImageList = Me.ImageList1
        Me.AdxRibbonButton_Show.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_Show.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_Show.ScreenTip = "New Data Set Trader Sheet"
        Me.AdxRibbonButton_Show.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonButton_Hide
        '
        Me.AdxRibbonButton_Hide.Caption = "Hide"
        Me.AdxRibbonButton_Hide.Id = "adxRibbonButton_34ed1f29cce94f7d89bb73d56569ff8f"
        Me.AdxRibbonButton_Hide.Image = 7
        Me.AdxRibbonButton_Hide.ImageList = Me.ImageList1
        Me.AdxRibbonButton_Hide.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_Hide.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_Hide.ScreenTip = "New Symbol Filter Trader Sheet"
        Me.AdxRibbonButton_Hide.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonGroup2
        '
        Me.AdxRibbonGroup2.AutoScale = True
        Me.AdxRibbonGroup2.Caption = "Data"
        Me.AdxRibbonGroup2.CenterVertically = True
        Me.AdxRibbonGroup2.Controls.Add(Me.AdxRibbonButton_RefreshData)
        Me.AdxRibbonGroup2.Id = "adxRibbonGroup_a7a8588a5f694ffab51f83e47a420843"
        Me.AdxRibbonGroup2.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonGroup2.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        '
        'AdxRibbonButton_RefreshData
        '
        Me.AdxRibbonButton_RefreshData.Caption = "Refresh"
        Me.AdxRibbonButton_RefreshData.Id = "adxRibbonButton_2b187cf1b8e34242a530ada39242c403"
        Me.AdxRibbonButton_RefreshData.Image = 11
        Me.AdxRibbonButton_RefreshData.ImageList = Me.ImageList1
        Me.AdxRibbonButton_RefreshData.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_RefreshData.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_RefreshData.ScreenTip = "Refresh Data"
        Me.AdxRibbonButton_RefreshData.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonGroup5
        '
        Me.AdxRibbonGroup5.Caption = "Cancel"
        Me.AdxRibbonGroup5.Controls.Add(Me.AdxRibbonButton_StopExecution)
        Me.AdxRibbonGroup5.Id = "adxRibbonGroup_a0384d5356d14c668d05108ef4a751ff"
        Me.AdxRibbonGroup5.Image = 4
        Me.AdxRibbonGroup5.ImageList = Me.ImageList1
        Me.AdxRibbonGroup5.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonGroup5.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonGroup5.Visible = False
        '
        'AdxRibbonButton_StopExecution
        '
        Me.AdxRibbonButton_StopExecution.Caption = "Stop Execution"
        Me.AdxRibbonButton_StopExecution.Id = "adxRibbonButton_9ec9867acdb542c7b6bf9256e30ea105"
        Me.AdxRibbonButton_StopExecution.Image = 13
        Me.AdxRibbonButton_StopExecution.ImageList = Me.ImageList1
        Me.AdxRibbonButton_StopExecution.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_StopExecution.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_StopExecution.ScreenTip = "Stop Execution"
        Me.AdxRibbonButton_StopExecution.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonGroup3
        '
        Me.AdxRibbonGroup3.Caption = "Delete"
        Me.AdxRibbonGroup3.Controls.Add(Me.AdxRibbonButton_CloseSheet)
        Me.AdxRibbonGroup3.Id = "adxRibbonGroup_f0c4331eccf3499fb5dee5e9a5e47290"
        Me.AdxRibbonGroup3.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonGroup3.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonGroup3.Visible = False
        '
        'AdxRibbonButton_CloseSheet
        '
        Me.AdxRibbonButton_CloseSheet.Caption = "Close Sheet"
        Me.AdxRibbonButton_CloseSheet.Id = "adxRibbonButton_6bcdbe24dc8844b99e5a613f870e7e0a"
        Me.AdxRibbonButton_CloseSheet.Image = 4
        Me.AdxRibbonButton_CloseSheet.ImageList = Me.ImageList1
        Me.AdxRibbonButton_CloseSheet.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_CloseSheet.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_CloseSheet.ScreenTip = "Close Spreadsheet"
        Me.AdxRibbonButton_CloseSheet.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonGroup4
        '
        Me.AdxRibbonGroup4.AutoScale = True
        Me.AdxRibbonGroup4.Caption = "Help"
        Me.AdxRibbonGroup4.CenterVertically = True
        Me.AdxRibbonGroup4.Controls.Add(Me.AdxRibbonButton_TechnicalSupport)
        Me.AdxRibbonGroup4.Controls.Add(Me.AdxRibbonButton_About)
        Me.AdxRibbonGroup4.Controls.Add(Me.AdxRibbonButton_SupportHelp)
        Me.AdxRibbonGroup4.Id = "adxRibbonGroup_5fcd52f392114275bdbff6a8211deead"
        Me.AdxRibbonGroup4.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonGroup4.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        '
        'AdxRibbonButton_TechnicalSupport
        '
        Me.AdxRibbonButton_TechnicalSupport.Caption = "Technical Support"
        Me.AdxRibbonButton_TechnicalSupport.Id = "adxRibbonButton_eddde15f0348498ebbb7997133507be3"
        Me.AdxRibbonButton_TechnicalSupport.Image = 10
        Me.AdxRibbonButton_TechnicalSupport.ImageList = Me.ImageList1
        Me.AdxRibbonButton_TechnicalSupport.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_TechnicalSupport.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_TechnicalSupport.ScreenTip = "Techical Support Information"
        Me.AdxRibbonButton_TechnicalSupport.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        Me.AdxRibbonButton_TechnicalSupport.Visible = False
        '
        'AdxRibbonButton_About
        '
        Me.AdxRibbonButton_About.Caption = "About"
        Me.AdxRibbonButton_About.Id = "adxRibbonButton_718d557832c04bf6b687c46f3c45ffeb"
        Me.AdxRibbonButton_About.Image = 12
        Me.AdxRibbonButton_About.ImageList = Me.ImageList1
        Me.AdxRibbonButton_About.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_About.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_About.ScreenTip = "About Box"
        Me.AdxRibbonButton_About.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'AdxRibbonButton_SupportHelp
        '
        Me.AdxRibbonButton_SupportHelp.Caption = "Help"
        Me.AdxRibbonButton_SupportHelp.Id = "adxRibbonButton_cbcddba8b6954c019b49e1beace51e30"
        Me.AdxRibbonButton_SupportHelp.Image = 9
        Me.AdxRibbonButton_SupportHelp.ImageList = Me.ImageList1
        Me.AdxRibbonButton_SupportHelp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton_SupportHelp.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton_SupportHelp.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        Me.AdxRibbonButton_SupportHelp.Visible = False
        '
        'AdxRibbonGroup_SetID
        '
        Me.AdxRibbonGroup_SetID.Caption = "Preferences"
        Me.AdxRibbonGroup_SetID.CenterVertically = True
        Me.AdxRibbonGroup_SetID.Controls.Add(Me.AdxRibbonEditBox_SetID)
        Me.AdxRibbonGroup_SetID.Id = "adxRibbonGroup_c0477b816660446dae5349015d9d3435"
        Me.AdxRibbonGroup_SetID.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonGroup_SetID.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        '
        'AdxRibbonEditBox_SetID
        '
        Me.AdxRibbonEditBox_SetID.Caption = "SetID:"
        Me.AdxRibbonEditBox_SetID.Id = "adxRibbonEditBox_8898af4d9dde43458ef7b1c18a5709ac"
        Me.AdxRibbonEditBox_SetID.Image = 2
        Me.AdxRibbonEditBox_SetID.ImageList = Me.ImageList1
        Me.AdxRibbonEditBox_SetID.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonEditBox_SetID.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonEditBox_SetID.ScreenTip = "Enter New SetID"
        '
        'AdxKeyboardShortcut1
        '
        Me.AdxKeyboardShortcut1.ShortcutText = "Ctrl+Q"
        Me.AdxKeyboardShortcut1.SupportedApps = AddinExpress.MSO.ADXOfficeHostApp.ohaExcel
        '
        'AdxRibbonButton1
        '
        Me.AdxRibbonButton1.Caption = "Summary"
        Me.AdxRibbonButton1.Id = "adxRibbonButton_d2792134e76f40f3866b7527ed7c2e02"
        Me.AdxRibbonButton1.Image = 5
        Me.AdxRibbonButton1.ImageList = Me.ImageList1
        Me.AdxRibbonButton1.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonButton1.Ribbons = AddinExpress.MSO.ADXRibbons.msrExcelWorkbook
        Me.AdxRibbonButton1.ScreenTip = "New Market Summary Report"
        Me.AdxRibbonButton1.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
        '
        'JSSheetAddin
        '
        Me.AddinName = "JSSheet"
        Me.HandleShortcuts = True
        Me.SupportedApps = AddinExpress.MSO.ADXOfficeHostApp.ohaExcel

    End Sub

    Private WithEvents AdxRibbonTab1 As AddinExpress.MSO.ADXRibbonTab
    Friend WithEvents AdxRibbonGroup_Report As AddinExpress.MSO.ADXRibbonGroup
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents AdxRibbonGroup2 As AddinExpress.MSO.ADXRibbonGroup
    Friend WithEvents AdxRibbonButton_RefreshData As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonGroup3 As AddinExpress.MSO.ADXRibbonGroup
    Friend WithEvents AdxRibbonButton_CloseSheet As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonGroup4 As AddinExpress.MSO.ADXRibbonGroup
    Friend WithEvents AdxRibbonButton_TechnicalSupport As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_SupportHelp As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_About As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonGroup5 As AddinExpress.MSO.ADXRibbonGroup
    Friend WithEvents AdxRibbonButton_StopExecution As AddinExpress.MSO.ADXRibbonButton
    Private WithEvents AdxKeyboardShortcut1 As AddinExpress.MSO.ADXKeyboardShortcut
    Friend WithEvents AdxRibbonGroup_Custom As AddinExpress.MSO.ADXRibbonGroup
    Friend WithEvents AdxRibbonGroup_Overlay As AddinExpress.MSO.ADXRibbonGroup
    Friend WithEvents AdxRibbonButton1 As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_Integration As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_TT As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_CQG As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_TraderSheetEssential As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_Range As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_Date As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_Show As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_Hide As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_AnalystComplete As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonMenu_TraderSheetComplete As AddinExpress.MSO.ADXRibbonMenu
    Friend WithEvents AdxRibbonButton_TraderSheetStandard As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_TraderSheetWhole As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonButton_TraderSheetDecimal As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonGroup_SetID As AddinExpress.MSO.ADXRibbonGroup
    Friend WithEvents AdxRibbonEditBox_SetID As AddinExpress.MSO.ADXRibbonEditBox

End Class
