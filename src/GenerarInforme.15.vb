Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.ApplicationServices
Imports Org.BouncyCastle.Crypto

Partial Public Class GenerarInforme

    Public Function insertar_centro_control_horas(olibro As Excel.Workbook, lect As DataRow, centroPestaña As Boolean, ByRef filaN As Long, d As DataTable, ByRef rawdata As Object(,), colIndexR As Integer, ByRef variable As Integer, rf As Integer, newArray As Object(,), nombreAnt As String) As String
        Dim oSheet As Excel.Worksheet

        Dim centro As String = ""
        If centroPestaña = True And Not IsNothing(lect) Then
            ' Excel sheet names allow at most 31 characters.
            centro = Strings.Left(lect("centro_cotizacion"), 30)
        ElseIf centroPestaña = False Then
            centro = "Control de horas"
        End If
        If centro <> "" Then
            Dim encontrado As Boolean = BuscarHoja(olibro, centro)
            If encontrado = True Then
                oSheet = olibro.Worksheets(centro)
            Else
                oSheet = olibro.Worksheets.Add(Type.Missing, olibro.Worksheets(olibro.Worksheets.Count), Type.Missing, Type.Missing)

                ' This receives the sheet's default name, so it runs before the rename below.
                formato_hoja(olibro, oSheet.Name.ToString)
                oSheet.Name = centro
                oSheet.Select()

                oSheet.Range("a1:g1").Merge()

                oSheet.Range("a1").Value = "Control de horas"
                oSheet.Range("a1").Font.Bold = True
                oSheet.Range("a1").Font.Name = "Arial"
                oSheet.Range("a1").Font.Size = 14

                oSheet.Range("a2:d2").Merge()
                oSheet.Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin

                filaN = filaN + 1
                Dim count As Integer = 0
                For Each dat In d.Columns
                    count = count + 1
                    oSheet.Cells(filaN, count) = dat.ColumnName
                    oSheet.Cells(filaN, count).font.bold = True
                Next
            End If
        End If
        ' The block is written to nombreAnt, which need not be the sheet just found or added.
        If newArray(0, 0) <> Nothing Then
            Dim columnName As String = String.Empty
            columnName = ExcelColName(colIndexR)

            Dim rangeParameter As String = ""
            If centroPestaña Then
                ' Each block goes under the last filled row of column A: the first one at row 5,
                ' under the headers in row 4; e.g. rf 10 on a new sheet gives A5 to row 14.
                Dim filaIni As Long = olibro.Worksheets(nombreAnt).Cells(olibro.Worksheets(nombreAnt).Cells.Rows.Count, "A").End(Excel.XlDirection.xlUp).Row + 1
                rangeParameter = String.Format("A{0}:{1}{2}", filaIni, columnName, rf + filaIni - 1)
            Else
                ' Rows are appended from the row in variable, which is then moved below the block;
                ' e.g. variable 5 and rf 10 give A5 to row 14, and variable becomes 15.
                rangeParameter = String.Format("A" & variable & ":{0}{1}", columnName, rf + (variable - 1))
                variable = variable + rf
            End If

            ' Luego, usa esta hoja en lugar de ActiveSheet
            olibro.Worksheets(nombreAnt).Range(rangeParameter).Value2 = newArray
            olibro.Worksheets(nombreAnt).Range("C:C").NumberFormat = "YYYY-MM-DD"
            ' The creation and modification dates (fh_creacion_picaje, fh_mod) are columns AI and AK.
            olibro.Worksheets(nombreAnt).Range("AI:AI").NumberFormat = "YYYY-MM-DD"
            olibro.Worksheets(nombreAnt).Range("AK:AK").NumberFormat = "YYYY-MM-DD"

            ' Primero, asegúrate de que la hoja de trabajo que estás manipulando es la que estás afectando
            olibro.Worksheets(nombreAnt).Range(rangeParameter).EntireColumn.AutoFit()

            ' rawdata is emptied after each write so the caller can refill it.
            Array.Clear(rawdata, 0, rawdata.Length)
        End If
        Return centro


    End Function



End Class
