' Stand-in for Microsoft.Office.Interop.Excel, backed by ClosedXML: a workbook.
' It wraps a ClosedXML XLWorkbook; SaveAs writes a real .xlsx file.

Imports System.IO
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Class Workbook

        Friend ReadOnly App As Application
        Friend ReadOnly Book As XLWorkbook
        Private ReadOnly _sheets As Sheets

        ' The sheet that Select, Sheets.Add and Delete leave active.
        Friend Active As Worksheet

        Friend Sub New(app As Application, book As XLWorkbook)
            Me.App = app
            Me.Book = book
            _sheets = New Sheets(Me)
            Dim first As IXLWorksheet = book.Worksheets.FirstOrDefault(Function(w) w.TabActive)
            If first Is Nothing Then first = book.Worksheet(1)
            Active = _sheets.Wrap(first)
        End Sub

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return _sheets
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return _sheets
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return Active
            End Get
        End Property

        ' Writes the workbook as .xlsx. The program builds paths with "\" separators.
        Public Sub SaveAs(Optional Filename As Object = Nothing)
            For Each ws As IXLWorksheet In Book.Worksheets
                ws.TabSelected = False
                ws.TabActive = False
            Next
            If Active IsNot Nothing Then
                Active.Sheet.TabSelected = True
                Active.Sheet.TabActive = True
            End If
            ' Formula results are stored too, as Excel stores them.
            Book.SaveAs(LocalPath(CStr(Filename)), New SaveOptions With {.EvaluateFormulasBeforeSaving = True})
        End Sub

        ' Closes without saving (the program always sets DisplayAlerts = False first).
        Public Sub Close()
            Book.Dispose()
            App.Workbooks.Forget(Me)
        End Sub

        Friend Shared Function LocalPath(fileName As String) As String
            If Path.DirectorySeparatorChar <> "\"c Then
                fileName = fileName.Replace("\"c, Path.DirectorySeparatorChar)
            End If
            Return fileName
        End Function

    End Class

End Namespace
