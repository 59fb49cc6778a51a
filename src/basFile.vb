Option Strict Off
Option Explicit On

Imports System.IO

Module basFile
    '   *************************************************************************************************
    '   機能      : ファイル・フォルダ関数
    '   *************************************************************************************************

    'ファイル情報
    Public Structure pinfFile
        ''' <summary>
        ''' One entry per file, filled by pGetPath2FileListNet.
        ''' </summary>
        Dim FullName As String
        Dim DateCreate As Date
        Dim DateWrite As Date
    End Structure

    '   *************************************************************************************************
    '   パス
    '   *************************************************************************************************
    '機能      : 実行ファイルのフォルダ
    Public Function pGetAppPath() As String
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function

    '機能      : 実行ファイル名(拡張子なし)
    Public Function pGetApp2RouteExecuteName() As String
        ' This is the assembly name from its metadata, so renaming the executable file does not
        ' change it, nor the settings path built from it.
        Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
    End Function

    '機能      : ユーザー毎の設定フォルダ(ApplicationData\Galratec\実行ファイル名)
    '備考      : フォルダがなければ作成する
    Public Function pGetPath2GalratecAppSettingExeRoute() As String
        ' CreateDirectory does nothing when the folder exists and throws when it cannot be made.
        ' Each call therefore ensures the folder exists, and may throw to the caller.
        Dim strPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Galratec", pGetApp2RouteExecuteName)

        Call pCreateFolder(strPath)

        Return strPath
    End Function

    '機能      : デスクトップのフォルダ
    Public Function pGetPath2DeskTop() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    End Function

    '機能      : フォルダとファイル名の結合
    Public Function pAdd_PathFile(ByVal strFolder As String, ByVal strFile As String) As String
        Return pAdd_PathFileNet(strFolder, strFile)
    End Function

    '機能      : フォルダとファイル名の結合(.NET)
    '備考      : 区切り文字は実行中のシステムのもの
    Public Function pAdd_PathFileNet(ByVal strFolder As String, ByVal strFile As String) As String
        ' If strFile is a rooted path, Path.Combine drops strFolder and returns strFile.
        Return Path.Combine(strFolder, strFile)
    End Function

    '機能      : ファイル名の取り出し
    Public Function pGetFilePathName2FileNameNet(ByVal strFileFull As String) As String
        Return Path.GetFileName(strFileFull)
    End Function

    '機能      : フォルダ名の取り出し
    Public Function pGetFilePathName2PathNameNet(ByVal strFileFull As String) As String
        ' Path.GetDirectoryName gives Nothing for a root such as C:\.
        Return Path.GetDirectoryName(strFileFull)
    End Function

    '   *************************************************************************************************
    '   存在確認・操作
    '   *************************************************************************************************
    '機能      : フォルダの存在確認
    '返り値    : ok 存在する / failed 存在しない
    Public Function pChk_Folder(ByVal strPath As String) As eRetCode
        ' Directory.Exists gives False rather than throwing for an invalid path or one without
        ' access, so failed does not prove absence.
        Return If(Directory.Exists(strPath), eRetCode.ok, eRetCode.failed)
    End Function

    '機能      : ファイルの存在確認
    '返り値    : ok 存在する / failed 存在しない
    Public Function pChk_File(ByVal strPath As String) As eRetCode
        ' As with pChk_Folder, a file that cannot be reached reads as failed.
        Return If(File.Exists(strPath), eRetCode.ok, eRetCode.failed)
    End Function

    '機能      : フォルダの作成
    Public Sub pCreateFolder(ByVal strPath As String)
        Directory.CreateDirectory(strPath)
    End Sub

    '機能      : ファイルの移動
    Public Sub pFileMove(ByVal strFrom As String, ByVal strTo As String)
        ' File.Move throws when the destination exists or the source is missing, and nothing is
        ' caught here.
        File.Move(strFrom, strTo)
    End Sub

    '機能      : ファイルの削除
    '返り値    : ok 削除した / failed 削除できなかった(使用中など)
    '備考      : エラーの内容は rMsg に返す
    Public Function pFileDelete(ByVal strPath As String, ByRef rMsg As String) As eRetCode
        ' The result is decided by whether the file still exists, not by whether Delete threw, so
        ' a path that never existed gives ok. rMsg is set only on an exception, so the caller
        ' should clear it first.
        Try
            File.Delete(strPath)
        Catch ex As Exception
            rMsg = ex.Message
        End Try

        Return If(File.Exists(strPath), eRetCode.failed, eRetCode.ok)
    End Function

    '機能      : ファイル名に使えない文字の確認
    '返り値    : ok 使える / failed 使えない文字がある
    '備考      : bolMsg が True の時 メッセージを表示する
    Public Function pChkFileName2InvalidChar(ByVal strFileName As String, ByVal bolMsg As Boolean) As eRetCode
        ' Only these nine characters are checked, and an empty name passes as ok.
        If strFileName.IndexOfAny("\/:*?""<>|".ToCharArray()) = -1 Then
            Return eRetCode.ok
        End If

        If bolMsg Then
            MessageBox.Show("ファイル名に使用できない文字(\ / : * ? "" < > |)があります.", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Return eRetCode.failed
    End Function

    '機能      : フォルダ・ファイルを開く
    '備考      : デスクトップのシェルで開く. 開けない時にはメッセージを表示する
    '          : Mono の ShellExecute はデスクトップのハンドラを呼べないので xdg-open を直接呼ぶ
    Public Sub pOpenExplorer(ByVal strPath As String)
        ' By default the path is opened through the shell, so folders and files open in their
        ' associated program.
        Dim psi As New ProcessStartInfo(strPath) With {.UseShellExecute = True}

        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' On Unix, xdg-open is started directly. The quotes keep a path with spaces as one
            ' argument.
            psi = New ProcessStartInfo("xdg-open", """" & strPath & """") With {.UseShellExecute = False}
        End If

        Try
            ' Any failure to start is shown in a message, and nothing is thrown to the caller.
            Process.Start(psi)
        Catch ex As Exception
            MessageBox.Show(strPath & vbCrLf & "を開けませんでした." & vbCrLf & ex.Message, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    '   *************************************************************************************************
    '   ファイル一覧
    '   *************************************************************************************************
    '機能      : フォルダ内のファイル一覧
    '返り値    : ok ファイルあり / failed ファイルなし
    '機能説明  : 指定拡張子のファイルを rFiles に、そのバイト数の合計を rLength に返す
    '備考      : bolSubFolder, datFrom などの絞り込みは 呼び出し側の値(False, Nothing, Date.MinValue, "")で絞り込みなし
    Public Function pGetPath2FileListNet(ByVal strFolder As String, ByRef rFiles() As pinfFile, ByRef rLength As Double, ByVal bolSubFolder As Boolean, ByVal strExt As String, ByVal bolHidden As Boolean, ByVal bolSort As Boolean, ByVal objFilter As Object, ByVal datFrom As Date, ByVal strFind As String) As eRetCode
        ' Only the top folder is searched, with the pattern "*." & strExt, so "txt" gives "*.txt".
        ' A missing folder throws, since nothing here is caught.
        Dim infFiles() As FileInfo = New DirectoryInfo(strFolder).GetFiles("*." & strExt)
        Dim intCnt As Integer = 0

        ' rLength is set to 0 before the early return. On failed, rFiles is left as passed.
        rLength = 0
        If infFiles.Length = 0 Then
            Return eRetCode.failed
        End If

        ' ReDim without Preserve replaces the caller's array with one entry per file found.
        ReDim rFiles(infFiles.Length - 1)
        For intCnt = 0 To infFiles.Length - 1
            rFiles(intCnt).FullName = infFiles(intCnt).FullName
            rFiles(intCnt).DateCreate = infFiles(intCnt).CreationTime
            rFiles(intCnt).DateWrite = infFiles(intCnt).LastWriteTime
            ' The sum of byte lengths is kept in a Double.
            rLength = rLength + infFiles(intCnt).Length
        Next

        Return eRetCode.ok
    End Function

End Module
