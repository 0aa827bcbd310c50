' Builds an Excel report of time entries that are flagged as pending review within a date range,
' and saves it under the user's Documents folder. Generar_observaciones gets a file name from
' comprobarNombre, then opens a hidden Excel instance and a database connection. It runs one MySQL
' query, copies the rows into a 2-D array, writes that array to the sheet in a single assignment,
' saves the file, opens its folder and logs the result. It reads class state it does not set here:
' fecha_inicio, fecha_fin, _id_empresa, _auth_id, nombreFichero and the loader form. When an error
' occurs, cerrarRecursosInforme releases whatever was already opened.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports MySqlConnector
Imports System.IO

Partial Public Class GenerarInforme
    ''' <summary>
    ''' Returns "0" when the report is saved or has no rows, the exception message when a database
    ''' or general error occurs, and a fixed message when no usable name was chosen.
    ''' </summary>
    Function Generar_observaciones() As String
        ' The report folder is created on first use, so SaveAs always finds an existing directory.
        Dim ruta As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Cybenor\Informes"
        If Not System.IO.Directory.Exists(ruta) Then
            System.IO.Directory.CreateDirectory(ruta)
        End If

        Dim resultado As String = comprobarNombre(ruta, nombreFichero, "Nombre del fichero")
        ' An empty result means the name was refused because a file with that name already exists,
        ' so the user is asked again, each time with the "already exists" prompt.
        While resultado = ""
            resultado = comprobarNombre(ruta, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While

        ' A result of "-1" skips the whole report and returns the wrong-name message.
        If resultado <> "" And resultado <> "-1" Then
            Dim ObjetoExcel As Microsoft.Office.Interop.Excel.Application = Nothing
            Dim libro As Microsoft.Office.Interop.Excel.Workbook = Nothing
            Dim bd As BBDD = Nothing
            Try
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()


                ' Excel processes already running are the user's; only new windowless ones are ended.
                Dim excelPrevios As List(Of Integer) = Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToList()
                ObjetoExcel = New Microsoft.Office.Interop.Excel.Application
                ObjetoExcel.ScreenUpdating = False
                libro = ObjetoExcel.Workbooks.Add

                bd = New BBDD
                ' The connection is opened only if BBDD is not already open.
                If Not bd.isOpen() Then bd.abrirConexion()

                libro.Worksheets("Hoja1").Select
                libro.Worksheets("Hoja1").Range("a1:g1").Merge
                libro.Worksheets("Hoja1").Range("a1").Value = "Resumen partes pendientes de revisar"
                libro.Worksheets("Hoja1").Range("a1").font.bold = True
                libro.Worksheets("Hoja1").Range("a1").font.name = "Arial"
                libro.Worksheets("Hoja1").Range("a1").font.size = 14
                libro.Worksheets("Hoja1").Range("a2:d2").Merge
                ' The date strings are shown exactly as the class holds them; the query below uses
                ' the same values as an inclusive range.
                libro.Worksheets("Hoja1").Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin


                ' The inner query yields one row for each breakdown line of each pending entry.
                ' The employee comes from the contract history when the entry has a contract,
                ' otherwise from the entry itself. Entries are kept when their delegation belongs
                ' to the company or one of its child companies (through the GROUP_CONCAT list and
                ' FIND_IN_SET), or has no delegation. The contribution account's delegation must
                ' also be one of the user's delegations, or null. The outer query groups by entry
                ' and sums hours into one column per hour-type id from 1 to 17. For example, a
                ' subject "X" with siglas_prev "A", subasunto 3 and an empty siglas_post is shown
                ' as "X-A3".
                Dim consulta As String = "SELECT
	                                s.revision AS `Revision`,
	                                s.f_picaje AS `F.Picaje`,
	                                CONCAT(e.apellidos,', ', e.nombre) AS `Empleado`,
	                                CONCAT(a.asunto, IF(su.siglas_prev <> '' OR su.subasunto <> 0 OR su.siglas_post <> '', 
                                                                CONCAT('-', su.siglas_prev, IF(su.subasunto <> 0, su.subasunto, ''), su.siglas_post), '')) AS `Asunto`,
	                                s.observaciones AS `Observaciones`,
	                                s.id_empleado_creacion AS `Creador`,
	                                s.fh_creacion_picaje AS `F.Creacion`,
	                                s.id_empleado_mod AS` Modificador`,
	                                s.fh_mod AS `F.Modificacion`,
	                                SUM(IF(s.id_tipo_hora = 1, s.horas, 0)) AS `H.Normales`,
	                                SUM(IF(s.id_tipo_hora = 2, s.horas, 0)) AS `H.Extras`,
	                                SUM(IF(s.id_tipo_hora = 3, s.horas, 0)) AS `H.Festivos`,
	                                SUM(IF(s.id_tipo_hora = 4, s.horas, 0)) AS `H.Extras Mantenimiento`,
	                                SUM(IF(s.id_tipo_hora = 5, s.horas, 0)) AS `H.Extras Nocturnas`,
	                                SUM(IF(s.id_tipo_hora = 6, s.horas, 0)) AS `H.Nocturnas`,
	                                SUM(IF(s.id_tipo_hora = 7, s.horas, 0)) AS `H.Incapacidad Temporal`,
	                                SUM(IF(s.id_tipo_hora = 8, s.horas, 0)) AS `H.Vacaciones`,
	                                SUM(IF(s.id_tipo_hora = 9, s.horas, 0)) AS `H.Descanso Compensado`,
	                                SUM(IF(s.id_tipo_hora = 10, s.horas, 0)) AS `H.Consulta Medica`,
	                                SUM(IF(s.id_tipo_hora = 11, s.horas, 0)) AS `H.Alta Previa`,
	                                SUM(IF(s.id_tipo_hora = 12, s.horas, 0)) AS `H.Falta Injustificada`,
	                                SUM(IF(s.id_tipo_hora = 13, s.horas, 0)) AS `H.Sindicales`,
	                                SUM(IF(s.id_tipo_hora = 14, s.horas, 0)) AS `H.Permiso Retribuido`,
	                                SUM(IF(s.id_tipo_hora = 15, s.horas, 0)) AS `H.Permiso No Retribuido`,
	                                SUM(IF(s.id_tipo_hora = 16, s.horas, 0)) AS `H.Extras Festivos Mantenimiento`,
	                                SUM(IF(s.id_tipo_hora = 17, s.horas, 0)) AS `H.Extras Nocturnas Mantenimiento`
                                FROM (
                                SELECT
	                                hp.id_hist_picaje,
	                                hp.revision,
	                                hp.f_picaje,
	                                if(hc.id_historico_contrato IS NULL, hp.id_empleado, hc.cod_empleado) AS cod_empleado,
	                                hp.id_subasunto,
	                                hp.observaciones,
	                                hp.is_pdte_revisar,
	                                hp.id_empleado_creacion,
	                                hp.fh_creacion_picaje,
	                                hp.id_empleado_mod,
	                                hp.fh_mod,
	                                d.id_tipo_hora,
	                                d.horas
                                FROM historico_picajes AS hp
                                LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = hp.id_historico_contrato
                                LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
                                LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion
                                LEFT JOIN subasuntos As su ON su.id_subasunto = hp.id_subasunto 
                                LEFT JOIN asuntos As a ON a.id_asunto = su.id_asunto 
                                LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                                LEFT JOIN desglose_picaje as d ON d.id_historico_picaje = hp.id_hist_picaje
                                LEFT JOIN (
                                        SELECT 
                                            e2.id_empresa_padre,
                                            IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                        FROM empresas AS e2
                                        WHERE e2.id_empresa_padre = " & _id_empresa & "
                                        GROUP BY e2.id_empresa_padre
                                    ) AS emp ON emp.id_empresa_padre = " & _id_empresa & "
                                WHERE hp.is_pdte_revisar = 1 
                                AND (hp.f_picaje >= '" & MySqlHelper.EscapeString(fecha_inicio) & "' AND hp.f_picaje <= '" & MySqlHelper.EscapeString(fecha_fin) & "' AND (dlg.id_empresa = " & _id_empresa & " OR FIND_IN_SET(dlg.id_empresa, emp.ids_empresa) > 0 OR dlg.id_empresa IS NULL) AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & ") OR ccc.id_delegacion IS NULL))) AS s
                                LEFT JOIN empleados AS e ON e.cod_empleado = s.cod_empleado
                                LEFT JOIN subasuntos As su ON su.id_subasunto = s.id_subasunto
                                LEFT JOIN asuntos As a ON a.id_asunto = su.id_asunto
                                GROUP BY s.id_hist_picaje
                                ORDER BY s.f_picaje, empleado, asunto"
                Dim reader As MySqlDataReader = bd.consulta(consulta)

                Dim dt As New System.Data.DataTable
                ' Load pulls every row into memory, so all later work reads dt and not the reader.
                dt.Load(reader)

                Dim numeroTotalFilas = dt.Rows.Count

                Dim counterProgressbar As Double = 0
                ' This is the progress step per row. With 6 rows it is 16.66667, and six steps add
                ' up to 100.00002, which is why the bar is clamped to 100 below. With no rows the
                ' value is never used, because the branch below is skipped.
                Dim porcentaje As Double = Math.Round(100 / numeroTotalFilas, 5, MidpointRounding.AwayFromZero)

                loader.loader.Text = "Generando..."

                If numeroTotalFilas > 0 Then
                    Dim colIndex As Integer = 0
                    Dim rowIndex As Integer = 3
                    Dim indexArray As Integer = 0

                    Dim dataArray(,) As Object = Nothing
                    ' The array is sized rows × columns and is 0-based on both axes, while Excel
                    ' cells are 1-based.
                    ReDim Preserve dataArray(numeroTotalFilas - 1, dt.Columns.Count - 1)

                    ' Headers go in row 4. colIndex runs from 1 here because Cells is 1-based.
                    For Each column As DataColumn In dt.Columns
                        colIndex = colIndex + 1
                        libro.Worksheets("Hoja1").Cells(4, colIndex) = column.ColumnName
                        libro.Worksheets("Hoja1").Cells(4, colIndex).font.Bold = True
                    Next


                    For Each row As DataRow In dt.Rows
                        rowIndex = rowIndex + 1

                        colIndex = 0

                        ' colIndex is reused as a 0-based array column. After the last row it
                        ' equals the column count, which the range string below relies on.
                        For Each Column As DataColumn In dt.Columns

                            dataArray(indexArray, colIndex) = row(Column.ColumnName)

                            colIndex = colIndex + 1
                        Next

                        counterProgressbar += porcentaje
                        If counterProgressbar > 100 Then
                            loader.loader.Value = 100
                        Else
                            loader.loader.Value = counterProgressbar
                        End If
                        loader.loader.Text = loader.loader.Value & "%"

                        indexArray = indexArray + 1
                    Next


                    Dim columnaExcel As String = String.Empty
                    columnaExcel = ExcelColName(colIndex)
                    ' The range starts at A5 because headers are in row 4. With 10 rows,
                    ' indexArray is 10 and the range ends on row 14.
                    Dim celdas As String = String.Format("A5:{0}{1}", columnaExcel, indexArray + 4)

                    ' A single Value2 assignment of the whole array writes every cell in one COM
                    ' call.
                    libro.Worksheets("Hoja1").Range(celdas).Value2 = dataArray

                    libro.Worksheets("Hoja1").Range("B:B").NumberFormat = "YYYY-MM-DD"
                    libro.Worksheets("Hoja1").Range("G:G").NumberFormat = "YYYY-MM-DD"
                    libro.Worksheets("Hoja1").Range("I:I").NumberFormat = "YYYY-MM-DD"

                    libro.Worksheets("Hoja1").Range(celdas).EntireColumn.AutoFit

                    libro.Worksheets("Hoja1").select
                    libro.Worksheets("Hoja1").Range("a1").Select()

                    libro.SaveAs(ruta & "\" & resultado & ".xlsx")

                    abrirCarpeta(ruta)

                    tool.log(_auth_id, "", "Info", "El informe " & resultado & " se ha generado correctamente", "", True)


                    ' Alerts are turned off so that neither Close nor Quit stops on a dialog in
                    ' the hidden instance.
                    ObjetoExcel.DisplayAlerts = False

                    ' The workbook is closed and released before the application quits.
                    libro.Close()
                    ReleaseComObject(libro) ' Libero la memoria de libro
                    libro = Nothing

                    ObjetoExcel.Quit()
                    ReleaseComObject(ObjetoExcel) ' Libero la memoria de ObjetoExcel
                    ObjetoExcel = Nothing

                    reader.Close()
                    ' Ends the Excel processes started since this report began that still run
                    ' with a blank window title.
                    For Each proceso As Process In System.Diagnostics.Process.GetProcessesByName("EXCEL")
                        If proceso.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(proceso.Id) Then proceso.Kill()
                    Next
                Else
                    ' No data: the workbook holding only the title is closed without a save
                    ' prompt, and the cleanup matches the success branch.
                    ObjetoExcel.DisplayAlerts = False

                    libro.Close()
                    ReleaseComObject(libro) ' Libero la memoria de libro
                    libro = Nothing

                    ObjetoExcel.Quit()
                    ReleaseComObject(ObjetoExcel) ' Libero la memoria de ObjetoExcel
                    ObjetoExcel = Nothing

                    reader.Close()
                    ' This uses the same process sweep as the success branch, driven by the
                    ' snapshot taken before Excel was started.
                    For Each proceso As Process In System.Diagnostics.Process.GetProcessesByName("EXCEL")
                        If proceso.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(proceso.Id) Then proceso.Kill()
                    Next

                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If

                ' Both the saved and the no-data outcomes reach this point and return "0".
                loader.loader.Text = "Completado."
                bd.cerrarConexion()
                loader.Close()

                Return "0"
            Catch ex As MySqlException
                ' Resources are released before the message box, so Excel does not stay open while
                ' the user reads the error.
                cerrarRecursosInforme(ObjetoExcel, libro, bd)
                loader.Close()
                MsgBox(
                    err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Observaciones", Nothing, Nothing, ex.Number),
                    MsgBoxStyle.Critical
                )
                Return ex.Message
            Catch ex As Exception
                cerrarRecursosInforme(ObjetoExcel, libro, bd)
                loader.Close()
                MsgBox(
                    err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Observaciones", Nothing, Nothing, 0),
                    MsgBoxStyle.Critical
                )
                Return ex.Message
            End Try
        Else
            Return "No se ha generado el informe nombre incorrecto"
        End If

    End Function

    ''' <summary>
    ''' For a report that failed: closes its connection and quits its hidden Excel without saving.
    ''' What was not created yet is Nothing and is skipped.
    ''' </summary>
    Private Sub cerrarRecursosInforme(ObjetoExcel As Microsoft.Office.Interop.Excel.Application, libro As Microsoft.Office.Interop.Excel.Workbook, bd As BBDD)
        ' Failures while closing the connection or quitting Excel are swallowed, so the release
        ' calls still run and the caller reports the original error.
        Try
            If bd IsNot Nothing Then bd.cerrarConexion()
            If ObjetoExcel IsNot Nothing Then
                ObjetoExcel.DisplayAlerts = False
                ObjetoExcel.Quit()
            End If
        Catch
        End Try
        ReleaseComObject(libro)
        ReleaseComObject(ObjetoExcel)
    End Sub

End Class
