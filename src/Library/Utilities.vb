Imports System.Globalization

Namespace Library.Utilities

    ''' <summary>
    ''' Titles, view and style strings, argument parsing, date and symbol checks and file names.
    ''' </summary>
    Public Class Utilities

        ' Titles of the eight views, in view order.
        Private Shared ReadOnly Titles() As String = {"Trader Sheet Essential", "Trader Sheet Complete", "Trader Sheet Complete Whole", "Trader Sheet Complete Decimal", "Analyst Sheet Complete", "Integration Overlay", "TT Integration Overlay", "CQG Integration Overlay"}

        Public Shared Function GetViewString(ByVal view As GlobalDefine.OutputView) As String
            Return CInt(view).ToString()
        End Function

        ''' <summary>
        ''' The view numbered by the text, "1" to "8"; 0 for anything else.
        ''' </summary>
        Public Shared Function GetViewEnum(ByVal view As String) As GlobalDefine.OutputView
            Return CType(GetNumber(view, 8), GlobalDefine.OutputView)
        End Function

        ''' <summary>
        ''' The style numbered by the text, "1" to "8"; 0 for anything else.
        ''' </summary>
        Public Shared Function GetStyleEnum(ByVal style As String) As GlobalDefine.OutputStyle
            Return CType(GetNumber(style, 8), GlobalDefine.OutputStyle)
        End Function

        Private Shared Function GetNumber(ByVal text As String, ByVal highest As Integer) As Integer
            Dim number As Integer
            If Integer.TryParse(text, number) AndAlso number >= 1 AndAlso number <= highest Then Return number
            Return 0
        End Function

        ''' <summary>
        ''' The default style of view n is style n; "0" for an unknown view.
        ''' </summary>
        Public Shared Function GetDefaultStyle(ByVal view As String) As String
            Return CInt(GetViewEnum(view)).ToString()
        End Function

        Public Shared Function GetDefaultTitle(ByVal view As String) As String
            Dim number As Integer = GetViewEnum(view)
            Return If(number = 0, Nothing, Titles(number - 1))
        End Function

        Public Shared Function GetValidArgumentList() As List(Of String)
            Return New List(Of String) From {"-outputview", "-outputstyle", "-outputset", "-datelatest", "-dateoldest", "-daterange", "-symbolshow", "-symbolhide", "-outputexcelsheet"}
        End Function

        ''' <summary>
        ''' The name of one piece of an argument string split on " -", with one leading "-".
        ''' </summary>
        Public Shared Function GetArgName(ByVal argument As String) As String
            Dim name As String = argument.Trim().Split(" "c)(0).TrimStart("-"c)
            Return If(name = "", "", "-" & name)
        End Function

        ''' <summary>
        ''' The trimmed value of one piece of an argument string, or Nothing.
        ''' </summary>
        Public Shared Function GetArgValue(ByVal argument As String) As String
            Dim text As String = argument.Trim()
            Dim space As Integer = text.IndexOf(" "c)
            If space < 0 Then Return Nothing
            Return text.Substring(space + 1).Trim()
        End Function

        Public Shared Function IsInteger(ByVal text As String) As Boolean
            Dim number As Integer
            Return Integer.TryParse(text, number)
        End Function

        Public Shared Function ValidDateString(ByVal text As String) As Boolean
            Dim value As DateTime
            Return DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, value)
        End Function

        ''' <summary>
        ''' A comma separated list of symbols made of letters and digits.
        ''' </summary>
        Public Shared Function ValidSymbolString(ByVal text As String) As Boolean
            Return text.Split(","c).All(Function(symbol) symbol.Trim() <> "" AndAlso symbol.Trim().All(AddressOf Char.IsLetterOrDigit))
        End Function

        ''' <summary>
        ''' A date as MM/dd/yyyy; Nothing stays Nothing and text that is no date is returned as it is.
        ''' </summary>
        Public Shared Function FormatDateStringToUSFormat(ByVal text As String) As String
            Dim value As DateTime
            If Not DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, value) Then Return text
            Return value.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)
        End Function

        Public Shared Function ParseDate(ByVal text As String) As DateTime
            Return DateTime.Parse(text, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Checks that the dates asked for lie between the oldest and newest dates of the data and
        ''' that the oldest is not after the latest.
        ''' </summary>
        Public Shared Function ValidDateRange(ByVal dateLatest As String, ByVal dateOldest As String, ByVal dataNewest As String, ByVal dataOldest As String, ByRef errorMessage As String) As Boolean
            errorMessage = Nothing
            For Each argument As String() In {New String() {"-dateLatest", dateLatest}, New String() {"-dateOldest", dateOldest}}
                If argument(1) IsNot Nothing AndAlso (ParseDate(argument(1)) > ParseDate(dataNewest) OrElse ParseDate(argument(1)) < ParseDate(dataOldest)) Then
                    errorMessage += argument(0) & " " & argument(1) & " is outside the data's dates " & dataOldest & " to " & dataNewest & "." & vbCrLf
                End If
            Next
            If dateLatest IsNot Nothing AndAlso dateOldest IsNot Nothing AndAlso ParseDate(dateOldest) > ParseDate(dateLatest) Then
                errorMessage += "-dateOldest " & dateOldest & " is later than -dateLatest " & dateLatest & "."
            End If
            Return errorMessage Is Nothing
        End Function

        ''' <summary>
        ''' Places the child form in the middle of the parent's bounds.
        ''' </summary>
        Public Shared Sub CenterChildToParent(ByVal child As System.Windows.Forms.Form, ByVal parentTop As Integer, ByVal parentLeft As Integer, ByVal parentHeight As Integer, ByVal parentWidth As Integer, ByVal offset As Point)
            If child Is Nothing Then Return
            child.StartPosition = FormStartPosition.Manual
            child.Location = New Point(parentLeft + (parentWidth - child.Width) \ 2 + offset.X, parentTop + (parentHeight - child.Height) \ 2 + offset.Y)
        End Sub

        Public Shared Function ExpandPath(ByVal path As String) As String
            Return If(path Is Nothing, "", Environment.ExpandEnvironmentVariables(path))
        End Function

        ''' <summary>
        ''' The data server's name of a set's file: &lt;SetID&gt;_&lt;fileType&gt;.csv.
        ''' </summary>
        Public Shared Function CreateServerFilename(ByVal setID As String, ByVal fileType As String) As String
            Return setID & "_" & fileType & ".csv"
        End Function

        ''' <summary>
        ''' The temporary name of a downloaded file: &lt;SetID&gt;_&lt;ProfileID&gt;_&lt;fileType&gt;.tmp.
        ''' </summary>
        Public Shared Function CreateTmpFilename(ByVal setID As String, ByVal profileID As String, ByVal fileType As String) As String
            Return setID & "_" & profileID & "_" & fileType & ".tmp"
        End Function

        Public Shared Sub RemoveFile(ByVal path As String)
            If IO.File.Exists(path) Then IO.File.Delete(path)
        End Sub

    End Class

End Namespace
