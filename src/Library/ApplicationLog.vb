Namespace Library.Debug

    ''' <summary>
    ''' The application's text log, JSSheet\JSSheet.log in the user's local application data
    ''' folder: one line per entry with the time and the entry type.
    ''' </summary>
    Public Class ApplicationLog

        Public Enum LogEntryType
            Information
            EventMsg
            WarningMsg
            ErrorMessage
        End Enum

        Public Shared ReadOnly Property FilePath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "JSSheet", "JSSheet.log")

        ''' <summary>
        ''' Logging is on unless the LoggingEnabled setting turns it off.
        ''' </summary>
        Public Shared ReadOnly Property Enabled As Boolean
            Get
                Dim setting As String = Registry.ApplicationSetting.Load(Registry.ApplicationSetting.RegistryPath.ToolSetRegistry, Registry.ApplicationSetting.RegistryValue.LoggingEnabled)
                Return setting Is Nothing OrElse CBool(setting)
            End Get
        End Property

        ''' <summary>
        ''' Empties the log, creating it when missing.
        ''' </summary>
        Public Shared Sub Truncate()
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FilePath))
            IO.File.WriteAllText(FilePath, "")
        End Sub

        Public Shared Sub Delete()
            If IO.File.Exists(FilePath) Then IO.File.Delete(FilePath)
        End Sub

        ''' <summary>
        ''' Writes one entry; Nothing writes an empty line. With showMessage the text is also shown.
        ''' </summary>
        Public Shared Sub WriteMessage(ByVal message As String, Optional ByVal entryType As LogEntryType = LogEntryType.Information, Optional ByVal showMessage As Boolean = False)
            If showMessage Then MessageBox.Show(message, "JSSheet")
            If Not Enabled Then Return
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FilePath))
            IO.File.AppendAllText(FilePath, If(message Is Nothing, "", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & entryType.ToString() & " " & message) & Environment.NewLine)
        End Sub

        ''' <summary>
        ''' Records the exception with the ID of its source and the location the caller names.
        ''' </summary>
        Public Shared Sub WriteException(ByVal ex As Exception, ByVal sourceID As String, ByVal location As String, Optional ByVal message As String = Nothing, Optional ByVal showMessage As Boolean = False)
            WriteMessage(sourceID & " " & location & ": " & ex.GetType().Name & ": " & ex.Message & If(message Is Nothing, "", " " & message), LogEntryType.ErrorMessage, showMessage)
        End Sub

    End Class

End Namespace
