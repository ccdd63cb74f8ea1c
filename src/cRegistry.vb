' Reads and writes string values under one fixed subkey of the current user's registry, and also
' provides a general writer that can target any hive. Reads open the key read-only and turn any
' failure, including a missing key, into "0". Writes create the subkey when it is absent and
' discard every exception. MyITGetNotZero returns an empty string in place of that "0".
Imports Microsoft.Win32
Public Class cRegistry

    Public Shared Function MyITGet(ByVal MyKey As String) As String
        Return GetFromRegistry("Software\ActiveDossierUploader", MyKey, False)
    End Function

    Public Shared Function MyITGetNotZero(ByVal MyKey As String) As String
        Return GetFromRegistry("Software\ActiveDossierUploader", MyKey, True)
    End Function

    Public Shared Sub MyITSet(ByVal key As String, ByVal value As String)
        WriteToRegistry(RegistryHive.CurrentUser, "Software\ActiveDossierUploader", key, value)
    End Sub

    ' Writes any value to any key 
    Public Shared Sub WriteToRegistry(ByVal ParentKeyHive As RegistryHive, _
                                      ByVal SubKeyName As String, _
                                      ByVal ValueName As String, _
                                      ByVal Value As Object)
        Dim k As RegistryKey = Nothing
        Dim p As RegistryKey = Nothing
        Try
            ' select a parent key 
            Select Case ParentKeyHive
                ' A hive outside these cases leaves p as Nothing, so p.OpenSubKey throws and the
                ' catch drops the write silently.
                Case RegistryHive.ClassesRoot
                    p = Registry.ClassesRoot
                Case RegistryHive.CurrentConfig
                    p = Registry.CurrentConfig
                Case RegistryHive.CurrentUser
                    p = Registry.CurrentUser
                Case RegistryHive.LocalMachine
                    p = Registry.LocalMachine
                Case RegistryHive.PerformanceData
                    p = Registry.PerformanceData
                Case RegistryHive.Users
                    p = Registry.Users
            End Select
            ' open/create the target subkey 
            k = p.OpenSubKey(SubKeyName, True)
            ' CreateSubKey runs only when the writable open returned Nothing, meaning the subkey
            ' does not exist yet.
            If k Is Nothing Then k = p.CreateSubKey(SubKeyName)
            ' write the value 
            k.SetValue(ValueName, Value)
        Catch ex As UnauthorizedAccessException

        Catch ex As Exception

        End Try
        ' cleanup 
        If Not k Is Nothing Then k.Close()
        ' Only the opened subkey is closed. The predefined root key in p is left open.
        k = Nothing
        p = Nothing
    End Sub

    ' Reads any value from any key 
    Public Shared Function GetFromRegistry(ByVal ThisKey As String, ByVal ThisValue As String, Optional ByVal ReturnZero As Boolean = False) As String
        Dim s As String = String.Empty
        Try
            ' read the registry value 
            Using oKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ThisKey, False)
                ' A missing value falls back to "0". A missing key leaves oKey as Nothing, so
                ' GetValue throws and the catch also yields "0".
                s = CStr(oKey.GetValue(ThisValue, "0"))
            End Using
        Catch ex As Exception
            s = "0"
        End Try

        ' Make sure that 0 (null) entries in the registry are ignored.
        If ReturnZero And s = "0" Then
            ' replace a Zero with nothing... 
            s = String.Empty
        End If

        ' return the value 
        Return s
    End Function
End Class
