' Stands in for Microsoft Excel, which is not on these machines: a plain class library with only the
' members that 2ver20's Form1 calls. Workbooks are .xls files, read and written through NPOI (HSSF);
' every value set is written back to the file that the workbook was opened from.
Imports System.IO
Imports System.Runtime.InteropServices
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace Excel

    Public Enum XlDirection
        xlDown = -4121
    End Enum

    <ProgId("Excel.Application")> Public Class Application
        ''' <summary>
        ''' Visible is only stored and no window appears, unlike Excel, which shows or hides its
        ''' window.
        ''' </summary>
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks(Me)
        Friend ActiveWorkbook As Workbook

        Public ReadOnly Property Worksheets(ByVal index As Integer) As Worksheet
            Get
                Return New Worksheet(Me, ActiveWorkbook, ActiveWorkbook.Book.GetSheetAt(index - 1))
            End Get
        End Property

        ' The active cell of the active sheet, as it was saved in the file; A1 when none was.
        Public ReadOnly Property ActiveCell As Range
            Get
                Dim sheet As HSSFSheet = ActiveWorkbook.Book.GetSheetAt(ActiveWorkbook.Book.ActiveSheetIndex)
                Return New Range(ActiveWorkbook, sheet, sheet.Sheet.ActiveCellRow, sheet.Sheet.ActiveCellCol)
            End Get
        End Property
    End Class

    Public Class Workbooks
        Private ReadOnly App As Application

        Friend Sub New(ByVal app As Application)
            Me.App = app
        End Sub

        Public Function Open(ByVal fileName As String) As Workbook
            Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                App.ActiveWorkbook = New Workbook(New HSSFWorkbook(stream), fileName)
            End Using
            Return App.ActiveWorkbook
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly Book As HSSFWorkbook
        Friend ReadOnly Path As String

        Friend Sub New(ByVal book As HSSFWorkbook, ByVal path As String)
            Me.Book = book
            Me.Path = path
        End Sub

        Friend Sub Save()
            Using stream As New FileStream(Path, FileMode.Create, FileAccess.Write)
                Book.Write(stream)
            End Using
        End Sub
    End Class

    Public Class Worksheet
        Private ReadOnly Owner As Global.Excel.Application
        Private ReadOnly Book As Workbook
        Private ReadOnly Sheet As HSSFSheet

        Friend Sub New(ByVal owner As Global.Excel.Application, ByVal book As Workbook, ByVal sheet As HSSFSheet)
            Me.Owner = owner
            Me.Book = book
            Me.Sheet = sheet
        End Sub

        Public ReadOnly Property Application As Global.Excel.Application
            Get
                Return Owner
            End Get
        End Property

        ' An address such as "A11": column letters, then the row number.
        Public ReadOnly Property Range(ByVal address As String) As Global.Excel.Range
            Get
                Dim letters As Integer = 0
                Dim column As Integer = 0
                While Char.IsLetter(address(letters))
                    column = column * 26 + Asc(Char.ToUpper(address(letters))) - Asc("A") + 1
                    letters += 1
                End While
                ' Only plain addresses like "A11" are parsed; Excel also accepts forms such as
                ' "$A$1" and "A1:B2".
                Return Cells(CInt(address.Substring(letters)), column)
            End Get
        End Property

        Public ReadOnly Property Cells(ByVal row As Integer, ByVal column As Integer) As Global.Excel.Range
            Get
                Return New Global.Excel.Range(Book, Sheet, row - 1, column - 1)
            End Get
        End Property
    End Class

    Public Class Range
        Private Const LastRow As Integer = 65535
        Private ReadOnly Book As Workbook
        Private ReadOnly Sheet As HSSFSheet
        Private ReadOnly RowIndex As Integer
        Private ReadOnly ColumnIndex As Integer

        Friend Sub New(ByVal book As Workbook, ByVal sheet As HSSFSheet, ByVal rowIndex As Integer, ByVal columnIndex As Integer)
            Me.Book = book
            Me.Sheet = sheet
            Me.RowIndex = rowIndex
            Me.ColumnIndex = columnIndex
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return RowIndex + 1
            End Get
        End Property

        Public Function Offset(ByVal rows As Integer, ByVal columns As Integer) As Range
            Return New Range(Book, Sheet, RowIndex + rows, ColumnIndex + columns)
        End Function

        Public Sub Activate()
            Sheet.SetActiveCell(RowIndex, ColumnIndex)
        End Sub

        Public Property Value As Object
            Get
                ' Boolean, formula and error cells give Nothing here, whereas Excel returns their
                ' value.
                Dim cell As ICell = GetCell(RowIndex)
                If cell Is Nothing Then Return Nothing
                Select Case cell.CellType
                    Case CellType.Numeric
                        Return cell.NumericCellValue
                    Case CellType.String
                        Return cell.StringCellValue
                End Select
                Return Nothing
            End Get
            Set(ByVal value As Object)
                Dim sheetRow As IRow = If(Sheet.GetRow(RowIndex), Sheet.CreateRow(RowIndex))
                Dim cell As ICell = If(sheetRow.GetCell(ColumnIndex), sheetRow.CreateCell(ColumnIndex))
                If TypeOf value Is String Then
                    cell.SetCellValue(CStr(value))
                Else
                    ' Any other value goes through CDbl, so Nothing is written as 0 and True as
                    ' -1, unlike Excel, which empties the cell or stores a Boolean.
                    cell.SetCellValue(CDbl(value))
                End If
                Book.Save()
            End Set
        End Property

        ' Excel's rule: from a filled cell whose next cell down is filled, the last filled cell of that
        ' run; otherwise the next filled cell below; with none, the sheet's last row.
        Public ReadOnly Property [End](ByVal direction As XlDirection) As Range
            Get
                ' direction is ignored and the search always goes down, unlike Excel, which also
                ' moves up, left or right for its other XlDirection values.
                Dim r As Integer = RowIndex
                If Filled(r) And Filled(r + 1) Then
                    While Filled(r + 1)
                        r += 1
                    End While
                Else
                    r += 1
                    While r < LastRow And Not Filled(r)
                        r += 1
                    End While
                End If
                Return New Range(Book, Sheet, r, ColumnIndex)
            End Get
        End Property

        Private Function GetCell(ByVal index As Integer) As ICell
            Dim sheetRow As IRow = Sheet.GetRow(index)
            If sheetRow Is Nothing Then Return Nothing
            Return sheetRow.GetCell(ColumnIndex)
        End Function

        Private Function Filled(ByVal index As Integer) As Boolean
            Dim cell As ICell = GetCell(index)
            Return cell IsNot Nothing AndAlso cell.CellType <> CellType.Blank
        End Function
    End Class

End Namespace
