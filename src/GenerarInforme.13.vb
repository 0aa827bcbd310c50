' Builds an Excel workbook of contract histories for the chosen employees of the current company,
' saves it as an .xlsx file under Documents\Nobita\Informes, and opens that folder.
' Generar_fichaEmpleado asks for a file name, runs one MySQL query through BBDD and loads the
' result into a DataTable. It then walks the rows in order, writing a title and column headers
' whenever the employee changes and passing each contract row to insertar_contrato. The loader
' form shows progress, and at the end the Excel COM objects are released and windowless Excel
' processes started during the run are killed.
Imports Microsoft.Office.Interop
Imports ControlDeHoras.ControlErrores
Imports MySqlConnector
Partial Public Class GenerarInforme

    ''' <summary>
    ''' Returns "0" after a workbook is saved or when the query finds no rows, and the exception
    ''' message on failure. If the user cancels the name prompt, it returns an empty string.
    ''' </summary>
    Public Function Generar_fichaEmpleado() As String
        Dim documentPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Nobita\Informes"
        If Not IO.Directory.Exists(documentPath) Then
            IO.Directory.CreateDirectory(documentPath)
        End If
        Dim nombre As String = comprobarNombre(documentPath, nombreFichero, "Nombre del fichero")
        ' An empty name re-prompts with the "already exists" text. The loop ends on any non-empty
        ' value, so a cancel ("-1") goes on to the Else branch.
        Do While nombre = ""
            nombre = comprobarNombre(documentPath, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        Loop
        If nombre <> "" And nombre <> "-1" Then
            Dim objApp As Excel.Application = Nothing
            Dim objLibro As Excel.Workbook = Nothing
            Dim abrirBBDD As BBDD = Nothing
            Try
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()
                ' Excel processes already running are the user's; only new windowless ones are ended.
                Dim excelPrevios As List(Of Integer) = Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToList()
                objApp = New Excel.Application
                objApp.ScreenUpdating = False
                objLibro = objApp.Workbooks.Add
                abrirBBDD = New BBDD
                If Not abrirBBDD.isOpen Then
                    abrirBBDD.abrirConexion()
                End If
                Dim ids_empleados As String = ""
                ' Joins the ids into a comma list with no trailing comma, e.g. 4, 7, 9 becomes
                ' "4,7,9", for the SQL IN clause.
                For i = 0 To empleados_id.Count - 1
                    If i = empleados_id.Count - 1 Then
                        ids_empleados = ids_empleados & empleados_id(i)
                    Else
                        ids_empleados = ids_empleados & empleados_id(i) & ","
                    End If
                Next
                Dim sqlWhere_id_empresa As String = ""
                ' With no ids selected, the filter keeps only the company, so every matching
                ' employee is listed.
                If ids_empleados <> "" Then
                    sqlWhere_id_empresa = sqlWhere_id_empresa & "WHERE e.cod_empleado IN(" & ids_empleados & ") AND empre.id_empresa = " & _id_empresa
                Else
                    sqlWhere_id_empresa = sqlWhere_id_empresa & "WHERE empre.id_empresa = " & _id_empresa
                End If
                objLibro.Worksheets("Hoja1").Select()
                objLibro.Worksheets("Hoja1").Range("a1:e1").Merge()
                objLibro.Worksheets("Hoja1").Range("a1").Value = "Fichas empleados"
                objLibro.Worksheets("Hoja1").Range("a1").font.bold = True
                objLibro.Worksheets("Hoja1").Range("a1").font.name = "Arial"
                objLibro.Worksheets("Hoja1").Range("a1").font.size = 14

                ' Ordering by employee code and then by f_alta descending keeps each employee's
                ' rows together, newest contract first. The grouping loop below depends on this,
                ' because it starts a new block only when the Empleado value changes.
                Dim sql As String = "SELECT 
                                CONCAT(e.apellidos, ', ', e.nombre) AS Empleado,
                                hc.id_contrato AS cod_contrato,
                                cc.centro_cotizacion,
                                ct.centro_trabajo,
		                        hc.f_alta,
                                hc.f_baja
                            FROM empleados AS e 
                            LEFT JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado
                            LEFT JOIN centros_cotizacion AS cc On cc.id_centro_cotizacion = hc.id_centro_cotizacion
                            LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                            LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                            LEFT JOIN empresas As empre ON empre.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
                            LEFT JOIN contratos AS c ON c.cod_contrato = hc.id_contrato
                            " & sqlWhere_id_empresa & " ORDER BY e.cod_empleado ASC, hc.f_alta DESC"
                Dim consulta As MySqlDataReader = abrirBBDD.consulta(sql)
                Dim lectorEmpleados As New DataTable
                lectorEmpleados.Load(consulta)
                Dim numRows = lectorEmpleados.Rows.Count
                ' j is the next sheet row to write. It starts at 3, below the title in row 1 and a
                ' blank row 2.
                Dim j As Long = 3
                ' "0" marks that no employee block has been written yet, so the first block gets
                ' no extra gap.
                Dim lastName As String = "0"
                Dim limiteBarra As Double = 0
                ' Each row adds an equal share of 100, e.g. 3 rows add 33.33333 each. This is
                ' computed before the zero-row check, so with no rows it is never used.
                Dim addBarra As Double = Math.Round(100 / numRows, 5, MidpointRounding.AwayFromZero)
                loader.loader.Text = "Generando..."
                If numRows > 0 Then
                    For Each lect As DataRow In lectorEmpleados.Rows
                        ' Example layout: the first employee's name goes in row 3, headers in row
                        ' 5, and contracts from row 6. After two contracts j is 8, so the next
                        ' employee gets a 2-row gap: name in row 10, headers in row 12, contracts
                        ' from row 13.
                        If lect("Empleado") <> lastName Then
                            If lastName <> "0" Then
                                j = j + 2
                            End If
                            objLibro.Worksheets("Hoja1").Select()
                            objLibro.Worksheets("Hoja1").Range("a" & j & ":e" & j).Merge()
                            objLibro.Worksheets("Hoja1").Range("a" & j).Value = lect("Empleado")
                            objLibro.Worksheets("Hoja1").Range("a" & j).font.bold = True
                            objLibro.Worksheets("Hoja1").Range("a" & j).font.size = 12
                            Dim i As Integer = 1
                            ' i counts the query columns from 1 and skips the first (Empleado).
                            ' cod_contrato, centro_cotizacion, centro_trabajo, f_alta and f_baja
                            ' therefore land in sheet columns 1 to 5, matching where
                            ' insertar_contrato writes the values.
                            For Each column As DataColumn In lectorEmpleados.Columns
                                If i > 1 Then
                                    objLibro.Worksheets("Hoja1").Cells(j + 2, i - 1).Value = column.ColumnName
                                    objLibro.Worksheets("Hoja1").Cells(j + 2, i - 1).font.bold = True
                                    objLibro.Worksheets("Hoja1").Cells(j + 2, i - 1).font.size = 12
                                    objLibro.Worksheets("Hoja1").Cells(j + 2, i - 1).EntireColumn.AutoFit()
                                    objLibro.Worksheets("Hoja1").Cells(j + 2, i - 1).HorizontalAlignment = Excel.Constants.xlCenter
                                    objLibro.Worksheets("Hoja1").Cells(j + 2, i - 1).VerticalAlignment = Excel.Constants.xlCenter
                                End If
                                i = i + 1
                            Next
                            ' Moves past the name row, the blank row and the header row to the
                            ' first contract row.
                            j = j + 3
                        End If
                        insertar_contrato(objLibro, lect, j)
                        j = j + 1
                        lastName = lect("Empleado")


                        limiteBarra = limiteBarra + addBarra
                        ' Rounded shares can add up to slightly more than 100, so the bar value is
                        ' capped.
                        If limiteBarra > 100 Then
                            loader.loader.Value = 100
                        Else
                            loader.loader.Value = Math.Round(limiteBarra)
                        End If
                        loader.loader.Text = loader.loader.Value & "%"
                    Next

                    objLibro.Worksheets("Hoja1").select()
                    objLibro.Worksheets("Hoja1").Range("a1").Select()
                    objLibro.SaveAs(documentPath & "\" & nombre & ".xlsx")
                    abrirCarpeta(documentPath)
                    tool.log(_auth_id, "", "Info", "El informe " & nombre & " se ha generado correctamente", "", True)
                    ' Alerts are turned off so closing the saved workbook does not prompt the
                    ' user.
                    objApp.DisplayAlerts = False
                    objLibro.Close()
                    ' The workbook is released before the application is quit and released, so
                    ' Excel is not left holding an open book.
                    ReleaseComObject(objLibro)
                    objLibro = Nothing
                    objApp.Quit()
                    ReleaseComObject(objApp)
                    objApp = Nothing
                    consulta.close()
                    ' Only Excel processes with no window title that were absent before this run
                    ' are killed, so the user's own Excel sessions stay open.
                    Dim procesos As Process() = Process.GetProcessesByName("EXCEL")
                    For Each proceso As Process In procesos
                        If proceso.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(proceso.Id) Then
                            proceso.Kill()
                        End If
                    Next
                Else
                    ' No rows: the same cleanup runs but nothing is saved, and the user gets a
                    ' notice instead.
                    objApp.DisplayAlerts = False
                    objLibro.Close()
                    ReleaseComObject(objLibro)
                    objLibro = Nothing
                    objApp.Quit()
                    ReleaseComObject(objApp)
                    objApp = Nothing
                    consulta.close()
                    Dim procesos As Process() = Process.GetProcessesByName("EXCEL")
                    For Each proceso As Process In procesos
                        If proceso.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(proceso.Id) Then
                            proceso.Kill()
                        End If
                    Next
                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If

                loader.loader.Text = "Completado."
                ' On success the connection is closed here. Both error paths leave it to
                ' cerrarRecursosInforme, which also gets the Excel objects, any of which may still
                ' be Nothing.
                abrirBBDD.cerrarConexion()
                loader.Close()
                Return "0"
            Catch ex As MySqlException
                loader.Close()
                cerrarRecursosInforme(objApp, objLibro, abrirBBDD)
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Ficha Empleado", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
                Return ex.Message
            Catch ex As Exception
                loader.Close()
                cerrarRecursosInforme(objApp, objLibro, abrirBBDD)
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Ficha Empleado", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                Return ex.Message
            End Try
        Else
            Dim error_ventana As String = ""
            ' A cancelled prompt ("-1") returns an empty string, so no error text is shown.
            If nombre = "-1" Then
                error_ventana = ""
            Else
                error_ventana = "No se ha generado el informe nombre incorrecto"
            End If
            Return error_ventana
        End If
    End Function

    ''' <summary>
    ''' Writes one query row into sheet row fila. It skips index 0 (Empleado), so item i goes to
    ''' column i. Only the first two columns get row height 18 and auto-fit, while every written
    ''' cell is vertically centred. The caller moves fila forward after each call.
    ''' </summary>
    Public Sub insertar_contrato(oLibro As Microsoft.Office.Interop.Excel.Workbook, lect As DataRow, fila As Long)
        For i = 1 To lect.ItemArray.Length - 1
            oLibro.Worksheets("Hoja1").Cells(fila, i).Value = lect.ItemArray.ElementAt(i)
            If i <= 2 Then
                oLibro.Worksheets("Hoja1").Cells(fila, i).RowHeight = 18
                oLibro.Worksheets("Hoja1").Cells(fila, i).EntireColumn.AutoFit()
            End If
            oLibro.Worksheets("Hoja1").Cells(fila, i).VerticalAlignment = Excel.Constants.xlCenter
        Next
    End Sub
End Class
