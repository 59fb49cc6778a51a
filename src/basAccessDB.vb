Option Strict Off
Option Explicit On

Module basAccessDB
    '   *************************************************************************************************
    '   機能      : Access データベース(OLE DB)の接続
    '   *************************************************************************************************

    '機能      : MDB への接続
    '返り値    : ok 接続できた / failed 接続できなかった
    '機能説明  : 指定の MDB ファイルに OLE DB(Jet)で接続する
    '備考      : 接続は rConn に返す
    Public Function pOLEDBConnectDB(ByVal strPathFile As String, ByRef rConn As OleDb.OleDbConnection, ByVal strUser As String, ByVal strPassword As String, ByVal bolExclusive As Boolean) As eRetCode
        ' The result stays failed unless the opened connection reports Open. Any exception from
        ' building or opening it is caught and gives only failed, so rConn can then hold a
        ' connection that is not open.
        Dim RtnVal As eRetCode = eRetCode.failed
        Dim strConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strPathFile

        ' User and password are added only when they are not empty. Neither may be Nothing, since
        ' Length is read here before the Try.
        If strUser.Length > 0 Then strConn = strConn & ";User ID=" & strUser
        If strPassword.Length > 0 Then strConn = strConn & ";Jet OLEDB:Database Password=" & strPassword

        Try
            rConn = New OleDb.OleDbConnection(strConn)
            rConn.Open()
            If rConn.State = ConnectionState.Open Then
                RtnVal = eRetCode.ok
            End If
        Catch ex As Exception
        End Try

        Return RtnVal
    End Function

End Module
