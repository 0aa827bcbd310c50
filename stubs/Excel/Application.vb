' Stand-in for Microsoft.Office.Interop.Excel, backed by ClosedXML: the Application object.
' No Excel process runs; workbooks live in memory and are written as real .xlsx files through ClosedXML.

Namespace Microsoft.Office.Interop.Excel

    Public Class Application

        Private ReadOnly _workbooks As Workbooks

        ' The workbook most recently added or opened; Application.Worksheets refers to it.
        Friend ActiveWorkbook As Workbook

        ' Range.Copy keeps its source here, and Range.PasteSpecial reads it. The system clipboard is not used.
        Friend Clipboard As Range

        Public Sub New()
            _workbooks = New Workbooks(Me)
        End Sub

        ' Screen updating, alerts and visibility mean nothing without a window; the values are only kept.
        Public Property ScreenUpdating As Boolean = True
        Public Property DisplayAlerts As Boolean = True
        Public Property Visible As Boolean = False

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _workbooks
            End Get
        End Property

        ' The sheets of the active workbook.
        Public ReadOnly Property Worksheets As Sheets
            Get
                If ActiveWorkbook Is Nothing Then
                    Throw New InvalidOperationException("No hay ningún libro abierto.")
                End If
                Return ActiveWorkbook.Worksheets
            End Get
        End Property

        ' Closes every workbook without saving, as Excel does after DisplayAlerts = False.
        Public Sub Quit()
            _workbooks.CloseAll()
            Clipboard = Nothing
        End Sub

    End Class

End Namespace
