' Writes report data from DataTables into the "Hoja1" worksheet of an Excel workbook through COM
' interop. insertar_Emp writes a date-range title, an employee name row and column headers for one
' employee block, dropping the table's first column. insertar_dia then fills a single data row,
' also dropping the first field so its values line up under those headers. insertarTodo writes the
' title, every header and every row itself. It advances the caller's row counters and updates the
' loader progress bar as it goes, using the class's fecha_inicio and fecha_fin for the title.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports CircularProgressBar

Imports excel = Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports MySqlConnector

Partial Public Class GenerarInforme
    ''' <summary>
    ''' Layout is relative to fila: the title goes in row fila, the employee name in fila+1 and the
    ''' headers in fila+3, leaving fila+2 blank.
    ''' </summary>
    Public Sub insertar_Emp(oLibro As Workbook, lect As System.Data.DataTable, empleado As String, fila As Long)
        oLibro.Worksheets("Hoja1").Select()
        oLibro.Worksheets("Hoja1").Range("a" & fila & ":" & "d" & fila).Merge()
        oLibro.Worksheets("Hoja1").Range("a" & fila).Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
        oLibro.Worksheets("Hoja1").Range("a" & fila).font.size = 12

        oLibro.Worksheets("Hoja1").Range("a" & fila + 1 & ":" & "e" & fila + 1).Merge()
        oLibro.Worksheets("Hoja1").Range("a" & fila + 1).Value = empleado
        oLibro.Worksheets("Hoja1").Range("a" & fila + 1).font.bold = True
        oLibro.Worksheets("Hoja1").Range("a" & fila + 1).font.size = 12
        Dim columnas As Integer = 1

        '--------- CABECERAS
        For Each col As DataColumn In lect.Columns
            ' Skips the first DataColumn, and columnas-1 shifts the rest left so the second
            ' column's header lands in column A.
            If columnas > 1 Then
                oLibro.Worksheets("Hoja1").Cells(fila + 3, columnas - 1).Value = col.ColumnName
                oLibro.Worksheets("Hoja1").Cells(fila + 3, columnas - 1).font.bold = True
                oLibro.Worksheets("Hoja1").Cells(fila + 3, columnas - 1).font.size = 12
                oLibro.Worksheets("Hoja1").Cells(fila + 3, columnas - 1).EntireColumn.AutoFit()
                oLibro.Worksheets("Hoja1").Cells(fila + 3, columnas - 1).HorizontalAlignment = excel.Constants.xlCenter
                oLibro.Worksheets("Hoja1").Cells(fila + 3, columnas - 1).VerticalAlignment = excel.Constants.xlCenter
            End If
            columnas += 1
        Next
    End Sub
    Public Sub insertar_dia(oLibro As Workbook, lect As DataRow, fila As Long)

        ' Starts at index 1, so field 0 is dropped and field i goes to column i. For example, a
        ' four-field row fills columns 1 to 3, matching the headers from insertar_Emp.
        For i As Integer = 1 To lect.ItemArray.Length - 1

            oLibro.Worksheets("Hoja1").Cells(fila, i).Value = lect.ItemArray(i)
            ' Only the first two sheet columns get the fixed height and autofit.
            If (i <= 2) Then
                oLibro.Worksheets("Hoja1").Cells(fila, i).RowHeight = 18
                oLibro.Worksheets("Hoja1").Cells(fila, i).EntireColumn.AutoFit()
            End If

            oLibro.Worksheets("Hoja1").Cells(fila, i).VerticalAlignment = excel.Constants.xlCenter
        Next
    End Sub


    Public Sub insertarTodo(oLibro As Workbook, lect As System.Data.DataTable, ByRef fila As Long, ByRef filaIni As Long)
        Dim acumulado As Double = 0
        ' This is each row's share of 100. With 6 rows it is 16.66667.
        Dim porcIncremento = Math.Round(100 / lect.Rows.Count, 5, MidpointRounding.AwayFromZero)
        oLibro.Worksheets("Hoja1").Select()
        oLibro.Worksheets("Hoja1").Range("a" & fila & ":" & "d" & fila).Merge()
        oLibro.Worksheets("Hoja1").Range("a" & fila).Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
        oLibro.Worksheets("Hoja1").Range("a" & fila).font.size = 12

        Dim columnas As Integer = 1

        '--------- CABECERAS
        For Each col As DataColumn In lect.Columns
            oLibro.Worksheets("Hoja1").Cells(fila + 2, columnas).Value = col.ColumnName
            oLibro.Worksheets("Hoja1").Cells(fila + 2, columnas).font.bold = True
            oLibro.Worksheets("Hoja1").Cells(fila + 2, columnas).font.size = 12
            oLibro.Worksheets("Hoja1").Cells(fila + 2, columnas).EntireColumn.AutoFit()
            oLibro.Worksheets("Hoja1").Cells(fila + 2, columnas).HorizontalAlignment = excel.Constants.xlCenter
            oLibro.Worksheets("Hoja1").Cells(fila + 2, columnas).VerticalAlignment = excel.Constants.xlCenter
            columnas += 1
        Next


        ' Headers sit at fila+2, so values start at fila+3. filaIni hands that first data row back
        ' to the caller, and on return fila points at the row after the last value.
        fila = fila + 3
        filaIni = fila                                          'me guardo la fila inicial del valor de la columna

        '---------VALORES
        For i As Integer = 0 To lect.Rows.Count - 1
            For j = 0 To lect.Rows(i).ItemArray.Length - 1
                oLibro.Worksheets("Hoja1").Cells(fila, j + 1).Value = lect.Rows(i).ItemArray(j)
                ' Only the first four columns get the fixed 18-point height and autofit.
                If (j <= 3) Then
                    oLibro.Worksheets("Hoja1").Cells(fila, j + 1).RowHeight = 18
                    oLibro.Worksheets("Hoja1").Cells(fila, j + 1).EntireColumn.AutoFit()
                End If

                oLibro.Worksheets("Hoja1").Cells(fila, j + 1).VerticalAlignment = excel.Constants.xlCenter
            Next
            fila += 1

            acumulado += porcIncremento

            ' The rounded shares can sum past 100. For example, 6 × 16.66667 = 100.00002, so the
            ' bar is clamped at 100.
            If (acumulado > 100) Then
                loader.loader.Value = 100
            Else
                loader.loader.Value = acumulado
            End If

            ' The label shows the bar's current value followed by a percent sign.
            loader.loader.Text = loader.loader.Value & "%"
        Next

    End Sub
End Class
