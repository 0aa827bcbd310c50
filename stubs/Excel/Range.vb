' Stand-in for Microsoft.Office.Interop.Excel, backed by ClosedXML: a range of cells.
' A Range is a rectangle on a worksheet; values and formats go to the ClosedXML cells and end up in the .xlsx file.

Imports System.Globalization
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    ' How a range's default member counts: cell by cell, row by row (Rows) or column by column (Columns).
    Friend Enum RangeKind
        Cells
        Rows
        Columns
    End Enum

    Public Class Range

        Friend ReadOnly Owner As Worksheet
        Friend ReadOnly FirstRow As Integer
        Friend ReadOnly FirstColumn As Integer
        Friend ReadOnly LastRow As Integer
        Friend ReadOnly LastColumn As Integer
        Private ReadOnly _kind As RangeKind

        Friend Sub New(owner As Worksheet, firstRow As Integer, firstColumn As Integer, lastRow As Integer, lastColumn As Integer, kind As RangeKind)
            Me.Owner = owner
            Me.FirstRow = firstRow
            Me.FirstColumn = firstColumn
            Me.LastRow = lastRow
            Me.LastColumn = lastColumn
            _kind = kind
        End Sub

        Private ReadOnly Property Area As IXLRange
            Get
                Return Owner.Sheet.Range(FirstRow, FirstColumn, LastRow, LastColumn)
            End Get
        End Property

        Private ReadOnly Property TopLeft As IXLCell
            Get
                Return Owner.Sheet.Cell(FirstRow, FirstColumn)
            End Get
        End Property

        Private ReadOnly Property WholeColumns As Boolean
            Get
                Return FirstRow = 1 AndAlso LastRow = Worksheet.MaxRows
            End Get
        End Property

        Private ReadOnly Property WholeRows As Boolean
            Get
                Return FirstColumn = 1 AndAlso LastColumn = Worksheet.MaxColumns
            End Get
        End Property

        ' Whole columns and rows are styled as columns and rows, so that their existing cells change too.
        Friend ReadOnly Property Style As IXLStyle
            Get
                If WholeColumns Then Return Owner.Sheet.Columns(FirstColumn, LastColumn).Style
                If WholeRows Then Return Owner.Sheet.Rows(FirstRow, LastRow).Style
                Return Area.Style
            End Get
        End Property

        ' Cells(row, column) with the column as a number or letters, Columns("E"), Rows(n), or Cells(n).
        ' Assigning to it sets the value: ws.Cells(4, 2) = "Nombre".
        Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Return Pick(RowIndex, ColumnIndex)
            End Get
            Set(value As Object)
                Pick(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        Private Function Pick(RowIndex As Object, ColumnIndex As Object) As Range
            If Sheets.Given(ColumnIndex) Then
                Dim r As Integer = FirstRow + CInt(RowIndex) - 1
                Dim c As Integer = FirstColumn + ColumnNumber(ColumnIndex) - 1
                Return New Range(Owner, r, c, r, c, RangeKind.Cells)
            End If
            Select Case _kind
                Case RangeKind.Columns
                    Dim c As Integer = FirstColumn + ColumnNumber(RowIndex) - 1
                    Return New Range(Owner, FirstRow, c, LastRow, c, RangeKind.Cells)
                Case RangeKind.Rows
                    Dim r As Integer = FirstRow + CInt(RowIndex) - 1
                    Return New Range(Owner, r, FirstColumn, r, LastColumn, RangeKind.Cells)
                Case Else
                    Dim i As Long = CLng(RowIndex) - 1
                    Dim width As Integer = LastColumn - FirstColumn + 1
                    Dim r As Integer = FirstRow + CInt(i \ width)
                    Dim c As Integer = FirstColumn + CInt(i Mod width)
                    Return New Range(Owner, r, c, r, c, RangeKind.Cells)
            End Select
        End Function

        Private Shared Function ColumnNumber(column As Object) As Integer
            If TypeOf column Is String Then
                Return XLHelper.GetColumnNumberFromLetter(CStr(column).Trim().ToUpperInvariant())
            End If
            Return CInt(column)
        End Function

        ' Reading gives the top-left cell's value (Nothing when empty); writing fills every cell.
        Public Property Value As Object
            Get
                Dim v As XLCellValue = TopLeft.Value
                If v.IsBlank Then Return Nothing
                If v.IsBoolean Then Return v.GetBoolean()
                If v.IsNumber Then Return v.GetNumber()
                If v.IsText Then Return v.GetText()
                If v.IsDateTime Then Return v.GetDateTime()
                If v.IsTimeSpan Then Return v.GetTimeSpan().TotalDays
                Return v.ToString()
            End Get
            Set(value As Object)
                Dim cellValue As XLCellValue = ToCellValue(value)
                For r As Integer = FirstRow To LastRow
                    For c As Integer = FirstColumn To LastColumn
                        Owner.Sheet.Cell(r, c).Value = cellValue
                    Next
                Next
            End Set
        End Property

        ' Takes a 2-D array (any lower bounds). Like Excel, rows and columns beyond the range are dropped,
        ' and a date goes in as its serial number (Value2 has no Date type): it shows as a date only where
        ' the column is given a date format.
        Public WriteOnly Property Value2 As Object
            Set(value As Object)
                Dim data As Array = TryCast(value, Array)
                If data Is Nothing OrElse data.Rank <> 2 Then
                    Me.Value = value
                    Return
                End If
                Dim rows As Integer = Math.Min(LastRow - FirstRow + 1, data.GetLength(0))
                Dim columns As Integer = Math.Min(LastColumn - FirstColumn + 1, data.GetLength(1))
                Dim row0 As Integer = data.GetLowerBound(0)
                Dim column0 As Integer = data.GetLowerBound(1)
                For i As Integer = 0 To rows - 1
                    For j As Integer = 0 To columns - 1
                        Dim dato As Object = data.GetValue(row0 + i, column0 + j)
                        If TypeOf dato Is Date Then dato = CDate(dato).ToOADate()
                        Owner.Sheet.Cell(FirstRow + i, FirstColumn + j).Value = ToCellValue(dato)
                    Next
                Next
                ' Cells the array does not reach are left as they were (Excel would write #N/A there;
                ' the program never passes an array smaller than its range).
            End Set
        End Property

        ' DBNull, Nothing and "" leave the cell empty, as in Excel.
        Private Shared Function ToCellValue(value As Object) As XLCellValue
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Blank.Value
            If TypeOf value Is String AndAlso CStr(value).Length = 0 Then Return Blank.Value
            Return XLCellValue.FromObject(value, CultureInfo.CurrentCulture)
        End Function

        ' The text Excel shows for the top-left cell. A date in the default short-date format is shown
        ' with the regional short date (dd/MM/yyyy for es-ES), as Excel does.
        Public ReadOnly Property Text As Object
            Get
                Dim cell As IXLCell = TopLeft
                If cell.Value.IsDateTime AndAlso cell.Style.NumberFormat.NumberFormatId = 14 Then
                    Return cell.Value.GetDateTime().ToString(CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern, CultureInfo.CurrentCulture)
                End If
                Return cell.GetFormattedString(CultureInfo.CurrentCulture)
            End Get
        End Property

        ' An A1 formula such as "=SUM(C6:C10)".
        Public WriteOnly Property Formula As Object
            Set(value As Object)
                Area.FormulaA1 = CStr(value)
            End Set
        End Property

        Public WriteOnly Property NumberFormat As Object
            Set(value As Object)
                Style.NumberFormat.Format = CStr(value)
            End Set
        End Property

        ' Takes Constants.xlCenter or Constants.xlLeft.
        Public WriteOnly Property HorizontalAlignment As Object
            Set(value As Object)
                Select Case CInt(value)
                    Case Constants.xlCenter : Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Center
                    Case Constants.xlLeft : Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Left
                    Case Else : Throw New ArgumentException("Alineación horizontal no admitida: " & CStr(value))
                End Select
            End Set
        End Property

        ' Takes Constants.xlCenter.
        Public WriteOnly Property VerticalAlignment As Object
            Set(value As Object)
                Select Case CInt(value)
                    Case Constants.xlCenter : Style.Alignment.Vertical = XLAlignmentVerticalValues.Center
                    Case Else : Throw New ArgumentException("Alineación vertical no admitida: " & CStr(value))
                End Select
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public Sub Merge(Optional Across As Object = Nothing)
            Area.Merge()
        End Sub

        Public WriteOnly Property RowHeight As Object
            Set(value As Object)
                Owner.Sheet.Rows(FirstRow, LastRow).Height = CDbl(value)
            End Set
        End Property

        ' Range("a1:p9").Name = "horas_empleado" defines (or redefines) a workbook-level name.
        Public WriteOnly Property Name As Object
            Set(value As Object)
                Dim names As IXLDefinedNames = Owner.Book.Book.DefinedNames
                If names.Contains(CStr(value)) Then names.Delete(CStr(value))
                names.Add(CStr(value), Area)
            End Set
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Owner, FirstRow, 1, LastRow, Worksheet.MaxColumns, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Owner, 1, FirstColumn, Worksheet.MaxRows, LastColumn, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Owner, FirstRow, FirstColumn, LastRow, LastColumn, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Owner, FirstRow, FirstColumn, LastRow, LastColumn, RangeKind.Columns)
            End Get
        End Property

        ' Rows in a Rows range, columns in a Columns range, otherwise cells.
        Public ReadOnly Property Count As Integer
            Get
                Dim rows As Long = LastRow - FirstRow + 1
                Dim columns As Long = LastColumn - FirstColumn + 1
                Select Case _kind
                    Case RangeKind.Rows : Return CInt(rows)
                    Case RangeKind.Columns : Return CInt(columns)
                    Case Else : Return CInt(rows * columns)
                End Select
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return FirstRow
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return FirstColumn
            End Get
        End Property

        ' Sets the width of whole columns (or the height of whole rows) to fit their contents.
        Public Sub AutoFit()
            If WholeColumns Then
                Owner.Sheet.Columns(FirstColumn, LastColumn).AdjustToContents()
            ElseIf WholeRows Then
                Owner.Sheet.Rows(FirstRow, LastRow).AdjustToContents()
            Else
                Throw New InvalidOperationException("AutoFit necesita filas o columnas completas.")
            End If
        End Sub

        ' EntireRow.Insert: inserts as many rows above; cells below and defined names move down or grow.
        Public Sub Insert(Optional Shift As Object = Nothing, Optional CopyOrigin As Object = Nothing)
            If Not WholeRows Then
                Throw New NotSupportedException("Solo se insertan filas completas.")
            End If
            Owner.Sheet.Row(FirstRow).InsertRowsAbove(LastRow - FirstRow + 1)
        End Sub

        ' Copy keeps the range for PasteSpecial; nothing goes to the system clipboard.
        Public Sub Copy()
            Owner.Book.App.Clipboard = Me
        End Sub

        ' Pastes the copied range (values and formats, merges included) with its top-left cell here.
        Public Sub PasteSpecial(Optional Paste As Object = Nothing, Optional Operation As Object = Nothing,
                                Optional SkipBlanks As Object = Nothing, Optional Transpose As Object = Nothing)
            Dim source As Range = Owner.Book.App.Clipboard
            If source Is Nothing Then
                Throw New InvalidOperationException("No hay nada copiado.")
            End If
            source.Area.CopyTo(TopLeft)
        End Sub

        ' Clears values, formats and merges; whole columns lose their column format too.
        Public Sub Clear()
            If WholeColumns Then
                Owner.Sheet.Columns(FirstColumn, LastColumn).Clear(XLClearOptions.All)
            Else
                Area.Clear(XLClearOptions.All)
            End If
        End Sub

        ' There is no selection to keep; the call is accepted.
        Public Sub [Select]()
        End Sub

        ' "$C$5" by default; Address(False, False) gives "C5".
        Public Function Address(Optional RowAbsolute As Object = True, Optional ColumnAbsolute As Object = True) As String
            Dim text As String = CellAddress(FirstRow, FirstColumn, CBool(RowAbsolute), CBool(ColumnAbsolute))
            If LastRow <> FirstRow OrElse LastColumn <> FirstColumn Then
                text &= ":" & CellAddress(LastRow, LastColumn, CBool(RowAbsolute), CBool(ColumnAbsolute))
            End If
            Return text
        End Function

        Private Shared Function CellAddress(r As Integer, c As Integer, rowAbsolute As Boolean, columnAbsolute As Boolean) As String
            Return If(columnAbsolute, "$", "") & XLHelper.GetColumnLetterFromNumber(c) & If(rowAbsolute, "$", "") & r
        End Function

        ' Ctrl+Up / Ctrl+Left from the top-left cell: to the edge of the block of filled cells it is in,
        ' otherwise to the next filled cell, otherwise to row 1 / column A.
        Public Function [End](Direction As XlDirection) As Range
            Dim r As Integer = FirstRow
            Dim c As Integer = FirstColumn
            Select Case Direction
                Case XlDirection.xlUp
                    r = EndPosition(r, Filled(Owner.Sheet.Column(c).CellsUsed(), True))
                Case XlDirection.xlToLeft
                    c = EndPosition(c, Filled(Owner.Sheet.Row(r).CellsUsed(), False))
                Case Else
                    Throw New ArgumentException("Dirección no admitida: " & CStr(Direction))
            End Select
            Return New Range(Owner, r, c, r, c, RangeKind.Cells)
        End Function

        Private Shared Function Filled(cells As IXLCells, byRow As Boolean) As HashSet(Of Integer)
            Dim positions As New HashSet(Of Integer)
            For Each cell As IXLCell In cells
                If cell.HasFormula OrElse Not cell.Value.IsBlank Then
                    positions.Add(If(byRow, cell.Address.RowNumber, cell.Address.ColumnNumber))
                End If
            Next
            Return positions
        End Function

        Private Shared Function EndPosition(start As Integer, filled As HashSet(Of Integer)) As Integer
            Dim p As Integer = start
            If filled.Contains(p) AndAlso filled.Contains(p - 1) Then
                Do While filled.Contains(p - 1)
                    p -= 1
                Loop
                Return p
            End If
            Dim nearest As Integer = 1
            For Each f As Integer In filled
                If f < p AndAlso f > nearest Then nearest = f
            Next
            Return nearest
        End Function

    End Class

End Namespace
