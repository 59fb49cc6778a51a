Option Strict Off
Option Explicit On

Module basExcel
    '   *************************************************************************************************
    '   機能      : Excel 関数(Excel オブジェクト・遅延バインディング)
    '   *************************************************************************************************

    'Excel の定数
    Public Const xlSolid As Integer = 1
    ''' <summary>
    ''' These are Excel's enumeration values as plain numbers, since the Excel object is used
    ''' through late binding without its type library.
    ''' </summary>
    Public Const xlAutomatic As Integer = -4105
    Public Const xlCenter As Integer = -4108

    '機能      : 列番号から列名
    '返り値    : 列名(1 は A, 26 は Z, 27 は AA)
    Public Function pGetExcelColNo2ColName(ByVal intColNo As Integer) As String
        Dim strCol As String = ""
        Dim intNo As Integer = intColNo

        ' This is bijective base 26: subtracting 1 before Mod and division makes 26 give Z instead
        ' of a carry. For 28, 27 Mod 26 is 1, giving B; then 27 \ 26 is 1, giving A, so the result
        ' is AB. Zero or less gives "".
        Do While intNo > 0
            strCol = Chr(65 + ((intNo - 1) Mod 26)) & strCol
            intNo = (intNo - 1) \ 26
        Loop

        Return strCol
    End Function

    '機能      : 選択範囲の背景色(薄い緑)
    Public Sub pDrawBackTitleColorLiteGreen(ByVal app As Object)
        ' These helpers act on app.Selection, so the range must be selected first.
        With app.Selection.Interior
            .Pattern = xlSolid
            .PatternColorIndex = xlAutomatic
            .Color = RGB(204, 255, 204)
        End With
    End Sub

    '機能      : 選択範囲のセンタリング
    Public Sub pSelectionCenter(ByVal app As Object)
        With app.Selection
            .HorizontalAlignment = xlCenter
            .VerticalAlignment = xlCenter
        End With
    End Sub

    '機能      : 選択範囲の自動フィルター
    Public Sub pSelectionAutoFilter(ByVal app As Object)
        app.Selection.AutoFilter()
    End Sub

    '機能      : 選択範囲の罫線(全てのセルの周りに細線)
    Public Sub pDrawBoxLine(ByVal app As Object)
        With app.Selection.Borders
            .LineStyle = 1      'xlContinuous
            .Weight = 2         'xlThin
        End With
    End Sub

    '機能      : ウィンドウ枠の固定
    '機能説明  : 指定セルの左上でウィンドウ枠を固定する
    Public Sub pFreezePanes(ByVal app As Object, ByVal ws As Object, ByVal strCell As String)
        ' The old freeze is cleared first. The new one is placed above and left of the selected
        ' cell, so that cell must be selected before freezing.
        app.ActiveWindow.FreezePanes = False
        ws.Range(strCell).Select()
        app.ActiveWindow.FreezePanes = True
    End Sub

End Module
