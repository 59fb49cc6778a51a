Option Strict Off
Option Explicit On

Module basComm
    '   *************************************************************************************************
    '   機能      : コモン関数(戻り値・データ変換)
    '   *************************************************************************************************

    '取り出し・保存の区分
    Public Enum eGetSave
        eGet
        eSave
    End Enum

    '処理結果
    Public Enum eRetCode
        ok
        failed
    End Enum

    '処理結果の受け渡し用
    Public pRetVal As eRetCode

    '---------------------------------------------------------------------------------------------
    '       バージョン
    '---------------------------------------------------------------------------------------------
    '機能      : アプリケーションのバージョン取得
    '返り値    : バージョン文字列
    '機能説明  : 実行中のアセンブリのバージョンを返す
    '備考      : bolFull が True の時 4桁(1.0.0.0)で返す
    Public Function pGetAppVersion(ByVal bolFull As Boolean) As String
        Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
    End Function

    '   *************************************************************************************************
    '   データ変換
    '   *************************************************************************************************
    '機能      : 数値変換
    '返り値    : 数値(数値でない時には 0)
    '機能説明  : 文字列・数値・DBの値を数値にする
    '備考      : Nothing・DBNull・空文字・数値以外の文字は 0
    Public Function pIn2Number(ByVal objIn As Object) As Double
        Dim RtnVal As Double = 0

        If objIn Is Nothing OrElse IsDBNull(objIn) Then
        ElseIf IsNumeric(objIn) Then
            RtnVal = CDbl(objIn)
        End If

        Return RtnVal
    End Function

    '機能      : 文字列変換
    '返り値    : 文字列
    '機能説明  : DBの値を文字列にする
    '備考      : Nothing・DBNull の時には strNull を返す
    Public Function pIn2String(ByVal objIn As Object, ByVal bolTrim As Boolean, ByVal strNull As String, ByVal bolZenkaku As Boolean) As String
        If objIn Is Nothing OrElse IsDBNull(objIn) Then
            Return strNull
        End If

        Return objIn.ToString
    End Function

End Module
