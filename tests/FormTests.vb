' Each test makes a Form1 that is never shown, so Form1_Load and its file-name check stay out of
' the way, and calls the handler that the control's event runs.
Public Class FormTests
  ''' <summary>
  ''' Each string becomes a row holding it in its first cell. With no strings the grid starts empty,
  ''' which the empty-grid and empty-box refusal tests need.
  ''' </summary>
  Private Shared Function NewForm(ParamArray lines As String()) As GarraVia.Form1
    Dim form As New GarraVia.Form1
    For Each line In lines
      form.dgv.Rows.Add(line)
    Next
    Return form
  End Function

  ''' <summary>
  ''' The non-public handler is found by name, so a renamed handler makes GetMethod return Nothing
  ''' and the call fails with NullReferenceException. The sender is always Nothing and e falls back
  ''' to EventArgs.Empty. An exception thrown inside the handler arrives wrapped in a
  ''' TargetInvocationException.
  ''' </summary>
  Private Shared Sub Raise(form As GarraVia.Form1, handler As String, Optional e As EventArgs = Nothing)
    GetType(GarraVia.Form1).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, New Object() {Nothing, If(e, EventArgs.Empty)})
  End Sub

  ''' <summary>
  ''' Reads the first cell of every row as text, in grid order, which is what the Assert.Equal calls
  ''' compare against.
  ''' </summary>
  Private Shared Function Rows(form As GarraVia.Form1) As String()
    Return form.dgv.Rows.Cast(Of DataGridViewRow).Select(Function(row) CStr(row.Cells(0).Value)).ToArray()
  End Function

  ' A script's lines from its system32 or syswow64 line up to its fixed closing lines.
  Private Shared Function Commands(name As String) As String()
    ' Application.StartupPath is where the tests expect the form to write its scripts and its
    ' regedit export.
    Dim lines = File.ReadAllLines(Application.StartupPath & "\" & name, Encoding.GetEncoding(949))
    ' The eleven fixed header lines are dropped, so the first line returned is the one that picks
    ' system32 or syswow64. Lines from "echo End" on are cut off, and without that line everything
    ' after the header is kept.
    Return lines.Skip(11).TakeWhile(Function(line) line <> "echo End").ToArray()
  End Function

  ' Runs a handler that ends in a message box, closes the box as soon as it shows and returns its text.
  Private Shared Function Message(form As GarraVia.Form1, handler As String) As String
    Dim text As String = Nothing
    ' A Windows Forms timer ticks on the UI thread, so its Tick still runs inside the modal box's
    ' message loop while the handler is blocked in it.
    Using timer As New Timer With {.Interval = 100}
      AddHandler timer.Tick, Sub()
                               ' ToArray copies the matches first because Close removes the box
                               ' from Application.OpenForms while it is being walked. The box is
                               ' found by a non-public type name, so if no open form has that name
                               ' the box is never closed and Raise does not return.
                               For Each box In Application.OpenForms.Cast(Of Form).Where(Function(open) open.GetType().Name = "MessageBoxForm").ToArray()
                                 text = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                 box.Close()
                               Next
                             End Sub
      ' The timer must start before Raise, since Raise only returns once the box is gone. If the
      ' handler shows no box, text stays Nothing and the caller's assertion fails.
      timer.Start()
      Raise(form, handler)
    End Using
    Return text
  End Function

  <Fact>
  Sub Start_OpensTheWindowAndKeepsRunning()
    ' The path is quoted so that a folder name with spaces still reaches mono as one argument.
    Using program = Process.Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GarraVia.exe") & """")
      Try
        ' WaitForExit returns False when the process is still alive after 3000 ms, so the test
        ' fails only if the program ends, for instance by crashing, within three seconds.
        Assert.False(program.WaitForExit(3000))
      Finally
        ' The process is killed either way so no window outlives the test.
        If Not program.HasExited Then program.Kill()
      End Try
    End Using
  End Sub

  <Fact>
  Sub FromClipboard_TrimsSpacesAndJoinsWrappedRows()
    Dim form = NewForm("old")
    ' Spaces around each line go but the leading tab stays. The hex value wrapped over three lines
    ' with ",\" endings must come back as the single row "x"=hex:010203, and the row "old" must be
    ' gone.
    Clipboard.SetText("  [HKEY_CURRENT_USER\Software\A]  " & vbCrLf & """x""=hex:01,\" & vbCrLf & "  02,\" & vbCrLf & "  03" & vbCrLf & vbTab & "tab ")
    Raise(form, "Button2_Click")
    Assert.Equal({"[HKEY_CURRENT_USER\Software\A]", """x""=hex:010203", vbTab & "tab"}, Rows(form))
  End Sub

  <Fact>
  Sub DropRegFiles_TakesFileDropsAndReadsThemInNameOrder()
    ' The same temp folder is reused on every run, and WriteAllLines overwrites the files left
    ' there.
    Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "garravia-drop")).FullName
    Dim first = Path.Combine(folder, "a.reg"), second = Path.Combine(folder, "b.reg")
    File.WriteAllLines(first, {"[HKEY_CURRENT_USER\A]", " ""x""=dword:00000001 "})
    File.WriteAllLines(second, {"[HKEY_CURRENT_USER\B]"})
    ' The files are listed b before a, so rows from a ahead of rows from b show that the drop
    ' sorts by name rather than keeping the drop order.
    Dim files As New DataObject(DataFormats.FileDrop, New String() {second, first})
    Dim enterFiles As New DragEventArgs(files, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
    ' This text drag starts with Copy, so None afterwards shows that DragEnter sets None for data
    ' that is not a file drop rather than leaving the effect untouched.
    Dim enterText As New DragEventArgs(New DataObject("text"), 0, 0, 0, DragDropEffects.All, DragDropEffects.Copy)
    Dim form = NewForm("old")
    Raise(form, "dgv_DragEnter", enterFiles)
    Raise(form, "dgv_DragEnter", enterText)
    Raise(form, "dgv_DragDrop", New DragEventArgs(files, 0, 0, 0, DragDropEffects.All, DragDropEffects.Copy))
    Assert.Equal(DragDropEffects.Copy, enterFiles.Effect)
    Assert.Equal(DragDropEffects.None, enterText.Effect)
    ' The padded value line from a.reg comes back trimmed, and "old" is replaced rather than kept
    ' ahead of the file rows.
    Assert.Equal({"[HKEY_CURRENT_USER\A]", """x""=dword:00000001", "[HKEY_CURRENT_USER\B]"}, Rows(form))
  End Sub

  <Fact>
  Sub LoadRegkey_LoadsTheKeyAndItsSubkeyThroughRegedit()
    ' CreateSubKey opens the key if a failed earlier run left it behind. The Using closes both
    ' keys before the export reads them, and the Finally below removes the tree even when an
    ' assertion fails.
    Using key = Registry.CurrentUser.CreateSubKey("software\garraviatest"), child = key.CreateSubKey("child")
      key.SetValue("", "text")
      key.SetValue("Path", "C:\50% ""q""")
      ' 86400 is 0x15180, hence dword:00015180 below. 16384 is 0x4000, whose little-endian bytes
      ' give hex(b):00,40,00,00,00,00,00,00.
      key.SetValue("Count", 86400, RegistryValueKind.DWord)
      key.SetValue("Big", 16384L, RegistryValueKind.QWord)
      key.SetValue("Blob", New Byte() {&H8A, &H3C}, RegistryValueKind.Binary)
      ' The value stays unexpanded, so "%A%" plus its terminating zero becomes
      ' hex(2):25,00,41,00,25,00,00,00 in UTF-16.
      key.SetValue("Dir", "%A%", RegistryValueKind.ExpandString)
      key.SetValue("List", New String() {"a", "b"}, RegistryValueKind.MultiString)
      child.SetValue("Flag", 1, RegistryValueKind.DWord)
    End Using
    Try
      Dim form = NewForm()
      form.TextBox1.Text = "HKCU\software\garraviatest"
      ' Deleting any earlier export means that only a file written by this click can satisfy the
      ' assertions.
      File.Delete(Application.StartupPath & "\GarraVia_export.reg")
      Raise(form, "Button6_Click")
      Dim loaded = Rows(form)
      Assert.Equal("Windows Registry Editor Version 5.00", loaded(0))
      ' The parent key must be listed before its subkey.
      Assert.True(Array.IndexOf(loaded, "[HKEY_CURRENT_USER\software\garraviatest]") < Array.IndexOf(loaded, "[HKEY_CURRENT_USER\software\garraviatest\child]"))
      ' Blank lines are dropped and the rest sorted ordinally, so the order in which the registry
      ' lists values does not matter. A quote sorts before "@", "W" and "[", which fixes the
      ' expected order. The Path line shows the backslash doubled and the quotes escaped.
      Assert.Equal({"""Big""=hex(b):00,40,00,00,00,00,00,00", """Blob""=hex:8a,3c", """Count""=dword:00015180",
                    """Dir""=hex(2):25,00,41,00,25,00,00,00", """Flag""=dword:00000001",
                    """List""=hex(7):61,00,00,00,62,00,00,00,00,00", """Path""=""C:\\50% \""q\""""", "@=""text""",
                    "Windows Registry Editor Version 5.00", "[HKEY_CURRENT_USER\software\garraviatest\child]", "[HKEY_CURRENT_USER\software\garraviatest]"},
                   loaded.Where(Function(line) line <> "").OrderBy(Function(line) line, StringComparer.Ordinal))

      ' Without a hive the key opens under HKEY_CURRENT_CONFIG, but regedit fails to export it; the
      ' older export must not be loaded in its place.
      Registry.CurrentConfig.CreateSubKey("garraviatest").Close()
      form.TextBox1.Text = "garraviatest"
      Raise(form, "Button6_Click")
      ' Assert.Empty shows that the grid is cleared even when the load fails.
      Assert.Empty(Rows(form))
    Finally
      Registry.CurrentUser.DeleteSubKeyTree("software\garraviatest")
      ' False keeps this from throwing when an earlier assertion failed before the key was
      ' created.
      Registry.CurrentConfig.DeleteSubKeyTree("garraviatest", False)
    End Try
  End Sub

  <Fact>
  Sub LoadRegkey_RefusesAnEmptyBoxAMissingKeyAndABareHive()
    Dim form = NewForm("old")
    ' An empty box gives "Nothing." and still clears the grid that held "old".
    Assert.Equal("Nothing.", Message(form, "Button6_Click"))
    Assert.Empty(Rows(form))
    form.TextBox1.Text = "HKCU\software\garravia-missing"
    Assert.Equal("Key not exists.", Message(form, "Button6_Click"))
    ' A hive name with only a trailing backslash is refused, whether short or long, HKCC included.
    For Each hive In {"HKCU\", "HKEY_CURRENT_USER\", "HKCC\"}
      form.TextBox1.Text = hive
      Assert.Equal("Can not select a root key.", Message(form, "Button6_Click"))
    Next
  End Sub

  <Fact>
  Sub ConvertToAddAndDel_RefuseAnEmptyGrid()
    ' Both conversions answer an empty grid with "Nothing..", two dots, unlike the single dot of
    ' the load button.
    Assert.Equal("Nothing..", Message(NewForm(), "Button1_Click"))
    Assert.Equal("Nothing..", Message(NewForm(), "Button5_Click"))
  End Sub

  <Fact>
  Sub ConvertToAdd_WritesOneAddPerValueFormAndMarksUnknownRows()
    ' Each value form appears once as a named value and once as the default value @, and the
    ' expected script follows the same order.
    Dim form = NewForm("Windows Registry Editor Version 5.00", "", "[HKEY_CURRENT_USER\Software\A]",
                       """Q""=hex(b):00,40,00,00,00,00,00,00", "@=hex(b):01,00,00,00,00,00,00,00", "@=""C:\\dir""",
                       "@=hex:8a,3c", "@=hex(2):41,00,00,00", "@=hex(7):61,00,00,00,62,00,00,00,00,00", "@=dword:00015180",
                       """S""=""text""", """D""=dword:00000010", """N""=hex(0):", """E""=hex(2):41,00,00,00",
                       """M""=hex(7):61,00,00,00,00,00", """B""=hex:01,02")
    Raise(form, "Button1_Click")
    ' Each script line starts with echo and a three-digit number that counts non-blank rows from
    ' one. The version line is 1, the blank row is skipped and the key row is 2, so "Q" is 003.
    ' Neither the key row nor the blank row writes a line here.
    Dim add = " & reg.exe add ""HKEY_CURRENT_USER\Software\A"" "
    ' Worked values: hex(b) bytes 00,40,… read little-endian give 16384, and dword:00015180 gives
    ' 86400. hex(2):41,00,00,00 drops its zero terminator to give A, and hex(7) turns the zero
    ' between strings into \0. Plain strings carry no /t, and a label line comes before numbers 5
    ' and 11.
    Assert.Equal({"echo default system32 directory & cd /d %windir% & cd system32",
                  "echo 003" & add & "/v ""Q"" /t REG_QWORD /d ""16384"" /f",
                  "echo 004" & add & "/ve /t REG_QWORD /d ""1"" /f",
                  "echo 005 & echo Created by Soltezo.example & echo do not delete this label",
                  "echo 005" & add & "/v """" /d ""C:\dir"" /f",
                  "echo 006" & add & "/ve /t REG_BINARY /d ""8a3c"" /f",
                  "echo 007" & add & "/v """" /t REG_EXPAND_SZ /d ""A"" /f",
                  "echo 008" & add & "/v """" /t REG_MULTI_SZ /d ""a\0b"" /f",
                  "echo 009" & add & "/v """" /t REG_DWORD /d ""86400"" /f",
                  "echo 010" & add & "/v ""S"" /d ""text"" /f",
                  "echo 011 & echo Created by Soltezo.example & echo do not delete this label",
                  "echo 011" & add & "/v ""D"" /t REG_DWORD /d ""16"" /f",
                  "echo 012" & add & "/v ""N"" /t REG_NONE /f",
                  "echo 013" & add & "/v ""E"" /t REG_EXPAND_SZ /d ""A"" /f",
                  "echo 014" & add & "/v ""M"" /t REG_MULTI_SZ /d ""a"" /f",
                  "echo 015" & add & "/v ""B"" /t REG_BINARY /d ""0102"" /f"}, Commands("GarraVia_add.bat"))
    ' The version line matches no value form, so row 0 is marked red on light gray, while a
    ' converted row such as row 3 keeps the empty default color.
    Assert.Equal(Color.Red, form.dgv.Rows(0).DefaultCellStyle.ForeColor)
    Assert.Equal(Color.LightGray, form.dgv.Rows(0).DefaultCellStyle.BackColor)
    Assert.Equal(Color.Empty, form.dgv.Rows(3).DefaultCellStyle.ForeColor)

    form = NewForm("[HKEY_CURRENT_USER\Software\A]", """D""=dword:00000001")
    ' CheckBox1 switches the directory line to syswow64, and CheckBox2 makes the key row also add
    ' the bare key and delete its default value.
    form.CheckBox1.Checked = True
    form.CheckBox2.Checked = True
    Raise(form, "Button1_Click")
    Assert.Equal({"echo x86 application's registry for x64 os & cd /d %windir% & cd syswow64",
                  "echo 001 & reg.exe add ""HKEY_CURRENT_USER\Software\A"" /f",
                  "echo 001 & reg.exe delete ""HKEY_CURRENT_USER\Software\A"" /ve /f",
                  "echo 002" & add & "/v ""D"" /t REG_DWORD /d ""1"" /f"}, Commands("GarraVia_add.bat"))
  End Sub

  <Fact>
  Sub ConvertToAdd_EscapesPercentQuotesAndTrailingBackslashesAndReversesQwordBytes()
    ' In the .reg text, \\ stands for one backslash and \" for a quote.
    Dim form = NewForm("[HKEY_CURRENT_USER\50%]", """a\\b""=""say \""hi\"" 5%""", """T""=""C:\\dir\\""", "@=""C:\\dir\\""",
                       """E""=hex(2):25,00,41,00,5c,00,00,00", """Q""=hex(b):01,02,00,00,00,00,00,00")
    Raise(form, "Button1_Click")
    ' Batch files treat % specially, so every % in the key and the data comes out doubled.
    Dim add = " & reg.exe add ""HKEY_CURRENT_USER\50%%"" "
    ' A trailing backslash is doubled (C:\dir\\) so it cannot escape the closing quote, and \"
    ' inside data stays as it is for reg.exe. hex(2) 25,00,41,00,5c,00 decodes to %A\ and becomes
    ' %%A\\. hex(b):01,02,… read little-endian is 0x0201, giving 513. Skip(1) leaves out the
    ' directory line.
    Assert.Equal({"echo 002" & add & "/v ""a\b"" /d ""say \""hi\"" 5%%"" /f",
                  "echo 003" & add & "/v ""T"" /d ""C:\dir\\"" /f",
                  "echo 004" & add & "/v """" /d ""C:\dir\\"" /f",
                  "echo 005 & echo Created by Soltezo.example & echo do not delete this label",
                  "echo 005" & add & "/v ""E"" /t REG_EXPAND_SZ /d ""%%A\\"" /f",
                  "echo 006" & add & "/v ""Q"" /t REG_QWORD /d ""513"" /f"}, Commands("GarraVia_add.bat").Skip(1))
  End Sub

  <Fact>
  Sub ConvertToDel_DeletesEachKeyAndValueAndMarksUnknownRows()
    ' Deletion ignores the data form. The key row deletes the whole key, each named value is
    ' deleted with /v and its name, and every default value with /ve whatever its type. The name
    ' a\\b% comes out as a\b%%.
    Dim form = NewForm("Windows Registry Editor Version 5.00", "[HKEY_CURRENT_USER\Software\A]", """Q""=hex(b):00", "@=hex(b):00",
                       "@=""x""", """S""=""x""", """D""=dword:00000001", """E""=hex(2):00,00", """M""=hex(7):00,00",
                       """B""=hex:00", """N""=hex(0):", """a\\b%""=hex:00")
    form.CheckBox1.Checked = True
    Raise(form, "Button5_Click")
    Dim del = " & reg.exe delete ""HKEY_CURRENT_USER\Software\A"" "
    Assert.Equal({"echo x86 application's registry for x64 os & cd /d %windir% & cd syswow64",
                  "echo 002" & del & "/f",
                  "echo 003" & del & "/v ""Q"" /f",
                  "echo 004" & del & "/ve /f",
                  "echo 005 & echo Created by Soltezo.example & echo do not delete this label",
                  "echo 005" & del & "/ve /f",
                  "echo 006" & del & "/v ""S"" /f",
                  "echo 007" & del & "/v ""D"" /f",
                  "echo 008" & del & "/v ""E"" /f",
                  "echo 009" & del & "/v ""M"" /f",
                  "echo 010" & del & "/v ""B"" /f",
                  "echo 011 & echo Created by Soltezo.example & echo do not delete this label",
                  "echo 011" & del & "/v ""N"" /f",
                  "echo 012" & del & "/v ""a\b%%"" /f"}, Commands("GarraVia_del.bat"))
    ' The version line is again the unknown row marked red.
    Assert.Equal(Color.Red, form.dgv.Rows(0).DefaultCellStyle.ForeColor)
  End Sub

  <Fact>
  Sub RowPosition_ShowsTheClickedRowAndTheCount()
    Dim form = NewForm("a", "b", "c")
    ' CurrentCell is set as well as the event's row index, so the label reads row 1 whichever the
    ' handler uses, shown one-based over the row count.
    form.dgv.CurrentCell = form.dgv.Rows(1).Cells(0)
    Raise(form, "dgv_CellClick", New DataGridViewCellEventArgs(0, 1))
    Assert.Equal("2 / 3", form.Label1.Text)
  End Sub

  <Fact>
  Sub DropRow_RemovesTheDoubleClickedRow()
    Dim form = NewForm("a", "b", "c")
    form.dgv.CurrentCell = form.dgv.Rows(1).Cells(0)
    ' Double-clicking row 1 removes "b" and leaves the others in order.
    Raise(form, "dgv_CellDoubleClick", New DataGridViewCellEventArgs(0, 1))
    Assert.Equal({"a", "c"}, Rows(form))
  End Sub

  <Fact>
  Sub BinaryText_ReadsEightBitsACharacterAndDropsOtherCharacters()
    Dim form As New GarraVia.Form1
    ' 01000001 is 65, the code of A, so eight bits make one character.
    Assert.Equal("A", form.BinaryToText("01000001"))
    ' The space, hyphen and x are skipped, leaving 01000001 and 01000010, that is 65 and 66, hence
    ' AB.
    Assert.Equal("AB", form.BinaryToText2("0100 0001-0100x0010"))
    ' An empty string gives an empty result rather than an error.
    Assert.Equal("", form.BinaryToText(""))
  End Sub
End Class
