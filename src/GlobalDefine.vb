''' <summary>
''' Views, styles and the values the whole application shares.
''' </summary>
Public Class GlobalDefine

    Public Enum ApplicationName
        SigmaSheet
    End Enum

    ''' <summary>
    ''' The eight report views. The ribbon's names are aliases of the sheet writer's names; 0 is
    ''' no view.
    ''' </summary>
    Public Enum OutputView
        IndicatorSummary = 1
        IndicatorMNA = 2
        IndicatorMNA10DMA = 3
        IndicatorIndustry = 4
        IndicatorSectors = 5
        IndicatorMRD10DMA = 6
        IndicatorMRD10DMASPY = 7
        IndicatorMRD20DMA = 8
        OutputViewEssential = IndicatorSummary
        OutputViewStandard = IndicatorMNA
        OutputViewStandardWhole = IndicatorMNA10DMA
        OutputViewStandardDecimal = IndicatorIndustry
        OutputViewAnalyst = IndicatorSectors
        OutputViewIntegration = IndicatorMRD10DMA
        OutputViewTransaction = IndicatorMRD10DMASPY
        OutputCQG = IndicatorMRD20DMA
    End Enum

    ''' <summary>
    ''' Number and symbol styles; the default style of view n is style n, and 0 is no style.
    ''' </summary>
    Public Enum OutputStyle
        OutputStyleEssential = 1
        OutputStyleDecimalMixed = 2
        OutputStyleWhole = 3
        OutputStyleDecimal = 4
        OutputStyleAnalyst = 5
        OutputStyleIntegration = 6
        OutputStyleTT = 7
        OutputStyleCQG = 8
        SYMBOL = 9
    End Enum

    ''' <summary>
    ''' Folder that downloaded data files are written to before they are loaded.
    ''' </summary>
    Public Shared ReadOnly Property DownloadTmpDirectory As String = IO.Path.Combine(IO.Path.GetTempPath(), "JSSheet")

    ''' <summary>
    ''' Identifies the user's profile in the names of downloaded files.
    ''' </summary>
    Public Shared ReadOnly Property ProfileID As String = Environment.UserName

End Class
