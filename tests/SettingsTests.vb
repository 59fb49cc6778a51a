Imports talneRex

Public Class SettingsTests
    ''' <summary>
    ''' The folder under XDG_CONFIG_HOME where the program keeps its settings files.
    ''' </summary>
    Private Shared ReadOnly Settings As String = "Galratec/talneRex"

    <Fact>
    Public Sub CloseSavesWhatStartRestores()
        NewHome()
        Dim form As frmRepFsutil = Start()
        form.Location = New Drawing.Point(123, 45)
        form.TxtFolderSerch.Text = Folder("レポート")
        form.TxtFileExcel.Text = "月次"
        form.TxtFolderPut.Text = Folder("out")
        ' The drive list runs from A to Z, so index 2 is C and index 4 is E.
        form.LstDrive.SetItemChecked(2, True)
        form.LstDrive.SetItemChecked(4, True)
        ' Close saves the location, the boxes and the checked drives, and the second Start must
        ' restore them.
        Act(AddressOf form.Close)

        form = Start()
        Assert.Equal(New Drawing.Point(123, 45), form.Location)
        Assert.Equal(Path.Combine(Home, "レポート"), form.TxtFolderSerch.Text)
        Assert.Equal("月次", form.TxtFileExcel.Text)
        Assert.Equal(Path.Combine(Home, "out"), form.TxtFolderPut.Text)
        Assert.Equal({"C", "E"}, form.LstDrive.CheckedItems.Cast(Of Object).Select(Function(d) d.ToString()))
        Act(AddressOf form.Close)
    End Sub

    <Fact>
    Public Sub SavedFilesAreReadByTheirRules()
        NewHome()
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Home, "config", Settings)).FullName
        ' The lines follow "NO@index:state". The expected result shows the later line for 03
        ' winning, Indeterminate counting as checked, and a line with no colon ignored.
        File.WriteAllLines(Path.Combine(dir, "DriveCheck.lst"), {"NO@02:Checked", "NO@03:Checked", "NO@03:UNCHECKED", "NO@04:Indeterminate", "no colon"})
        ' FOLDER_NAME keeps "/srv/a:b" whole, so only the first colon splits key from value. The
        ' empty output folder and file name fall back to the desktop and "repFsutil".
        File.WriteAllLines(Path.Combine(dir, "talneRex_frmRepFsutil.ini"), {"# File Make Date:2026/12/01 10:00:00", "FOLDER_NAME:/srv/a:b", "FOLDERPUT:", "FILE_EXCEL:"}, Encoding.GetEncoding("Shift-JIS"))
        Dim form As frmRepFsutil = Start()

        Assert.Equal({"C", "E"}, form.LstDrive.CheckedItems.Cast(Of Object).Select(Function(d) d.ToString()))
        Assert.Equal("/srv/a:b", form.TxtFolderSerch.Text)
        Assert.Equal(Path.Combine(Home, "Desktop"), form.TxtFolderPut.Text)
        Assert.Equal("repFsutil", form.TxtFileExcel.Text)
        Act(AddressOf form.Close)
    End Sub

    <Fact>
    Public Sub CheckAllAndUnCheckAll()
        NewHome()
        Dim form As frmRepFsutil = Start()
        Act(AddressOf form.CmdCheckAll.PerformClick)
        ' All 26 letters become checked.
        Assert.Equal(26, form.LstDrive.CheckedItems.Count)
        Act(AddressOf form.CmdUnCheckAll.PerformClick)
        Assert.Equal(0, form.LstDrive.CheckedItems.Count)
        Act(AddressOf form.Close)
    End Sub

    <Fact>
    Public Sub SampleWritesOneBlockPerCheckedDriveAndIsNotOverwritten()
        NewHome()
        Dim form As frmRepFsutil = Start()
        ' The sample batch is written to the desktop under this name.
        Dim bat As String = Path.Combine(Home, "Desktop", "infoFsutil.bat.txt")
        form.LstDrive.SetItemChecked(2, True)
        form.LstDrive.SetItemChecked(3, True)
        Assert.Empty(Act(AddressOf form.CmdBat.PerformClick))

        Dim text As String = File.ReadAllText(bat, Encoding.GetEncoding("Shift-JIS"))
        ' Splits on both line endings so the checks hold whichever one the file uses.
        Dim lines() As String = text.Split({vbCrLf, vbLf}, StringSplitOptions.None)
        ' After the C header come C's diskfree line, a blank echo, then D's block, in list order.
        ' Everything follows the SERVER_NAME line, and unchecked E is absent.
        Dim c As Integer = Array.IndexOf(lines, "ECHO ・Cドライブ>> %PUT_FILE_DISK%")
        Assert.Equal({"fsutil volume diskfree C: >> %PUT_FILE_DISK%", "ECHO. >> %PUT_FILE_DISK%", "ECHO ・Dドライブ>> %PUT_FILE_DISK%", "fsutil volume diskfree D: >> %PUT_FILE_DISK%"}, lines.Skip(c + 1).Take(4))
        Assert.True(c > Array.IndexOf(lines, "ECHO SERVER_NAME : %COMPUTERNAME%> %PUT_FILE_DISK%"))
        Assert.DoesNotContain("diskfree E:", text)

        ' With E now checked, a second click must refuse because the file exists and leave its
        ' text unchanged.
        form.LstDrive.SetItemChecked(4, True)
        Assert.Equal({"サンプルファイルが既に存在します."}, Act(AddressOf form.CmdBat.PerformClick))
        Assert.Equal(text, File.ReadAllText(bat, Encoding.GetEncoding("Shift-JIS")))
        Act(AddressOf form.Close)
    End Sub

    <Fact>
    Public Sub OutputFolderFromTheDialogAndTheDesktop()
        NewHome()
        Dim form As frmRepFsutil = Start()
        form.TxtFolderPut.Text = Folder("out")
        ' Act closes the folder browser unanswered, captured by its title, so the box keeps the
        ' folder it had.
        Assert.Equal({"Browse For Folder"}, Act(AddressOf form.CmdRefPut.PerformClick))
        Assert.Equal(Path.Combine(Home, "out"), form.TxtFolderPut.Text)
        ' The desktop button takes the folder from XDG_DESKTOP_DIR.
        Act(AddressOf form.CmdDeskTop.PerformClick)
        Assert.Equal(Path.Combine(Home, "Desktop"), form.TxtFolderPut.Text)
        Act(AddressOf form.Close)
    End Sub

    <Fact>
    Public Sub DroppingOneFolderSetsTheBoxAndAnythingElseIsRefused()
        NewHome()
        Dim form As frmRepFsutil = Start()
        Dim file As String = Path.Combine(Folder("in"), "a.txt")
        IO.File.WriteAllText(file, "")

        ' A single folder dropped on either box is accepted silently.
        Assert.Empty(Drop(form.TxtFolderSerch, Path.Combine(Home, "in")))
        Assert.Equal(Path.Combine(Home, "in"), form.TxtFolderSerch.Text)
        Assert.Empty(Drop(form.TxtFolderPut, Folder("out")))
        Assert.Equal(Path.Combine(Home, "out"), form.TxtFolderPut.Text)

        ' A file or several folders are refused, and the boxes keep their earlier values.
        Assert.Equal({"ファイルは追加できません."}, Drop(form.TxtFolderSerch, file))
        Assert.Equal({"複数のフォルダは追加できません."}, Drop(form.TxtFolderPut, Folder("x"), Folder("y")))
        Assert.Equal({"ファイルは追加できません."}, Drop(form.TxtFolderPut, file))
        Assert.Equal(Path.Combine(Home, "in"), form.TxtFolderSerch.Text)
        Assert.Equal(Path.Combine(Home, "out"), form.TxtFolderPut.Text)
        Act(AddressOf form.Close)
    End Sub

    <Fact>
    Public Sub ClickingAFolderLabelOpensItAndAFailureOnlyTellsSo()
        NewHome()
        Dim form As frmRepFsutil = Start()
        form.TxtFolderSerch.Text = Folder("in")
        ' Clicking the label hands the folder to xdg-open, which the fake script records.
        Assert.Empty(Click(form.lblFolderSerch))
        Assert.Equal(Path.Combine(Home, "in"), Opened())

        ' Without the script opening fails. The dialog starts with the path, a CRLF and the
        ' failure text, and the form stays open.
        File.Delete(Path.Combine(Home, "bin", "xdg-open"))
        form.TxtFolderPut.Text = Folder("out")
        Assert.StartsWith(Path.Combine(Home, "out") & vbCrLf & "を開けませんでした.", Click(form.lblFolderPut).Single())
        Assert.True(form.Visible)
        Act(AddressOf form.Close)
    End Sub

    <Fact>
    Public Sub NumbersNamesAndFileListsFollowTheirRules()
        ' Numeric text, Double and Long come back as numbers. DBNull, Nothing, empty text and text
        ' that is not a number all give 0.
        Assert.Equal(41925996544.0, basComm.pIn2Number("41925996544"))
        Assert.Equal(3.5, basComm.pIn2Number(3.5))
        Assert.Equal(7.0, basComm.pIn2Number(7L))
        Assert.Equal(0.0, basComm.pIn2Number(DBNull.Value))
        Assert.Equal(0.0, basComm.pIn2Number(Nothing))
        Assert.Equal(0.0, basComm.pIn2Number(""))
        Assert.Equal(0.0, basComm.pIn2Number("12 GB"))

        ' Spaces and Japanese letters pass, and each of the nine characters tested is refused on
        ' its own.
        Assert.Equal(basComm.eRetCode.ok, basFile.pChkFileName2InvalidChar("月次 report.xlsx", False))
        For Each c As Char In "\/:*?""<>|"
            Assert.Equal(basComm.eRetCode.failed, basFile.pChkFileName2InvalidChar("a" & c & "b", False))
        Next

        NewHome()
        Dim dir As String = Folder("list")
        File.WriteAllText(Path.Combine(dir, "a.log"), "x")
        Dim files() As basFile.pinfFile = Nothing
        Dim bytes As Double = -1
        ' With the "txt" filter, a folder holding only a.log fails. After adding the 5-byte b.txt
        ' it lists that one file and reports 5 bytes in total.
        Assert.Equal(basComm.eRetCode.failed, basFile.pGetPath2FileListNet(dir, files, bytes, False, "txt", False, True, Nothing, Date.MinValue, ""))
        File.WriteAllText(Path.Combine(dir, "b.txt"), "12345")
        Assert.Equal(basComm.eRetCode.ok, basFile.pGetPath2FileListNet(dir, files, bytes, False, "txt", False, True, Nothing, Date.MinValue, ""))
        Assert.Equal({Path.Combine(dir, "b.txt")}, files.Select(Function(f) f.FullName))
        Assert.Equal(5.0, bytes)
    End Sub
End Class
