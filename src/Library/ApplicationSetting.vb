Imports System.Security.Cryptography

Namespace Library.Registry

    ''' <summary>
    ''' Application settings kept in the registry under HKCU\Software\JSSheet\&lt;RegistryPath&gt;,
    ''' one value per RegistryValue. The login password is stored encrypted for the current user.
    ''' </summary>
    Public Class ApplicationSetting

        Public Enum RegistryPath
            PreferencesExport
            ToolSetRegistry
        End Enum

        Public Enum RegistryValue
            PreferencesExportDefaultOutputSet
            SaveLoginCredentials
            ServerAddress
            CacheDataOnly
            ManagedToolSet
            LoginUsername
            LoginPassword
            LoggingEnabled
        End Enum

        Private Const RootKey As String = "Software\JSSheet\"

        ''' <summary>
        ''' The stored text, or the value's default when nothing is stored.
        ''' </summary>
        Public Shared Function Load(ByVal path As RegistryPath, ByVal value As RegistryValue) As String
            Dim text As String = Nothing
            ' OpenSubKey gives Nothing when the key does not exist, so text stays Nothing and the
            ' defaults below apply; CStr of a missing value is Nothing as well.
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RootKey & path.ToString())
                If key IsNot Nothing Then text = CStr(key.GetValue(value.ToString()))
            End Using
            ' Defaults are used only when no value is stored; a stored empty string is returned as
            ' it is. A LoginPassword with nothing stored reaches Case Else and gives Nothing, so
            ' decryption is never tried on it.
            If text Is Nothing Then
                Select Case value
                    Case RegistryValue.PreferencesExportDefaultOutputSet : Return "00000010"
                    Case RegistryValue.CacheDataOnly : Return "False"
                    Case RegistryValue.SaveLoginCredentials : Return "True"
                    Case Else : Return Nothing
                End Select
            End If
            ' The password is stored as Base64 text of DPAPI ciphertext bound to the current
            ' Windows user, so another user cannot decrypt it. Bad Base64 throws a
            ' FormatException, and data that does not decrypt throws a CryptographicException.
            ' Load does not catch either one.
            If value = RegistryValue.LoginPassword Then
                text = System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(text), Nothing, DataProtectionScope.CurrentUser))
            End If
            Return text
        End Function

        ''' <summary>
        ''' Stores the text; returns whether it was written.
        ''' </summary>
        Public Shared Function Save(ByVal path As RegistryPath, ByVal value As RegistryValue, ByVal text As String) As Boolean
            ' Any failure gives False, not an exception. This covers Nothing text, which makes
            ' GetBytes or SetValue throw, and a registry key that cannot be written.
            Try
                If value = RegistryValue.LoginPassword Then
                    text = Convert.ToBase64String(ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(text), Nothing, DataProtectionScope.CurrentUser))
                End If
                ' CreateSubKey opens the key, or creates it and any missing parents first, so the
                ' first Save for a path also makes its key.
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RootKey & path.ToString())
                    key.SetValue(value.ToString(), text)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
