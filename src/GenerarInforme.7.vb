' Builds an Excel workbook that summarises employee hours per day and saves it as an .xlsx file
' under the user's Documents folder. Generar_fichaDias asks for a file name, starts Excel, escapes
' each filter value through literalSql, and runs a single query that turns hour records into one
' column per hour type. It then writes the rows either in one block per employee, each closed by
' an insertar_total row, or as a single table passed to insertarTodo. Afterwards it closes Excel
' and ends any windowless EXCEL processes that were not running before the report started.
Imports Microsoft.Office.Interop
Imports System.IO
Imports Microsoft.Office.Interop.Excel

Partial Public Class GenerarInforme

    ''' <summary>
    ''' Writes a bold, size-12 total row at row fila. The column named by cIni gets the label
    ''' "Total", and each later column up to totalFilas - 1 gets a SUM running from row FIni to row
    ''' fila - 2. Despite its name, totalFilas receives a column count from the callers.
    ''' </summary>
    Public Sub insertar_total(ByVal oLibro As Workbook, ByVal totalFilas As Integer, ByVal fila As Long, ByVal cIni As Long, ByVal FIni As Long, ByVal nombreHoja As String)
        For columnas As Integer = cIni To totalFilas - 1
            If columnas = cIni Then
                oLibro.Worksheets(nombreHoja).Cells(fila, columnas).Value = "Total"
            Else
                ' Address(False, False) gives a relative A1-style address such as "C10".
                Dim letraColumna As String = oLibro.Worksheets(nombreHoja).Cells(fila, columnas).Address(False, False)
                ' Only the first character of that address is kept as the column letter, so "C10"
                ' becomes "C".
                letraColumna = Left(letraColumna, 1)
                ' The sum stops two rows above the total, which is the last data row because
                ' callers put the total one row below the next free row. With FIni = 6 and fila =
                ' 10 in column C, the formula is =SUM(C6:C8).
                oLibro.Worksheets(nombreHoja).Cells(fila, columnas).Formula = "=SUM(" & letraColumna & FIni & ":" & letraColumna & fila - 2 & ")"

            End If

            oLibro.Worksheets(nombreHoja).Cells(fila, columnas).font.bold = True
            oLibro.Worksheets(nombreHoja).Cells(fila, columnas).font.size = 12
        Next
    End Sub

    ''' <summary>
    ''' Converts any value to text, escapes it for MySQL and wraps it in single quotes, so it can go
    ''' straight into the SQL text. Every outside value placed in the query below goes through here.
    ''' </summary>
    Private Shared Function literalSql(ByVal valor As Object) As String
        Return "'" & MySqlConnector.MySqlHelper.EscapeString(Convert.ToString(valor)) & "'"
    End Function

    ''' <summary>
    ''' Returns "0" when it finishes, whether or not there was data to write. It returns the
    ''' exception message if generation fails, "" when the name check returns "-1", and a Spanish
    ''' error text for any other rejected name.
    ''' </summary>
    Public Function Generar_fichaDias() As String
        Dim informeGenerado As String
        Dim nFichero As String = ""

        ' The output folder is created if needed, so SaveAs never fails because the folder is
        ' missing.
        Dim pathGuardar As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Nobita\Informes"
        If Not Directory.Exists(pathGuardar) Then
            Directory.CreateDirectory(pathGuardar)
        End If


        ' comprobarNombre returns "" when the name is already taken, so the question is repeated
        ' until some other value comes back.
        Dim result As String = comprobarNombre(pathGuardar, nombreFichero, "Nombre del fichero")
        While result = "" 'si devuelve vacio el fichero ya existe y se vuelve a preguntar
            result = comprobarNombre(pathGuardar, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While


        ' After the loop, result cannot be "", so this test really only excludes "-1".
        If result <> "" And result <> "-1" Then
            ' These three start as Nothing outside the Try so the Catch can pass whatever has been
            ' created so far to cerrarRecursosInforme.
            Dim oApp As Microsoft.Office.Interop.Excel.Application = Nothing ' Excel
            Dim oLibro As Workbook = Nothing
            Dim conexion As BBDD = Nothing
            Try

                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()


                ' Excel processes already running are the user's; only new windowless ones are ended.
                Dim excelPrevios As List(Of Integer) = Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToList()
                ' The list of process ids is taken before this line, so the Excel instance started
                ' here is not in it and can be ended during cleanup.
                oApp = New Microsoft.Office.Interop.Excel.Application
                oApp.ScreenUpdating = False
                oLibro = oApp.Workbooks.Add


                'obtenemos los datos
                conexion = New BBDD

                ' The connection is opened only if BBDD is not already open.
                If Not conexion.isOpen Then conexion.abrirConexion()

                ' Joins the quoted employee ids with commas and no trailing comma. For example,
                ' ids 5 and 7 become '5','7'.
                Dim empleados_select As String = ""
                For i = 0 To empleados_id.Count - 1
                    If i = empleados_id.Count - 1 Then
                        empleados_select = empleados_select & literalSql(empleados_id(i))
                    Else
                        empleados_select = empleados_select & (literalSql(empleados_id(i)) & ",")
                    End If
                Next

                ' With no selected employees, where stays empty and the query is not filtered by
                ' employee.
                Dim where As String = ""
                If (empleados_select <> "") Then
                    where = where & "WHERE s.id_empleado IN(" & empleados_select & ")"
                End If

                ' The sheet is found by the name "Hoja1", so the new workbook must have a sheet
                ' with that name.
                oLibro.Worksheets("Hoja1").Select()

                oLibro.Worksheets("Hoja1").Range("a1:e1").Merge()
                oLibro.Worksheets("Hoja1").Range("a1").Value = "Resumen horas empleado por día"
                oLibro.Worksheets("Hoja1").Range("a1").font.bold = True
                oLibro.Worksheets("Hoja1").Range("a1").font.name = "Arial"
                oLibro.Worksheets("Hoja1").Range("a1").font.size = 14


                '<-- Cabecera -->                
                Dim sql As String = "SELECT
                                    e.cod_RRHH,
                                    CONCAT(IFNULL(e.cod_RRHH, ''), ' ', e.apellidos, ', ', e.nombre) AS Empleado,
	                                s.f_picaje AS Fecha,
                                    td.descripcion AS `Tipo Dia`,
                                    CONCAT(a.asunto, IF(su.siglas_prev <> '' OR su.subasunto <> 0 OR su.siglas_post <> '', 
                                         CONCAT('-', su.siglas_prev, IF(su.subasunto <> 0, su.subasunto, ''), su.siglas_post), '')) AS Subasunto,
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
                                FROM(
	                                SELECT
                                        hc.id_centro_cotizacion,
                                        cct.id_centro_trabajo,
		                                hp.id_hist_picaje,
		                                IF(hp.id_historico_contrato IS NULL,hp.id_empleado,hc.cod_empleado) As id_empleado,
                                        hp.id_subasunto,
		                                hp.f_picaje,
		                                dp.id_tipo_hora,
		                                dp.horas
	                                FROM historico_picajes AS hp
	                                LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje
	                                LEFT JOIN historico_contratos AS hc On hc.id_historico_contrato = hp.id_historico_contrato
                                    LEFT JOIN centros_cotizacion AS cc On cc.id_centro_cotizacion = hc.id_centro_cotizacion
                                    LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion
                                    LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hp.f_picaje AND (hp.f_picaje <= cct.f_fin OR cct.f_fin IS NULL)
                                    LEFT JOIN subasuntos As su ON su.id_subasunto = hp.id_subasunto
                                    LEFT JOIN asuntos As a ON a.id_asunto = su.id_asunto
                                    LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                                    LEFT JOIN (
                                        SELECT 
                                            e2.id_empresa_padre,
                                            IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                        FROM empresas AS e2
                                        WHERE e2.id_empresa_padre = " & literalSql(_id_empresa) & "
                                        GROUP BY e2.id_empresa_padre
                                    ) AS emp ON emp.id_empresa_padre = " & literalSql(_id_empresa) & "
	                                WHERE hp.f_picaje >= " & literalSql(fecha_inicio) & " AND hp.f_picaje <= " & literalSql(fecha_fin) & " AND (dlg.id_empresa = " & literalSql(_id_empresa) & " OR FIND_IN_SET(dlg.id_empresa, emp.ids_empresa) > 0 OR dlg.id_empresa IS NULL) AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & literalSql(_auth_id) & ") OR ccc.id_delegacion IS NULL)) AS s
	                                LEFT JOIN empleados As e On e.cod_empleado = s.id_empleado
	                                LEFT JOIN fechas AS f ON f.fecha = s.f_picaje
                                    LEFT JOIN calendarios_base As cb On cb.id_empresa = " & literalSql(_id_empresa) & " AND cb.anyo = YEAR(f.fecha)
	                                LEFT JOIN festivos_convenio As fc On fc.fecha = s.f_picaje AND (fc.id_centro_trabajo IS NULL OR s.id_centro_trabajo = fc.id_centro_trabajo) AND fc.id_calendario_base = cb.id_calendario_base
	                                LEFT JOIN dias_semana AS ds ON ds.id_dia_semana = f.id_dia_semana
                                    LEFT JOIN subasuntos AS su ON su.id_subasunto = s.id_subasunto
                                    LEFT JOIN asuntos AS a ON a.id_asunto = su.id_asunto
	                                LEFT JOIN tipos_dia AS td On td.id_tipo_dia = IF(fc.id_festivo IS NOT NULL, 3, ds.id_tipo_dia) " & where & " GROUP BY s.f_picaje, s.id_empleado, s.id_subasunto ORDER By s.id_empleado, f_picaje"
                ' Subquery s takes the employee from the contract when the picaje has one, keeps
                ' dates inside fecha_inicio..fecha_fin, and keeps company _id_empresa, its child
                ' companies, or rows with no delegation. It also keeps only delegations linked to
                ' _auth_id, or rows with none. The outer query makes 17 hour-type columns and
                ' groups by date, employee and subasunto. The day type is 3 when a convenio
                ' holiday matches, and the weekday's type otherwise. Rows are sorted by employee
                ' and then date.
                Dim dr As MySqlConnector.MySqlDataReader = conexion.consulta(sql)

                'insertamos los datos
                Dim dt As New DataTable
                ' The whole result is loaded into memory, so the row count is known before any
                ' cell is written.
                dt.Load(dr)

                Dim totalFilas As Integer = dt.Rows.Count

                ' Row 1 holds the merged title, so data starts at row 2.
                Dim filaActual As Long = 2
                Dim filaInicioEmpleado As Long = 0 'guardamos la fila donde empieza el empleado
                ' "0" marks that no employee has been seen yet, so the first row never writes a
                ' total for a previous employee.
                Dim empIni As String = "0" 'guarda el nombre del empleado para compararlo y saber si es un empleado nuevo o no

                '<-- Progress bar -->   
                Dim progressBarValue As Double = 0
                ' Each row moves the bar by an equal share. With 6 rows the share is 16.66667, and
                ' six steps add up to 100.00002, which the cap below brings back to 100. With zero
                ' rows the division gives infinity, but the bar is never updated in that case.
                Dim defaultWeight As Double = Math.Round(100 / totalFilas, 5, MidpointRounding.AwayFromZero)


                loader.loader.Text = "Generando..."
                If totalFilas > 0 Then

                    ' If the options string contains "G", rows are grouped into one block per
                    ' employee. Any other value writes them all into one table.
                    If opciones.Contains("G") Then

                        For Each row As DataRow In dt.Rows

                            ' Grouping works by comparing each row with the previous one. This
                            ' depends on the query sorting by employee, so each employee's rows
                            ' are next to each other.
                            If row("Empleado") <> empIni Then

                                If empIni <> "0" Then 'si no es el primer empleado pintamos el total del empleado anterior
                                    ' The previous block's total goes one row below the next free
                                    ' row. For example, data in rows 6 and 7 leaves filaActual at
                                    ' 8, so the total goes in row 9 and sums rows 6 to 7.
                                    insertar_total(oLibro, dt.Columns.Count, filaActual + 1, 2, filaInicioEmpleado, "Hoja1")
                                    'como haemos un total antes con los que sumamos dos filas más
                                    filaActual = filaActual + 3
                                End If
                                insertar_Emp(oLibro, dt, row("Empleado"), filaActual)
                                ' Four rows starting at filaActual are left for insertar_Emp. With
                                ' the first employee, insertar_Emp gets row 2 and that employee's
                                ' data starts at row 6.
                                filaActual = filaActual + 4
                                filaInicioEmpleado = filaActual
                            End If
                            ' Each data row is written at filaActual, and the counter then moves
                            ' down one row.
                            insertar_dia(oLibro, row, filaActual)

                            filaActual = filaActual + 1 'mientras se recorre la tabla añadimos una fila por cada registro
                            empIni = row("Empleado") 'nombre de la persona que se está recorriendo

                            '<-- Progress bar -->  
                            progressBarValue += defaultWeight
                            ' Rounding can push the running sum slightly past 100, so the bar
                            ' value is capped.
                            If progressBarValue > 100 Then
                                loader.loader.Value = 100
                            Else
                                loader.loader.Value = progressBarValue
                            End If
                            loader.loader.Text = loader.loader.Value & "%"

                        Next

                        ' The loop writes totals only when the employee changes, so the last
                        ' employee's total is written here. The label goes in column 2 and sums
                        ' fill columns 3 up to the column count minus 1.
                        insertar_total(oLibro, dt.Columns.Count, filaActual + 1, 2, filaInicioEmpleado, "Hoja1")


                    Else ' empleado en la misma tabla
                        Call insertarTodo(oLibro, dt, filaActual, filaInicioEmpleado)
                        ' In this layout the label starts at column 3 and the limit is one higher,
                        ' so the totals block sits one column to the right of the grouped layout.
                        ' Its rows come from filaActual and filaInicioEmpleado as they stand after
                        ' insertarTodo.
                        insertar_total(oLibro, dt.Columns.Count + 1, filaActual + 1, 3, filaInicioEmpleado, "Hoja1")
                    End If


                    'Para que salgan ordenadas las hojas
                    oLibro.Worksheets("Hoja1").select()

                    'Para que lo primero que se vea sea la celda A1
                    oLibro.Worksheets("Hoja1").Range("a1").Select()

                    ' The workbook is saved before Excel is closed. DisplayAlerts is turned off
                    ' below so that Close does not ask any questions.
                    oLibro.SaveAs(pathGuardar & "\" & result & ".xlsx")
                    abrirCarpeta(pathGuardar)

                    tool.log(_auth_id, "", "Info", "El informe " & result & " se ha generado correctamente", "", True)

                    'Cerrar el libro
                    oApp.DisplayAlerts = False
                    oLibro.Close()
                    ReleaseComObject(oLibro)
                    oLibro = Nothing
                    'Cerrar la aplicación excel
                    oApp.Quit()
                    ReleaseComObject(oApp)
                    oApp = Nothing
                    dr.Close()
                    ' This ends the EXCEL processes started since this report began that are
                    ' still running without a main window title.
                    Dim myProcess() As Process = Process.GetProcessesByName("EXCEL")
                    For Each myProcess_loopVariable As Process In myProcess
                        ' A process is ended only if it has no window title and was not running
                        ' before this report started. This leaves alone any Excel windows the user
                        ' already had open.
                        If myProcess_loopVariable.MainWindowTitle.Trim() = "" AndAlso Not excelPrevios.Contains(myProcess_loopVariable.Id) Then
                            myProcess_loopVariable.Kill()
                        End If
                    Next myProcess_loopVariable

                Else

                    'Cerrar el libro
                    oApp.DisplayAlerts = False
                    ' With no rows, the workbook is closed without being saved, and the same
                    ' process cleanup runs before the user is told there was no data.
                    oLibro.Close()
                    ReleaseComObject(oLibro)
                    oLibro = Nothing
                    'Cerrar la aplicación excel
                    oApp.Quit()
                    ReleaseComObject(oApp)
                    oApp = Nothing
                    dr.Close()
                    Dim myProcess() As Process = Process.GetProcessesByName("EXCEL")
                    For Each myProcess_loopVariable As Process In myProcess
                        If myProcess_loopVariable.MainWindowTitle.Trim() = "" AndAlso Not excelPrevios.Contains(myProcess_loopVariable.Id) Then
                            myProcess_loopVariable.Kill()
                        End If
                    Next myProcess_loopVariable


                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If
                loader.loader.Text = "Completado."
                conexion.cerrarConexion()
                loader.Close()
                ' "0" tells the caller the run finished, including the case where there were no
                ' rows.
                informeGenerado = "0"
            Catch ex As Exception
                ' Any failure in the steps above ends up here. Excel, the workbook and the
                ' connection are closed as far as they were created, and the exception text is
                ' returned.
                cerrarRecursosInforme(oApp, oLibro, conexion)
                loader.Close()
                tool.log(_auth_id, "", "Error", "No se ha generado el informe " & nFichero, ex.Message, True)
                informeGenerado = ex.Message
            End Try
        Else
            tool.log(_auth_id, "", "Error", "No se ha generado el informe " & nFichero, "", True)
            Dim message As String = ""
            ' A "-1" result gives an empty message. Any other rejected name gives a text the
            ' caller can show.
            If result = "-1" Then
                message = ""
            Else
                message = "No se ha generado el informe nombre incorrecto"
            End If
            informeGenerado = message

        End If
        Return informeGenerado

    End Function

End Class
