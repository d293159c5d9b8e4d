' Stand-in for the Windows Script Host shell object (WScript.Shell): RegRead/RegWrite over Microsoft.Win32.Registry.

Namespace Scripting

    ''' <summary>The shell object's registry access. A path names a value (its last part) under a
    ''' key; a path ending in "\" names the key's default value.</summary>
    <ProgId("WScript.Shell")>
    Public Class WshShell

        Public Function RegRead(ByVal Name As String) As Object
            Dim keyPath As String = Nothing, valueName As String = Nothing
            Dim root As RegistryKey = SplitName(Name, keyPath, valueName)
            Dim missing As New Object
            Dim value As Object = missing
            Using key As RegistryKey = root.OpenSubKey(keyPath)
                ' A REG_BINARY value comes back as the Byte array that GetValue gives, unlike
                ' WScript.Shell, which returns an array of integers.
                If key IsNot Nothing Then value = key.GetValue(valueName, missing)
            End Using
            If value Is missing Then Throw New ArgumentException("Unable to open registry key """ & Name & """ for reading.")
            Return value
        End Function

        Public Sub RegWrite(ByVal Name As String, ByVal Value As Object, Optional ByVal Type As String = Nothing)
            Dim keyPath As String = Nothing, valueName As String = Nothing
            Dim root As RegistryKey = SplitName(Name, keyPath, valueName)
            Dim kind As RegistryValueKind
            Select Case UCase(If(Type, ""))
                Case "REG_SZ" : kind = RegistryValueKind.String : Value = CStr(Value)
                Case "REG_EXPAND_SZ" : kind = RegistryValueKind.ExpandString : Value = CStr(Value)
                Case "REG_DWORD" : kind = RegistryValueKind.DWord : Value = CInt(Value)
                Case "REG_BINARY" : kind = RegistryValueKind.Binary : Value = BitConverter.GetBytes(CInt(Value))
                Case ""
                    If TypeOf Value Is Integer OrElse TypeOf Value Is Short OrElse TypeOf Value Is Byte Then
                        kind = RegistryValueKind.DWord : Value = CInt(Value)
                    Else
                        kind = RegistryValueKind.String : Value = CStr(Value)
                    End If
                Case Else
                    Throw New ArgumentException("Invalid registry type: " & Type)
            End Select
            Using key As RegistryKey = root.CreateSubKey(keyPath)
                key.SetValue(valueName, Value, kind)
            End Using
        End Sub

        ''' <summary>Splits "HKCU\Software\X\Value" into the root key, "Software\X" and "Value".</summary>
        Private Shared Function SplitName(ByVal name As String, ByRef keyPath As String, ByRef valueName As String) As RegistryKey
            Dim i As Integer = name.IndexOf("\"c)
            If i < 0 Then Throw New ArgumentException("Invalid root in registry key """ & name & """.")
            Dim root As RegistryKey
            Select Case UCase(name.Substring(0, i))
                Case "HKCU", "HKEY_CURRENT_USER" : root = Registry.CurrentUser
                Case "HKLM", "HKEY_LOCAL_MACHINE" : root = Registry.LocalMachine
                Case "HKCR", "HKEY_CLASSES_ROOT" : root = Registry.ClassesRoot
                Case "HKEY_USERS" : root = Registry.Users
                Case "HKEY_CURRENT_CONFIG" : root = Registry.CurrentConfig
                Case Else : Throw New ArgumentException("Invalid root in registry key """ & name & """.")
            End Select
            Dim rest As String = name.Substring(i + 1)
            Dim j As Integer = rest.LastIndexOf("\"c)
            keyPath = If(j < 0, "", rest.Substring(0, j))
            valueName = rest.Substring(j + 1)
            Return root
        End Function

    End Class

End Namespace
