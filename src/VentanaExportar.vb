Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf


''' <summary>
''' Caller sets grid, f_ini and f_fin before showing; the first three grid columns are always left
''' out of the export. For Excel it also sets the filters of GenerarInforme.exportarTablaResumen
''' (filtros1 on the summary's columns, filtros2 on historico_picajes when f_ini is not "0"),
''' _auth_id and _id_empresa.
''' </summary>
Public Class VentanaExportar
    Public grid As DataGridView
    Public f_ini As String
    Public f_fin As String
    Public filtros1, filtros2 As String
    Public _auth_id, _id_empresa As String

    Private Sub pdf_export_Click(sender As Object, e As EventArgs) Handles pdf_export.Click
        ExportDataToPDFTable()
        Me.Close()

    End Sub

    Private Sub excel_export_Click(sender As Object, e As EventArgs) Handles excel_export.Click
        Dim informe As New GenerarInforme(f_ini, f_fin, New ArrayList, New ArrayList, New ArrayList, New ArrayList, New ArrayList, "Resumen Picajes (" & f_ini & " - " & f_fin & ")", _auth_id, _id_empresa)
        informe.exportarTablaResumen(filtros1, filtros2)
        Me.Close()
    End Sub


    Private Function GetDataTable() As DataTable
        'para sacar el table del datagrid, cojo el gridview y me salto las 3 primeras columnas. Cojo nombre de colunmas + filas a mandar en el pdf.


        Dim dt As DataTable
        dt = New DataTable("MyDataTable")
        Dim dr As DataRow
        ' Header text becomes the column name, so two grid columns with the same header would make
        ' Columns.Add throw.
        For j As Integer = 3 To grid.Columns.Count - 1
            Dim dc As New DataColumn(grid.Columns(j).HeaderText.ToString(), GetType(String))
            dt.Columns.Add(dc)
        Next


        For i As Integer = 0 To grid.Rows.Count - 1
            dr = dt.NewRow()

            For k As Integer = 3 To grid.Columns.Count - 1
                dr(grid.Columns(k).HeaderText.ToString()) = grid.Rows(i).Cells(k).Value.ToString()
            Next

            dt.Rows.Add(dr)

        Next

        dt.AcceptChanges()
        Return dt
    End Function

    Private Sub ExportDataToPDFTable()
        Dim pdftable As Paragraph
        pdftable = New Paragraph
        ' Landscape A4 is 842pt wide; minus the 5pt margins that leaves 832pt, enough for the
        ' fixed 800pt table.
        Dim doc As Document = New Document(PageSize.A4.Rotate, 5, 5, 5, 5)
        'selecciona donde poner el pdf, en este caso, en la carpeta "Mis Documentos", le pongo ejemplo.pdf
        Dim rutaOsalida As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "ejemplo.pdf")
        ' FileMode.Create overwrites any existing ejemplo.pdf in Documents.
        Dim fs As New System.IO.FileStream(rutaOsalida, System.IO.FileMode.Create)
        Try
        PdfWriter.GetInstance(doc, fs)
        doc.Open()
        'Resumen Picajes
        Dim fuenteTitulo As iTextSharp.text.Font = New iTextSharp.text.Font(iTextSharp.text.Font.TIMES_ROMAN, 12, iTextSharp.text.Font.BOLDITALIC Or iTextSharp.text.Font.UNDERLINE, BaseColor.LightGray)
        Dim fuenteSubtitulo As iTextSharp.text.Font = New iTextSharp.text.Font(iTextSharp.text.Font.TIMES_ROMAN, 7, iTextSharp.text.Font.BOLD, BaseColor.BLACK)
        Dim fuenteDatos As iTextSharp.text.Font = New iTextSharp.text.Font(iTextSharp.text.Font.TIMES_ROMAN, 6, iTextSharp.text.Font.NORMAL, BaseColor.BLACK)


        Dim frase As Phrase = New Phrase()
        frase = New Phrase(New Chunk("Resumen Picajes (" + f_ini + " - " + f_fin + ")", fuenteTitulo))
        doc.Add(frase)

        ' One PDF column per grid column from index 3; e.g. 30 grid columns give 27 PDF columns.
        Dim pdftable0 As PdfPTable = New PdfPTable(grid.Columns.Count - 3)
        pdftable0.TotalWidth = 800
        pdftable0.LockedWidth = True

        ' Upper bound Count - 4 gives Count - 3 entries, the same as the table columns, which
        ' SetWidths requires.
        Dim Widths(grid.Columns.Count - 4) As Single
        pdftable0.HorizontalAlignment = Element.ALIGN_CENTER
        pdftable0.SpacingBefore = 2
        Dim cel0 As PdfPCell = Nothing
        'meto headercolumns del grid.
        For d As Integer = 3 To grid.Columns.Count - 1
            ' Relative weights keyed by grid index: 3 for 4, 24, 26, 28; 2 for 3, 5, 6, 27, 29; 1
            ' otherwise. They share the 800pt.
            If d = 4 Or d = 24 Or d = 26 Or d = 28 Then
                Widths(d - 3) = 3
            ElseIf d = 3 Or d = 5 Or d = 6 Or d = 27 Or d = 29 Then
                Widths(d - 3) = 2
            Else
                Widths(d - 3) = 1
            End If
            cel0 = New PdfPCell(New Phrase(New Chunk(grid.Columns(d).HeaderText.ToString(), fuenteSubtitulo)))
            cel0.HorizontalAlignment = iTextSharp.text.Element.ALIGN_CENTER
            pdftable0.AddCell(cel0)
        Next

        pdftable0.SetWidths(Widths)

        'DataTable from DataGrid
        Dim dt As DataTable = GetDataTable()
        'DataGridView Data
        If dt IsNot Nothing Then
            Dim fuenteUsar As iTextSharp.text.Font

            For i As Integer = 0 To dt.Rows.Count - 1

                For j As Integer = 0 To dt.Columns.Count - 1

                    ' The last row is printed in the bold header font.
                    If i = dt.Rows.Count - 1 Then
                        fuenteUsar = fuenteSubtitulo
                    Else
                        fuenteUsar = fuenteDatos
                    End If
                    cel0 = New PdfPCell(New Phrase(dt.Rows(i)(j).ToString(), fuenteUsar))
                    ' j indexes the DataTable, so this centres grid columns 7 to 23.
                    If j > 3 And j < 21 Then
                        cel0.HorizontalAlignment = iTextSharp.text.Element.ALIGN_CENTER
                    Else
                        cel0.HorizontalAlignment = iTextSharp.text.Element.ALIGN_LEFT
                    End If


                    pdftable0.AddCell(cel0)

                Next

            Next

            'Agrego Tabla al Documento de pdf
            doc.Add(pdftable0)
        End If

        Finally
            If doc.IsOpen() Then doc.Close()
            fs.Close()
        End Try
        MsgBox("PDF Creado correctamente !!!")
    End Sub
End Class
