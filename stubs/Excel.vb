' Stand-in for Microsoft Excel (a COM server; there is no COM here). It holds the members of the
' Excel object model that talneRex calls and hands the work on to ClosedXML: cells, values and
' formulas, sheets, the selection, formatting and SaveAs to a real .xlsx.
Imports System.Drawing
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlCalculation
        xlCalculationAutomatic = -4105
        xlCalculationManual = -4135
    End Enum

    Public Class Application
        ''' <summary>
        ''' These settings are only stored here; in Excel they change prompts, repainting and
        ''' recalculation.
        ''' </summary>
        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property Visible As Boolean
        Public Property Calculation As XlCalculation = XlCalculation.xlCalculationAutomatic
        Public ReadOnly Property Workbooks As New Workbooks(Me)
        Public ReadOnly Property ActiveWindow As New Window(Me)
        Public Property ActiveWorkbook As Workbook
        Public Property Selection As Object

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return ActiveWorkbook.ActiveSheet
            End Get
        End Property

        Public ReadOnly Property Cells As Excel.Range
            Get
                Return New Excel.Range(ActiveSheet, ActiveSheet.Sheet)
            End Get
        End Property

        ''' <summary>
        ''' Does nothing here, while Excel's Quit ends the application.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Private ReadOnly mApp As Application

        Friend Sub New(ByVal app As Application)
            mApp = app
        End Sub

        Public Function Add() As Workbook
            mApp.ActiveWorkbook = New Workbook(mApp)
            Return mApp.ActiveWorkbook
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly Book As New XLWorkbook()
        Friend ReadOnly App As Application
        Public Property ActiveSheet As Worksheet
        Public ReadOnly Property Sheets As New Sheets(Me)

        Friend Sub New(ByVal app As Application)
            Me.App = app
            ActiveSheet = New Worksheet(app, Book.Worksheets.Add("Sheet1"))
        End Sub

        Public Sub SaveAs(ByVal filename As String)
            Book.SaveAs(filename)
        End Sub

        ''' <summary>
        ''' Does nothing here, while Excel's Close closes the workbook.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly mBook As Workbook

        Friend Sub New(ByVal book As Workbook)
            mBook = book
        End Sub

        ''' <summary>As in Excel, the new sheet goes before the active one and becomes active.</summary>
        Public Function Add() As Worksheet
            Dim position As Integer = mBook.ActiveSheet.Sheet.Position
            mBook.ActiveSheet = New Worksheet(mBook.App, mBook.Book.Worksheets.Add("Sheet" & (mBook.Book.Worksheets.Count + 1).ToString(), position))
            Return mBook.ActiveSheet
        End Function
    End Class

    Public Class Worksheet
        Friend ReadOnly App As Application
        Friend ReadOnly Sheet As IXLWorksheet

        Friend Sub New(ByVal app As Application, ByVal sheet As IXLWorksheet)
            Me.App = app
            Me.Sheet = sheet
        End Sub

        Public Property Name As String
            Get
                Return Sheet.Name
            End Get
            Set(ByVal value As String)
                Sheet.Name = value
            End Set
        End Property

        Public ReadOnly Property Cells(ByVal row As Integer, ByVal column As Integer) As Excel.Range
            Get
                Return New Excel.Range(Me, Sheet.Cell(row, column).AsRange())
            End Get
        End Property

        Public ReadOnly Property Range(ByVal address As String) As Excel.Range
            Get
                Return New Excel.Range(Me, Sheet.Range(address))
            End Get
        End Property

        ''' <summary>A column number, or letters such as "C:E".</summary>
        Public ReadOnly Property Columns(ByVal column As Object) As Excel.Range
            Get
                If TypeOf column Is String Then Return Range(CStr(column))
                Return New Excel.Range(Me, Sheet.Column(CInt(column)).AsRange())
            End Get
        End Property
    End Class

    Public Class Window
        Private ReadOnly mApp As Application

        Friend Sub New(ByVal app As Application)
            mApp = app
        End Sub

        ''' <summary>True freezes the panes above and left of the selection's first cell.</summary>
        Public WriteOnly Property FreezePanes As Boolean
            Set(ByVal value As Boolean)
                Dim selection As Range = mApp.Selection
                ' Setting False does nothing here, unlike Excel, which removes the freeze.
                If value Then selection.Sheet.Sheet.SheetView.Freeze(selection.FirstRow - 1, selection.FirstColumn - 1)
            End Set
        End Property
    End Class

    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Private ReadOnly mRange As IXLRangeBase

        Friend Sub New(ByVal sheet As Worksheet, ByVal range As IXLRangeBase)
            Me.Sheet = sheet
            mRange = range
        End Sub

        Friend ReadOnly Property FirstRow As Integer
            Get
                Return mRange.RangeAddress.FirstAddress.RowNumber
            End Get
        End Property

        Friend ReadOnly Property FirstColumn As Integer
            Get
                Return mRange.RangeAddress.FirstAddress.ColumnNumber
            End Get
        End Property

        Private ReadOnly Property LastRow As Integer
            Get
                Return mRange.RangeAddress.LastAddress.RowNumber
            End Get
        End Property

        Private ReadOnly Property LastColumn As Integer
            Get
                Return mRange.RangeAddress.LastAddress.ColumnNumber
            End Get
        End Property

        ''' <summary>
        ''' Whole rows, columns or the sheet are styled over the cells in use: ClosedXML would
        ''' otherwise visit every row of the sheet.
        ''' </summary>
        Friend ReadOnly Property Style As IXLStyle
            Get
                Dim used As IXLCell = Sheet.Sheet.LastCellUsed()
                If used Is Nothing Then Return mRange.Style
                ' A range is cut to the used area, so a wider range such as A1:C10, with only
                ' A1:B2 filled, styles just A1:B2, unlike Excel.
                Return Sheet.Sheet.Range(FirstRow, FirstColumn, Math.Min(LastRow, used.Address.RowNumber), Math.Min(LastColumn, used.Address.ColumnNumber)).Style
            End Get
        End Property

        Public Sub [Select]()
            Sheet.App.Selection = Me
        End Sub

        ''' <summary>Text that reads as a number or a date becomes one, as when it is typed into Excel.</summary>
        Public Property Value As Object
            Get
                ' Gives only the first cell's value, where Excel returns an array for a range of
                ' several cells.
                Return mRange.FirstCell().Value
            End Get
            Set(ByVal value As Object)
                mRange.Value = value
            End Set
        End Property

        Public WriteOnly Property Formula As String
            Set(ByVal value As String)
                mRange.FormulaA1 = value
            End Set
        End Property

        Public ReadOnly Property Interior As New Interior(Me)
        Public ReadOnly Property Font As New Font(Me)
        Public ReadOnly Property Borders As New Borders(Me)

        Public WriteOnly Property NumberFormatLocal As String
            Set(ByVal value As String)
                Style.NumberFormat.Format = value
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment As Integer
            Set(ByVal value As Integer)
                ' Values other than -4108 are ignored here, while Excel applies them.
                If value = -4108 Then Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Center
            End Set
        End Property

        Public WriteOnly Property VerticalAlignment As Integer
            Set(ByVal value As Integer)
                If value = -4108 Then Style.Alignment.Vertical = XLAlignmentVerticalValues.Center
            End Set
        End Property

        Public Property ColumnWidth As Double
            Get
                Return Sheet.Sheet.Column(FirstColumn).Width
            End Get
            Set(ByVal value As Double)
                Sheet.Sheet.Columns(FirstColumn, LastColumn).Width = value
            End Set
        End Property

        Public WriteOnly Property RowHeight As Double
            Set(ByVal value As Double)
                If mRange Is Sheet.Sheet Then
                    Sheet.Sheet.RowHeight = value
                Else
                    Sheet.Sheet.Rows(FirstRow, LastRow).Height = value
                End If
            End Set
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, Sheet.Sheet.Range(FirstRow, 1, LastRow, XLHelper.MaxColumnNumber))
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, Sheet.Sheet.Range(1, FirstColumn, XLHelper.MaxRowNumber, LastColumn))
            End Get
        End Property

        ''' <summary>Inserts as many rows above the range as it has; the rows below and the formula references to them move down.</summary>
        Public Sub Insert()
            Sheet.Sheet.Row(FirstRow).InsertRowsAbove(LastRow - FirstRow + 1)
        End Sub

        Public Sub AutoFit()
            Sheet.Sheet.Columns(FirstColumn, LastColumn).AdjustToContents()
        End Sub

        Public Sub AutoFilter()
            mRange.SetAutoFilter()
        End Sub
    End Class

    Public Class Interior
        Private ReadOnly mRange As Range

        Friend Sub New(ByVal range As Range)
            mRange = range
        End Sub

        ''' <summary>
        ''' These are stored only; Excel applies them to the fill.
        ''' </summary>
        Public Property Pattern As Integer
        Public Property PatternColorIndex As Integer
        Public Property TintAndShade As Double
        Public Property PatternTintAndShade As Double

        ''' <summary>An Excel colour: red, green and blue in the low three bytes, red lowest.</summary>
        Public WriteOnly Property Color As Integer
            Set(ByVal value As Integer)
                mRange.Style.Fill.BackgroundColor = XLColor.FromColor(ColorTranslator.FromOle(value))
            End Set
        End Property
    End Class

    Public Class Font
        Private ReadOnly mRange As Range

        Friend Sub New(ByVal range As Range)
            mRange = range
        End Sub

        Public Property TintAndShade As Double

        Public WriteOnly Property Color As Integer
            Set(ByVal value As Integer)
                mRange.Style.Font.FontColor = XLColor.FromColor(ColorTranslator.FromOle(value))
            End Set
        End Property

        Public WriteOnly Property Size As Double
            Set(ByVal value As Double)
                mRange.Style.Font.FontSize = value
            End Set
        End Property
    End Class

    Public Class Borders
        Private ReadOnly mRange As Range

        Friend Sub New(ByVal range As Range)
            mRange = range
        End Sub

        Public Property Weight As Integer

        ''' <summary>A line style set on Borders draws every edge of every cell in the range.</summary>
        Public WriteOnly Property LineStyle As Integer
            Set(ByVal value As Integer)
                ' The given style and Weight are ignored and every edge becomes thin, whereas
                ' Excel applies the style set, including none.
                mRange.Style.Border.OutsideBorder = XLBorderStyleValues.Thin
                mRange.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            End Set
        End Property
    End Class

End Namespace
