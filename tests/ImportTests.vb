Imports talneRex

Public Class ImportTests
    Private Const GB As Long = 1073741824

    ''' <summary>
    ''' Uses a fresh form per call and returns only the dialogs from Analyze.
    ''' </summary>
    Private Shared Function Import(ByVal folder As String) As List(Of String)
        Dim form As frmRepFsutil = Start()
        form.TxtFolderSerch.Text = folder
        Dim said As List(Of String) = Act(AddressOf form.CmdAnalyze.PerformClick)
        Act(AddressOf form.Close)
        Return said
    End Function

    <Fact>
    Public Sub ImportStoresEachNewReportWithItsDrivesOnce()
        NewHome()
        Dim dir As String = Folder("in")
        ' The two named reports are valid. noname.txt lacks SERVER_NAME, nodrive.txt lacks a drive
        ' block, and the .log file has the wrong extension.
        Report(Path.Combine(dir, "SERVER_INFO_SRV01_DISK_20261201.txt"), "SRV01", "C:" & 10 * GB & ":" & 100 * GB, "D:" & 3 * GB & ":" & 4 * GB)
        Report(Path.Combine(dir, "SERVER_INFO_SRV02_DISK_20261201.txt"), "SRV02", "C:41925996544:127326318592")
        File.WriteAllLines(Path.Combine(dir, "noname.txt"), {"・Cドライブ", "空きバイト総数 : 1", "バイト総数 : 2"})
        File.WriteAllLines(Path.Combine(dir, "nodrive.txt"), {"SERVER_NAME : SRV03", "空きバイト総数 : 1"})
        Report(Path.Combine(dir, "SERVER_INFO_SRV04_DISK_20261201.log"), "SRV04", "C:1:2")

        ' Skipped files raise no dialog. The second run on the same folder must add nothing, as
        ' the row counts below check.
        Assert.Empty(Import(dir))
        Assert.Empty(Import(dir))

        ' Only SRV01 and SRV02 are stored, ordered by computer name.
        Dim files = Rows("Select FileName, FolderName, FileFull, ComputerName, FileCreateDate From T_ANALYZE Order By ComputerName").Skip(1).ToList()
        Assert.Equal({"SRV01", "SRV02"}, files.Select(Function(r) r(3)))
        Assert.Equal({"SERVER_INFO_SRV01_DISK_20261201.txt", dir, Path.Combine(dir, "SERVER_INFO_SRV01_DISK_20261201.txt")}, files(0).Take(3))
        Assert.Equal(File.GetCreationTime(Path.Combine(dir, "SERVER_INFO_SRV01_DISK_20261201.txt")).ToString("yyyy/MM/dd HH:mm:ss"), CDate(files(0)(4)).ToString("yyyy/MM/dd HH:mm:ss"))
        ' AUTO_ID links each drive row to the file row it came from.
        Dim drives = Rows("Select d.ComputerName, DriveName, FreeNum, SpaceNum, FreeNumGB, SpaceNumGB, d.FileName From T_ANALYZE_DRIVE d Join T_ANALYZE a On a.AUTO_ID = d.AUTO_ID Order By d.ComputerName, DriveName").Skip(1).ToList()
        Assert.Equal(3, drives.Count)
        ' FreeNum and SpaceNum stay in bytes, while the GB columns are divided by 2^30, so 10 * GB
        ' becomes 10.0.
        Assert.Equal(New Object() {"SRV01", "C", 10.0 * GB, 100.0 * GB, 10.0, 100.0, "SERVER_INFO_SRV01_DISK_20261201.txt"}, drives(0))
        Assert.Equal(New Object() {"SRV01", "D", 3.0 * GB, 4.0 * GB, 3.0, 4.0}, drives(1).Take(6))
        Assert.Equal(New Object() {"SRV02", "C", 41925996544.0, 127326318592.0}, drives(2).Take(4))
        ' 41925996544 bytes is not a whole number of GB, so it is compared to 9 decimal places.
        Assert.Equal(41925996544.0 / GB, CDbl(drives(2)(4)), 9)
    End Sub

    <Fact>
    Public Sub ReportLinesAreReadByTheirRules()
        NewHome()
        Dim dir As String = Folder("in")
        ' The Z block comes before SERVER_NAME, the name is padded with spaces, C has no total
        ' line, and D gives its total first and then two free lines.
        File.WriteAllLines(Path.Combine(dir, "r.txt"), {"・Zドライブ", "空きバイト総数 : 5", "  SERVER_NAME : SRV01  ", "・Cドライブ", "空きバイト総数         : 100", "", "・Dドライブ", "バイト総数 : 400", "空きバイト総数 : 200", "空きバイト総数 : 999"}, Encoding.GetEncoding("Shift-JIS"))

        Assert.Empty(Import(dir))

        Dim drives = Rows("Select ComputerName, DriveName, FreeNum, SpaceNum From T_ANALYZE_DRIVE Order By DriveName").Skip(1)
        ' The expected rows show Z dropped, the name trimmed, C's missing total as 0, and D
        ' keeping its first free value, 200, over 999.
        Assert.Equal({New Object() {"SRV01", "C", 100.0, 0.0}, New Object() {"SRV01", "D", 200.0, 400.0}}, drives)
    End Sub

    <Fact>
    Public Sub ImportRefusesAnEmptyOrMissingFolderOrOneWithNoReport()
        NewHome()
        ' Each refusal is a single dialog: empty folder name, missing folder, then a folder
        ' holding only a .log file.
        Assert.Equal({"フォルダ名が未設定です."}, Import(""))
        Assert.Equal({"指定のフォルダが存在しませんでした."}, Import(Path.Combine(Home, "missing")))
        File.WriteAllText(Path.Combine(Folder("in"), "a.log"), "SERVER_NAME : SRV01")
        Assert.Equal({"対象ファイルが存在しませんでした."}, Import(Path.Combine(Home, "in")))
        ' A count of 1 is the header alone, so no refused import stored a row.
        Assert.Equal(1, Rows("Select * From T_ANALYZE").Count)
    End Sub

    <Fact>
    Public Sub CrosstabGivesARowPerKeyAndAColumnPerDriveAscending()
        NewHome()
        ' Builds the Setting database by hand, without Start, because Rows reads only from there.
        Directory.CreateDirectory(Path.Combine(basFile.pGetAppPath(), "Setting"))
        File.Copy(Path.Combine(basFile.pGetAppPath(), "Empty", "ReportsFsutil.mdb"), Path.Combine(basFile.pGetAppPath(), "Setting", "ReportsFsutil.mdb"))
        ' SRV02 has two D values, 4 and 3, under one key, and SRV01's file "a" appears with two
        ' different dates.
        Rows("Insert Into T_ANALYZE_DRIVE (ComputerName, FileName, FileCreateDate, DriveName, FreeNumGB) Values " &
             "('SRV02', 'b', '2026/12/01 10:00:00', 'D', 4), ('SRV02', 'b', '2026/12/01 10:00:00', 'D', 3), ('SRV01', 'a', '2026/12/01 10:00:00', 'E', 5)," &
             "('SRV02', 'b', '2026/12/01 10:00:00', 'C', 1), ('SRV01', 'a', '2026/11/01 10:00:00', 'C', 2)")

        ' The Access crosstab gives one row per computer, file and date group and one column per
        ' distinct drive letter. Min picks one value where a key repeats, and a missing pair
        ' yields DBNull.
        Dim table = Rows(" TRANSFORM Min(t.[FreeNumGB]) AS 空き容量GB Select  t.[ComputerName] as コンピュータ名 , t.FileName     as ファイル名 , t.FileCreateDate as ファイル作成日" &
                         " From T_ANALYZE_DRIVE As t Group By t.[ComputerName], t.FileName, t.FileCreateDate  PIVOT t.[DriveName]")

        Assert.Equal(New Object() {"コンピュータ名", "ファイル名", "ファイル作成日", "C", "D", "E"}, table(0))
        ' The two dates of file "a" make two rows. D for SRV02 is 3, the smaller of 4 and 3.
        Assert.Equal(New Object() {"SRV01", "a", #11/1/2026 10:00:00 AM#, 2.0, DBNull.Value, DBNull.Value}, table(1))
        Assert.Equal(New Object() {"SRV01", "a", #12/1/2026 10:00:00 AM#, DBNull.Value, DBNull.Value, 5.0}, table(2))
        Assert.Equal(New Object() {"SRV02", "b", #12/1/2026 10:00:00 AM#, 1.0, 3.0, DBNull.Value}, table(3))
        Assert.Equal(4, table.Count)
    End Sub
End Class
