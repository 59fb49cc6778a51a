Imports System.Reflection
Imports talneRex

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh user for each test: settings folder, desktop and a recording xdg-open under a temporary
''' home, and a new empty database beside the exe. Form actions run through Act, which closes every
''' dialog they show and returns the dialogs' texts.
''' </summary>
Friend Module Fixture
    ''' <summary>
    ''' Set by NewHome, and every other path helper builds on it, so NewHome must run before them.
    ''' </summary>
    Friend Home As String

    Friend Sub NewHome()
        Dim app As String = basFile.pGetAppPath()
        ' A new GUID-named folder per call keeps each test's files apart.
        Home = Path.Combine(Path.GetTempPath(), "talneRex-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(Home, "Desktop"))
        Directory.CreateDirectory(Path.Combine(Home, "bin"))
        ' Points the program's settings and desktop lookups into Home, so saved settings and the
        ' sample batch land in the test's folders.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Home, "config"))
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Path.Combine(Home, "Desktop"))
        ' PATH is replaced by Home/bin alone, so xdg-open resolves to the script written next.
        ' Other tools then need absolute paths, as /bin/chmod does here.
        Environment.SetEnvironmentVariable("PATH", Path.Combine(Home, "bin"))
        ' The script appends its first argument to Home/opened, one line per call, and Opened
        ' reads that file.
        File.WriteAllText(Path.Combine(Home, "bin", "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> " & Path.Combine(Home, "opened") & vbLf)
        Process.Start("/bin/chmod", "+x " & Path.Combine(Home, "bin", "xdg-open")).WaitForExit()
        ' Removing Setting and copying the empty database beside the exe reproduces a first run,
        ' in which Start moves the database into Setting.
        If Directory.Exists(Path.Combine(app, "Setting")) Then Directory.Delete(Path.Combine(app, "Setting"), True)
        File.Copy(Path.Combine(app, "Empty", "ReportsFsutil.mdb"), Path.Combine(app, "ReportsFsutil.mdb"), True)
    End Sub

    ''' <summary>
    ''' The timer ticks on the UI thread, and a modal dialog pumps its own message loop, so the tick
    ''' still fires while the action waits inside ShowDialog. It records each modal form's text and
    ''' closes it. A private msgbox_text field is read when the dialog type has one, else the window
    ''' title.
    ''' </summary>
    Friend Function Act(ByVal action As Action) As List(Of String)
        Dim said As New List(Of String)
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    ' ToList takes a snapshot because closing a form changes
                                    ' OpenForms during the loop.
                                    For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
                                        Dim text As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                        said.Add(If(text Is Nothing, dialog.Text, CStr(text.GetValue(dialog))))
                                        dialog.Close()
                                    Next
                                End Sub
        closer.Start()
        action()
        ' After the action returns, messages are pumped for about 100 ms (5 × 20) so late dialogs
        ' are caught. Anything shown after that is missed.
        For i As Integer = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
        ' Stopped and disposed so this timer cannot close dialogs that belong to a later Act call.
        closer.Stop()
        closer.Dispose()
        Return said
    End Function

    ''' <summary>Creates and shows the main form as the program does, through Load and Shown.</summary>
    Friend Function Start(Optional ByRef said As List(Of String) = Nothing) As frmRepFsutil
        Dim form As frmRepFsutil = Nothing
        ' The form is built inside Act so dialogs shown from Load and Shown are captured and
        ' handed back through the ByRef parameter.
        said = Act(Sub()
                       form = New frmRepFsutil()
                       form.Show()
                   End Sub)
        Return form
    End Function

    Friend Function Click(ByVal control As Control) As List(Of String)
        ' Calls the protected OnClick through reflection, which works for labels, since Label has
        ' no PerformClick.
        Return Act(Sub() GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty}))
    End Function

    Friend Function Drop(ByVal box As Control, ByVal ParamArray paths() As String) As List(Of String)
        ' Wraps the paths as file-drop data, the shape a drag from a file manager has, then raises
        ' OnDragDrop through reflection.
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        Return Act(Sub() GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {e}))
    End Function

    ''' <summary>What xdg-open was asked to open, waiting a little for the process.</summary>
    Friend Function Opened() As String
        Dim file As String = Path.Combine(Home, "opened")
        ' Polls for up to 5 s (100 × 50 ms) and returns Nothing if no open was recorded. Trim
        ' drops the newline echo adds; several opens would come back as several lines.
        For i As Integer = 1 To 100
            If IO.File.Exists(file) Then Return IO.File.ReadAllText(file).Trim()
            Threading.Thread.Sleep(50)
        Next
        Return Nothing
    End Function

    Friend Function Folder(ByVal name As String) As String
        ' CreateDirectory returns the existing folder too, so the same name can be requested
        ' again.
        Return Directory.CreateDirectory(Path.Combine(Home, name)).FullName
    End Function

    ''' <summary>A report as the sample batch writes it; each drive is "C:free:total".</summary>
    Friend Sub Report(ByVal file As String, ByVal server As String, ByVal ParamArray drives() As String)
        ' The DATE line is fixed and a lone space line ends the header, as in the batch layout.
        Dim lines As New List(Of String) From {"SERVER_NAME : " & server, "DATE        : 20261201", " "}
        For Each drive As String In drives
            ' part(0) is the drive letter, part(1) the free bytes and part(2) the total. The free
            ' value is written to both free lines.
            Dim part() As String = drive.Split(":"c)
            lines.AddRange({"・" & part(0) & "ドライブ", "空きバイト総数         : " & part(1), "バイト総数             : " & part(2), "利用可能な空きバイト総数 : " & part(1), " "})
        Next
        IO.File.WriteAllLines(file, lines, Encoding.GetEncoding("Shift-JIS"))
    End Sub

    ''' <summary>The column names, then the rows, of a query on the database the program uses.</summary>
    Friend Function Rows(ByVal sql As String) As List(Of Object())
        ' Reads the copy under Setting, so it works only after Start has moved the database there
        ' or a test has copied it in.
        Dim cmd As New OleDb.OleDbCommand() With {.CommandText = sql, .Connection = New OleDb.OleDbConnection("Data Source=" & Path.Combine(basFile.pGetAppPath(), "Setting", "ReportsFsutil.mdb"))}
        Dim result As New List(Of Object())
        cmd.Connection.Open()
        Dim sdr As OleDb.OleDbDataReader = cmd.ExecuteReader()
        ' The first entry is the column names, which is why callers Skip(1) and a Count of 1 means
        ' no rows. An Insert has no fields, leaving one empty header entry.
        result.Add(Enumerable.Range(0, sdr.FieldCount).Select(Function(i) CObj(sdr.GetName(i))).ToArray())
        Do While sdr.Read()
            result.Add(Enumerable.Range(0, sdr.FieldCount).Select(Function(i) sdr.Item(i)).ToArray())
        Loop
        Return result
    End Function
End Module
