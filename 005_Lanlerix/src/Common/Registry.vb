' Reads and writes string values under subkeys of HKEY_LOCAL_MACHINE, with SectionName as the
' subkey path below that root. Both methods create the subkey when it is missing. A read from a
' subkey that did not exist therefore leaves it in place, empty, and returns the caller's default.
Imports Microsoft.Win32
Imports Win32Registry = Microsoft.Win32.Registry
Namespace Common
Public Class Registry
    Public Shared Function GetLocalMachineKeyValue(ByVal SectionName As String, ByVal KeyName As String, ByVal DefaultValue As String) As Object
        Using RegKey As RegistryKey = Win32Registry.LocalMachine.OpenSubKey(SectionName)
            ' A missing subkey is created empty so later reads find it, and the default is
            ' returned without reading any value.
            If RegKey Is Nothing Then
                'Rejestr nie istnieje
                Win32Registry.LocalMachine.CreateSubKey(SectionName).Close()
                Return DefaultValue
            Else
                ' GetValue returns DefaultValue when KeyName is absent; a stored value may be a
                ' non-string object.
                Return RegKey.GetValue(KeyName, DefaultValue)
            End If
        End Using
    End Function
    Public Shared Sub SetLocalMachineKeyValue(ByVal SectionName As String, ByVal KeyName As String, ByVal Value As String)
        'SectionName -> To Dokad zapiszemy np "Software\ticketosModzer"
        'KeyName -> Nazwa poidrowzialu np "DrukarkaLinux"
        'Value -> Obiekt jaki chcemy wstawinc "127.0.0.1:515"
        Dim RegKey As RegistryKey = Win32Registry.LocalMachine.OpenSubKey(SectionName, True)
        If RegKey Is Nothing Then
            'Rejestr nie istnieje
            Win32Registry.LocalMachine.CreateSubKey(SectionName).Close()
            ' The key returned by CreateSubKey is closed, then the subkey is reopened with write
            ' access for SetValue.
            RegKey = Win32Registry.LocalMachine.OpenSubKey(SectionName, True)
            RegKey.SetValue(KeyName, Value)
        Else
            RegKey.SetValue(KeyName, Value)
        End If
        RegKey.Close()
    End Sub
End Class
End Namespace
