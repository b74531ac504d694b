' Stand-in for Windows regedit.exe: only "regedit.exe /e <file> <key>", which exports the key and all
' its subkeys, read from Mono's registry (Microsoft.Win32.Registry), in regedit's UTF-16 export form.
Module Regedit
  Function Main(args As String()) As Integer
    ' Only /e is handled and any other switch returns 1, whereas regedit.exe given just a file
    ' name imports that file.
    If args.Length < 3 OrElse LCase(args(0)) <> "/e" Then Return 1
    Dim parts = args(2).Split(New Char() {"\"c}, 2)
    Dim hive As RegistryKey
    Select Case UCase(parts(0))
      Case "HKCU", "HKEY_CURRENT_USER" : hive = Registry.CurrentUser
      Case "HKLM", "HKEY_LOCAL_MACHINE" : hive = Registry.LocalMachine
      Case "HKCR", "HKEY_CLASSES_ROOT" : hive = Registry.ClassesRoot
      Case "HKU", "HKEY_USERS" : hive = Registry.Users
      Case "HKCC", "HKEY_CURRENT_CONFIG" : hive = Registry.CurrentConfig
      Case Else : Return 1
    End Select
    Dim key = If(parts.Length = 1, hive, hive.OpenSubKey(parts(1)))
    If key Is Nothing Then Return 1

    Dim text As New StringBuilder("Windows Registry Editor Version 5.00" & vbCrLf & vbCrLf)
    Export(key, text)
    ' Encoding.Unicode is UTF-16LE and writes its byte order mark.
    File.WriteAllText(args(1), text.ToString, Encoding.Unicode)
    Return 0
  End Function

  Private Sub Export(key As RegistryKey, text As StringBuilder)
    text.Append("[" & key.Name & "]" & vbCrLf)
    For Each name In key.GetValueNames()
      text.Append(If(name = "", "@", Quote(name)) & "=" & Data(key, name) & vbCrLf)
    Next
    text.Append(vbCrLf)
    For Each subName In key.GetSubKeyNames()
      Export(key.OpenSubKey(subName), text)
    Next
  End Sub

  Private Function Quote(text As String) As String
    Return """" & text.Replace("\", "\\").Replace("""", "\""") & """"
  End Function

  Private Function Data(key As RegistryKey, name As String) As String
    Dim value = key.GetValue(name, Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames)
    Select Case key.GetValueKind(name)
      Case RegistryValueKind.String : Return Quote(value)
      Case RegistryValueKind.DWord : Return "dword:" & CInt(value).ToString("x8")
      Case RegistryValueKind.QWord : Return "hex(b):" & HexBytes(BitConverter.GetBytes(CLng(value)))
      Case RegistryValueKind.Binary : Return "hex:" & HexBytes(value)
      Case RegistryValueKind.ExpandString : Return "hex(2):" & HexBytes(Encoding.Unicode.GetBytes(value & vbNullChar))
      Case RegistryValueKind.MultiString
        ' Each string ends in a zero character, and one more zero ends the list.
        Dim joined = ""
        For Each item As String In value
          joined &= item & vbNullChar
        Next
        Return "hex(7):" & HexBytes(Encoding.Unicode.GetBytes(joined & vbNullChar))
      Case Else : Return "hex(0):"
    End Select
  End Function

  Private Function HexBytes(bytes As Byte()) As String
    ' Hex data stays on one line however long it is, whereas regedit.exe wraps long hex values
    ' over several lines that end in a backslash.
    Return String.Join(",", Array.ConvertAll(bytes, Function(b) b.ToString("x2")))
  End Function
End Module
