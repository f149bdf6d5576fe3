' Stand-in for the COM object "WScript.Shell" (found by CreateObject through its ProgId):
' RegRead over the registry as the runtime offers it (Mono keeps its own registry in files).

Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Namespace ComStandIns

    <ProgId("WScript.Shell")>
    Public Class WScriptShell

        ' Name is "ROOT\key\...\value"; a name ending in "\" reads the key's default value.
        ' A missing key or value raises an error, as the COM object does.
        Public Function RegRead(Name As String) As Object
            Dim firstCut As Integer = Name.IndexOf("\"c)
            Dim lastCut As Integer = Name.LastIndexOf("\"c)
            Dim root As RegistryKey = Nothing
            If firstCut > 0 Then
                root = RootKey(Name.Substring(0, firstCut))
            End If
            If root Is Nothing Then
                Throw New COMException("Invalid root in registry key """ & Name & """.", &H80070002)
            End If

            Dim value As Object = Nothing
            Using key As RegistryKey = root.OpenSubKey(Name.Substring(firstCut + 1, lastCut - firstCut - 1))
                If key IsNot Nothing Then
                    value = key.GetValue(Name.Substring(lastCut + 1))
                End If
            End Using
            If value Is Nothing Then
                Throw New COMException("Unable to open registry key """ & Name & """ for reading.", &H80070002)
            End If
            Return value
        End Function

        Private Shared Function RootKey(name As String) As RegistryKey
            Select Case name.ToUpperInvariant()
                Case "HKEY_CURRENT_USER", "HKCU"
                    Return Registry.CurrentUser
                Case "HKEY_LOCAL_MACHINE", "HKLM"
                    Return Registry.LocalMachine
                Case "HKEY_CLASSES_ROOT", "HKCR"
                    Return Registry.ClassesRoot
                Case "HKEY_USERS"
                    Return Registry.Users
                Case "HKEY_CURRENT_CONFIG"
                    Return Registry.CurrentConfig
            End Select
            Return Nothing
        End Function

    End Class

End Namespace
