' Reads an assembly's title, four-part version and informational version once, in the constructor,
' into read-only properties.
Imports System.Reflection

Namespace Library.Assembly

    ''' <summary>
    ''' Title, version and release read from an assembly's attributes.
    ''' </summary>
    Public Class AssemblyInformation

        Public ReadOnly Property Title As String
        Public ReadOnly Property ApplicationVersion As String
        Public ReadOnly Property ApplicationRelease As String

        Public Sub New(ByVal source As System.Reflection.Assembly)
            ' The assembly must carry this attribute; without it the call gives Nothing and
            ' reading Title throws.
            Title = source.GetCustomAttribute(Of AssemblyTitleAttribute)().Title
            ApplicationVersion = source.GetName().Version.ToString()
            ApplicationRelease = source.GetCustomAttribute(Of AssemblyInformationalVersionAttribute)().InformationalVersion
        End Sub

    End Class

End Namespace
