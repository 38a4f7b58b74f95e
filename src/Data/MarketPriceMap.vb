Imports System.Globalization

Namespace Data.PriceMap

    ''' <summary>
    ''' The price map file: a header line, then Symbol,Date,Type,Price lines grouped by symbol and
    ''' date. Type is High or Low (metrics) or Resistance, Pivot or Support (structure).
    ''' </summary>
    Public Class MarketPriceMap

        Inherits MarketDataFile

        Private _group As New List(Of String())

        Public Sub New(ByVal applicationName As GlobalDefine.ApplicationName)
            MyBase.New(applicationName)
        End Sub

        ''' <summary>
        ''' Finds the group of the symbol and date for the price readers; False when there is none.
        ''' </summary>
        Public Function SetPriceMapStartIndex(ByVal symbol As String, ByVal displayDate As String) As Boolean
            _group = Rows.Skip(1).SkipWhile(Function(row) row(0) <> symbol OrElse row(1) <> displayDate).TakeWhile(Function(row) row(0) = symbol AndAlso row(1) = displayDate).ToList()
            Return _group.Count > 0
        End Function

        ''' <summary>
        ''' The group's price of the type, High or Low.
        ''' </summary>
        Public Function GroupPrice(ByVal type As String) As Double
            Return Price(_group.First(Function(row) row(2) = type))
        End Function

        ''' <summary>
        ''' The group's structure levels, highest first, each as its type and price.
        ''' </summary>
        Public Function GroupLevels() As List(Of KeyValuePair(Of String, Double))
            Return _group.Where(Function(row) row(2) <> "High" AndAlso row(2) <> "Low").OrderByDescending(AddressOf Price).Select(Function(row) New KeyValuePair(Of String, Double)(row(2), Price(row))).ToList()
        End Function

        Private Shared Function Price(ByVal row As String()) As Double
            Return Double.Parse(row(3), CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
