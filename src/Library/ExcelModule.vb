Imports Microsoft.Office.Interop.Excel
Imports SELVEREN.Data.Indicator
Imports SELVEREN.Data.PriceMap

Namespace Library.Excel

    ''' <summary>
    ''' Writes the parts of a report sheet: arguments, title, legends in column A and one column
    ''' per symbol and date from column C.
    ''' </summary>
    Public Module ExcelModule

        Private ReadOnly Green As Integer = RGB(0, 176, 80)
        Private ReadOnly Yellow As Integer = RGB(255, 255, 0)
        Private ReadOnly Red As Integer = RGB(255, 0, 0)

        ' Fill colour of a state or bias: 1 green, 0 yellow, -1 red.
        Private Function StateColor(ByVal state As Integer) As Integer
            Return If(state > 0, Green, If(state < 0, Red, Yellow))
        End Function

        ' Fill colour of a structure level by its type.
        Private Function LevelColor(ByVal type As String) As Integer
            Return If(type = "Resistance", Red, If(type = "Pivot", Yellow, Green))
        End Function

        ''' <summary>
        ''' The number format of prices in the style.
        ''' </summary>
        Public Function PriceFormat(ByVal style As GlobalDefine.OutputStyle) As String
            Select Case style
                Case GlobalDefine.OutputStyle.OutputStyleEssential, GlobalDefine.OutputStyle.OutputStyleDecimalMixed
                    Return "# ??/??"
                Case GlobalDefine.OutputStyle.OutputStyleWhole
                    Return "0"
                Case Else
                    Return "0.00"
            End Select
        End Function

        ' The row of the metrics block, which ends the state rows.
        Private Function MetricsRow(ByVal view As GlobalDefine.OutputView) As Integer
            Return If(view = GlobalDefine.OutputView.IndicatorSummary, 8, 14)
        End Function

        ' The last row the structure block may fill: the row above the footer or the bias.
        Private Function StructureEndRow(ByVal view As GlobalDefine.OutputView) As Integer
            Select Case view
                Case GlobalDefine.OutputView.IndicatorSummary : Return 35
                Case GlobalDefine.OutputView.IndicatorMNA, GlobalDefine.OutputView.IndicatorMNA10DMA, GlobalDefine.OutputView.IndicatorIndustry : Return 44
                Case Else : Return 47
            End Select
        End Function

        Private Function WriteValue(ByVal sheet As Worksheet, ByVal column As String, ByVal row As Integer, ByVal value As Object, Optional ByVal fill As Object = Nothing, Optional ByVal numberFormat As String = Nothing) As Range
            Dim cell As Range = sheet.Range(column & row.ToString())
            cell.Value = value
            If fill IsNot Nothing Then cell.Interior.Color = fill
            If numberFormat IsNot Nothing Then cell.NumberFormat = numberFormat
            Return cell
        End Function

        ' Labels down the column from the row, each with its fill colour when one is given.
        Private Sub WriteLegend(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal labels As String(), Optional ByVal fills As Integer() = Nothing)
            For i As Integer = 0 To labels.Length - 1
                WriteValue(sheet, column, CInt(row) + i, labels(i), If(fills Is Nothing, Nothing, CType(fills(i), Object)))
            Next
        End Sub

        ''' <summary>
        ''' The argument string the sheet is refreshed from, after an optional prefix.
        ''' </summary>
        Public Sub WriteSheetArguments(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle, ByVal prefix As String, ByVal arguments As String)
            WriteValue(sheet, column, CInt(row), prefix & arguments)
        End Sub

        Public Sub WriteSheetTitle(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle, ByVal title As String, ByVal size As Integer, ByVal bold As Boolean)
            Dim cell As Range = WriteValue(sheet, column, CInt(row), title)
            cell.Font.Size = size
            cell.Font.Bold = bold
        End Sub

        ''' <summary>
        ''' The dates the sheet shows: one date, or oldest - latest.
        ''' </summary>
        Public Sub WriteDateLegend(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle, ByVal dateLatest As String, ByVal dateOldest As String)
            WriteValue(sheet, column, CInt(row), If(dateLatest = dateOldest, dateLatest, dateOldest & " - " & dateLatest))
        End Sub

        Public Sub WriteMarketColorLegend(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle, ByVal name As String)
            WriteLegend(sheet, column, row, {"Bullish", "Neutral", "Bearish"}, {Green, Yellow, Red})
        End Sub

        Public Sub WritePriceMapMetricsLegend(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle, ByVal name As String)
            WriteLegend(sheet, column, row, {"High", "Low"})
        End Sub

        Public Sub WritePriceMapLegend(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle, ByVal name As String)
            WriteLegend(sheet, column, row, {"Resistance", "Pivot", "Support"}, {Red, Yellow, Green})
        End Sub

        Public Sub WriteMarketBiasLegend(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle, ByVal name As String)
            WriteLegend(sheet, column, row, {"Bias"})
        End Sub

        Public Sub WriteFooterLegend(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle, ByVal text As String)
            WriteLegend(sheet, column, row, {"Symbol" & text})
        End Sub

        ''' <summary>
        ''' Symbol, date and last price of the line, then its states as filled cells down to the
        ''' row above the metrics block.
        ''' </summary>
        Public Sub WriteMarketColorData(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal indicatorRow As Integer, ByVal marketIndicator As MarketIndicator, ByVal marketPriceMap As MarketPriceMap, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle)
            Dim top As Integer = CInt(row)
            WriteValue(sheet, column, top, marketIndicator.MarketSymbol(indicatorRow, style)).Font.Bold = True
            WriteValue(sheet, column, top + 1, marketIndicator.DisplayDate(indicatorRow))
            WriteValue(sheet, column, top + 2, marketIndicator.MarketLast(indicatorRow), Nothing, PriceFormat(style))
            For state As Integer = 1 To Math.Min(marketIndicator.StateCount(), MetricsRow(view) - top - 3)
                WriteValue(sheet, column, top + 2 + state, Nothing, StateColor(marketIndicator.MarketState(indicatorRow, state)))
            Next
        End Sub

        ''' <summary>
        ''' The High and Low of the price map group found by SetPriceMapStartIndex.
        ''' </summary>
        Public Sub WriteMarketPriceMapMetricData(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal indicatorRow As Integer, ByVal marketIndicator As MarketIndicator, ByVal marketPriceMap As MarketPriceMap, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle)
            WriteValue(sheet, column, CInt(row), marketPriceMap.GroupPrice("High"), Nothing, PriceFormat(style))
            WriteValue(sheet, column, CInt(row) + 1, marketPriceMap.GroupPrice("Low"), Nothing, PriceFormat(style))
        End Sub

        ''' <summary>
        ''' The structure levels of the group, highest first, filled by type, as many as fit.
        ''' </summary>
        Public Sub WriteMarketPriceMapData(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal indicatorRow As Integer, ByVal marketIndicator As MarketIndicator, ByVal marketPriceMap As MarketPriceMap, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle)
            Dim levels As List(Of KeyValuePair(Of String, Double)) = marketPriceMap.GroupLevels()
            For i As Integer = 0 To Math.Min(levels.Count, StructureEndRow(view) - CInt(row) + 1) - 1
                WriteValue(sheet, column, CInt(row) + i, levels(i).Value, LevelColor(levels(i).Key), PriceFormat(style))
            Next
        End Sub

        Public Sub WriteEmptyMarketPriceMapMetricData(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal indicatorRow As Integer, ByVal marketIndicator As MarketIndicator, ByVal marketPriceMap As MarketPriceMap, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle)
            WriteValue(sheet, column, CInt(row), "N/A")
        End Sub

        Public Sub WriteEmptyMarketPriceMapData(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal indicatorRow As Integer, ByVal marketIndicator As MarketIndicator, ByVal marketPriceMap As MarketPriceMap, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle)
            WriteValue(sheet, column, CInt(row), "N/A")
        End Sub

        Public Sub WriteMarketBiasData(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal indicatorRow As Integer, ByVal marketIndicator As MarketIndicator, ByVal marketPriceMap As MarketPriceMap, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle)
            WriteValue(sheet, column, CInt(row), marketIndicator.MarketBias(indicatorRow), StateColor(marketIndicator.MarketBias(indicatorRow)))
        End Sub

        ''' <summary>
        ''' The column's symbol again at the foot of the sheet, followed by the text.
        ''' </summary>
        Public Sub WriteFooter(ByVal sheet As Worksheet, ByVal column As String, ByVal row As String, ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle, ByVal text As String, ByVal size As Integer)
            WriteValue(sheet, column, CInt(row), sheet.Range(column & "1").Value & text).Font.Size = size
        End Sub

        ''' <summary>
        ''' The column after the given one: C gives D, Z gives AA.
        ''' </summary>
        Public Function NextColumn(ByVal column As String) As String
            Dim letters As Char() = column.ToUpperInvariant().ToCharArray()
            For i As Integer = letters.Length - 1 To 0 Step -1
                If letters(i) <> "Z"c Then
                    letters(i) = ChrW(AscW(letters(i)) + 1)
                    Return New String(letters)
                End If
                letters(i) = "A"c
            Next
            Return "A" & New String(letters)
        End Function

        Public Function PercentComplete(ByVal completed As Integer, ByVal total As Integer) As String
            Return (completed * 100 \ total).ToString() & "%"
        End Function

        ''' <summary>
        ''' The argument string written to A1, from which Refresh rebuilds the sheet.
        ''' </summary>
        Public Function BuildArgumentString(ByVal view As GlobalDefine.OutputView, ByVal style As GlobalDefine.OutputStyle, ByVal outputSet As String, ByVal dateLatest As String, ByVal dateOldest As String, ByVal dateRange As String, ByVal symbolShow As String, ByVal symbolHide As String) As String
            Dim arguments As String = "-outputView " & CInt(view).ToString() & " -outputStyle " & CInt(style).ToString() & " -outputSet " & outputSet
            If dateLatest IsNot Nothing Then arguments &= " -dateLatest " & dateLatest
            If dateOldest IsNot Nothing Then arguments &= " -dateOldest " & dateOldest
            If dateRange IsNot Nothing Then arguments &= " -dateRange " & dateRange
            If symbolShow IsNot Nothing Then arguments &= " -symbolShow " & symbolShow
            If symbolHide IsNot Nothing Then arguments &= " -symbolHide " & symbolHide
            Return arguments
        End Function

        ''' <summary>
        ''' Writes a sample cell with its formatting, for a test sheet.
        ''' </summary>
        Public Sub WriteCell(ByVal sheet As Worksheet)
            WriteSheetTitle(sheet, "A", "1", GlobalDefine.OutputView.IndicatorSummary, GlobalDefine.OutputStyle.OutputStyleEssential, "JSSheet", 16, True)
        End Sub

    End Module

End Namespace
