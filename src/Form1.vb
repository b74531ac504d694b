' Turns registry export text into batch files of reg.exe commands. The text is loaded into a
' one-column grid, one row per line, from dropped files, from the clipboard, or from a live key
' exported through regedit. Every loading path then calls whitespace, which trims spaces and joins
' rows that end in a backslash continuation onto the row below. The two conversion buttons walk
' the grid top to bottom and carry the latest [key] header in currentkey. They write one numbered
' echo-and-run line per recognised row and colour unrecognised rows in the grid instead. Hex
' payloads are decoded inline, and HexAsStringToCharactersAsString turns each four-digit group
' into a character.
Imports System.IO
Imports System.Text
Imports Microsoft.Win32

''' <summary>
''' The form keeps no fields of its own: every handler reads and writes the grid dgv and the check
''' boxes directly, so the grid rows are the only shared state between loading and converting.
''' </summary>
Public Class Form1
  ''' <summary>
  ''' Writes GarraVia_add.bat with one reg.exe add per recognised row, in grid order, under the key
  ''' of the last [key] header seen.
  ''' </summary>
  Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
    ' Blank rows still count here and are only skipped later, so a grid holding nothing but blank
    ' rows gives a file with just the banner and pause.
    If dgv.Rows.Count = 0 Then MsgBox("Nothing..") : Exit Sub

    Dim savepath As String

    ' The batch file is always written beside the executable and replaced on each conversion.
    savepath = Application.StartupPath & "\GarraVia_add.bat"

    'file delete
    If File.Exists(savepath) Then Kill(savepath)

    Dim writer As IO.StreamWriter
    ' OpenTextFileWriter is opened in append mode, so the Kill above is what makes each run start
    ' from an empty file; the text is written in code page 949 rather than UTF-8.
    writer = My.Computer.FileSystem.OpenTextFileWriter(savepath, True, System.Text.Encoding.GetEncoding(949))

    writer.WriteLine("@echo off")
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo " & StrDup(70, "#"))
    writer.WriteLine("echo Created by Soltezo.example , GarraVia")
    writer.WriteLine("echo " & StrDup(70, "#"))
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo Start")

    ' With CheckBox1 set, the script changes into %windir%\syswow64 so the unqualified reg.exe
    ' calls below find the 32-bit copy in the current directory first; otherwise it changes into
    ' system32. The cd runs because & chains it after the echo.
    If CheckBox1.Checked Then
      writer.WriteLine("echo x86 application's registry for x64 os & cd /d %windir% & cd syswow64")
    Else
      writer.WriteLine("echo default system32 directory & cd /d %windir% & cd system32")
    End If

    Dim valuename As String, valuedata As String, currentkey As String, linecount As Integer, line As String

    valuename = ""
    valuedata = ""
    ' Value rows that appear before any [key] header are written under this fixed key.
    currentkey = "HKEY_CURRENT_USER\Software\test"

    ' linecount numbers only non-blank rows, so the three-digit prefixes skip blank lines: the
    ' fifth non-blank row is 005 even if blank rows came before it.
    linecount = 0

    For i = 0 To dgv.Rows.Count - 1
      line = dgv.Rows(i).Cells(0).Value.ToString

      If line.Length = 0 Then Continue For

      linecount += 1

      ' A marker echo is added on rows 5, 11, 17 and so on (linecount Mod 6 = 5), written just
      ' before that row's own command.
      If linecount Mod 6 = 5 Then
        writer.WriteLine("echo " & Format(linecount, "000") & " & echo Created by Soltezo.example & echo do not delete this label")
      End If

      '[HKEY_CURRENT_USER\Null]
      If Strings.Left(line, 1) = "[" And Strings.Right(line, 1) = "]" Then
        ' Every [ and ] is stripped, not just the outer pair, and % is doubled so the batch parser
        ' does not expand a key containing % as a variable.
        currentkey = Replace(line, "[", "")
        currentkey = Replace(currentkey, "]", "")
        currentkey = Replace(currentkey, "%", "%%")
      End If


      ' Only lines that neither start with "[" nor end with "]" are treated as values. Every other
      ' line goes to the key branch at the Else below and uses currentkey as it stands.
      If Not Strings.Left(line, 1) = "[" And Not Strings.Right(line, 1) = "]" Then '[HKEY_CURRENT_USER\Null] , no record.

        'reg`s pre condition
        If line.Contains("""=hex(b):") Then '"D3D11TessellationTier"=hex(b):00,40,00,00,00,00,00,00

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          ' QWORD values are tested first. Data1 is greedy, so the name runs to the last "=hex(b):
          ' in the line; a line that contains the marker but does not fit the anchored pattern
          ' leaves mch empty and mch(0) raises an exception.
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=hex\(b\):(?<Data2>.*)$")

          mch = regpattern.Matches(line)
          valuename = mch(0).Groups("Data1").Value
          valuedata = mch(0).Groups("Data2").Value

          'for reg.exe`s condition
          valuename = Replace(valuename, "%", "%%")
          ' % becomes %% for the batch parser and each quote becomes \" so reg.exe keeps it inside
          ' the quoted /v argument.
          valuename = Replace(valuename, """", "\""")

          'hex
          valuedata = Replace(valuedata, " ", "")

          'insert time
          Dim sb = New StringBuilder
          ' Each byte gets a number prefix starting at 101 so the list can be rebuilt in reverse;
          ' the number is dropped again below. The .reg bytes are least significant first.
          Dim count = 100
          For Each it In Split(valuedata, ",")
            count = count + 1
            sb.Append(count & ":" & it & vbCrLf)
          Next

          'sort. clear
          Dim s As String()
          s = Split(sb.ToString, vbCrLf)
          ' Reversing puts the most significant byte first. Example: 00,40,00,00,00,00,00,00
          ' becomes 101:00 to 108:00 plus an empty entry from the trailing vbCrLf; reversed, the
          ' bytes read 0000000000004000.
          Array.Reverse(s)

          Dim sb2 = New StringBuilder
          For i2 = 0 To s.Length - 1
            ' The empty string left by the final vbCrLf has no colon and is skipped here.
            If s(i2).Contains(":") Then
              Dim parts = Split(s(i2), ":")
              sb2.Append(parts(1))
            End If
          Next

          'save as
          Dim out = sb2.ToString
          ' CLng parses the &h text as hexadecimal and the result is stored back into a String in
          ' decimal, so the example above is written as /d "16384".
          out = CLng("&h" & out)

          'print
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /v """ & valuename & """ /t REG_QWORD /d """ & out & """ /f")

        ElseIf Strings.Left(line, 9) = "@=hex(b):" Then

          'reg parsing
          valuedata = Replace(line, "@=hex(b):", "")

          'hex
          valuedata = Replace(valuedata, " ", "")

          'insert time
          Dim sb = New StringBuilder
          ' Same byte reversal as the named QWORD branch, with everything after @=hex(b): taken as
          ' data and the default value addressed with /ve.
          Dim count = 100
          For Each it In Split(valuedata, ",")
            count = count + 1
            sb.Append(count & ":" & it & vbCrLf)
          Next

          'sort. clear
          Dim s As String()
          s = Split(sb.ToString, vbCrLf)
          Array.Reverse(s)

          Dim sb2 = New StringBuilder
          For i2 = 0 To s.Length - 1
            If s(i2).Contains(":") Then
              Dim parts = Split(s(i2), ":")
              sb2.Append(parts(1))
            End If
          Next

          'save as
          Dim out = sb2.ToString
          ' Example: 01,00,00,00,00,00,00,00 reverses to 0000000000000001 and is written as 1.
          out = CLng("&h" & out)

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /ve /t REG_QWORD /d """ & out & """ /f")

        ElseIf Strings.Left(line, 1) = "@" And Strings.Right(line, 1) = """" Then '@="" or @="BOOL"

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          ' Here the captured text is the data, held in valuename, and it is passed with an empty
          ' /v name, which addresses the default value.
          Dim regpattern As New System.Text.RegularExpressions.Regex("^\@=""(?<Data1>.*)\""$")
          mch = regpattern.Matches(line)
          valuename = mch(0).Groups("Data1").Value
          ' Escaped \\ pairs are collapsed first, then a trailing single backslash is doubled so
          ' it cannot escape the closing quote of /d. Example: C:\\dir\\ becomes C:\dir\ and then
          ' C:\dir\\.
          valuename = Replace(valuename, "\\", "\")
          If Not valuename Is Nothing Then
            If Strings.Right(valuename, 1) = "\" Then
              valuename = valuename & "\"
            End If
          End If
          valuename = Replace(valuename, "%", "%%")
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /v """" /d """ & valuename & """ /f")

        ElseIf Strings.Left(line, 6) = "@=hex:" Then '@=hex:8a,3c....

          ' The hex bytes are joined without separators, as reg.exe takes them for REG_BINARY:
          ' @=hex:8a,3c becomes 8a3c.
          valuedata = Replace(line, "@=hex:", "")
          valuedata = Replace(valuedata, " ", "")
          valuedata = Replace(valuedata, ",", "")

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /ve /t REG_BINARY /d """ & valuedata & """ /f")

        ElseIf Strings.Left(line, 9) = "@=hex(2):" Then '@=hex(2):8a,3c....

          valuedata = Replace(line, "@=hex(2):", "")
          valuedata = Replace(valuedata, " ", "")
          valuedata = Replace(valuedata, ",", "")

          Dim extractedlist As New List(Of String)()
          ' The data is read in four-digit groups, one per character: 2000 is a space, 0000 a
          ' terminator kept as the literal marker \0, and anything else is decoded from its first
          ' byte. A length not divisible by four leaves its tail unread.
          For i2 As Integer = 4 To valuedata.Length Step 4
            Dim char1 As String = valuedata.Substring(i2 - 4, 4)
            If char1 = "2000" Then
              extractedlist.Add(" ")
            ElseIf char1 = "0000" Then
              extractedlist.Add("\0")
            Else
              ' Example: 4300 becomes C; the second byte of each group is not used.
              extractedlist.Add(Me.HexAsStringToCharactersAsString(char1))
            End If
          Next
          Dim joined As String = String.Join("", extractedlist.ToArray())

          'java : 43,3a,5c,50,72,6f,67,72,61,6d,20,46,69,6c,65,73,5c,4a,61,76,61,5c,6a,72,65,31,2e,36,2e,30,5f,30,35
          joined = Replace(joined, "\0", "")

          ' All \0 markers are already removed here, so no terminator reaches reg.exe; the
          ' trailing backslash is doubled for the same quoting reason as above.
          If Not joined Is Nothing Then
            If Strings.Right(joined, 1) = "\" Then
              joined = joined & "\"
            End If
          End If

          ' % is doubled after decoding, so text such as %SystemRoot% reaches reg.exe as written
          ' instead of being expanded when the batch runs.
          joined = Replace(joined, "%", "%%")
          joined = Replace(joined, """", "\""")

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /v """" /t REG_EXPAND_SZ /d """ & joined & """ /f")


        ElseIf Strings.Left(line, 9) = "@=hex(7):" Then '@=hex(7):
          valuedata = Replace(line, "@=hex(7):", "")
          valuedata = Replace(valuedata, " ", "")
          valuedata = Replace(valuedata, ",", "")
          Dim extractedlist As New List(Of String)()
          ' Same four-digit decoding as the default REG_EXPAND_SZ branch.
          For i2 As Integer = 4 To valuedata.Length Step 4
            Dim char1 As String = valuedata.Substring(i2 - 4, 4)
            If char1 = "2000" Then
              extractedlist.Add(" ")
            ElseIf char1 = "0000" Then
              extractedlist.Add("\0")
            Else
              extractedlist.Add(Me.HexAsStringToCharactersAsString(char1))
            End If
          Next
          Dim joined As String
          joined = String.Join("", extractedlist.ToArray())
          ' Removing each \0\0 pair drops the double terminator while single \0 markers remain as
          ' separators for REG_MULTI_SZ. Example: 61,00,00,00,62,00,00,00,00,00 decodes to
          ' a\0b\0\0 and leaves a\0b.
          joined = Replace(joined, "\0\0", "")
          If Not joined Is Nothing Then
            If Strings.Right(joined, 1) = "\" Then
              joined = joined & "\"
            End If
          End If

          joined = Replace(joined, "%", "%%")
          joined = Replace(joined, """", "\""")

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /v """" /t REG_MULTI_SZ /d """ & joined & """ /f")

        ElseIf Strings.Left(line, 8) = "@=dword:" Then

          valuedata = Replace(line, "@=dword:", "")
          valuedata = Replace(valuedata, " ", "")

          ' CLng reads the dword as hex and the command gets its decimal form: dword:00015180
          ' becomes 86400.
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /v """" /t REG_DWORD /d """ & CLng("&H" & valuedata) & """ /f")

        ElseIf Strings.Left(line, 1) = """" And Strings.Right(line, 1) = """" Then

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          ' The pattern needs name and data both quoted around =; a row that starts and ends with
          ' a quote but lacks that shape leaves mch empty and mch(0) raises an exception.
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=""(?<Data2>.*)""$")

          mch = regpattern.Matches(line)
          valuename = mch(0).Groups("Data1").Value
          valuedata = mch(0).Groups("Data2").Value

          'for reg.exe`s condition
          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")
          valuename = Replace(valuename, "\\", "\")

          valuedata = Replace(valuedata, "%", "%%")
          valuedata = Replace(valuedata, """", "\""")
          valuedata = Replace(valuedata, "\\", "\")

          ' Name and data each get a doubled trailing backslash so neither ends with a backslash
          ' directly before the closing quote.
          If Not valuename Is Nothing Then
            If Strings.Right(valuename, 1) = "\" Then valuename = valuename & "\"
          End If

          If Not valuedata Is Nothing Then
            If Strings.Right(valuedata, 1) = "\" Then valuedata = valuedata & "\"
          End If

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /v """ & valuename & """ /d """ & valuedata & """ /f")

        ElseIf line.Contains("""=dword:") Then '"DynamicWakeAlarmMaximumSeconds"=dword:00015180

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          ' The text after dword: is taken as is; CLng on &H plus that text gives the decimal
          ' data, and \\ pairs in the name are collapsed only inside the written line.
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=dword:(?<Data2>.*)$")

          mch = regpattern.Matches(line)
          valuename = mch(0).Groups("Data1").Value
          valuedata = mch(0).Groups("Data2").Value
          'for reg.exe`s condition
          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /v """ & Replace(valuename, "\\", "\") & """ /t REG_DWORD /d """ & CLng("&H" & valuedata) & """ /f")

        ElseIf line.Contains("""=hex(0):") Then '"European ReferenceWhite"=hex(0):

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          ' The pattern ends right after hex(0):, so only a line with no data matches; data after
          ' the colon leaves mch empty and mch(0) raises an exception.
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=hex\(0\):$")

          mch = regpattern.Matches(line)
          valuename = mch(0).Groups("Data1").Value

          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /v """ & valuename & """ /t REG_NONE /f")


        ElseIf line.Contains("""=hex(2):") Then '"SharedDir"=hex(2):28,00,70,00,72,00,6f,00,67,00,72

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          ' The name is unescaped and its trailing backslash doubled first, then the data is
          ' decoded in four-digit groups as in the default REG_EXPAND_SZ branch.
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=hex\(2\):(?<Data2>.*)$")

          mch = regpattern.Matches(line)
          valuename = mch(0).Groups("Data1").Value
          valuedata = mch(0).Groups("Data2").Value

          'for reg.exe`s condition
          valuename = Replace(valuename, "\\", "\")

          'printable or none printable : printable only
          If Not valuename Is Nothing Then
            If Strings.Right(valuename, 1) = "\" Then valuename = valuename & "\"
          End If

          valuedata = Replace(valuedata, " ", "")
          valuedata = Replace(valuedata, ",", "")
          Dim extractedlist As New List(Of String)()
          For i2 As Integer = 4 To valuedata.Length Step 4
            Dim char1 As String = valuedata.Substring(i2 - 4, 4)
            If char1 = "2000" Then
              extractedlist.Add(" ")
            ElseIf char1 = "0000" Then
              extractedlist.Add("\0")
            Else
              extractedlist.Add(Me.HexAsStringToCharactersAsString(char1))
            End If
          Next
          Dim joined As String
          joined = String.Join("", extractedlist.ToArray())
          joined = Replace(joined, "\0", "")

          If Not joined Is Nothing Then
            If Strings.Right(joined, 1) = "\" Then
              joined = joined & "\"
            End If
          End If

          'for reg.exe`s condition
          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")
          ' Quotes in the decoded text become \" and % becomes %%, so an expandable variable is
          ' stored by reg.exe rather than expanded by the batch.
          joined = Replace(joined, "%", "%%")
          joined = Replace(joined, """", "\""")

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /v """ & valuename & """ /t REG_EXPAND_SZ /d """ & joined & """ /f")


        ElseIf line.Contains("""=hex(7):") Then '"_CAN_FORCE_FULL_UPDATE_AS_REBOOT"=hex(7):

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          ' Name handling follows the named REG_EXPAND_SZ branch; the data is decoded as for the
          ' default REG_MULTI_SZ value, with one extra step below.
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=hex\(7\):(?<Data2>.*)$")

          mch = regpattern.Matches(line)

          valuename = mch(0).Groups("Data1").Value
          valuedata = mch(0).Groups("Data2").Value
          valuename = Replace(valuename, "\\", "\")
          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")

          'printable or none printable : printable only
          If Not valuename Is Nothing Then
            If Strings.Right(valuename, 1) = "\" Then valuename = valuename & "\"
          End If

          valuedata = Replace(valuedata, " ", "")
          valuedata = Replace(valuedata, ",", "")
          Dim extractedlist As New List(Of String)()
          For i2 As Integer = 4 To valuedata.Length Step 4
            Dim char1 As String = valuedata.Substring(i2 - 4, 4)
            If char1 = "2000" Then
              extractedlist.Add(" ")
            ElseIf char1 = "0000" Then
              extractedlist.Add("\0")
            Else
              extractedlist.Add(Me.HexAsStringToCharactersAsString(char1))
            End If
          Next
          Dim joined As String
          joined = String.Join("", extractedlist.ToArray())
          joined = Replace(joined, "\0\0", "")


          If Not joined Is Nothing Then
            If Strings.Right(joined, 1) = "\" Then
              joined = joined & "\"
            End If
          End If

          ' Data that is a single 0000 group survives the \0\0 removal as \0; it is sent as empty
          ' data instead.
          If joined = "\0" Then joined = ""

          joined = Replace(joined, "%", "%%")
          joined = Replace(joined, """", "\""")

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /v """ & valuename & """ /t REG_MULTI_SZ /d """ & joined & """ /f")

        ElseIf line.Contains("""=hex:") Then  'Windows Registry Editor Version 5.00
          '[HKEY_CURRENT_USER\Control Panel\Colors]
          '"ActiveClusterAlternativeColor"=hex:8a,3c,00,00,80,ba,00,00,00,00,00,00,00,00,00,00
          'reg parsing 
          Dim mch As System.Text.RegularExpressions.MatchCollection

          ' Only the name is unescaped; commas and spaces are removed from the data so the bytes
          ' reach reg.exe as one hex run.
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=hex:(?<Data2>.*)$")

          mch = regpattern.Matches(line)

          valuename = mch(0).Groups("Data1").Value
          valuedata = mch(0).Groups("Data2").Value

          valuename = Replace(valuename, "\\", "\")

          'printable or none printable : printable only
          If Not valuename Is Nothing Then

            If Strings.Right(valuename, 1) = "\" Then valuename = valuename & "\"
          End If

          valuedata = Replace(valuedata, " ", "")
          valuedata = Replace(valuedata, ",", "")


          'for reg.exe`s condition
          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /v """ & valuename & """ /t REG_BINARY /d """ & valuedata & """ /f")


        Else

          'mark
          dgv.Rows(i).DefaultCellStyle.ForeColor = Color.Red
          ' Unrecognised rows are only marked in the grid and produce no command, though they
          ' still used up a line number.
          dgv.Rows(i).DefaultCellStyle.BackColor = Color.LightGray


        End If

      Else
        ' With CheckBox2 set, each header row becomes an add of the key followed by a delete of
        ' its default value, so a key with no values is still created; otherwise keys come into
        ' being only through their values.
        If CheckBox2.Checked Then
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe add """ & currentkey & """ /f")
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /ve /f")

        End If

      End If
    Next

    writer.WriteLine("echo End")
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo " & StrDup(70, "#"))
    writer.WriteLine("echo Created by Soltezo.example , GarraVia")
    writer.WriteLine("echo " & StrDup(70, "#"))
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("pause")

    writer.Close()

    ' Shell returns without waiting; the writer is already closed, so notepad opens the finished
    ' file.
    Shell("notepad.exe """ & savepath & """", AppWinStyle.NormalFocus)

  End Sub

  ''' <summary>
  ''' Writes GarraVia_del.bat. Keys named by headers are deleted whole and values are deleted by
  ''' name.
  ''' </summary>
  Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
    If dgv.Rows.Count = 0 Then MsgBox("Nothing..") : Exit Sub

    Dim savepath As String

    ' The banner, numbering, directory switch and header parsing are the same as in the add
    ' conversion; only the commands differ.
    savepath = Application.StartupPath & "\GarraVia_del.bat"

    'file delete
    If File.Exists(savepath) Then Kill(savepath)


    Dim writer As IO.StreamWriter
    writer = My.Computer.FileSystem.OpenTextFileWriter(savepath, True, System.Text.Encoding.GetEncoding(949))

    writer.WriteLine("@echo off")
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo " & StrDup(70, "#"))
    writer.WriteLine("echo Created by Soltezo.example , GarraVia")
    writer.WriteLine("echo " & StrDup(70, "#"))
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo Start")

    If CheckBox1.Checked Then
      writer.WriteLine("echo x86 application's registry for x64 os & cd /d %windir% & cd syswow64")
    Else
      writer.WriteLine("echo default system32 directory & cd /d %windir% & cd system32")
    End If

    Dim valuename As String, valuedata As String, currentkey As String, linecount As Integer

    valuename = ""
    valuedata = ""
    currentkey = "HKEY_CURRENT_USER\Software\test"

    linecount = 0

    For i = 0 To dgv.Rows.Count - 1
      Dim line As String = dgv.Rows(i).Cells(0).Value.ToString

      If line.Length = 0 Then Continue For

      linecount += 1

      If linecount Mod 6 = 5 Then
        writer.WriteLine("echo " & Format(linecount, "000") & " & echo Created by Soltezo.example & echo do not delete this label")
      End If

      '[HKEY_CURRENT_USER\Null]
      If Strings.Left(line, 1) = "[" And Strings.Right(line, 1) = "]" Then
        currentkey = Replace(line, "[", "")
        currentkey = Replace(currentkey, "]", "")
        currentkey = Replace(currentkey, "%", "%%")
      End If

      ' Value rows produce deletes of single values; the data part is matched by the patterns but
      ' never used.
      If Not Strings.Left(line, 1) = "[" And Not Strings.Right(line, 1) = "]" Then '[HKEY_CURRENT_USER\Null] , no record.

        'reg`s pre condition
        If line.Contains("""=hex(b):") Then '"D3D11TessellationTier"=hex(b):00,40,00,00,00,00,00,00

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=hex\(b\):(?<Data2>.*)$")

          mch = regpattern.Matches(line)
          ' Only Data1 is read, since a delete needs the value name alone.
          valuename = mch(0).Groups("Data1").Value

          'for reg.exe`s condition
          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")
          ' Each named form escapes the name in the same order: % doubled, quotes escaped, \\
          ' collapsed, then a trailing backslash doubled so it cannot escape the closing quote.
          valuename = Replace(valuename, "\\", "\")
          If Strings.Right(valuename, 1) = "\" Then valuename = valuename & "\"
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /v """ & valuename & """ /f")

        ElseIf Strings.Left(line, 9) = "@=hex(b):" Then

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /ve /f")

        ElseIf Strings.Left(line, 2) = "@=" Then '@=null  or  @= xx

          ' Every "@=" form other than hex(b) reaches this branch, and the default value is deleted.
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /ve /f")

        ElseIf Strings.Left(line, 1) = """" And Strings.Right(line, 1) = """" Then

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          ' Only the name is taken; a row that starts and ends with a quote but lacks the
          ' name="data" shape leaves mch empty and mch(0) raises an exception.
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=""(?<Data2>.*)""$")

          mch = regpattern.Matches(line)
          valuename = mch(0).Groups("Data1").Value

          'for reg.exe`s condition
          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")
          valuename = Replace(valuename, "\\", "\")
          If Strings.Right(valuename, 1) = "\" Then valuename = valuename & "\"

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /v """ & valuename & """ /f")

        ElseIf Strings.Left(line, 8) = "@=dword:" Then '@=dword: old_win : @="" . win8 : @=dword: , just version attribute. item not existise so this value

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /ve /f")

        ElseIf Strings.Left(line, 9) = "@=hex(7):" Then 'version_7zFM

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /ve /f")

        ElseIf Strings.Left(line, 9) = "@=hex(2):" Then '"SharedDir"=hex(2):28,00,70,00,72,00,6f,00,67,00,72

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /ve /f")


        ElseIf Strings.Left(line, 6) = "@=hex:" Then '@=hex:8a,3c....

          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /ve /f")


        ElseIf line.Contains("""=dword:") Then
          '"Color"=dword:ff333333

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=dword:(?<Data2>.*)$")

          mch = regpattern.Matches(line)
          valuename = mch(0).Groups("Data1").Value
          'for reg.exe`s condition
          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")
          valuename = Replace(valuename, "\\", "\")
          If Strings.Right(valuename, 1) = "\" Then valuename = valuename & "\"
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /v """ & Replace(valuename, "\\", "\") & """ /f")

        ElseIf line.Contains("""=hex(2):") Then '"SharedDir"=hex(2):28,00,70,00,72,00,6f,00,67,00,72

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=hex\(2\):(?<Data2>.*)$")

          mch = regpattern.Matches(line)
          valuename = mch(0).Groups("Data1").Value

          'for reg.exe`s condition
          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")
          valuename = Replace(valuename, "\\", "\")
          If Strings.Right(valuename, 1) = "\" Then valuename = valuename & "\"
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /v """ & valuename & """ /f")


        ElseIf line.Contains("""=hex(7):") Then 'elastic  and gimp


          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=hex\(7\):(?<Data2>.*)$")

          mch = regpattern.Matches(line)
          valuename = mch(0).Groups("Data1").Value

          'for reg.exe`s condition
          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")
          valuename = Replace(valuename, "\\", "\")
          If Strings.Right(valuename, 1) = "\" Then valuename = valuename & "\"
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /v """ & valuename & """ /f")

        ElseIf line.Contains("""=hex:") Then

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=hex:(?<Data2>.*)$")

          mch = regpattern.Matches(line)
          valuename = mch(0).Groups("Data1").Value
          'for reg.exe`s condition
          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")
          valuename = Replace(valuename, "\\", "\")
          If Strings.Right(valuename, 1) = "\" Then valuename = valuename & "\"
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /v """ & valuename & """ /f")

        ElseIf line.Contains("""=hex(0):") Then '"European ReferenceWhite"=hex(0):

          'reg parsing
          Dim mch As System.Text.RegularExpressions.MatchCollection
          Dim regpattern As New System.Text.RegularExpressions.Regex("^""(?<Data1>.*)""=hex\(0\):(?<Data2>.*)$")

          mch = regpattern.Matches(line)
          valuename = mch(0).Groups("Data1").Value

          'for reg.exe`s condition
          valuename = Replace(valuename, "%", "%%")
          valuename = Replace(valuename, """", "\""")
          valuename = Replace(valuename, "\\", "\")
          If Strings.Right(valuename, 1) = "\" Then valuename = valuename & "\"
          writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /v """ & valuename & """ /f")

        Else

          'mark
          dgv.Rows(i).DefaultCellStyle.ForeColor = Color.Red

        End If

      Else '[key]

        ' Each header becomes a delete of the whole key, subkeys included, with /f suppressing the
        ' confirmation prompt.
        writer.WriteLine("echo " & Format(linecount, "000") & " & reg.exe delete """ & currentkey & """ /f")

      End If

    Next


    writer.WriteLine("echo End")
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo " & StrDup(70, "#"))
    writer.WriteLine("echo Created by Soltezo.example , GarraVia")
    writer.WriteLine("echo " & StrDup(70, "#"))
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")
    writer.WriteLine("echo .")

    writer.WriteLine("pause")

    writer.Close()

    Shell("notepad.exe """ & savepath & """", AppWinStyle.NormalFocus)

  End Sub

#Region "public functions"

  ''' <summary>
  ''' Each ASCII byte becomes two uppercase hex digits: AB gives 4142. Characters outside ASCII are
  ''' encoded as 3F, the byte for ?, and an empty string returns empty.
  ''' </summary>
  Private Function EncodeHexString(ByVal sText As String) As String

    Dim iLen As Integer
    iLen = sText.Length
    If iLen = 0 Then
      Return ""
    End If

    Dim iHex As Integer = 0

    Dim sb As New StringBuilder(iLen * 2)

    Dim btChars As Byte()

    btChars = System.Text.ASCIIEncoding.ASCII.GetBytes(sText)

    For iHex = 0 To btChars.Length - 1
      sb.AppendFormat("{0:X2}", btChars(iHex))
    Next iHex

    Return sb.ToString()


  End Function

  ''' <summary>
  ''' The text is read in pairs of hex digits, one character per pair. Any failure, including an odd
  ''' length where the last Substring runs past the end, returns an empty string: 4142 gives AB, 414
  ''' gives empty.
  ''' </summary>
  Private Function DecodeHexString(ByVal sText As String) As String

    Dim iLen As Integer
    iLen = sText.Length
    If iLen = 0 Then
      Return ""
    End If

    Dim iHex As Integer = 0

    Dim sb As New StringBuilder(iLen \ 2)

    Try
      For iHex = 0 To sText.Length - 1 Step 2
        sb.Append(Convert.ToChar(Byte.Parse(sText.Substring(iHex, 2), System.Globalization.NumberStyles.HexNumber)))
      Next
    Catch ex As Exception
      Return ""
    End Try

    Return sb.ToString()

  End Function


  ''' <summary>
  ''' Reads one character per four hex digits, using only the first two digits of each group: 4300
  ''' gives C, 43004400 gives CD. A final group of a single digit makes the index run past the end
  ''' and throws.
  ''' </summary>
  Private Function HexAsStringToCharactersAsString(ByVal HexString As String) As String
    Dim Length As Integer = HexString.Length - 1
    Dim sb As New StringBuilder()
    For i As Integer = 0 To Length Step 4
      sb.Append(ChrW(Convert.ToInt32(HexString(i) & HexString(i + 1), 16)))
    Next
    Return sb.ToString()
  End Function

  ''' <summary>
  ''' Each pair of hex digits goes through Val and Chr, so 4142 gives AB; with an odd length the
  ''' last pair reads past the end and throws.
  ''' </summary>
  Private Function HexToText(ByVal HexString As String) As String
    Dim Length As Integer = HexString.Length - 1

    Dim sb As New StringBuilder()
    Dim AnHex As String = ""

    For i As Integer = 0 To Length Step 2
      AnHex = HexString(i) & HexString(i + 1)
      sb.Append(Chr(Val("&h" & AnHex)))
    Next

    Return sb.ToString

  End Function

  ''' <summary>
  ''' Every character other than 0 and 1 is dropped, then groups of eight bits are read as bytes and
  ''' decoded as ASCII: 01000001 gives A. An empty bit string sizes the array 0 To -1 and returns
  ''' empty.
  ''' </summary>
  Function BinaryToText(ByVal BinaryText As String) As String
    Dim BinaryData As String = System.Text.RegularExpressions.Regex.Replace(BinaryText, "[^01]", "")
    Dim Bytes(0 To CInt(BinaryData.Length / 8 - 1)) As Byte

    For i As Integer = 0 To Bytes.Length - 1
      Bytes(i) = System.Convert.ToByte(BinaryData.Substring(i * 8, 8), 2)
    Next

    Return System.Text.ASCIIEncoding.ASCII.GetString(Bytes)
  End Function

  ''' <summary>
  ''' Same conversion as BinaryToText, through the same ASCII encoding.
  ''' </summary>
  Function BinaryToText2(ByVal BinaryText As String) As String
    Dim BinaryData As String = System.Text.RegularExpressions.Regex.Replace(BinaryText, "[^01]", "")

    Dim Bytes(0 To CInt(BinaryData.Length / 8 - 1)) As Byte
    For i As Integer = 0 To Bytes.Length - 1
      Bytes(i) = Convert.ToByte(BinaryData.Substring(i * 8, 8), 2)
    Next

    Return Encoding.ASCII.GetString(Bytes)
  End Function

#End Region

  ''' <summary>
  ''' Only file drops get the copy cursor; other data cannot be dropped.
  ''' </summary>
  Private Sub dgv_DragEnter(sender As Object, e As DragEventArgs) Handles dgv.DragEnter
    If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
      e.Effect = DragDropEffects.Copy
    Else
      e.Effect = DragDropEffects.None
    End If
  End Sub

  Private Sub dgv_DragDrop(sender As Object, e As DragEventArgs) Handles dgv.DragDrop
    ' A drop replaces the grid contents rather than adding to them.
    dgv.Rows.Clear()


    Dim files As String()
    files = e.Data.GetData(DataFormats.FileDrop)
    ' Files are read in sorted path order, not drop order, and their lines go one after another
    ' into the same grid, so rows of a later file fall under the last header of an earlier one
    ' until the later file supplies its own header.
    Array.Sort(Of String)(files)

    For Each file As String In files

      ' StreamReader detects a byte order mark, so UTF-16 exports are read correctly; files
      ' without one are read as UTF-8.
      Dim stReader As New System.IO.StreamReader(file)

      Dim line As String
      line = stReader.ReadLine
      Do Until line Is Nothing

        dgv.Rows.Add(line)

        line = stReader.ReadLine
      Loop
      stReader.Close()
    Next

    ' Trimming and continuation merging run once, after every file is loaded.
    whitespace()
  End Sub

  ''' <summary>
  ''' Normalises the rows in two passes: first trims spaces from both ends of every row, then merges
  ''' continued lines.
  ''' </summary>
  Private Sub whitespace()
    'whitespace
    For i As Integer = 0 To dgv.Rows.Count - 1
      ' Only spaces are trimmed, one character at a time, which removes the indentation on
      ' continuation lines; tabs are kept.
      Do While (Strings.Left(dgv.Rows(i).Cells(0).Value, 1) = " ")
        dgv.Rows(i).Cells(0).Value = dgv.Rows(i).Cells(0).Value.Substring(1, dgv.Rows(i).Cells(0).Value.Length - 1)
      Loop
      Do While (Strings.Right(dgv.Rows(i).Cells(0).Value, 1) = " ")
        dgv.Rows(i).Cells(0).Value = dgv.Rows(i).Cells(0).Value.Substring(0, dgv.Rows(i).Cells(0).Value.Length - 1)
      Loop
    Next

    dgv.CurrentCell = Nothing

    For i As Integer = 0 To dgv.Rows.Count - 1
      ' The last row has no row after it to join, so the pass stops there; stopping also keeps i +
      ' 1 in range.
      If i = dgv.Rows.Count - 1 Then Exit Sub
      If (Strings.Right(dgv.Rows(i).Cells(0).Value, 1) = "\") And dgv.Rows(i).Cells(0).Value.ToString.Length > 0 Then '"Control Panel\Accessibility\SerialKeys"="\"
        ' The last two characters, the comma and backslash of a continued hex line, are cut and
        ' the next row appended: 01,02,\ then 03 gives 01,0203. Decrementing i re-examines the
        ' merged row so a chain of continuations collapses into one row.
        dgv.Rows(i).Cells(0).Value = dgv.Rows(i).Cells(0).Value.ToString.Substring(0, dgv.Rows(i).Cells(0).Value.ToString.Length - 2) & dgv.Rows(i + 1).Cells(0).Value
        dgv.Rows.RemoveAt(i + 1)
        i = i - 1
      End If
    Next

  End Sub

  Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
    ' Captions are replaced only for Korean and Japanese cultures; every other culture keeps the
    ' designer texts.
    If System.Globalization.CultureInfo.CurrentCulture.Name = "ko-KR" Then
      Button2.Text = "클립보드 붙여넣기"
      Button1.Text = "등록변환"
      Button5.Text = "삭제변환"
      Button6.Text = "레지스트리키 읽기"
    ElseIf System.Globalization.CultureInfo.CurrentCulture.Name = "ja-JP" Then
      Button2.Text = "クリップボードからの貼り付け"
      Button1.Text = "登録コマンド"
      Button5.Text = "削除コマンド"
      Button6.Text = "レジストリキーの読み取り"
    End If

    dgv.CurrentCell = Nothing

    ' The file-name check runs during Load, before the form is shown, so its message boxes appear
    ' first.
    processcompare()


    TextBox1.Focus()


  End Sub

  Private Sub processcompare()
    'filename check .  start
    Dim name As String = "GarraVia"

    ' The executable's name without extension is compared, case-insensitively, with the fixed
    ' name; any other name starts a countdown of message boxes from 30 to 0.
    If LCase(System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath)) <> LCase(name) Then

line001:
      ' Every step shows a box; at 20 the user must choose Cancel, at 10 OK, and at 0 Cancel
      ' again. A wrong choice jumps to line001 and restarts at 30, so correct choices take 30
      ' numbered boxes plus three prompts before loading continues.
      For i As Integer = 30 To 0 Step -1
        If i = 0 Then
          Dim button As Integer
          button = MsgBox(i & ": Last message. " & vbCrLf & vbCrLf & "Click the cancel." & vbCrLf & vbCrLf & "wrong click then go to first.", MsgBoxStyle.OkCancel, "cancel")
          ' MsgBox returns a MsgBoxResult, compared here with DialogResult.OK; both use 1 for OK.
          If button = DialogResult.OK Then
            GoTo line001
          End If
          Exit For
        ElseIf i = 10 Then
          Dim button As Integer
          button = MsgBox(i & ": Click the OK. wrong click then go to first.", MsgBoxStyle.OkCancel, "OK")
          If button <> DialogResult.OK Then
            GoTo line001
          End If
        ElseIf i = 20 Then
          Dim button As Integer
          button = MsgBox(i & ": Click the cancel. wrong click then go to first.", MsgBoxStyle.OkCancel, "cancel")
          If button = DialogResult.OK Then
            GoTo line001
          End If
        End If

        MsgBox(i & ": Unknown file name. " & vbCrLf & vbCrLf & name & ".exe")

      Next

    End If

    'filename check . end

  End Sub

  Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
    Try
      ' The address is opened through explorer.exe, and any failure is ignored.
      Shell("explorer.exe http://www.soltezo.example", vbMinimizedFocus)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub dgv_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv.CellClick
    Try
      ' Shows the 1-based position of the current row and the total; the exception when there is
      ' no current row is swallowed.
      Label1.Text = dgv.CurrentRow.Index + 1 & " / " & dgv.Rows.Count
    Catch ex As Exception

    End Try
  End Sub

  Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
    dgv.Rows.Clear()

    Dim buffer() As String
    ' Only vbCrLf splits rows, so text with bare line feeds stays in one row. Every piece becomes
    ' a row, blank ones included, before trimming and merging.
    buffer = Split(Clipboard.GetText(), vbCrLf)

    For Each line As String In buffer
      dgv.Rows.Add(line)

    Next

    whitespace()
  End Sub

  Private Sub dgv_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv.CellDoubleClick
    Try
      ' Double-clicking a cell deletes its row; any error, such as no current row, is ignored.
      dgv.Rows.RemoveAt(dgv.CurrentRow.Index)
      dgv.CurrentCell = Nothing
    Catch ex As Exception

    End Try
  End Sub

  Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
    dgv.Rows.Clear()

    ' The grid is already cleared at this point, so an empty text box leaves it empty.
    If TextBox1.Text.Length = 0 Then MsgBox("Nothing.") : Exit Sub

    Dim subkey As RegistryKey
    Dim subkeypath As String
    ' Both the short and long prefix are tried. Each Replace removes its prefix anywhere in the
    ' text, not only at the start.
    ' The long prefix goes through String.Replace, which leaves a bare hive as "" where VB's Replace
    ' of an empty string gives Nothing.
    If Strings.Left(TextBox1.Text, 5) = "HKCU\" Or Strings.Left(TextBox1.Text, 18) = "HKEY_CURRENT_USER\" Then

      subkeypath = TextBox1.Text
      subkeypath = Replace(subkeypath, "HKCU\", "")
      subkeypath = subkeypath.Replace("HKEY_CURRENT_USER\", "")

      subkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(subkeypath, False)

    ElseIf Strings.Left(TextBox1.Text, 5) = "HKLM\" Or Strings.Left(TextBox1.Text, 19) = "HKEY_LOCAL_MACHINE\" Then

      subkeypath = TextBox1.Text
      subkeypath = Replace(subkeypath, "HKLM\", "")
      subkeypath = subkeypath.Replace("HKEY_LOCAL_MACHINE\", "")

      subkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(subkeypath, False)

    ElseIf Strings.Left(TextBox1.Text, 5) = "HKCR\" Or Strings.Left(TextBox1.Text, 18) = "HKEY_CLASSES_ROOT\" Then

      subkeypath = TextBox1.Text
      subkeypath = Replace(subkeypath, "HKCR\", "")
      subkeypath = subkeypath.Replace("HKEY_CLASSES_ROOT\", "")

      subkey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(subkeypath, False)

    ElseIf Strings.Left(TextBox1.Text, 4) = "HKU\" Or Strings.Left(TextBox1.Text, 11) = "HKEY_USERS\" Then

      subkeypath = TextBox1.Text
      subkeypath = Replace(subkeypath, "HKU\", "")
      subkeypath = subkeypath.Replace("HKEY_USERS\", "")

      subkey = Microsoft.Win32.Registry.Users.OpenSubKey(subkeypath, False)

    Else
      '"HKCC\" Or "HKEY_CURRENT_CONFIG\"
      subkeypath = TextBox1.Text
      subkeypath = Replace(subkeypath, "HKCC\", "")
      subkeypath = subkeypath.Replace("HKEY_CURRENT_CONFIG\", "")
      subkey = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(subkeypath, False)
    End If

    ' The key is opened read-only just to prove it exists and is closed straight away.
    If subkey Is Nothing Then MsgBox("Key not exists.") : Exit Sub
    subkey.Close()
    ' An empty path means the text named only a hive, and exporting a whole hive is refused.
    If subkeypath.Length = 0 Then MsgBox("Can not select a root key.") : Exit Sub 'HKEY_CURRENT_USER\


    Dim myProcess As New Process()
    myProcess.StartInfo.FileName = "regedit.exe"
    ' regedit /e exports the key exactly as typed in the text box to the export file beside the
    ' executable.
    myProcess.StartInfo.Arguments = " /e """ & Application.StartupPath & "\GarraVia_export.reg"" """ & TextBox1.Text & """"
    myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
    ' An older export is deleted first, so a failed export loads nothing.
    If File.Exists(Application.StartupPath & "\GarraVia_export.reg") Then Kill(Application.StartupPath & "\GarraVia_export.reg")
    myProcess.Start()
    ' The load below waits until regedit has finished the export.
    myProcess.WaitForExit()

    ' If regedit produced no file, the grid stays cleared.
    If File.Exists(Application.StartupPath & "\GarraVia_export.reg") Then

      dgv.Rows.Clear()

      Dim fullPath As String = Application.StartupPath & "\GarraVia_export.reg"
      ' regedit writes its export with a byte order mark, which StreamReader uses to pick the
      ' encoding.
      Dim stReader As New System.IO.StreamReader(fullPath)

      Dim line As String
      line = stReader.ReadLine
      Do Until line Is Nothing

        dgv.Rows.Add(line)

        line = stReader.ReadLine
      Loop
      stReader.Close()

      ' Continuation lines from the export are merged here, so multi-line hex values reach the
      ' converters as single rows.
      whitespace()
    End If


  End Sub
End Class
