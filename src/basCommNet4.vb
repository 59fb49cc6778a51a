Option Strict Off
Option Explicit On

Module basCommNet4
    '   *************************************************************************************************
    '   機能      : コモン関数(Windows Application用・.NET 4用)
    '   *************************************************************************************************
    '   2013.12.  Windows Application 用の WEBクリッピングソフトにて作成
    '   2020.04.  再作成

    '---------------------------------------------------------------------------------------------
    '       インターバル待機
    '---------------------------------------------------------------------------------------------
    '機能      : インターバル待機
    '返り値    : なし
    '機能説明  : 指定のミリ秒を待機する
    '備考      : なし
    Public Sub pSleepDoEvents(ByVal mSec As Long)
        Dim mCou As Long
        ' Sleeps in 10 ms slices, rounding up: 25 ms runs steps 0, 10 and 20, so about 30 ms plus
        ' message time. Zero or negative mSec returns at once.
        For mCou = 0 To (mSec - 1) Step 10
            System.Threading.Thread.Sleep(10)
            ' Handles pending window messages between slices so the form stays responsive.
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub

    '   *************************************************************************************************
    '   データ変換
    '   *************************************************************************************************
    '機能      : URLデコード(変換)
    '返り値    : 変換文字列(エラーの時には 入力文字列をそのまま返す)
    '機能説明  : 指定の文字列をURLデコード(%xx を 2バイト文字などに変換)する
    '          :
    '備考      : なし
    Public Function pURLDecode(ByVal strIn As String) As String
        ' Set first so an exception returns the input unchanged.
        pURLDecode = strIn
        Try
            pURLDecode = System.Net.WebUtility.UrlDecode(strIn)
        Catch ex As Exception
        End Try
    End Function


End Module
