' Collects disk-space reports produced by a generated batch file that runs fsutil, stores them in
' an Access database over OleDb, and exports the stored figures to an Excel workbook through COM
' interop. Shown opens the database once. The Analyze button parses every report file in a chosen
' folder with AnalyzeFile, then inserts a header row and one row per drive, skipping files already
' stored under the same full path. The Excel button reads those rows back into a list sheet and a
' per-drive crosstab sheet, while Load and FormClosing restore and save the path fields and drive
' check marks in settings files.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO

Imports Microsoft.Office.Interop

''' <summary>
''' Holds the database connection and the busy flag shared by all command handlers; the connection
''' must be opened in Shown before Analyze or Excel output can run.
''' </summary>
Public Class frmRepFsutil
    ''' <summary>
    ''' Set on the first Shown event so the database is connected only once, even if Shown fires
    ''' again.
    ''' </summary>
    Private mbolShown As Boolean = False
    ''' <summary>
    ''' Busy flag checked by the Analyze, Bat and Excel handlers: DoEvents inside the work lets
    ''' further clicks arrive, and those return at once instead of starting a second job.
    ''' </summary>
    Private mbolEvents As Boolean = False

    ''' <summary>
    ''' Opened by mMDBConnect and reused by AnalyzeFsutil and PutExcel for every command; nothing in
    ''' this form closes it.
    ''' </summary>
    Private mDBConn As OleDb.OleDbConnection

    ''' <summary>
    ''' Database file name, looked for first in the Setting folder and otherwise in the application
    ''' folder, from which it is moved.
    ''' </summary>
    Private Const mFILE_MDB As String = "ReportsFsutil.mdb"
    ''' <summary>
    ''' Subfolder under the application path that holds the database (see pGetPathSetting).
    ''' </summary>
    Private Const mFILE_PATH_SETTING As String = "Setting"

    ''' <summary>
    ''' Marker of the computer-name line that the generated batch writes first into each report;
    ''' AnalyzeFile ignores every line before it.
    ''' </summary>
    Private Const mMSG_KEY_NAME As String = "SERVER_NAME"
    ''' <summary>
    ''' This mark and the drive word below together identify a drive header line; both must appear
    ''' on the same line for a new drive entry to start.
    ''' </summary>
    Private Const mMSG_KEY_DRIVE_MARK As String = "・"
    Private Const mMSG_KEY_DRIVE As String = "ドライブ"
    ''' <summary>
    ''' Line-start key of the free-bytes line in fsutil output. The total key below is contained
    ''' inside this text, which is why AnalyzeFile only accepts either key at position 0.
    ''' </summary>
    Private Const mMSG_KEY_FREE As String = "空きバイト総数"
    Private Const mMSG_KEY_TOTAL As String = "バイト総数"
    ''' <summary>
    ''' Separator between key and value, both in the settings files and in the report lines; it is
    ''' stripped from values before number conversion.
    ''' </summary>
    Private Const mMSG_KEY_KUGI As String = ":"

    ''' <summary>
    ''' Header data for one parsed report; bolEffective tells AnalyzeFsutil whether the
    ''' computer-name line was seen and the file may be stored.
    ''' </summary>
    Private Structure minfFile
        Dim bolEffective As Boolean     '取込み対象判別
        Dim strFileFull As String
        Dim strFileNm As String
        Dim strFolder As String
        Dim strComputerName As String
        Dim datCreate As Date
        Dim datWrite As Date

    End Structure

    ''' <summary>
    ''' Sizes of one drive in bytes, read from the fsutil free and total lines; each stays 0 when
    ''' its line is missing.
    ''' </summary>
    Private Structure minfDrive
        Dim strDriveName As String
        Dim lngTotal As Long
        Dim lngFree As Long
    End Structure

    ''' <summary>
    ''' Saves in the reverse order of Load: the common form settings, the drive check marks and the
    ''' folder and file fields.
    ''' </summary>
    Private Sub frmRepFsutil_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Call basCommForm.pGetSaveFormSetting(basComm.eGetSave.eSave, Me, True, False, True, False, False, False, False)
        Call GetSaveDriveCheck(basComm.eGetSave.eSave)
        Call GetSaveFormSetting(basComm.eGetSave.eSave)    '画面位置・サイズの保存

    End Sub

    ''' <summary>
    ''' The list must be filled by SetListBoxDrive before GetSaveDriveCheck restores check marks by
    ''' index, or the restore would address items that do not exist yet.
    ''' </summary>
    Private Sub frmRepFsutil_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Call basCommForm.pGetSaveFormSetting(basComm.eGetSave.eGet, Me, False, False, True, False, False, False, False)
        Call GetSaveFormSetting(basComm.eGetSave.eGet)    '画面位置・サイズの取り出し

        Call SetListBoxDrive()
        Call GetSaveDriveCheck(basComm.eGetSave.eGet)

        lblMessage.Visible = False

        ' Drop is enabled on both path boxes; the DragEnter handlers then accept only file-drop
        ' data.
        Me.AllowDrop = True
        TxtFolderSerch.AllowDrop = True
        TxtFolderPut.AllowDrop = True


        Me.Text = Me.Text & " ver:" & basComm.pGetAppVersion(True)

        lblMessageStatus.Text = ""
        ' The progress bar stays hidden until AnalyzeFsutil or PutExcel steps through rows.
        objProgressBar.Visible = False
    End Sub


    ''' <summary>
    ''' Connects to the database after the form is visible, so the preparing message is on screen
    ''' during the connect. On failure every command except Close is disabled.
    ''' </summary>
    Private Sub frmRepFsutil_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Dim strMsg As String = ""

        If mbolShown = True Then
            Exit Sub
        End If

        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "準備中です...", 3)

        strMsg = ""
        mbolShown = True
        ' mMDBConnect may fill strMsg even when it succeeds; the text is shown only when the
        ' result is failed.
        basComm.pRetVal = mMDBConnect(strMsg)
        If basComm.pRetVal = basComm.eRetCode.failed Then
            Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "利用でません.", 3)
            lblMessageStatus.Text = "MDBに接続できませんでした."
            lblMessageStatus.BackColor = Color.Red
            lblMessageStatus.ForeColor = Color.White

            ' Commands are switched off and Close alone is re-enabled, so without a database the
            ' form can only be closed.
            Call basCommForm.pEnabledCommandBoutton(Me, False, False, True)
            CmdClose.Enabled = True
        Else
            mbolEvents = True

            Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "準備中です...", 3)
        End If
        ' The busy flag ends cleared on both branches, so the buttons respond once Shown has
        ' finished.
        mbolEvents = False

        ' Lets the hidden label and the form repaint before focus returns to the form.
        Call System.Windows.Forms.Application.DoEvents()

        Me.Focus()
    End Sub

    ''' <summary>
    ''' Runs the folder import; an empty folder box is rejected here and a nonexistent folder inside
    ''' AnalyzeFsutil.
    ''' </summary>
    Private Sub CmdAnalyze_Click(sender As System.Object, e As System.EventArgs) Handles CmdAnalyze.Click
        Dim strMsg As String
        If mbolEvents Then Exit Sub
        mbolEvents = True

        strMsg = ""
        If TxtFolderSerch.Text.Length = 0 Then
            strMsg = "フォルダ名が未設定です."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' Commands are disabled during the import and re-enabled afterwards; the busy flag
            ' turns away clicks that DoEvents lets through in between.
            Call basCommForm.pEnabledCommandBoutton(Me, False, False, True)
            Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "調査中です...", 3)
            ' The return code is not used here; AnalyzeFsutil reports its own errors in message
            ' boxes.
            Call AnalyzeFsutil()
            Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "調査中です...", 3)
            Call basCommForm.pEnabledCommandBoutton(Me, True, False, True)
        End If

        mbolEvents = False
    End Sub

    Private Sub CmdClose_Click(sender As System.Object, e As System.EventArgs) Handles CmdClose.Click
        Call Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the sample batch file to the desktop using the drives currently checked in LstDrive.
    ''' </summary>
    Private Sub CmdBat_Click(sender As System.Object, e As System.EventArgs) Handles CmdBat.Click
        If mbolEvents Then Exit Sub
        mbolEvents = True

        Call basCommForm.pEnabledCommandBoutton(Me, False, False, True)
        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "出力中です...", 3)
        Call putBatFileSample()
        Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "調査中です...", 3)
        Call basCommForm.pEnabledCommandBoutton(Me, True, False, True)

        mbolEvents = False
    End Sub

    ''' <summary>
    ''' Validates the file name, then the folder, stopping at the first problem; PutExcel runs only
    ''' when every check passes.
    ''' </summary>
    Private Sub CmdExcel_Click(sender As System.Object, e As System.EventArgs) Handles CmdExcel.Click
        Dim strMsg As String
        If mbolEvents Then Exit Sub
        mbolEvents = True

        strMsg = "未処理です."
        If TxtFileExcel.Text.Length = 0 Then
            strMsg = "出力ファイル名が未設定です."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            TxtFileExcel.Focus()
        ElseIf basFile.pChkFileName2InvalidChar(TxtFileExcel.Text, True) = basComm.eRetCode.failed Then
            TxtFileExcel.Focus()
        ElseIf TxtFolderPut.Text.Length = 0 Then
            strMsg = "出力先フォルダが未設定です."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf basFile.pChk_Folder(TxtFolderPut.Text) = basComm.eRetCode.failed Then
            strMsg = "出力先フォルダが存在しません."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Call basCommForm.pEnabledCommandBoutton(Me, False, False, True)
            Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "Excel出力中です...", 3)
            Call PutExcel()
            Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "調査中です...", 3)
            Call basCommForm.pEnabledCommandBoutton(Me, True, False, True)
        End If

        mbolEvents = False
    End Sub

    ''' <summary>
    ''' Checks every item; with the 26 items from SetListBoxDrive this covers A through Z.
    ''' </summary>
    Private Sub CmdCheckAll_Click(sender As System.Object, e As System.EventArgs) Handles CmdCheckAll.Click
        Dim i As Integer = 0

        For i = 0 To LstDrive.Items.Count - 1
            LstDrive.SetItemChecked(i, True)
        Next

    End Sub

    ''' <summary>
    ''' Clears every check; a batch written afterwards then contains no drive sections.
    ''' </summary>
    Private Sub CmdUnCheckAll_Click(sender As System.Object, e As System.EventArgs) Handles CmdUnCheckAll.Click
        Dim i As Integer = 0

        For i = 0 To LstDrive.Items.Count - 1
            LstDrive.SetItemChecked(i, False)
        Next

    End Sub

    ''' <summary>
    ''' Starts the folder dialog from the current output folder if one is set; a cancelled dialog
    ''' returns an empty string and leaves the box unchanged.
    ''' </summary>
    Private Sub CmdRefPut_Click(sender As System.Object, e As System.EventArgs) Handles CmdRefPut.Click
        Dim strFolder As String = ""
        Dim strFolderRtn As String = ""

        If TxtFolderPut.Text.Length = 0 Then
        Else
            strFolder = TxtFolderPut.Text
        End If

        strFolderRtn = basFileForm.pOpenFolderDialog("フォルダを選択して下さい.", strFolder, False)

        If strFolderRtn.Length = 0 Then
        Else
            TxtFolderPut.Text = strFolderRtn
        End If

        Call TxtFolderPut.Focus()

    End Sub

    ''' <summary>
    ''' Resets the output folder to the desktop path, the same default that GetSaveFormSetting
    ''' applies on load.
    ''' </summary>
    Private Sub CmdDeskTop_Click(sender As System.Object, e As System.EventArgs) Handles CmdDeskTop.Click
        TxtFolderPut.Text = basFile.pGetPath2DeskTop()

        Call TxtFolderPut.Focus()
    End Sub

    ''' <summary>
    ''' Opens the search folder through basFile.pOpenExplorer; an empty box does nothing.
    ''' </summary>
    Private Sub lblFolderSerch_Click(sender As Object, e As System.EventArgs) Handles lblFolderSerch.Click
        If TxtFolderSerch.Text.Length = 0 Then Exit Sub

        Call basFile.pOpenExplorer(TxtFolderSerch.Text)

    End Sub

    ''' <summary>
    ''' Same as the search-folder label, for the output folder.
    ''' </summary>
    Private Sub lblFolderPut_Click(sender As System.Object, e As System.EventArgs) Handles lblFolderPut.Click
        If TxtFolderPut.Text.Length = 0 Then Exit Sub

        Call basFile.pOpenExplorer(TxtFolderPut.Text)

    End Sub

    ''' <summary>
    ''' Accepts one dropped folder into the search box. Several dropped items are refused as a
    ''' whole, and a single file is refused with the default message.
    ''' </summary>
    Private Sub TxtFolderSerch_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles TxtFolderSerch.DragDrop
        ' The file-drop data is an array of full paths; only its first element is examined.
        Dim objFile() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        Dim typeInf As FileAttributes = FileAttributes.Normal 'ファイル属性を記録する領域を確保
        Dim strMsg As String = "ファイルは追加できません."
        Dim intFlg As Integer = 0

        System.Windows.Forms.Application.DoEvents()

        If objFile.Length > 1 Then
            strMsg = "複数のフォルダは追加できません."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            '個別処理
            typeInf = File.GetAttributes(objFile(0))
            ' Masks the directory bit, because a folder's attributes can carry other flags too
            ' (e.g. ReadOnly or Hidden) and a plain equality test would then miss it.
            If (typeInf And FileAttributes.Directory) = FileAttributes.Directory Then
                '【フォルダの場合】
                TxtFolderSerch.Text = objFile(0)
                intFlg = 1
            End If

            '対象外
            If intFlg = 0 Then
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If


        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Shows the copy effect only for file-drop data; other data keeps the no-drop effect, so
    ''' DragDrop never receives it.
    ''' </summary>
    Private Sub TxtFolderSerch_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles TxtFolderSerch.DragEnter
        If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then
        Else
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Same rules as the search-box drop, but fills the Excel output folder.
    ''' </summary>
    Private Sub TxtFolderPut_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles TxtFolderPut.DragDrop
        Dim objFile() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        Dim typeInf As FileAttributes = FileAttributes.Normal 'ファイル属性を記録する領域を確保
        Dim strMsg As String = "ファイルは追加できません."
        Dim intFlg As Integer = 0

        System.Windows.Forms.Application.DoEvents()

        If objFile.Length > 1 Then
            strMsg = "複数のフォルダは追加できません."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            '個別処理
            typeInf = File.GetAttributes(objFile(0))
            If (typeInf And FileAttributes.Directory) = FileAttributes.Directory Then
                '【フォルダの場合】
                TxtFolderPut.Text = objFile(0)
                intFlg = 1
            Else

            End If

            '対象外
            If intFlg = 0 Then
                Call Me.Focus()
                strMsg = "ファイルは追加できません."
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If

        System.Windows.Forms.Application.DoEvents()

    End Sub


    Private Sub TxtFolderPut_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles TxtFolderPut.DragEnter
        If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then
        Else
            e.Effect = DragDropEffects.Copy
        End If

    End Sub

    ''' <summary>
    ''' Fills the list with the letters for character codes 65 to 90, A to Z, so index 0 is A and
    ''' index 25 is Z; the saved check marks and the batch file both depend on this order.
    ''' </summary>
    Private Sub SetListBoxDrive()
        Dim i As Integer = 0

        For i = 65 To 90
            Call LstDrive.Items.Add(Chr(i))
        Next
    End Sub

    ''' <summary>
    ''' Reads or writes DriveCheck.lst in the settings folder, one line per list item such as
    ''' NO@02:Checked, so each drive's check mark survives restarts.
    ''' </summary>
    Private Sub GetSaveDriveCheck(ByVal bolGet As basComm.eGetSave)
        'ドライブチェック状態の保存
        Dim strPath2Data As String = basFile.pGetPath2GalratecAppSettingExeRoute()
        Dim strFile As String
        Dim strBuf As String
        Dim intFind As Integer = 0
        Dim strKomoku As String
        Dim strNaiyou As String = ""
        Dim intCnt As Integer = 0
        Dim strMsg As String = ""
        Dim intNo As Integer = 0

        '保存ファイルのパス
        strFile = basFile.pAdd_PathFile(strPath2Data, "DriveCheck.lst")
        If bolGet = basComm.eGetSave.eGet Then
            '------------   保存ファイルからの取り出し

            If File.Exists(strFile) = False Then
                Exit Sub
            End If

            'ファイル読み込み
            Dim sR As New StreamReader(strFile)
            Try

                ' A blank line and the end of the file both jump to the Loop Until test, since
                ' ReadLine's Nothing compares equal to an empty string in VB; the loop ends only
                ' when strBuf is Nothing.
                Do
                    strBuf = sR.ReadLine
                    If strBuf = "" Then Continue Do

                    '項目毎にデータ分割
                    intFind = InStr(strBuf, mMSG_KEY_KUGI)

                    '一項目として見る
                    If intFind <= 0 Then
                        Continue Do
                    End If

                    '項目
                    strKomoku = Mid(strBuf, 1, intFind)
                    '内容
                    strNaiyou = Mid(strBuf, intFind + 1)

                    ' Example: NO@02:Checked gives the key NO@02: and the content Checked;
                    ' removing NO@ and the colon leaves 02, so item 2 (letter C) is checked.
                    strKomoku = strKomoku.Replace("NO@", "")
                    strKomoku = strKomoku.Replace(mMSG_KEY_KUGI, "")
                    intNo = CInt(basComm.pIn2Number(strKomoku))

                    ' Only Unchecked, in any letter case, clears the item; every other value
                    ' checks it. An index outside the list throws, and the Catch reports it.
                    If strNaiyou.ToLower = "unchecked" Then
                        LstDrive.SetItemChecked(intNo, False)
                    Else
                        LstDrive.SetItemChecked(intNo, True)
                    End If
                Loop Until strBuf Is Nothing

                '読み込みストリームのクローズ
                sR.Close()

            Catch ex As Exception
                strMsg = "GetSaveDriveCheck.Readでエラーがありました."
                strMsg = strMsg & vbCrLf & " " & ex.Message
                strMsg = strMsg & vbCrLf & "のエラーがありました."
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        Else
            '保存ファイルへのデータ書き出し
            If File.Exists(strFile) Then
                'ファイルが存在すればファイルの削除
                Try
                    ' Deletion errors are swallowed; the existence test below then ends the save
                    ' when the old file is still there.
                    File.Delete(strFile)

                Catch ex As Exception

                End Try

                If File.Exists(strFile) Then Exit Sub

            End If

            ' Uses StreamWriter's default encoding, matching the default-encoding StreamReader
            ' used when reading.
            Dim sw As New StreamWriter(strFile)
            Try

                For intCnt = 0 To LstDrive.Items.Count - 1
                    ' The index is padded to two digits and followed by the CheckState name
                    ' (Checked, Unchecked or Indeterminate), e.g. NO@00:Unchecked for drive A.
                    Call sw.WriteLine("NO@" & (intCnt.ToString("00")) & mMSG_KEY_KUGI & LstDrive.GetItemCheckState(intCnt).ToString)
                Next

                '書き込みストリームのクローズ
                sw.Close()


            Catch ex As Exception
                strMsg = "GetSaveDriveCheck.Saveでエラーがありました."
                strMsg = strMsg & vbCrLf & " " & ex.Message
                strMsg = strMsg & vbCrLf & "のエラーがありました."
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Reads or writes a per-form .ini file, named from the executable and the form name, holding
    ''' the search folder, Excel file name and output folder as KEY:value lines in Shift-JIS.
    ''' </summary>
    Private Sub GetSaveFormSetting(ByVal bolGet As basComm.eGetSave)
        '画面位置・サイズの保存
        Dim strPath2Data As String = basFile.pGetPath2GalratecAppSettingExeRoute()
        Dim strFile As String
        Dim strBuf As String
        Dim intFind As Integer = 0
        Dim strKomoku As String
        Dim strNaiyou As String = ""

        '保存ファイルのパス
        strFile = basFile.pAdd_PathFile(strPath2Data, _
                                        basFile.pGetApp2RouteExecuteName & "_" & Me.Name & ".ini")
        If bolGet = basComm.eGetSave.eGet Then
            '------------   保存ファイルからの取り出し
            TxtFolderPut.Text = basFile.pGetPath2DeskTop
            TxtFileExcel.Text = "repFsutil"

            If File.Exists(strFile) = False Then
                Exit Sub
            End If

            'ファイル読み込み
            Dim sR As New StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Try

                Do
                    strBuf = sR.ReadLine
                    ' Same blank-line and end-of-file handling as in GetSaveDriveCheck.
                    If strBuf = "" Then Continue Do

                    '項目毎にデータ分割
                    intFind = InStr(strBuf, ":")

                    '一項目として見る
                    If intFind <= 0 Then
                        Continue Do
                    End If

                    '項目
                    strKomoku = Mid(strBuf, 1, intFind)
                    '内容
                    strNaiyou = Mid(strBuf, intFind + 1)

                    ' The key taken by Mid keeps its trailing colon, so each Case includes it;
                    ' lines with any other key, such as the date header, are ignored.
                    Select Case strKomoku
                        Case "FOLDER_NAME:"
                            Me.TxtFolderSerch.Text = strNaiyou

                        ' An empty saved value is skipped so the default set above stays;
                        ' FOLDER_NAME, by contrast, is taken even when empty.
                        Case "FOLDERPUT:"      '変更はしない
                            If strNaiyou.Length = 0 Then Continue Do

                            TxtFolderPut.Text = strNaiyou

                        Case "FILE_EXCEL:"      '変更はしない
                            If strNaiyou.Length = 0 Then Continue Do

                            TxtFileExcel.Text = strNaiyou
                    End Select

                Loop Until strBuf Is Nothing

                '読み込みストリームのクローズ
                sR.Close()

            Catch ex As Exception
                'ファイルができていないと思う.
            End Try

        Else
            '------------  保存ファイルへのデータ書き出し

            '削除
            If File.Exists(strFile) Then
                'ファイルが存在すればファイルの削除
                Try
                    File.Delete(strFile)

                Catch ex As Exception

                End Try

                ' If the old file could not be deleted, the save is abandoned without a message.
                If File.Exists(strFile) Then Exit Sub

            End If

            Dim sw As New StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Try

                Call sw.WriteLine("------------------------------------------------------")
                ' Informational header; only lines with the three keys below are read back.
                Call sw.WriteLine("# File Make Date:" + VB.Format(VB.Now, "yyyy/MM/dd HH:mm:ss"))
                Call sw.WriteLine("------------------------------------------------------")

                Call sw.WriteLine("FOLDER_NAME:" & TxtFolderSerch.Text)
                Call sw.WriteLine("FILE_EXCEL:" & TxtFileExcel.Text)
                Call sw.WriteLine("FOLDERPUT:" & TxtFolderPut.Text)

                '書き込みストリームのクローズ
                sw.Close()
            Catch ex As Exception

            End Try

        End If


    End Sub

    ''' <summary>
    ''' Lists the report files under the search folder, parses each with AnalyzeFile, and inserts
    ''' files not yet in T_ANALYZE together with their drives into T_ANALYZE_DRIVE. Any exception
    ''' leaves the loop through the Catch, and rows already inserted stay in place.
    ''' </summary>
    Private Function AnalyzeFsutil() As basComm.eRetCode
        Dim RtnVal As basComm.eRetCode = basComm.eRetCode.failed
        Dim strPath2Folder As String = TxtFolderSerch.Text
        Dim infFiles() As basFile.pinfFile = Nothing
        Dim strMsg As String = ""
        Dim dblFileLength As Double = 0
        Dim intCnt As Integer = 0
        Dim intDriveCnt As Integer = 0
        Dim strSql As String = ""
        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand()
        Dim sdr As OleDb.OleDbDataReader = Nothing
        Dim infFile As minfFile = New minfFile()
        Dim infDrive() As minfDrive = Nothing
        Dim bolSave As Boolean = False
        Dim lngInsertAutoID As Long = 0

        '------------
        'パスの存在
        pRetVal = basFile.pChk_Folder(strPath2Folder)
        If pRetVal = basComm.eRetCode.failed Then
            strMsg = "指定のフォルダが存在しませんでした."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return basComm.eRetCode.failed
        End If

        '------------     フォルダ内のファイルの取得
        Try
            basCommForm.pShowMessageLabel(Me, lblMessage, True, "ファイル検索中です...", 3)
            ' Lists the folder's files into infFiles with their dates; the txt argument and the
            ' flags are passed to basFile.pGetPath2FileListNet, and a failed result is treated as
            ' no files found.
            pRetVal = basFile.pGetPath2FileListNet(strPath2Folder, infFiles, dblFileLength, False, "txt", False, True, Nothing, Date.MinValue, "")
            If pRetVal = basComm.eRetCode.failed Then
                strMsg = "対象ファイルが存在しませんでした."
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else

                ' One command object serves every query below, with its text and parameters reset
                ' before each use.
                cmd.Connection = mDBConn

                ' Value is set to the index of the file about to be processed, so it runs 0 to 9
                ' for 10 files against a Maximum of 10.
                objProgressBar.Value = 0
                objProgressBar.Minimum = 0
                objProgressBar.Maximum = infFiles.Count()
                objProgressBar.Visible = True
                For intCnt = 0 To infFiles.Count() - 1
                    Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "調査中です...", 3)
                    objProgressBar.Value = intCnt
                    ' DoEvents repaints the label and the bar; it also lets clicks through, which
                    ' the busy flag set by the caller turns away.
                    Application.DoEvents()

                    bolSave = False

                    '--------   テキスト解析
                    pRetVal = AnalyzeFile(infFiles(intCnt).FullName, infFile, infDrive)
                    ' A file with no drive section, or one that could not be read, is skipped
                    ' without touching the database.
                    If pRetVal = basComm.eRetCode.failed Then
                        Continue For
                    End If
                    ' The dates come from the file listing, not from the report text; AnalyzeFile
                    ' does not set them.
                    infFile.datCreate = infFiles(intCnt).DateCreate      'ここで上書き
                    infFile.datWrite = infFiles(intCnt).DateWrite        'ここで上書き

                    '意外と使われてしまう.
                    infFile.strFileFull = infFile.strFileFull.Replace("'", "’")      'ファイル・フォルダにあったら置換
                    ' Single quotes in the name or folder are replaced by a full-width quote
                    ' before storage. The duplicate check and the AUTO_ID lookup below use the
                    ' replaced FileFull as well, so they match what was stored.
                    infFile.strFolder = infFile.strFolder.Replace("'", "’")          'ファイル・フォルダにあったら置換

                    '--------    DB内にないときのみ登録する.
                    strSql = "Select * FROM T_ANALYZE"
                    ' The duplicate check is by full path only: running again on the same folder
                    ' skips every file imported before, even if its content has changed.
                    strSql = strSql & " Where " & "FileFull = ? "
                    cmd.CommandText = strSql
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("?", infFile.strFileFull)
                    sdr = cmd.ExecuteReader()
                    If sdr.HasRows = False Then
                        bolSave = True
                    Else
                        bolSave = False
                    End If
                    sdr.Close()

                    If bolSave = False Then       '登録済みなら次のデータに
                        Continue For
                    End If

                    'テキスト解析でエラーなく取り込めたら
                    '取り込みのための予備調査を通っているのなら
                    If infFile.bolEffective = True Then
                        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "保存中です...", 3)

                        '----------ヘッダー部の保存
                        strSql = " InSert Into " & "T_ANALYZE ( "
                        ' Text columns go in as positional ? parameters, which OleDb binds in the
                        ' order they are added, so the AddWithValue calls below must follow this
                        ' column order.
                        strSql = strSql & "  FileName"
                        strSql = strSql & " ,FolderName"
                        strSql = strSql & " ,FileFull"
                        strSql = strSql & " ,ComputerName"
                        strSql = strSql & " ,FileCreateDate"
                        strSql = strSql & " ,FileUpdateDate"
                        strSql = strSql & " ) Values ("
                        strSql = strSql & "  ?"
                        strSql = strSql & " ,?"
                        strSql = strSql & " ,?"
                        strSql = strSql & " ,?"
                        ' Dates are written into the SQL text as quoted literals in yyyy/MM/dd
                        ' HH:mm:ss form rather than as parameters.
                        strSql = strSql & " ,'" & VB.Format(infFile.datCreate, "yyyy/MM/dd HH:mm:ss") & "'"
                        strSql = strSql & " ,'" & VB.Format(infFile.datWrite, "yyyy/MM/dd HH:mm:ss") & "'"
                        strSql = strSql & " ) "
                        cmd.CommandText = strSql
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("?", infFile.strFileNm)
                        cmd.Parameters.AddWithValue("?", infFile.strFolder)
                        cmd.Parameters.AddWithValue("?", infFile.strFileFull)
                        cmd.Parameters.AddWithValue("?", infFile.strComputerName)
                        cmd.ExecuteNonQuery()


                        ' The new row's AUTO_ID is found again by FileFull, which the duplicate
                        ' check above keeps unique among rows inserted by this method.
                        strSql = "Select AUTO_ID FROM T_ANALYZE"
                        strSql = strSql & " Where " & "FileFull = ? "
                        cmd.CommandText = strSql
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("?", infFile.strFileFull)
                        sdr = cmd.ExecuteReader()
                        If sdr.HasRows = False Then
                            lngInsertAutoID = -1
                        Else
                            sdr.Read()
                            lngInsertAutoID = CLng(basComm.pIn2Number(sdr.Item("AUTO_ID")))
                        End If
                        sdr.Close()
                        ' Without an id the drive rows cannot be linked to their header, so this
                        ' file's drives are skipped.
                        If lngInsertAutoID = -1 Then
                            Continue For
                        End If

                        ' One T_ANALYZE_DRIVE row per parsed drive; on success AnalyzeFile returns
                        ' exactly one array element per drive header found.
                        For intDriveCnt = 0 To infDrive.Length - 1
                            strSql = " InSert Into " & "T_ANALYZE_DRIVE ( "
                            strSql = strSql & "  AUTO_ID"
                            strSql = strSql & " ,DriveName"
                            strSql = strSql & " ,ComputerName"
                            strSql = strSql & " ,SpaceNum"
                            strSql = strSql & " ,FreeNum"
                            strSql = strSql & " ,FileName"
                            strSql = strSql & " ,FileCreateDate"
                            strSql = strSql & " ,FileUpdateDate"
                            strSql = strSql & " ,SpaceNumGB"
                            strSql = strSql & " ,FreeNumGB"
                            strSql = strSql & " ) Values ("
                            ' The id and the numbers are concatenated into the SQL text; only
                            ' DriveName, ComputerName and FileName are parameters, bound in that
                            ' order.
                            strSql = strSql & "   " & lngInsertAutoID.ToString
                            strSql = strSql & " ,?"
                            strSql = strSql & " ,?"
                            strSql = strSql & " , " & infDrive(intDriveCnt).lngTotal.ToString
                            strSql = strSql & " , " & infDrive(intDriveCnt).lngFree.ToString
                            strSql = strSql & " ,?"
                            strSql = strSql & " ,'" & VB.Format(infFile.datCreate, "yyyy/MM/dd HH:mm:ss") & "'"
                            strSql = strSql & " ,'" & VB.Format(infFile.datWrite, "yyyy/MM/dd HH:mm:ss") & "'"
                            ' The GB figures divide the byte counts by 1024^3 (1073741824) as
                            ' Double, e.g. 500000000000 bytes gives about 465.66.
                            strSql = strSql & " , " & (infDrive(intDriveCnt).lngTotal / (1024 * 1024 * 1024)).ToString
                            strSql = strSql & " , " & (infDrive(intDriveCnt).lngFree / (1024 * 1024 * 1024)).ToString
                            strSql = strSql & " ) "
                            cmd.CommandText = strSql
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("?", infDrive(intDriveCnt).strDriveName)
                            cmd.Parameters.AddWithValue("?", infFile.strComputerName)
                            cmd.Parameters.AddWithValue("?", infFile.strFileNm)
                            cmd.ExecuteNonQuery()

                        Next

                    End If

                Next
            End If
        Catch ex As Exception
            ' Any exception in listing, parsing or SQL ends the run here; rows already inserted
            ' remain.
            strMsg = "AnalyzeFsutil.でエラーがありました."
            strMsg = strMsg & vbCrLf & " " & ex.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."

            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        ' The finishing text stays on the label; the caller hides it after this method returns.
        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "終了処理中です...", 3)
        objProgressBar.Value = 0
        objProgressBar.Visible = False

        Return RtnVal
    End Function

    ''' <summary>
    ''' Parses one report in Shift-JIS. After the SERVER_NAME line, each line holding both the drive
    ''' mark and the drive word starts a drive entry, which then takes the first free-bytes line and
    ''' the first total-bytes line that follow. The result is ok only when at least one drive entry
    ''' was started, and bolEffective records whether the computer-name line was seen.
    ''' </summary>
    Private Function AnalyzeFile(ByVal strFileFull As String, ByRef rFile As minfFile, ByRef rDrive() As minfDrive) As basComm.eRetCode
        Dim RtnVal As basComm.eRetCode = basComm.eRetCode.failed
        Dim sr As StreamReader = Nothing
        Dim bolOpen As Boolean = False
        Dim strMsg As String = ""
        Dim strBuf As String = ""

        Dim bolKeyName As Boolean = False
        Dim strTargetKey As String = ""
        Dim intDriveCnt As Integer = -1
        Dim bolFreeLine As Boolean = False
        Dim bolTotalLine As Boolean = False

        ' The path parts are set before reading, so they are filled even when the file cannot be
        ' opened.
        rFile.bolEffective = False
        rFile.strFileFull = strFileFull
        rFile.strFileNm = basFile.pGetFilePathName2FileNameNet(strFileFull)
        rFile.strFolder = basFile.pGetFilePathName2PathNameNet(strFileFull)

        ' Starts with one empty element; the first drive header reuses index 0 through ReDim
        ' Preserve (0), so on success the length equals the drive count.
        ReDim rDrive(0)
        Try
            sr = New StreamReader(strFileFull, System.Text.Encoding.GetEncoding("Shift-JIS"))
            bolOpen = True

            Do
                strBuf = sr.ReadLine
                ' As in the settings readers, this also catches the end of the file, where strBuf
                ' is Nothing and the Loop Until test ends the loop before Trim is reached.
                If strBuf = "" Then Continue Do

                strBuf = strBuf.Trim()

                ' Example: SERVER_NAME : PC01 loses the key and the colon, leaving PC01 after
                ' Trim. A later line with the same key would overwrite the name.
                If strBuf.IndexOf(mMSG_KEY_NAME) > -1 Then
                    strBuf = strBuf.Replace(mMSG_KEY_NAME, "")
                    strBuf = strBuf.Replace(mMSG_KEY_KUGI, "")

                    rFile.strComputerName = strBuf.Trim()
                    bolKeyName = True
                End If

                ' Lines before the computer-name line are ignored entirely, so a file without it
                ' yields no drives and returns failed.
                If bolKeyName = True Then
                    If strBuf.IndexOf(mMSG_KEY_DRIVE_MARK) > -1 Then
                        If strBuf.IndexOf(mMSG_KEY_DRIVE) > -1 Then
                            ' For the header the batch writes for drive C, removing the mark and
                            ' then the drive word leaves C as the drive name.
                            strTargetKey = strBuf.Replace(mMSG_KEY_DRIVE_MARK, "").Trim()
                            strTargetKey = strTargetKey.Replace(mMSG_KEY_DRIVE, "").Trim()

                            '----------- キーオブジェクトの追加
                            intDriveCnt = intDriveCnt + 1
                            ReDim Preserve rDrive(intDriveCnt)
                            rDrive(intDriveCnt).strDriveName = strTargetKey
                            rDrive(intDriveCnt).lngFree = 0
                            rDrive(intDriveCnt).lngTotal = 0
                            ' Clearing both flags lets the new drive take its own free and total
                            ' lines.
                            bolFreeLine = False
                            bolTotalLine = False
                        End If

                    End If

                    ' Size lines are read only once a drive entry exists, and only the first
                    ' matching line of each kind counts for each drive.
                    If intDriveCnt > -1 Then
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''
                        ''   先頭から一致した場所　かつ　未処理
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''
                        If strBuf.IndexOf(mMSG_KEY_FREE) = 0 And bolFreeLine = False Then
                            ' Example: a line of the free key followed by : 123456789 becomes
                            ' 123456789 after the key and the colon are removed, and CLng of
                            ' pIn2Number's result is stored as lngFree.
                            strTargetKey = strBuf.Replace(mMSG_KEY_FREE, "").Trim()
                            strTargetKey = strTargetKey.Replace(mMSG_KEY_KUGI, "").Trim()
                            rDrive(intDriveCnt).lngFree = CLng(basComm.pIn2Number(strTargetKey))
                            bolFreeLine = True
                        End If

                        '''''''''''''''''''''''''''''''''''''''''''''''''''''
                        ''   先頭から一致した場所　かつ　未処理
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''
                        If strBuf.IndexOf(mMSG_KEY_TOTAL) = 0 And bolTotalLine = False Then
                            strTargetKey = strBuf.Replace(mMSG_KEY_TOTAL, "").Trim()
                            strTargetKey = strTargetKey.Replace(mMSG_KEY_KUGI, "").Trim()
                            rDrive(intDriveCnt).lngTotal = CLng(basComm.pIn2Number(strTargetKey))
                            bolTotalLine = True
                        End If


                    End If

                End If

            Loop Until strBuf Is Nothing

            ' Success depends only on a drive header being found; a drive whose size lines are
            ' missing still counts, with 0 bytes.
            If intDriveCnt > -1 Then
                RtnVal = basComm.eRetCode.ok
            End If

        Catch ex As Exception
            strMsg = "AnalyzeFile.でエラーがありました."
            strMsg = strMsg & vbCrLf & " " & ex.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."

            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        'ファイル・プロセスへの干渉の解除
        If bolOpen = True Then
            ' Closed after the Try, so the file is released whether or not parsing failed.
            Call sr.Close()
            Call sr.Dispose()
        End If
        ' Set even when parsing failed part-way, from whether the computer-name line had been
        ' reached by then.
        rFile.bolEffective = bolKeyName

        Return RtnVal
    End Function

    ''' <summary>
    ''' Ensures the database is in the Setting folder under the application path and opens mDBConn
    ''' on it. A copy found only in the application folder is moved there first, and rMsg carries
    ''' the text to show on failure.
    ''' </summary>
    Private Function mMDBConnect(Optional ByRef rMsg As String = "") As basComm.eRetCode
        Dim strPath As String = ""
        Dim strPathTo As String = ""
        Dim strPathFile As String = ""
        Dim strPathFileTo As String = ""
        Dim bolReady As Boolean = False
        Dim RtnVal As basComm.eRetCode = basComm.eRetCode.failed

        strPath = basFile.pGetAppPath()
        strPathFile = basFile.pAdd_PathFileNet(strPath, mFILE_MDB)

        strPathTo = pGetPathSetting()
        bolReady = False
        strPathFileTo = basFile.pAdd_PathFileNet(strPathTo, mFILE_MDB)

        ' When the file is missing from the Setting folder, this first message stays unless a
        ' connect attempt later replaces it.
        pRetVal = basFile.pChk_File(strPathFileTo)
        If pRetVal = basComm.eRetCode.failed Then
            rMsg = "指定のファイルが存在していません."
            rMsg = rMsg & vbCrLf & "管理者に連絡してください."

            pRetVal = basFile.pChk_File(strPathFile)
            If pRetVal = basComm.eRetCode.failed Then
            Else
                'フォルダの作成
                Call basFile.pCreateFolder(strPathTo)
                ' The target folder is created before pFileMove transfers the file; the check
                ' below confirms that it arrived.
                Call basFile.pFileMove(strPathFile, strPathFileTo)

                pRetVal = basFile.pChk_File(strPathFileTo)
                If pRetVal = basComm.eRetCode.failed Then
                Else
                    bolReady = True
                End If
            End If

        Else
            bolReady = True
        End If

        If bolReady = True Then
            ' A failed open replaces rMsg with the connect-failure text; only a successful open
            ' makes the result ok.
            pRetVal = basAccessDB.pOLEDBConnectDB(strPathFileTo, mDBConn, "", "", False)
            If pRetVal = basComm.eRetCode.failed Then
                rMsg = "データベースに接続できませんでした."
                rMsg = rMsg & vbCrLf & "管理者に連絡してください."
            Else
                RtnVal = basComm.eRetCode.ok
            End If
        End If

        Return RtnVal
    End Function

    ''' <summary>
    ''' Public helper giving the Setting folder under the application path; mMDBConnect joins the
    ''' database file name to it.
    ''' </summary>
    Public Function pGetPathSetting() As String
        Dim strPath As String = ""

        strPath = basFile.pAdd_PathFile(basFile.pGetAppPath(), mFILE_PATH_SETTING)

        Return strPath
    End Function

    ''' <summary>
    ''' Builds a two-sheet workbook from T_ANALYZE_DRIVE through Excel COM. One sheet lists every
    ''' drive row sorted by computer, drive and file, and the other is a crosstab of free GB per
    ''' drive with a difference row under each computer that has two or more reports. Once the
    ''' workbook exists it is saved even if building fails part-way, then Excel is quit and the file
    ''' opened.
    ''' </summary>
    Private Function PutExcel() As basComm.eRetCode
        Dim RtnVal As basComm.eRetCode = basComm.eRetCode.failed
        Dim strFolderPut As String = TxtFolderPut.Text
        Dim strFileExcel As String = TxtFileExcel.Text
        Dim bolError As Boolean = False
        Dim strMsg As String = ""
        Dim bolOpen As Boolean = False
        Dim bolExcel As Boolean = False

        Dim app As Excel.Application = Nothing
        Dim ws As Excel.Worksheet = Nothing

        Dim strSql As String = ""
        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand()
        Dim sdr As OleDb.OleDbDataReader = Nothing
        Dim intCntAll As Integer = 0
        Dim intColCnt As Integer = 0
        Dim strExcelCol As String = ""
        Dim strExcelCol2 As String = ""
        Dim intRow As Integer = 0
        Dim intCol As Integer = 0
        Dim sglColumnWidth As Single = 0
        Dim strHold As String = ""
        Dim strKeyComputer As String = ""
        Dim intComputerRowCnt As Integer = 0

        pRetVal = basComm.eRetCode.failed

        ' Adds .xlsx when the name does not already contain it anywhere, ignoring case: repFsutil
        ' becomes repFsutil.xlsx, while Report.XLSX is kept as it is.
        If strFileExcel.ToLower.IndexOf(".xlsx") = -1 Then
            strFileExcel = strFileExcel & ".xlsx"
        End If

        strFileExcel = basFile.pAdd_PathFileNet(strFolderPut, strFileExcel)

        pRetVal = basFile.pChk_File(strFileExcel)
        If pRetVal = basComm.eRetCode.failed Then

        Else
            ' An existing output file is deleted first; if that fails, nothing is built.
            pRetVal = basFile.pFileDelete(strFileExcel, "")
            If pRetVal = basComm.eRetCode.failed Then
                strMsg = "出力先ファイルが使用中です."
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                bolError = True
            Else

            End If

        End If


        If bolError = True Then Exit Function
        Try

            cmd.Connection = mDBConn

            ' Counts the drive rows first, so an empty table stops before Excel is started and the
            ' progress bar gets its range.
            strSql = "Select "
            strSql = strSql & " COUNT(AUTO_ID) as 件数"
            strSql = strSql & " From T_ANALYZE_DRIVE"
            cmd.CommandText = strSql
            sdr = cmd.ExecuteReader()
            If sdr.HasRows = False Then
                intCntAll = 0
            Else
                sdr.Read()
                intCntAll = CInt(basComm.pIn2Number(sdr.Item("件数")))
            End If
            sdr.Close()

            If intCntAll = 0 Then
                strMsg = "調査結果が存在しません."
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            '''''''''''''''''''''''''''''''''''''''''''
            ''
            ''   Excelファイル
            ''
            '''''''''''''''''''''''''''''''''''''''''''
            app = New Excel.Application()
            bolExcel = True
            ' Alerts, screen updates and recalculation are switched off while building;
            ' recalculation is switched back on before saving.
            app.DisplayAlerts = False
            app.ScreenUpdating = False
            app.Visible = False
            app.Workbooks.Add()
            app.Calculation = Excel.XlCalculation.xlCalculationManual      ' 再計算を行わない
            ' From here the workbook exists, so the cleanup below saves and closes it even after
            ' an error.
            bolOpen = True

            '---------------------------------------------------------------------------
            '       ～＊＊＊＊＊＊＊＊＊＊～
            '       調査結果の設定
            '---------------------------------------------------------------------------
            ws = app.ActiveSheet
            ws.Name = "総容量・空き容量一覧"

            objProgressBar.Visible = True
            objProgressBar.Minimum = 0
            ' The header row shifts the data down one row, so the last record sets Value to the
            ' count plus 1, e.g. 4 for 3 records.
            objProgressBar.Maximum = intCntAll + 1
            objProgressBar.Value = 0
            '----------------------------------------------------------------------
            ''''''''   元のデータ
            '----------------------------------------------------------------------
            strSql = "Select "
            ' Seven columns, A to G: computer, drive, total, free, used (total minus free), file
            ' name and creation date; the column letters used below depend on this order.
            strSql = strSql & " ComputerName as コンピュータ名"
            strSql = strSql & ",DriveName as    ドライブ名"
            strSql = strSql & ",SpaceNumGB as   [総 容 量(GB)]"
            strSql = strSql & ",FreeNumGB as    [空き容量(GB)]"
            strSql = strSql & ",(SpaceNumGB - FreeNumGB) as   [使 用 量(GB)]"
            strSql = strSql & ",FileName as     ファイル名"
            strSql = strSql & ",FileCreateDate as ファイル作成日"
            strSql = strSql & " From T_ANALYZE_DRIVE"
            strSql = strSql & " Order By ComputerName,DriveName,FileName,FileCreateDate"

            cmd.CommandText = strSql
            sdr = cmd.ExecuteReader()
            If sdr.HasRows = False Then

            Else
                Do While sdr.Read()
                    ' intRow is the sheet row. The first record writes the field names to row 1
                    ' and itself to row 2, and each later record goes one row further down.
                    intRow = intRow + 1
                    objProgressBar.Value = intRow

                    '''''''''''''''''''''''''''''''''''''''''
                    ''  項目設定
                    '''''''''''''''''''''''''''''''''''''''''
                    If intRow = 1 Then
                        ' strExcelCol comes from the field count and is the right edge of every
                        ' row range below.
                        intColCnt = sdr.FieldCount
                        strExcelCol = basExcel.pGetExcelColNo2ColName(intColCnt)

                        For intFld As Integer = 0 To sdr.FieldCount - 1
                            intCol = intFld + 1
                            ws.Cells(intRow, intCol).value = sdr.GetName(intFld)

                        Next
                        intRow = intRow + 1
                    End If


                    '''''''''''''''''''''''''''''''''''''''''
                    '内部データ１行ごと
                    '''''''''''''''''''''''''''''''''''''''''
                    For intFld As Integer = 0 To sdr.FieldCount - 1
                        intCol = intFld + 1
                        ws.Cells(intRow, intCol).value = sdr.Item(intFld).ToString
                    Next

                    ' Rows whose total in column C reads as 0 are shaded grey from A to the last
                    ' column, e.g. drives stored with 0 because their size lines were missing.
                    If basComm.pIn2Number(ws.Range("C" & intRow.ToString).Value) = 0 Then
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        ''見出し行の色づけ
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        ws.Range("A" & intRow.ToString & ":" & strExcelCol & intRow.ToString).Select()
                        ''-------------   全体に対する色づけ
                        With app.Selection.Interior
                            .Pattern = basExcel.xlSolid
                            .PatternColorIndex = basExcel.xlAutomatic
                            .Color = RGB(221, 221, 221) '選択セルの色わけ
                            .TintAndShade = 0
                            .PatternTintAndShade = 0
                        End With

                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        ''--------   文字
                        With app.Selection.Font
                            .Color = System.Drawing.Color.Black.ToArgb()
                            .TintAndShade = 0
                        End With

                    End If

                Loop

            End If
            sdr.Close()

            '---------------------------------------------------------------------------
            '       ～＊＊＊＊＊＊＊＊＊＊～
            '       書式設定１
            '---------------------------------------------------------------------------
            ws.Columns("C:C").Select()
            app.Selection.NumberFormatLocal = "yyyy/mm/dd"

            '----------------------------   //////// 全体の選択
            ws.Columns("C:E").Select()
            ' Columns C to E hold total, free and used GB and get two decimals.
            app.Selection.NumberFormatLocal = "#,##0.00"


            ' Each column is auto-fitted and then capped: an autofit width above 60 is cut to 30,
            ' so long paths or file names do not widen the sheet too far.
            For intCol = 0 To intColCnt - 1
                ws.Columns(intCol + 1).select()

                ws.Columns(intCol + 1).EntireColumn.AutoFit()

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''   幅が60を超えていれば30に設定する.
                ''   文字数が比較的に多いことによる場合
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                sglColumnWidth = CSng(app.Selection.ColumnWidth)
                If sglColumnWidth > 60 Then
                    app.Selection.ColumnWidth = 30
                End If
            Next

            ''''''''全体の幅の設定
            app.Cells.Select()

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''   フォントの変更
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            With app.Selection.Font
                .Size = 10
            End With

            '----------------------------   //////// 全体の行の高さ設定
            app.Selection.RowHeight = 15

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''   シートの装飾 行
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ws.Range("A1:" & strExcelCol & "1").Select()
            ''''''''''''''''''''''''''''
            '   項目行の色付け
            ''''''''''''''''''''''''''''
            basExcel.pDrawBackTitleColorLiteGreen(app)     '行の背景色の設定
            ' These basExcel helpers receive only app, so the Select just before them decides
            ' which cells they work on: here the header row from A1 to the last column.
            basExcel.pSelectionCenter(app)        'センタリング
            basExcel.pSelectionAutoFilter(app)        '自動フィルター

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''   シートの装飾 全体
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ws.Range("A1:" & strExcelCol & intRow.ToString).Select()
            ' Borders are drawn over the header and all data rows, up to the final intRow.
            basExcel.pDrawBoxLine(app)     '罫線を引く

            ''----------------------------   //////// ウィンドウの固定
            basExcel.pFreezePanes(app, ws, "B2")

            ws.Range("A2").Select()

            ''' シートの追加
            app.ActiveWorkbook.Sheets.Add()
            ' Sheets.Add inserts the new sheet before the active one and activates it, so ws now
            ' refers to the second report sheet, which is placed first in the workbook.
            ws = app.ActiveSheet
            ws.Name = "空き容量・推移"

            '---------------------------------------------------------------------------
            '       ～＊＊＊＊＊＊＊＊＊＊～
            '       調査結果の設定
            '---------------------------------------------------------------------------
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '''
            '''   合計の出力
            '''
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            strSql = " TRANSFORM Min(t.[FreeNumGB]) AS 空き容量GB"
            ' Access crosstab: one row per computer, file and file creation date, and one column
            ' per distinct DriveName holding the Min of FreeNumGB, left empty where a report lacks
            ' that drive. The three row headings fill columns A to C, and the drive columns start
            ' at D.
            strSql = strSql & " Select "
            strSql = strSql & " t.[ComputerName] as コンピュータ名"
            strSql = strSql & " , t.FileName     as ファイル名"
            strSql = strSql & " , t.FileCreateDate as ファイル作成日"
            strSql = strSql & " From T_ANALYZE_DRIVE As t"
            strSql = strSql & " Group By t.[ComputerName], t.FileName, t.FileCreateDate "
            strSql = strSql & " PIVOT t.[DriveName]"

            cmd.CommandText = strSql
            sdr = cmd.ExecuteReader()
            If sdr.HasRows = False Then

            Else
                ' Row counting restarts for this sheet, with the same header handling as on the
                ' first sheet.
                intRow = 0
                Do While sdr.Read()
                    intRow = intRow + 1

                    If intRow = 1 Then
                        intColCnt = sdr.FieldCount
                        strExcelCol = basExcel.pGetExcelColNo2ColName(intColCnt)

                        For intFld As Integer = 0 To sdr.FieldCount - 1
                            intCol = intFld + 1
                            ws.Cells(intRow, intCol).value = sdr.GetName(intFld)

                        Next
                        intRow = intRow + 1
                    End If

                    ' strHold keeps the previous record's computer and intComputerRowCnt the
                    ' number of rows written for it; a change of computer closes the previous
                    ' group.
                    strKeyComputer = basComm.pIn2String(sdr.Item("コンピュータ名"), False, "", False)

                    If strHold.Length = 0 Then
                    Else
                        If strKeyComputer = strHold Then
                        Else
                            ' A difference row is added only for groups of two or more rows.
                            ' Example: one computer fills rows 2 and 3, and the next computer's
                            ' first record arrives with intRow 4; row 4 gets =+D3 - D2 in each
                            ' drive column, and the new computer moves down to row 5.
                            If intComputerRowCnt > 1 Then
                                ws.Range("A" & intRow.ToString).Value = strHold
                                ws.Range("C" & intRow.ToString).Value = "増減 (直近 - 前回)"
                                ' Runs from column 4 (D) to the field count, that is, over every
                                ' drive column.
                                For intCol = 4 To sdr.FieldCount

                                    strExcelCol2 = basExcel.pGetExcelColNo2ColName(intCol)
                                    ws.Cells(intRow, intCol).Formula = _
                                       "=+" & strExcelCol2 & CStr(intRow - 1) & " - " & _
                                       strExcelCol2 & CStr(intRow - 2)
                                Next

                                '---------------------------------------------------------------------------
                                '       ～＊＊＊＊＊＊＊＊＊＊～
                                '       書式設定２
                                '---------------------------------------------------------------------------
                                'センタリング
                                ws.Range("C:C").Select()
                                With app.Selection
                                    .HorizontalAlignment = basExcel.xlCenter
                                    .VerticalAlignment = basExcel.xlCenter
                                End With

                                ' Shades the difference row light yellow from A to the last
                                ' column.
                                ws.Range("A" & intRow.ToString & ":" & strExcelCol & intRow.ToString).Select()

                                'Interior
                                With app.Selection.Interior
                                    .Pattern = basExcel.xlSolid
                                    .PatternColorIndex = basExcel.xlAutomatic
                                    .Color = RGB(255, 255, 204)
                                    .TintAndShade = 0
                                    .PatternTintAndShade = 0
                                End With

                                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                ''--------   文字
                                With app.Selection.Font
                                    .Color = System.Drawing.Color.Black.ToArgb()
                                    .TintAndShade = 0
                                End With

                            End If

                            ' The row also advances for single-row groups, which are then followed
                            ' by a blank row instead of a difference row.
                            intRow = intRow + 1

                            ' Reset to 0 here; the increment below then counts the new computer's
                            ' first record as 1.
                            intComputerRowCnt = 0
                        End If
                    End If


                    intComputerRowCnt = intComputerRowCnt + 1

                    '''''''''''''''''''''''''''''''''''''''''
                    '内部データ１行ごと
                    '''''''''''''''''''''''''''''''''''''''''
                    For intFld As Integer = 0 To sdr.FieldCount - 1
                        intCol = intFld + 1
                        ws.Cells(intRow, intCol).value = sdr.Item(intFld).ToString
                    Next

                    strHold = strKeyComputer

                Loop
                ' After the last record the next row takes the final group's difference row, built
                ' the same way as inside the loop.
                intRow = intRow + 1

                If intComputerRowCnt > 1 Then
                    ws.Range("A" & intRow.ToString).Value = strHold
                    ws.Range("C" & intRow.ToString).Value = "増減 (直近 - 前回)"
                    For intCol = 4 To sdr.FieldCount

                        strExcelCol2 = basExcel.pGetExcelColNo2ColName(intCol)
                        ws.Cells(intRow, intCol).Formula = _
                           "=+" & strExcelCol2 & CStr(intRow - 1) & " - " & _
                           strExcelCol2 & CStr(intRow - 2)

                    Next

                    '---------------------------------------------------------------------------
                    '       ～＊＊＊＊＊＊＊＊＊＊～
                    '       書式設定２
                    '---------------------------------------------------------------------------
                    'センタリング
                    ws.Range("C:C").Select()
                    With app.Selection
                        .HorizontalAlignment = basExcel.xlCenter
                        .VerticalAlignment = basExcel.xlCenter
                    End With

                    ws.Range("A" & intRow.ToString & ":" & strExcelCol & intRow.ToString).Select()

                    'Interior
                    With app.Selection.Interior
                        .Pattern = basExcel.xlSolid
                        .PatternColorIndex = basExcel.xlAutomatic
                        .Color = RGB(255, 255, 204)
                        .TintAndShade = 0
                        .PatternTintAndShade = 0
                    End With

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ''--------   文字
                    With app.Selection.Font
                        .Color = System.Drawing.Color.Black.ToArgb()
                        .TintAndShade = 0
                    End With

                End If

            End If

            sdr.Close()

            '---------------------------------------------------------------------------
            '       ～＊＊＊＊＊＊＊＊＊＊～
            '       書式設定１
            '---------------------------------------------------------------------------
            ws.Columns("C:C").Select()
            app.Selection.NumberFormatLocal = "yyyy/mm/dd"

            '----------------------------   //////// 全体の選択
            ws.Columns("D:" & strExcelCol).Select()
            ' Drive columns D onward hold GB with two decimals; only A to C are auto-fitted, and
            ' the drive columns get a fixed width of 6.7.
            app.Selection.NumberFormatLocal = "#,##0.00"

            For intCol = 0 To 2
                ws.Columns(intCol + 1).select()

                ws.Columns(intCol + 1).EntireColumn.AutoFit()

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''   幅が60を超えていれば30に設定する.
                ''   文字数が比較的に多いことによる場合
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                sglColumnWidth = CSng(app.Selection.ColumnWidth)
                If sglColumnWidth > 60 Then
                    app.Selection.ColumnWidth = 30
                End If
            Next

            ws.Columns("D:" & strExcelCol).Select()
            app.Selection.ColumnWidth = 6.7

            ''''''''全体の幅の設定
            app.Cells.Select()

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''   フォントの変更
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            With app.Selection.Font
                .Size = 10
            End With

            '----------------------------   //////// 全体の行の高さ設定
            app.Selection.RowHeight = 15

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''   シートの装飾 行
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ws.Range("A1:" & strExcelCol & "1").Select()
            ''''''''''''''''''''''''''''
            '   項目行の色付け
            ''''''''''''''''''''''''''''
            basExcel.pDrawBackTitleColorLiteGreen(app)     '行の背景色の設定
            basExcel.pSelectionCenter(app)        'センタリング
            basExcel.pSelectionAutoFilter(app)        '自動フィルター

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''   シートの装飾 全体
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ws.Range("A1:" & strExcelCol & intRow.ToString).Select()
            basExcel.pDrawBoxLine(app)     '罫線を引く

            ''----------------------------   //////// ウィンドウの固定
            basExcel.pFreezePanes(app, ws, "B2")

            ws.Range("A1").Select()

            ' Inserting a row above row 1 pushes the whole table down, and the unit label goes
            ' into the new top row above the last drive column.
            app.Selection.EntireRow.Insert()
            ws.Range(strExcelCol & "1").Value = "単位:GB"


            ws.Range("A2").Select()

            ' ok is set only when both sheets were built; a failed save below turns it back to
            ' failed.
            RtnVal = basComm.eRetCode.ok
        Catch ex As Exception
            strMsg = "PutExcel.で処理エラーがありました."
            strMsg = strMsg & vbCrLf & " " & ex.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."

            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        'アプリケーション・プロセスへの干渉の解除
        If bolExcel = True Then
            ' Runs after the Try whether it succeeded or not, so a partly filled workbook is still
            ' saved to strFileExcel.
            If bolOpen = True Then
                ' Automatic calculation is restored before SaveAs, so the workbook is saved with
                ' calculation switched back on.
                app.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                Try
                    app.ActiveWorkbook.SaveAs(strFileExcel)
                Catch ex As Exception
                    RtnVal = basComm.eRetCode.failed
                    strMsg = "PutExcel.で処理エラーがありました."
                    strMsg = strMsg & vbCrLf & " " & ex.Message
                    strMsg = strMsg & vbCrLf & "のエラーがありました."

                    MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
                app.ActiveWorkbook.Close()
                bolOpen = False
            End If
            app.DisplayAlerts = True
            app.Visible = False
            app.ScreenUpdating = True
            ' The hidden Excel instance is asked to quit and the reference is cleared before the
            ' saved file is opened separately.
            app.Quit()
            app = Nothing
            bolExcel = False

            '-----------  Excelファイルを開く
            pRetVal = basFile.pChk_File(strFileExcel)
            ' The file is opened through pOpenExplorer only if SaveAs actually produced it.
            If pRetVal = basComm.eRetCode.failed Then
            Else
                strMsg = "Excel.を開きます."
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Call basFile.pOpenExplorer(strFileExcel)
            End If
        End If

        objProgressBar.Visible = False

        Return RtnVal
    End Function

    'バッチファイル(サンプル)の作成
    Private Sub putBatFileSample()
        ' Writes a sample batch to the desktop whose output holds the lines AnalyzeFile looks for:
        ' a SERVER_NAME line, then for each checked drive a header with the mark, the letter and
        ' the drive word, followed by the fsutil volume diskfree output. The name ends in .txt,
        ' and an existing sample is never overwritten.
        Dim strPath As String = basFile.pGetPath2DeskTop()
        Dim strFile As String = "infoFsutil.bat.txt"
        Dim strMsg As String = ""
        Dim intCnt As Integer = 0
        Dim strDrive As String = ""

        Try

            strFile = basFile.pAdd_PathFileNet(strPath, strFile)

            pRetVal = basFile.pChk_File(strFile)
            If pRetVal = basComm.eRetCode.ok Then
                strMsg = "サンプルファイルが既に存在します."
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Exit Sub
            End If

            'ファイル書き込み
            Dim sw As New StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

            ' Switches to the batch file's own folder, so the report files are created next to it.
            Call sw.WriteLine("cd /d %~dp0")
            Call sw.WriteLine("ECHO OFF")
            Call sw.WriteLine("CLS")
            Call sw.WriteLine("")
            ' Removes the slashes from %DATE% for use in file names; YYYYMM takes its first six
            ' characters.
            Call sw.WriteLine("set YYYYMMDD=%DATE:/=%")
            Call sw.WriteLine("set YYYYMM=%YYYYMMDD:~0,6%")
            Call sw.WriteLine("")
            Call sw.WriteLine("set MSG=SERVER_INFO")
            ' The disk report is named SERVER_INFO_<computer>_DISK_<date>.txt; files like this are
            ' what the Analyze button reads from the search folder.
            Call sw.WriteLine("set PUT_FILE_DISK=%MSG%_%COMPUTERNAME%_DISK_%YYYYMMDD%.txt")
            Call sw.WriteLine("REM 共有サーバーに複写するときはREMを削除する.")
            Call sw.WriteLine("REM 共有サーバーにフォルダ名を変更する.")
            Call sw.WriteLine("REM set COPY_TO=\\<servername>\log$\")
            Call sw.WriteLine("")
            Call sw.WriteLine("")
            Call sw.WriteLine("")

            ' The single > creates or overwrites the report; every later line appends with >>.
            Call sw.WriteLine("ECHO SERVER_NAME : %COMPUTERNAME%> %PUT_FILE_DISK%")
            Call sw.WriteLine("ECHO DATE        : %YYYYMMDD%>> %PUT_FILE_DISK%")
            Call sw.WriteLine("ECHO. >> %PUT_FILE_DISK%")

            For intCnt = 0 To LstDrive.CheckedItems.Count - 1
                strDrive = LstDrive.CheckedItems(intCnt).ToString

                ' For drive C this writes the mark, C and the drive word with no space before the
                ' word; AnalyzeFile strips the mark and the word to get C back.
                Call sw.WriteLine("ECHO ・" & strDrive & "ドライブ>> %PUT_FILE_DISK%")
                ' fsutil takes the letter with a colon, e.g. C:, and its output supplies the
                ' free-bytes and total-bytes lines.
                Call sw.WriteLine("fsutil volume diskfree " & strDrive & ": >> %PUT_FILE_DISK%")
                Call sw.WriteLine("ECHO. >> %PUT_FILE_DISK%")

            Next

            Call sw.WriteLine("REM サーバー情報の出力")
            Call sw.WriteLine("")
            Call sw.WriteLine("")
            ' System information goes into a separate sysinfo file. It starts with the same
            ' SERVER_NAME line, so importing the folder parses it too, but it only yields drives
            ' if it contains drive header lines.
            Call sw.WriteLine("set PUT_SERVER_INFO=%MSG%_%COMPUTERNAME%_sysinfo_%YYYYMMDD%.txt")
            Call sw.WriteLine("")
            Call sw.WriteLine("ECHO SERVER_NAME : %COMPUTERNAME%> %PUT_SERVER_INFO%")
            Call sw.WriteLine("ECHO DATE        : %YYYYMMDD%>> %PUT_SERVER_INFO%")
            Call sw.WriteLine("ECHO. >> %PUT_SERVER_INFO%")
            Call sw.WriteLine("")
            Call sw.WriteLine("REM コンピュータ情報の取得")
            Call sw.WriteLine("ECHO ■コンピュータ情報 >> %PUT_SERVER_INFO%")
            Call sw.WriteLine("systeminfo >> %PUT_SERVER_INFO%")
            Call sw.WriteLine("ECHO. >> %PUT_SERVER_INFO%")
            Call sw.WriteLine("")
            Call sw.WriteLine("REM 製造番号の取得")
            Call sw.WriteLine("ECHO ■製造番号 >> %PUT_SERVER_INFO%")
            Call sw.WriteLine("wmic csproduct get IdentifyingNumber >> %PUT_SERVER_INFO%")
            Call sw.WriteLine("ECHO. >> %PUT_SERVER_INFO%")
            Call sw.WriteLine("")
            Call sw.WriteLine("REM レジストリからソフト一覧取得")
            Call sw.WriteLine("ECHO ■レジストリからソフト一覧取得(MACHINE) >> %PUT_SERVER_INFO%")
            Call sw.WriteLine("for /f ""tokens=2,*"" %%I in ('reg query ""HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"" /s ^| find ""DisplayName""') do (")
            Call sw.WriteLine(vbTab & "ECHO %%J >>%PUT_SERVER_INFO%")
            Call sw.WriteLine(")")
            Call sw.WriteLine("ECHO. >> %PUT_SERVER_INFO%")
            Call sw.WriteLine("")
            Call sw.WriteLine("ECHO ■レジストリからソフト一覧取得(USER) >> %PUT_SERVER_INFO%")
            Call sw.WriteLine("for /f ""tokens=2,*"" %%I in ('reg query ""HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Uninstall"" /s ^| find ""DisplayName""') do (")
            Call sw.WriteLine(vbTab & "ECHO %%J >>%PUT_SERVER_INFO%")
            Call sw.WriteLine(")")
            Call sw.WriteLine("ECHO. >> %PUT_SERVER_INFO%")
            Call sw.WriteLine("")
            Call sw.WriteLine("")
            ' Short pause before the copy commands, which stay disabled behind REM.
            Call sw.WriteLine("TIMEOUT 3")
            Call sw.WriteLine("")
            Call sw.WriteLine("REM 共有サーバーに複写するときはREMを削除する.")
            Call sw.WriteLine("REM COPY %PUT_FILE_DISK% %COPY_TO% /Y")
            Call sw.WriteLine("REM COPY %PUT_SERVER_INFO% %COPY_TO% /Y")
            Call sw.WriteLine("")

            '書き込みストリームのクローズ
            sw.Close()

        Catch ex As Exception
            strMsg = "putBatFileSample.で処理エラーがありました."
            strMsg = strMsg & vbCrLf & " " & ex.Message
            strMsg = strMsg & vbCrLf & "のエラーがありました."

            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub


End Class
