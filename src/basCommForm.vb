Option Strict Off
Option Explicit On

Imports System.IO

Module basCommForm
    '   *************************************************************************************************
    '   機能      : コモン関数(画面)
    '   *************************************************************************************************

    '---------------------------------------------------------------------------------------------
    '       画面位置の保存・取り出し
    '---------------------------------------------------------------------------------------------
    '機能      : 画面位置の保存・取り出し
    '返り値    : なし
    '機能説明  : 設定フォルダの「実行ファイル名_画面名_Window.ini」に保存・取り出しする
    '備考      : bolNormalOnly が True の時 最小化・最大化中は保存しない
    '          : bolLocation が True の時 画面位置(LEFT・TOP)を扱う. bolSize 以降は False で扱わない
    Public Sub pGetSaveFormSetting(ByVal bolGet As eGetSave, ByVal frm As Form, ByVal bolNormalOnly As Boolean, ByVal bolSize As Boolean, ByVal bolLocation As Boolean, ByVal bolState As Boolean, ByVal bolFont As Boolean, ByVal bolTopMost As Boolean, ByVal bolMsg As Boolean)
        ' The path is built before the Try, so a failure to create the settings folder reaches the
        ' caller. For a form named frmMain in an assembly named App, the file is
        ' App_frmMain_Window.ini in that per-user folder.
        Dim strFile As String = basFile.pAdd_PathFile(basFile.pGetPath2GalratecAppSettingExeRoute(), _
                                                      basFile.pGetApp2RouteExecuteName & "_" & frm.Name & "_Window.ini")
        Dim strBuf As String = ""
        Dim intFind As Integer = 0

        ' Errors in reading, writing or converting are swallowed, so a bad file simply leaves the
        ' form as it was.
        Try
            If bolGet = eGetSave.eGet Then
                ' With no saved file, the form keeps its own StartPosition.
                If File.Exists(strFile) = False Then Exit Sub

                For Each strBuf In File.ReadAllLines(strFile)
                    ' Lines without a colon are skipped. StartPosition becomes Manual so that the
                    ' Left and Top set here are kept when the form is shown.
                    intFind = InStr(strBuf, ":")
                    If intFind > 0 And bolLocation Then
                        frm.StartPosition = FormStartPosition.Manual
                        ' The key taken includes the colon: for "LEFT:120" it is "LEFT:" and the
                        ' rest is "120". Text that is not numeric gives 0 through pIn2Number.
                        Select Case Mid(strBuf, 1, intFind)
                            Case "LEFT:"
                                frm.Left = CInt(pIn2Number(Mid(strBuf, intFind + 1)))
                            Case "TOP:"
                                frm.Top = CInt(pIn2Number(Mid(strBuf, intFind + 1)))
                        End Select
                    End If
                Next
            Else
                ' With bolNormalOnly, a minimized or maximized form is not saved, so the last
                ' normal position stays in the file.
                If bolNormalOnly And frm.WindowState <> FormWindowState.Normal Then Exit Sub

                If bolLocation Then
                    ' The file is overwritten with just these two lines, which is the format the
                    ' read branch expects.
                    File.WriteAllLines(strFile, New String() {"LEFT:" & frm.Left.ToString, "TOP:" & frm.Top.ToString})
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    '---------------------------------------------------------------------------------------------
    '       メッセージラベル
    '---------------------------------------------------------------------------------------------
    '機能      : メッセージラベルの表示・非表示
    '返り値    : なし
    '機能説明  : bolShow が True の時 ラベルにメッセージを表示して最前面に出す. False の時 隠す
    '備考      : intWait ミリ秒待機して 画面を再描画させる
    Public Sub pShowMessageLabel(ByVal frm As Form, ByVal lbl As Label, ByVal bolShow As Boolean, ByVal strMsg As String, ByVal intWait As Integer)
        lbl.Text = strMsg
        lbl.Visible = bolShow
        If bolShow Then
            lbl.BringToFront()
        End If
        ' Refresh repaints the form at once, so the label shows before the wait in
        ' basCommNet4.pSleepDoEvents.
        frm.Refresh()

        Call basCommNet4.pSleepDoEvents(intWait)
    End Sub

    '---------------------------------------------------------------------------------------------
    '       ボタンの使用可・不可
    '---------------------------------------------------------------------------------------------
    '機能      : ボタンの使用可・不可
    '返り値    : なし
    '機能説明  : 画面のボタン(Close も含む)を bolEnabled にする
    '備考      : bolTextBox は False でテキストボックスは変えない. bolButton は True でボタンを変える
    Public Sub pEnabledCommandBoutton(ByVal frm As Form, ByVal bolEnabled As Boolean, ByVal bolTextBox As Boolean, ByVal bolButton As Boolean)
        Dim ctl As Control

        ' Only the form's direct children are visited, so buttons inside panels or group boxes
        ' keep their state.
        For Each ctl In frm.Controls
            If TypeOf ctl Is Button Then
                ctl.Enabled = bolEnabled
            End If
        Next
    End Sub

End Module
