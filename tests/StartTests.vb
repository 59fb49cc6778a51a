Imports talneRex

Public Class StartTests
    <Fact>
    Public Sub StartShowsVersionAndDrivesAndMovesTheDatabaseIntoSetting()
        NewHome()
        Dim said As List(Of String) = Nothing
        Dim form As frmRepFsutil = Start(said)

        ' A first start shows no dialog.
        Assert.Empty(said)
        Assert.Equal("talneRex ver:" & GetType(frmRepFsutil).Assembly.GetName().Version.ToString(), form.Text)
        ' The drive list holds the letters A to Z, character codes 65 to 90.
        Assert.Equal(Enumerable.Range(65, 26).Select(Function(c) Chr(c).ToString()), form.LstDrive.Items.Cast(Of Object).Select(Function(d) d.ToString()))
        ' Start moves the database from beside the exe into Setting.
        Assert.True(File.Exists(Path.Combine(basFile.pGetAppPath(), "Setting", "ReportsFsutil.mdb")))
        Assert.False(File.Exists(Path.Combine(basFile.pGetAppPath(), "ReportsFsutil.mdb")))
        Assert.True(form.CmdAnalyze.Enabled)
        Act(AddressOf form.Close)
    End Sub

    <Fact>
    Public Sub StartWithNoDatabaseShowsTheErrorAndLeavesOnlyClose()
        NewHome()
        ' With no database to move, Start shows one missing-file dialog, sets the status label,
        ' and leaves Close as the only enabled button.
        File.Delete(Path.Combine(basFile.pGetAppPath(), "ReportsFsutil.mdb"))
        Dim said As List(Of String) = Nothing
        Dim form As frmRepFsutil = Start(said)

        Assert.StartsWith("指定のファイルが存在していません.", said.Single())
        Assert.Equal("MDBに接続できませんでした.", form.lblMessageStatus.Text)
        Assert.Equal({"Close"}, form.Controls.OfType(Of Button).Where(Function(b) b.Enabled).Select(Function(b) b.Text))
        Act(AddressOf form.Close)
    End Sub

    <Fact>
    Public Sub CommNet4HelpersDecodeAndWait()
        ' Percent escapes are decoded as UTF-8 bytes and + becomes a space, as the expected value
        ' shows.
        Assert.Equal("あ b", basCommNet4.pURLDecode("%E3%81%82+b"))
        Dim watch As Stopwatch = Stopwatch.StartNew()
        basCommNet4.pSleepDoEvents(25)
        ' The wait must last at least 25 ms. The 2000 ms ceiling only allows for a slow machine.
        Assert.InRange(watch.ElapsedMilliseconds, 25, 2000)
    End Sub
End Class
