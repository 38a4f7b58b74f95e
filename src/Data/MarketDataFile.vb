Namespace Data

    ''' <summary>
    ''' A market data CSV file loaded as rows of fields; row 0 is the header.
    ''' </summary>
    Public Class MarketDataFile

        Public Enum FileType
            Csv
        End Enum

        Private ReadOnly _applicationName As GlobalDefine.ApplicationName
        Friend Rows As New List(Of String())

        Public Sub New(ByVal applicationName As GlobalDefine.ApplicationName)
            _applicationName = applicationName
        End Sub

        ''' <summary>
        ''' Lines in the file, the header included.
        ''' </summary>
        Public Function Count() As Integer
            Return Rows.Count
        End Function

    End Class

    ''' <summary>
    ''' Loads a market data file. An extension, so that importing the data classes' members
    ''' leaves the name Load to the settings.
    ''' </summary>
    Public Module MarketDataFileLoader

        <Runtime.CompilerServices.Extension()>
        Public Sub Load(ByVal data As MarketDataFile, ByVal file As String, ByVal type As MarketDataFile.FileType)
            data.Rows = IO.File.ReadAllLines(file).Where(Function(line) line.Trim() <> "").Select(Function(line) line.Split(","c).Select(Function(field) field.Trim()).ToArray()).ToList()
        End Sub

    End Module

End Namespace
