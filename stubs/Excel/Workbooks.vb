' Stand-in for Microsoft.Office.Interop.Excel, backed by ClosedXML: the Workbooks collection (Add and Open).
' Each workbook is a ClosedXML XLWorkbook, so Open reads and SaveAs writes real .xlsx files.

Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Class Workbooks

        Private ReadOnly _app As Application
        Private ReadOnly _open As New List(Of Workbook)

        Friend Sub New(app As Application)
            _app = app
        End Sub

        ' A new workbook has a single sheet called "Hoja1", as in a Spanish Excel.
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            Dim book As New XLWorkbook()
            book.AddWorksheet("Hoja1")
            Return Track(New Workbook(_app, book))
        End Function

        Public Function Open(Filename As String) As Workbook
            Dim book As New XLWorkbook(Workbook.LocalPath(Filename))
            Return Track(New Workbook(_app, book))
        End Function

        Private Function Track(wb As Workbook) As Workbook
            _open.Add(wb)
            _app.ActiveWorkbook = wb
            Return wb
        End Function

        Friend Sub Forget(wb As Workbook)
            _open.Remove(wb)
            If _app.ActiveWorkbook Is wb Then
                _app.ActiveWorkbook = If(_open.Count > 0, _open(_open.Count - 1), Nothing)
            End If
        End Sub

        Friend Sub CloseAll()
            For Each wb In _open.ToArray()
                wb.Close()
            Next
        End Sub

    End Class

End Namespace
