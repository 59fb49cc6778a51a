Option Strict Off
Option Explicit On

Module basFileForm
    '   *************************************************************************************************
    '   機能      : ファイル・フォルダ関数(画面)
    '   *************************************************************************************************

    '機能      : フォルダの選択
    '返り値    : 選択したフォルダ(キャンセルの時には "")
    '機能説明  : フォルダ選択ダイアログを開く
    '備考      : bolNewFolder が True の時 新しいフォルダの作成ボタンを表示する
    Public Function pOpenFolderDialog(ByVal strDescription As String, ByVal strFolder As String, ByVal bolNewFolder As Boolean) As String
        ' Using disposes the dialog on every path. The dialog opens on strFolder, and any result
        ' other than OK, such as Cancel or closing it, returns "", which callers read as no
        ' choice.
        Using dlg As New FolderBrowserDialog()
            dlg.Description = strDescription
            dlg.SelectedPath = strFolder
            dlg.ShowNewFolderButton = bolNewFolder
            If dlg.ShowDialog() = DialogResult.OK Then
                Return dlg.SelectedPath
            End If
        End Using

        Return ""
    End Function

End Module
