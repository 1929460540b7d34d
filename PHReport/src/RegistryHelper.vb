' Reads and writes string values under HKEY_CURRENT_USER subkeys through Microsoft.Win32. Both
' shared methods catch exceptions and log them to the console instead of throwing, and report
' failure through their return value.
Imports System
Imports Microsoft.Win32


Public Class RegistryHelper
    Private _modulePath As String
    Public  Sub New(modulePath As String)
        Me._modulePath = modulePath
    End Sub

    Public Shared Function CreateRegKey(ByVal subKey As String, ByVal valueName As String, ByVal value As String) As Boolean
        Try
            ' Open the subkey to create it
            Using key As Microsoft.Win32.RegistryKey = If(Microsoft.Win32.Registry.CurrentUser.OpenSubKey(subKey, True), Microsoft.Win32.Registry.CurrentUser.CreateSubKey(subKey))
                If key IsNot Nothing Then
                    ' Set the value in the subkey
                    key.SetValue(valueName, value, Microsoft.Win32.RegistryValueKind.String)
                    Return True
                End If
            End Using
        Catch ex As UnauthorizedAccessException
            Console.WriteLine("Access denied: " & ex.Message)
        Catch ex As Exception
            Console.WriteLine("Error: " & ex.Message)
        End Try
        ' Reached when the key could not be opened or created, or when an exception was caught.
        Return False
    End Function

    ''' <summary>
    ''' Returns the value as a string, an empty string when the key exists but the value is absent,
    ''' and Nothing when the key is missing or reading fails, so callers can tell these cases apart.
    ''' </summary>
    Public Shared Function ReadRegistryValue(subKey As String, pName As String) As String
        Dim registryPath As String = subKey
        Dim valueName As String = pName
        Dim installPath As String = Nothing

        Try
            ' Open the registry key
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(registryPath)
                If key IsNot Nothing Then
                    ' Read the value
                    Dim value As Object = key.GetValue(valueName)
                    If value IsNot Nothing Then
                        installPath = value.ToString()
                        Return installPath
                    Else
                        Return ""
                    End If
                Else
                    Return Nothing
                End If
            End Using
        Catch ex As Exception
            Console.WriteLine("An error occurred: " & ex.Message)
        End Try

        Return Nothing
    End Function

End Class
