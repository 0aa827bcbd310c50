' Writes the heading block for one cost centre into an Excel workbook and returns the sheet name,
' so the caller can then write that centre's rows there. Depending on centroPestaña, each centre
' gets its own new sheet, or all centres share the sheet "Resumen costes por centro", which is
' created on first use and appended to afterwards. The ByRef fila is the row cursor shared with
' the caller: on return it points at the first row for data. The header cells come from the
' DataTable's column names, skipping the first four columns.
Imports System.Data.OleDb


Partial Public Class GenerarInforme

    ''' <summary>
    ''' The header row is fixed at row 6 on a new sheet but follows fila on an existing summary
    ''' sheet, so callers must pass back the fila left by the previous call.
    ''' </summary>
    Public Function insertar_centro_costes(oLibro As Microsoft.Office.Interop.Excel.Workbook, lect As DataTable, cc As String, ByRef fila As Long, centroPestaña As Boolean) As String
        Dim oHoja As Microsoft.Office.Interop.Excel.Worksheet
        Dim i As Integer
        If centroPestaña Then
            ' The sheet is added after the current last sheet, so sheets follow call order.
            oHoja = oLibro.Worksheets.Add(System.Reflection.Missing.Value, oLibro.Worksheets(oLibro.Worksheets.Count), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            ' An empty cc becomes "Sin contrato", and the name is cut to 30 characters before
            ' nombreHojaLibre picks the final name.
            oHoja.Name = nombreHojaLibre(oLibro, Strings.Left(IIf(cc.Equals(""), "Sin contrato", cc), 30))
            'insertamos la tabla de fases a la hoja
            oLibro.Worksheets(oHoja.Name).Select()

            oLibro.Worksheets(oHoja.Name).Range("a1:d1").Merge()
            oLibro.Worksheets(oHoja.Name).Range("a1").Value = "Resumen costes por fase"
            oLibro.Worksheets(oHoja.Name).Range("a1").font.bold = True
            oLibro.Worksheets(oHoja.Name).Range("a1").font.name = "Arial"
            oLibro.Worksheets(oHoja.Name).Range("a1").font.size = 14

            oLibro.Worksheets(oHoja.Name).Range("a2:d2").Merge()
            oLibro.Worksheets(oHoja.Name).Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
            oLibro.Worksheets(oHoja.Name).Range("a2").font.size = 12

            oLibro.Worksheets(oHoja.Name).Range("a4:d4").Merge()
            oLibro.Worksheets(oHoja.Name).Range("a4").Value = IIf(cc.Equals(""), "Sin contrato", cc)
            oLibro.Worksheets(oHoja.Name).Range("a4").font.bold = True
            oLibro.Worksheets(oHoja.Name).Range("a4").font.size = 12

            ' Headers start in column A, so column E holds the ninth DataTable column.
            oLibro.Worksheets(oHoja.Name).Columns("E").NumberFormat = "#,##0.00 €"


            i = 1
            For Each oColumn As DataColumn In lect.Columns
                ' i numbers DataTable columns from 1, and i - 4 maps them to sheet columns. For
                ' example, with 7 columns, columns 5, 6 and 7 land in A, B and C.
                If i > 4 Then
                    oLibro.Worksheets(oHoja.Name).Cells(6, i - 4).Value = oColumn.ColumnName
                    oLibro.Worksheets(oHoja.Name).Cells(6, i - 4).font.bold = True
                    oLibro.Worksheets(oHoja.Name).Cells(6, i - 4).font.size = 12
                    ' AutoFit runs while only the header text is in the column, so the width fits
                    ' the header.
                    oLibro.Worksheets(oHoja.Name).Cells(6, i - 4).EntireColumn.AutoFit()
                    oLibro.Worksheets(oHoja.Name).Cells(6, i - 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                    oLibro.Worksheets(oHoja.Name).Cells(6, i - 4).VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                End If
                i += 1
            Next
            ' Data begins directly under header row 6.
            fila = 7
        Else
            If BuscarHoja(oLibro, "Resumen costes por centro") = True Then
                oHoja = oLibro.Worksheets("Resumen costes por centro")

                ' With fila at 20 on entry, the centre title goes in row 21, row 22 stays blank,
                ' headers go in row 23, and fila returns as 24.
                fila = fila + 1

                'insertamos la tabla de fases a la hoja
                oLibro.Worksheets(oHoja.Name).Range("a" & fila & ":d" & fila).Merge()
                oLibro.Worksheets(oHoja.Name).Range("a" & fila).Value = IIf(cc.Equals(""), "Sin contrato", cc)
                oLibro.Worksheets(oHoja.Name).Range("a" & fila).font.bold = True
                oLibro.Worksheets(oHoja.Name).Range("a" & fila).font.size = 12

                fila = fila + 2

                i = 1

                For Each oColumn As DataColumn In lect.Columns
                    If i > 4 Then
                        oLibro.Worksheets(oHoja.Name).Cells(fila, i - 4).Value = oColumn.ColumnName
                        oLibro.Worksheets(oHoja.Name).Cells(fila, i - 4).font.bold = True
                        oLibro.Worksheets(oHoja.Name).Cells(fila, i - 4).font.size = 12
                        oLibro.Worksheets(oHoja.Name).Cells(fila, i - 4).EntireColumn.AutoFit()
                        oLibro.Worksheets(oHoja.Name).Cells(fila, i - 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                        oLibro.Worksheets(oHoja.Name).Cells(fila, i - 4).VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                    End If
                    i += 1
                Next
                ' Moves fila below the header row to where the caller writes data.
                fila = fila + 1
            Else
                'si no existe la creamos
                oHoja = oLibro.Worksheets.Add(System.Reflection.Missing.Value, oLibro.Worksheets(oLibro.Worksheets.Count), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                ' The name is under 30 characters, so Left leaves it unchanged and later lookups
                ' by this exact name find it.
                oHoja.Name = Strings.Left("Resumen costes por centro", 30)
                'insertamos la tabla de fases a la hoja
                oLibro.Worksheets(oHoja.Name).Select()

                oLibro.Worksheets(oHoja.Name).Range("a1:d1").Merge()
                oLibro.Worksheets(oHoja.Name).Range("a1").Value = "Resumen costes por fase"
                oLibro.Worksheets(oHoja.Name).Range("a1").font.bold = True
                oLibro.Worksheets(oHoja.Name).Range("a1").font.name = "Arial"
                oLibro.Worksheets(oHoja.Name).Range("a1").font.size = 14

                oLibro.Worksheets(oHoja.Name).Range("a2:d2").Merge()
                oLibro.Worksheets(oHoja.Name).Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
                oLibro.Worksheets(oHoja.Name).Range("a2").font.size = 12

                oLibro.Worksheets(oHoja.Name).Range("a4:d4").Merge()
                oLibro.Worksheets(oHoja.Name).Range("a4").Value = IIf(cc.Equals(""), "Sin contrato", cc)
                oLibro.Worksheets(oHoja.Name).Range("a4").font.bold = True
                oLibro.Worksheets(oHoja.Name).Range("a4").font.size = 12

                oLibro.Worksheets(oHoja.Name).Columns("E").NumberFormat = "#,##0.00 €"


                i = 1
                For Each oColumn As DataColumn In lect.Columns
                    If i > 4 Then
                        oLibro.Worksheets(oHoja.Name).Cells(6, i - 4).Value = oColumn.ColumnName
                        oLibro.Worksheets(oHoja.Name).Cells(6, i - 4).font.bold = True
                        oLibro.Worksheets(oHoja.Name).Cells(6, i - 4).font.size = 12
                        oLibro.Worksheets(oHoja.Name).Cells(6, i - 4).EntireColumn.AutoFit()
                        oLibro.Worksheets(oHoja.Name).Cells(6, i - 4).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                        oLibro.Worksheets(oHoja.Name).Cells(6, i - 4).VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                    End If
                    i += 1
                Next
                ' fila is advanced by 7, not set to 7. It lands just under header row 6 only when
                ' fila is 0 on entry.
                fila = fila + 7
            End If
        End If
        ' In the new-sheet branch this is the name assigned above, which the caller needs because
        ' it may differ from cc.
        Return oHoja.Name
    End Function

End Class
