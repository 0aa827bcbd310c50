' Stand-in for Microsoft.Office.Interop.Excel, backed by ClosedXML: a worksheet.
' It wraps a ClosedXML IXLWorksheet and turns cell references into Range objects.

Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Class Worksheet

        Friend ReadOnly Book As Workbook
        Friend ReadOnly Sheet As IXLWorksheet

        Friend Const MaxRows As Integer = 1048576
        Friend Const MaxColumns As Integer = 16384

        ' A1 references: "B3", "a1:d1", "$A$5:$AL$14", whole columns "C:C", whole rows "4:4".
        Private Shared ReadOnly CellRef As New Regex("^\$?[A-Z]{1,3}\$?[0-9]+(:\$?[A-Z]{1,3}\$?[0-9]+)?$", RegexOptions.IgnoreCase)
        Private Shared ReadOnly ColumnsRef As New Regex("^\$?([A-Z]{1,3}):\$?([A-Z]{1,3})$", RegexOptions.IgnoreCase)
        Private Shared ReadOnly RowsRef As New Regex("^\$?([0-9]+):\$?([0-9]+)$")

        Friend Sub New(book As Workbook, sheet As IXLWorksheet)
            Me.Book = book
            Me.Sheet = sheet
        End Sub

        Public Property Name As String
            Get
                Return Sheet.Name
            End Get
            Set(value As String)
                Sheet.Name = value
            End Set
        End Property

        ' Takes an XlSheetVisibility value.
        Public WriteOnly Property Visible As Object
            Set(value As Object)
                Select Case CInt(value)
                    Case XlSheetVisibility.xlSheetHidden : Sheet.Visibility = XLWorksheetVisibility.Hidden
                    Case XlSheetVisibility.xlSheetVeryHidden : Sheet.Visibility = XLWorksheetVisibility.VeryHidden
                    Case Else : Sheet.Visibility = XLWorksheetVisibility.Visible
                End Select
                ' Excel moves away from a sheet that is hidden while active.
                If Sheet.Visibility <> XLWorksheetVisibility.Visible AndAlso Book.Active Is Me Then
                    Book.Active = FirstVisibleOtherThanMe()
                End If
            End Set
        End Property

        ' Makes this the active sheet of its workbook.
        Public Sub [Select](Optional Replace As Object = Nothing)
            Book.Active = Me
        End Sub

        ' Removes the sheet; if it was active, the first remaining visible sheet becomes active.
        Public Sub Delete()
            If Book.Active Is Me Then
                Book.Active = FirstVisibleOtherThanMe()
            End If
            Book.Worksheets.Forget(Sheet)
            Sheet.Delete()
        End Sub

        ' Range("B3"), Range("a1:d1"), Range("C:C"), Range("horas_empleado"), Range(ref, Type.Missing).
        ' It has a setter because the program assigns straight to it: ws.Range("a1") = value sets the value.
        Public Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Object
            Get
                Return Resolve(Cell1, Cell2)
            End Get
            Set(value As Object)
                Resolve(Cell1, Cell2).Value = value
            End Set
        End Property

        ' Every cell of the sheet; Cells(row, column) goes through Range's default member.
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxColumns, RangeKind.Cells)
            End Get
        End Property

        ' Every column of the sheet; Columns("E") goes through Range's default member.
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxColumns, RangeKind.Columns)
            End Get
        End Property

        Private Function Resolve(Cell1 As Object, Cell2 As Object) As Range
            Dim first As Range = RangeFromReference(CStr(Cell1))
            If Not Sheets.Given(Cell2) Then Return first
            Dim last As Range = RangeFromReference(CStr(Cell2))
            Return New Range(Me, Math.Min(first.FirstRow, last.FirstRow), Math.Min(first.FirstColumn, last.FirstColumn),
                             Math.Max(first.LastRow, last.LastRow), Math.Max(first.LastColumn, last.LastColumn), RangeKind.Cells)
        End Function

        Private Function RangeFromReference(reference As String) As Range
            reference = reference.Trim()

            Dim m As Match = ColumnsRef.Match(reference)
            If m.Success Then
                Dim a As Integer = XLHelper.GetColumnNumberFromLetter(m.Groups(1).Value.ToUpperInvariant())
                Dim b As Integer = XLHelper.GetColumnNumberFromLetter(m.Groups(2).Value.ToUpperInvariant())
                Return New Range(Me, 1, Math.Min(a, b), MaxRows, Math.Max(a, b), RangeKind.Cells)
            End If

            m = RowsRef.Match(reference)
            If m.Success Then
                Dim a As Integer = CInt(m.Groups(1).Value)
                Dim b As Integer = CInt(m.Groups(2).Value)
                Return New Range(Me, Math.Min(a, b), 1, Math.Max(a, b), MaxColumns, RangeKind.Cells)
            End If

            If CellRef.IsMatch(reference) Then
                Dim address As IXLRangeAddress = Sheet.Range(reference.ToUpperInvariant()).RangeAddress
                Return New Range(Me, address.FirstAddress.RowNumber, address.FirstAddress.ColumnNumber,
                                 address.LastAddress.RowNumber, address.LastAddress.ColumnNumber, RangeKind.Cells)
            End If

            ' Otherwise a defined name, for this sheet or for the workbook.
            Dim defined As IXLDefinedName = Nothing
            If Not Sheet.DefinedNames.TryGetValue(reference, defined) Then
                Book.Book.DefinedNames.TryGetValue(reference, defined)
            End If
            If defined Is Nothing OrElse defined.Ranges.Count = 0 Then
                Throw New ArgumentException("Referencia no válida: """ & reference & """.")
            End If
            Dim target As IXLRange = defined.Ranges.First()
            Dim owner As Worksheet = Book.Worksheets.Wrap(target.Worksheet)
            Dim ra As IXLRangeAddress = target.RangeAddress
            Return New Range(owner, ra.FirstAddress.RowNumber, ra.FirstAddress.ColumnNumber,
                             ra.LastAddress.RowNumber, ra.LastAddress.ColumnNumber, RangeKind.Cells)
        End Function

        Private Function FirstVisibleOtherThanMe() As Worksheet
            For Each ws As IXLWorksheet In Book.Book.Worksheets
                If ws IsNot Sheet AndAlso ws.Visibility = XLWorksheetVisibility.Visible Then
                    Return Book.Worksheets.Wrap(ws)
                End If
            Next
            Return Nothing
        End Function

    End Class

End Namespace
