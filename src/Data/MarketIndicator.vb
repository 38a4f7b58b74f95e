Imports System.Globalization
Imports SELVEREN.Library.Utilities

Namespace Data.Indicator

    ''' <summary>
    ''' The market indicator file: a header line, then one line per symbol and date, newest date
    ''' first: Date,Symbol,Last,PmapStatus,Bias,S1,...,S10. Row 0 is the header.
    ''' </summary>
    Public Class MarketIndicator

        Inherits MarketDataFile


        Public Property SetID As String

        Public Sub New(ByVal applicationName As GlobalDefine.ApplicationName)
            MyBase.New(applicationName)
        End Sub

        Public Function DisplayDate(ByVal row As Integer) As String
            Return Rows(row)(0)
        End Function

        ''' <summary>
        ''' The newest date of the data.
        ''' </summary>
        Public ReadOnly Property DisplayDateFirst As String
            Get
                Return If(Count() > 1, DisplayDate(1), Nothing)
            End Get
        End Property

        ''' <summary>
        ''' The oldest date of the data.
        ''' </summary>
        Public ReadOnly Property DisplayDateLast As String
            Get
                Return If(Count() > 1, DisplayDate(Count() - 1), Nothing)
            End Get
        End Property

        Public Function MarketSymbol(ByVal row As Integer, ByVal style As GlobalDefine.OutputStyle, Optional ByVal trimmed As Boolean = False) As String
            Return Rows(row)(1)
        End Function

        Public Function MarketLast(ByVal row As Integer) As Double
            Return Double.Parse(Rows(row)(2), CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Whether the price map file holds a group for this line.
        ''' </summary>
        Public Function PmapStatus(ByVal row As Integer) As Boolean
            Return Rows(row)(3) = "1"
        End Function

        Public Function MarketBias(ByVal row As Integer) As Integer
            Return CInt(Rows(row)(4))
        End Function

        Public Function StateCount() As Integer
            Return Rows(0).Length - 5
        End Function

        ''' <summary>
        ''' State S1 to S10 of the line: 1, 0 or -1.
        ''' </summary>
        Public Function MarketState(ByVal row As Integer, ByVal state As Integer) As Integer
            Return CInt(Rows(row)(4 + state))
        End Function

        ' The dates of the data, newest first, once each.
        Private Function DataDates() As List(Of String)
            Return Enumerable.Range(1, Count() - 1).Select(Function(row) DisplayDate(row)).Distinct().ToList()
        End Function

        ''' <summary>
        ''' The date that lies range dates back from latest, counting latest itself; latest
        ''' defaults to the newest date and range to 1.
        ''' </summary>
        Public Function GetOldestDateFromRange(ByVal latest As String, ByVal range As String) As String
            Dim dates As List(Of String) = DataDates()
            Dim start As Integer = If(latest Is Nothing, 0, dates.FindIndex(Function(d) Utilities.ParseDate(d) <= Utilities.ParseDate(latest)))
            If start < 0 Then Return latest
            Return dates(Math.Min(start + If(range Is Nothing, 1, CInt(range)) - 1, dates.Count - 1))
        End Function

        ''' <summary>
        ''' The rows between the dates (latest defaults to the newest, oldest to the oldest), in
        ''' the show list when one is given and not in the hide list, in file order.
        ''' </summary>
        Public Function GetFilteredSymbolList(ByVal latest As String, ByVal oldest As String, ByVal show As String, ByVal hide As String) As List(Of Integer)
            Dim newestDate As DateTime = Utilities.ParseDate(If(latest, DisplayDateFirst))
            Dim oldestDate As DateTime = Utilities.ParseDate(If(oldest, DisplayDateLast))
            Dim showList As String() = SymbolList(show)
            Dim hideList As String() = SymbolList(hide)
            Return Enumerable.Range(1, Count() - 1).Where(Function(row) Utilities.ParseDate(DisplayDate(row)) <= newestDate AndAlso Utilities.ParseDate(DisplayDate(row)) >= oldestDate AndAlso
                (show Is Nothing OrElse showList.Contains(MarketSymbol(row, GlobalDefine.OutputStyle.SYMBOL).ToUpperInvariant())) AndAlso
                Not hideList.Contains(MarketSymbol(row, GlobalDefine.OutputStyle.SYMBOL).ToUpperInvariant())).ToList()
        End Function

        Private Shared Function SymbolList(ByVal symbols As String) As String()
            If symbols Is Nothing Then Return New String() {}
            Return symbols.ToUpperInvariant().Split(","c).Select(Function(symbol) symbol.Trim()).ToArray()
        End Function

    End Class

End Namespace
