' Writes per-centre operative summaries into an Excel workbook through Office interop.
' insertar_centro_operariosCentro prepares the section for one centre, either as its own sheet or
' as a block appended to one shared sheet. It writes the title rows and column headers and returns
' the sheet name. The caller then passes that name, with successive row numbers, to
' insertar_empleado_operariosCentro for each data row. The row cursor fila is shared by reference,
' so in shared-sheet mode each centre's block starts below the previous one, and both methods skip
' the first DataTable column.
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports Microsoft.Office.Interop.Excel
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Partial Public Class GenerarInforme

    ''' <summary>
    ''' Returns the sheet name and leaves fila on the first data row below the column headers; in
    ''' shared-sheet mode the incoming fila must be the row after the previous centre's last data
    ''' row, since the new block is placed relative to it.
    ''' </summary>
    Function insertar_centro_operariosCentro(oLibro As Workbook, lect As System.Data.DataTable, fases As String, cc As String, centrosPestaña As Boolean, ByRef fila As Long) As String
        Dim oHoja As Worksheet
        Dim columna As Integer
        Dim nombrePestaña As String
        Dim nombreHoja As String

        If centrosPestaña = True Then
            ' Sheet names are capped at 30 characters, under Excel's 31 limit. Two centres with
            ' the same first 30 characters get a numbered suffix so their names stay distinct.
            nombrePestaña = Strings.Left(IIf(cc.Equals(""), "Sin contrato", cc), 30)
            nombreHoja = nombreHojaLibre(oLibro, nombrePestaña)

            oHoja = oLibro.Worksheets.Add(, oLibro.Worksheets(oLibro.Worksheets.Count))
            oHoja.Name = nombreHoja
            oLibro.Worksheets(oHoja.Name).Select()

            oLibro.Worksheets(oHoja.Name).Range("a1:d1").Merge
            oLibro.Worksheets(oHoja.Name).Range("a1").Value = "Resumen de operarios por centro"
            oLibro.Worksheets(oHoja.Name).Range("a1").font.bold = True
            oLibro.Worksheets(oHoja.Name).Range("a1").font.name = "Arial"
            oLibro.Worksheets(oHoja.Name).Range("a1").font.size = 14

            oLibro.Worksheets(oHoja.Name).Range("a2:d2").Merge
            oLibro.Worksheets(oHoja.Name).Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
            oLibro.Worksheets(oHoja.Name).Range("a2").font.size = 12

            oLibro.Worksheets(oHoja.Name).Range("a3:r3").Merge
            oLibro.Worksheets(oHoja.Name).Range("a3").Value = fases
            oLibro.Worksheets(oHoja.Name).Range("a3").font.size = 12

            oLibro.Worksheets(oHoja.Name).Range("a4:d4").Merge
            ' A4 shows the truncated name before the sheet-name character replacement, so it can
            ' differ from the tab name.
            oLibro.Worksheets(oHoja.Name).Range("a4").Value = nombrePestaña
            oLibro.Worksheets(oHoja.Name).Range("a4").font.bold = True
            oLibro.Worksheets(oHoja.Name).Range("a4").font.size = 13

            ' Row 5 stays blank and the column headers go on row 6.
            fila = 6
        Else
            nombrePestaña = Strings.Left("Horas operarios por centro", 30)
            ' Shared-sheet mode: all centres go onto one sheet, which gets the report header on
            ' the first call and is reused afterwards.
            If BuscarHoja(oLibro, nombrePestaña) Then
                oHoja = oLibro.Worksheets(nombrePestaña)

                ' Leaves two blank rows before the centre title and one more before the headers:
                ' with fila = 20, the title lands in row 23 and the headers in row 25.
                oLibro.Worksheets(oHoja.Name).Range("a" & fila + 3 & ":d" & fila + 3).Merge
                oLibro.Worksheets(oHoja.Name).Range("a" & fila + 3).Value = IIf(cc.Equals(""), "Sin contrato", cc)
                oLibro.Worksheets(oHoja.Name).Range("a" & fila + 3).font.bold = True
                oLibro.Worksheets(oHoja.Name).Range("a" & fila + 3).font.size = 13

                fila = fila + 5
            Else
                oHoja = oLibro.Worksheets.Add(, oLibro.Worksheets(oLibro.Worksheets.Count))
                oHoja.Name = nombrePestaña
                oLibro.Worksheets(oHoja.Name).Select()

                oLibro.Worksheets(oHoja.Name).Range("a1:d1").Merge
                oLibro.Worksheets(oHoja.Name).Range("a1").Value = "Resumen de operarios por centro"
                oLibro.Worksheets(oHoja.Name).Range("a1").font.bold = True
                oLibro.Worksheets(oHoja.Name).Range("a1").font.name = "Arial"
                oLibro.Worksheets(oHoja.Name).Range("a1").font.size = 14

                oLibro.Worksheets(oHoja.Name).Range("a2:d2").Merge
                oLibro.Worksheets(oHoja.Name).Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
                oLibro.Worksheets(oHoja.Name).Range("a2").font.size = 12

                oLibro.Worksheets(oHoja.Name).Range("a3:r3").Merge
                oLibro.Worksheets(oHoja.Name).Range("a3").Value = fases
                oLibro.Worksheets(oHoja.Name).Range("a3").font.size = 12

                oLibro.Worksheets(oHoja.Name).Range("a4:d4").Merge
                oLibro.Worksheets(oHoja.Name).Range("a4").Value = IIf(cc.Equals(""), "Sin contrato", cc)
                oLibro.Worksheets(oHoja.Name).Range("a4").font.bold = True
                oLibro.Worksheets(oHoja.Name).Range("a4").font.size = 13

                fila = 6
            End If
        End If

        columna = 1

        For Each dcDataColum As DataColumn In lect.Columns
            ' The first column of lect gets no header, and DataTable column n lands in Excel
            ' column n-1, matching the offset used for the data in
            ' insertar_empleado_operariosCentro.
            If columna > 1 Then
                oLibro.Worksheets(oHoja.Name).Cells(fila, columna - 1).Value = dcDataColum.ColumnName
                oLibro.Worksheets(oHoja.Name).Cells(fila, columna - 1).font.bold = True
                oLibro.Worksheets(oHoja.Name).Cells(fila, columna - 1).font.size = 12
                oLibro.Worksheets(oHoja.Name).Cells(fila, columna - 1).EntireColumn.AutoFit()

                oLibro.Worksheets(oHoja.Name).Cells(fila, columna - 1).HorizontalAlignment = Constants.xlCenter
                oLibro.Worksheets(oHoja.Name).Cells(fila, columna - 1).VerticalAlignment = Constants.xlCenter

            End If

            columna = columna + 1
        Next
        ' Moves past the header row so the returned fila points at the first data row.
        fila = fila + 1

        insertar_centro_operariosCentro = oHoja.Name
    End Function

    ''' <summary>
    ''' fila is passed by value, so the caller must advance it for each row.
    ''' </summary>
    Sub insertar_empleado_operariosCentro(oLibro As Workbook, lect As DataRow, fila As Long, nombreHoja As String)
        Dim columna As Integer

        ' Starts at item 1, skipping item 0 just as the header loop skips the first column; a row
        ' with a single item writes nothing.
        For columna = 1 To lect.ItemArray.Length - 1
            oLibro.Worksheets(nombreHoja).Cells(fila, columna).Value = lect.ItemArray(columna)
            If columna = 1 Then
                oLibro.Worksheets(nombreHoja).Cells(fila, columna).RowHeight = 18
                ' Column A is autofitted again after each value, so it widens to fit the longest
                ' value so far; the other columns keep the width set when their headers were
                ' written.
                oLibro.Worksheets(nombreHoja).Cells(fila, columna).EntireColumn.AutoFit()
            End If

            oLibro.Worksheets(nombreHoja).Cells(fila, columna).VerticalAlignment = Constants.xlCenter
        Next
    End Sub

    ''' <summary>
    ''' A sheet name Excel takes for nombre (at most 30 characters): the characters it refuses
    ''' become "_", and a name already in the book gets a suffix "_2", "_3"...
    ''' </summary>
    Private Function nombreHojaLibre(oLibro As Workbook, nombre As String) As String
        ' Each of these characters is refused in sheet names and becomes an underscore.
        For Each c As Char In ":\/?*[]"
            nombre = nombre.Replace(c, "_"c)
        Next
        Dim libre As String = nombre
        Dim n As Integer = 1
        While BuscarHoja(oLibro, libre)
            n = n + 1
            ' Trims the base so the name plus suffix stays within 30 characters: a 30-character
            ' base with n = 2 keeps 28 characters plus "_2", and with n = 10 keeps 27 plus "_10".
            libre = Strings.Left(nombre, 30 - ("_" & n).Length) & "_" & n
        End While
        Return libre
    End Function
End Class
