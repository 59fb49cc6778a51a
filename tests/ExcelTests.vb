Imports ClosedXML.Excel
Imports talneRex

Public Class ExcelTests
    ''' <summary>
    ''' One GB is 2^30 bytes. The reports hold bytes and the workbook shows GB, so 10 * GB appears
    ''' as 10.0.
    ''' </summary>
    Private Const GB As Long = 1073741824

    ''' <summary>
    ''' Sets the output name and folder boxes, then clicks the Excel button inside Act. Any dialog
    ''' the export raises is closed and its text returned. A successful export needs data already
    ''' imported through Analyze.
    ''' </summary>
    Private Shared Function Export(ByVal form As frmRepFsutil, ByVal name As String, ByVal folder As String) As List(Of String)
        form.TxtFileExcel.Text = name
        form.TxtFolderPut.Text = folder
        Return Act(AddressOf form.CmdExcel.PerformClick)
    End Function

    <Fact>
    Public Sub ExcelWritesTheTrendAndTheListAndOpensTheWorkbook()
        NewHome()
        Dim dir As String = Folder("in")
        ' Each drive argument is "letter:free:total" in bytes. SRV01 has two reports with C and D,
        ' SRV02 one report with C only, and SRV03 two reports with C only. That mix decides which
        ' servers get a difference row on the trend sheet.
        Report(Path.Combine(dir, "SRV01_20261101.txt"), "SRV01", "C:" & 10 * GB & ":" & 100 * GB, "D:" & 20 * GB & ":" & 50 * GB)
        Report(Path.Combine(dir, "SRV01_20261201.txt"), "SRV01", "C:" & 8 * GB & ":" & 100 * GB, "D:" & 19 * GB & ":" & 50 * GB)
        Report(Path.Combine(dir, "SRV02_20261201.txt"), "SRV02", "C:" & 5 * GB & ":" & 10 * GB)
        Report(Path.Combine(dir, "SRV03_20261101.txt"), "SRV03", "C:" & 7 * GB & ":" & 10 * GB)
        Report(Path.Combine(dir, "SRV03_20261201.txt"), "SRV03", "C:" & 4 * GB & ":" & 10 * GB)
        Dim out As String = Folder("out")
        ' A stale rep.xlsx that is not a workbook sits in the output folder. The later export must
        ' replace it, or opening it with ClosedXML below would fail.
        File.WriteAllText(Path.Combine(out, "rep.xlsx"), "old")
        Dim form As frmRepFsutil = Start()
        form.TxtFolderSerch.Text = dir
        ' Analyze loads the reports into the database, which is where the export takes its rows
        ' from.
        Act(AddressOf form.CmdAnalyze.PerformClick)

        ' A directory named busy.xlsx makes writing that file fail. The export must show one error
        ' dialog and leave the Excel button enabled for another try.
        Directory.CreateDirectory(Path.Combine(out, "busy.xlsx"))
        Assert.StartsWith("PutExcel.で処理エラー", Export(form, "busy", out).Single())
        Assert.True(form.CmdExcel.Enabled)
        ' On success the only dialog is the notice that Excel opens. The recording xdg-open from
        ' Fixture receives the workbook path.
        Assert.Equal({"Excel.を開きます."}, Export(form, "rep", out))
        Assert.Equal(Path.Combine(out, "rep.xlsx"), Opened())
        Act(AddressOf form.Close)

        Using book As New XLWorkbook(Path.Combine(out, "rep.xlsx"))
            Assert.Equal({"空き容量・推移", "総容量・空き容量一覧"}, book.Worksheets.Select(Function(s) s.Name))
            Dim trend As IXLWorksheet = book.Worksheet(1)
            Assert.Equal("単位:GB", trend.Cell("E1").GetString())
            ' The unit label sits in E1 and the headers in row 2. The drive columns D and E come
            ' from the drive letters C and D found in the reports.
            Assert.Equal({"コンピュータ名", "ファイル名", "ファイル作成日", "C", "D"}, trend.Range("A2:E2").Cells().Select(Function(c) c.GetString()))
            Assert.Equal({"SRV01", "SRV01_20261101.txt"}, {trend.Cell("A3").GetString(), trend.Cell("B3").GetString()})
            Assert.Equal(File.GetCreationTime(Path.Combine(dir, "SRV01_20261101.txt")).Date, trend.Cell("C3").GetDateTime().Date)
            ' Rows 3 and 4 are SRV01's two reports in file order, with free space in GB: 10 and
            ' 20, then 8 and 19.
            Assert.Equal({10.0, 20.0, 8.0, 19.0}, {trend.Cell("D3").GetDouble(), trend.Cell("E3").GetDouble(), trend.Cell("D4").GetDouble(), trend.Cell("E4").GetDouble()})
            Assert.Equal({"SRV01", "増減 (直近 - 前回)"}, {trend.Cell("A5").GetString(), trend.Cell("C5").GetString()})
            ' A server's report rows are followed by a difference row that subtracts the earlier
            ' row from the latest, e.g. D5 = 8 - 10 = -2.
            Assert.Equal({"+D4 - D3", "+E4 - E3"}, {trend.Cell("D5").FormulaA1, trend.Cell("E5").FormulaA1})
            Assert.Equal(-2.0, trend.Cell("D5").GetDouble())
            ' Every server takes one extra row after its reports. It is a difference row when
            ' there are two reports and an empty row for SRV02, which has one, so SRV03 starts at
            ' row 8 and its difference row is row 10.
            Assert.Equal({"SRV02", "", "SRV03", "SRV03", "SRV03"}, Enumerable.Range(6, 5).Select(Function(r) trend.Cell(r, 1).GetString()))
            ' SRV03 has no D drive, so E8 stays empty. D10 works out as 4 - 7 = -3.
            Assert.Equal({"増減 (直近 - 前回)", "+D9 - D8", ""}, {trend.Cell("C10").GetString(), trend.Cell("D10").FormulaA1, trend.Cell("E8").GetString()})
            Assert.Equal(10, trend.LastRowUsed().RowNumber())

            Dim list As IXLWorksheet = book.Worksheet(2)
            ' The list sheet has one row per drive per report: 4 for SRV01, 1 for SRV02 and 2 for
            ' SRV03. That puts the last row at 8.
            Assert.Equal({"コンピュータ名", "ドライブ名", "総 容 量(GB)", "空き容量(GB)", "使 用 量(GB)", "ファイル名", "ファイル作成日"}, list.Range("A1:G1").Cells().Select(Function(c) c.GetString()))
            ' Used space is total minus free: 100 - 10 = 90.
            Assert.Equal(New Object() {"SRV01", "C", 100.0, 10.0, 90.0, "SRV01_20261101.txt"}, list.Range("A2:F2").Cells().Select(Function(c) c.Value))
            Assert.Equal(New Object() {"SRV03", "C", 10.0, 4.0, 6.0, "SRV03_20261201.txt"}, list.Range("A8:F8").Cells().Select(Function(c) c.Value))
            Assert.Equal(8, list.LastRowUsed().RowNumber())
        End Using
    End Sub

    <Fact>
    Public Sub ExcelRefusesBadNamesAndFoldersAndAnEmptyDatabase()
        NewHome()
        Dim out As String = Folder("out")
        Dim form As frmRepFsutil = Start()

        ' The checks are passed in turn: empty name, invalid character, empty folder, missing
        ' folder. Each refusal is a single dialog.
        Assert.Equal({"出力ファイル名が未設定です."}, Export(form, "", out))
        Assert.StartsWith("ファイル名に使用できない文字", Export(form, "a:b", out).Single())
        Assert.Equal({"出力先フォルダが未設定です."}, Export(form, "rep", ""))
        Assert.Equal({"出力先フォルダが存在しません."}, Export(form, "rep", Path.Combine(Home, "missing")))
        ' NewHome supplies an empty database and nothing was imported, so the export is refused
        ' even with valid inputs.
        Assert.Equal({"調査結果が存在しません."}, Export(form, "rep", out))
        ' No refused attempt may leave a file behind.
        Assert.Empty(Directory.GetFiles(out))
        Act(AddressOf form.Close)
    End Sub

    <Fact>
    Public Sub ColumnNamesFollowExcel()
        ' Numbers past 26 wrap to two letters, so 27 gives AA.
        Assert.Equal({"A", "Z", "AA"}, {1, 26, 27}.Select(AddressOf basExcel.pGetExcelColNo2ColName))
    End Sub
End Class
