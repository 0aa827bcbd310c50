' Builds an Excel report of per-day employee hour records that trip an alert rule, and saves it
' under the user's Documents folder. Generar_alertas gets a file name through comprobarNombre and
' turns the selected employee, work-centre and contribution-account ids into SQL filters. It runs
' one large MySQL query through BBDD, copies the rows into a two-dimensional array and writes them
' to the sheet in a single range assignment while moving the loader progress bar. Excel is then
' closed, and any new windowless EXCEL process left behind is killed. ValorSql quotes and escapes
' every value spliced into the query text.
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO


Partial Public Class GenerarInforme
    ''' <summary>
    ''' Returns "0" on success, the exception message when generation fails, and an empty string
    ''' when comprobarNombre reports "-1"; it reads the class fields for the filters, dates, company
    ''' and user.
    ''' </summary>
    Function Generar_alertas() As String
        Dim data As String
        ' Reports always go to Documents\Cybenor\Informes, and CreateDirectory also builds any
        ' missing parent folders, so SaveAs further down can rely on the folder existing.
        Dim directorio As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Cybenor\Informes"
        If Not IO.Directory.Exists(directorio) Then
            IO.Directory.CreateDirectory(directorio)
        End If
        Dim nuevo_nombre As String
        nuevo_nombre = comprobarNombre(directorio, nombreFichero, "Nombre del fichero")
        ' comprobarNombre returns an empty string while no usable name has been entered, so the
        ' user is asked again with a different prompt until a name or "-1" comes back.
        While nuevo_nombre = "" 'Aun no se ha introducido un nombre
            nuevo_nombre = comprobarNombre(directorio, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While

        ' "-1" is the value comprobarNombre returns on error; only a real name reaches the Excel
        ' and database work.
        If nuevo_nombre <> "" And nuevo_nombre <> "-1" Then 'Se ha introducido un nombre
            ' These three are declared before the Try with Nothing so both Catch blocks can pass
            ' whatever was actually created to cerrarRecursosInforme.
            Dim appXL As Excel.Application = Nothing ' Para abrir Excel
            Dim wbXl As Excel.Workbook = Nothing ' Para el libro de trabajo
            Dim bd As BBDD = Nothing
            Try
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()
                ' Ids of the EXCEL processes that already exist are captured before this method
                ' starts its own instance, so the cleanup loops later kill only instances created
                ' after this point and leave the user's open workbooks alone.
                Dim excelPrevios As List(Of Integer) = Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToList()
                ' Para abrir Excel
                appXL = New Excel.Application
                ' Turning off screen updating stops Excel from redrawing on every cell write while
                ' the sheet is being filled.
                appXL.ScreenUpdating = False
                ' Añadir libro
                wbXl = appXL.Workbooks.Add


                bd = New BBDD
                ' The connection is opened only when BBDD does not report it open already.
                If bd.isOpen = False Then
                    bd.abrirConexion()
                End If

                Dim str_empleados As String = ""
                ' Builds a comma-separated list of quoted ids for an IN clause; for ids 4 and 7
                ' the result is '4','7', and the last item gets no trailing comma. An empty list
                ' leaves the string empty.
                For i As Integer = 0 To empleados_id.Count - 1
                    If i = empleados_id.Count - 1 Then
                        str_empleados = str_empleados & ValorSql(empleados_id.Item(i))
                    Else
                        str_empleados = str_empleados & ValorSql(empleados_id.Item(i)) & ","

                    End If
                Next

                Dim str_centros As String = ""
                For i As Integer = 0 To centros_id.Count - 1
                    If i = centros_id.Count - 1 Then
                        str_centros = str_centros & ValorSql(centros_id.Item(i))
                    Else
                        str_centros = str_centros & ValorSql(centros_id.Item(i)) & ","

                    End If
                Next

                Dim str_cc As String = ""
                For i As Integer = 0 To cc_id.Count - 1
                    If i = cc_id.Count - 1 Then
                        str_cc = str_cc & ValorSql(cc_id.Item(i))
                    Else
                        str_cc = str_cc & ValorSql(cc_id.Item(i)) & ","

                    End If
                Next

                Dim str_centro_trab As String = ""
                Dim str_cc_trab As String = ""
                ' Each IN condition is added only when its list is non-empty, so no filter means
                ' no restriction and the query never gets an empty IN().
                If str_centros <> "" Then
                    str_centro_trab = str_centro_trab & " AND ct.id_centro_trabajo IN(" & str_centros & ")"
                End If
                If str_cc <> "" Then
                    If str_centro_trab <> "" Then
                        str_centro_trab = str_centro_trab & " AND cc.id_cuenta_cotizacion IN(" & str_cc & ")"
                    Else
                        str_centro_trab = str_centro_trab & " AND cc.id_cuenta_cotizacion IN(" & str_cc & ")"
                    End If
                End If
                If str_empleados <> "" Then
                    str_cc_trab = str_cc_trab & "AND e.cod_empleado IN(" & str_empleados & ")"
                End If

                ' This condition is always appended: a row is kept only if its contribution
                ' account has no delegation or belongs to one of the delegations linked to the
                ' logged-in user (_auth_id).
                str_cc_trab = str_cc_trab & " AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & ValorSql(_auth_id) & ") OR ccc.id_delegacion IS NULL) "


                ' Every sheet access goes through the name Hoja1, so the new workbook's first
                ' sheet must carry that name or these calls fail into the generic Catch.
                wbXl.Worksheets("Hoja1").Select()

                ' Row 1 holds the merged title across A to G, and row 2 the date range; row 3
                ' stays empty and row 4 gets the column headers.
                wbXl.Worksheets("Hoja1").Range("a1:g1").Merge()
                wbXl.Worksheets("Hoja1").Range("a1").Value = "Partes con alertas"
                wbXl.Worksheets("Hoja1").Range("a1").font.bold = True
                wbXl.Worksheets("Hoja1").Range("a1").font.name = "Arial"
                wbXl.Worksheets("Hoja1").Range("a1").font.size = 14

                wbXl.Worksheets("Hoja1").Range("a2:d2").Merge()
                ' The same fecha_inicio and fecha_fin bound the query's date range and decide
                ' which horas_convenio rules apply, because a rule is used only if its validity
                ' covers the whole range.
                wbXl.Worksheets("Hoja1").Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin

                ' The innermost query walks every date in fechas within the range, joins the
                ' contracts active that day and their hour entries, and sums hours per type for
                ' each date, contract and rule group. The middle level picks one cod_alerta per
                ' row from nested IFs, first match wins: for example with hora_min 8 and
                ' porcentaje_jornada 50 the lower bound is 4, so 3 normal hours on a workday with
                ' hours gives 'D'. The outer level looks up the description, and HAVING drops rows
                ' whose code found none.
                Dim str As String = "SELECT
	                                t.cod_alerta,
	                                al.descripcion AS alerta,
	                                t.fecha,
	                                t.dia,
	                                t.tipo_dia,
	                                t.is_laborable,
	                                t.id_historico_contrato,
	                                t.centro_trabajo,
	                                t.ids_hist_picaje,
	                                t.cod_empleado,
	                                t.empleado,
	                                t.asuntos,
	                                t.total_normales,
	                                t.total_extra,
	                                t.h_normales,
	                                t.h_extras,
	                                t.h_festivas,
	                                t.h_extras_mant,
	                                t.h_extras_nocturnas,
	                                t.h_nocturnas,
	                                t.h_incap,
	                                t.h_vacaciones,
	                                t.h_descanso,
	                                t.h_medico,
	                                t.h_alta_prev,
	                                t.h_falta_injus,
	                                t.h_sindical,
	                                t.h_perm_retrib,
	                                t.h_perm_noretrib,
	                                t.h_extra_fest_mant,
	                                t.h_extra_noct_mant,
                                    t.h_huelga,
                                    t.h_sanciones,
	                                t.observaciones,
	                                t.creador,
	                                t.f_creacion,
	                                t.modificador,
	                                t.f_modificacion
                                FROM(
	                                SELECT 
		                                r.*,
		                                IF(r.is_laborable = 1 AND r.total_normales = 0 AND r.total_extra = 0,'G',
			                                IF(r.ids_hist_picaje IS NOT NULL AND r.id_historico_contrato IS NULL,'E',
                                                IF(r.tipo_agrupacion = 'Convencionales' AND r.total_normales < (r.hora_min * (r.porcentaje_jornada / 100)),'D',
			                                IF(r.tipo_agrupacion = 'Convencionales' AND r.total_normales > (r.hora_max * (r.porcentaje_jornada / 100)),'C',
			                                IF(r.tipo_agrupacion = 'Extras' AND r.total_extra < r.hora_min, 'H',
			                                IF(r.tipo_agrupacion = 'Extras' AND r.total_extra > r.hora_max, 'I',
                                                IF(r.is_laborable = 0 AND r.total_normales > 0, 'A',
			                                IF(r.estados_asuntos_libro LIKE '%Cerrado%', 'B',
                                            NULL)))))))) AS cod_alerta
		                                FROM(
			                                SELECT
				                                f.fecha,
				                                ds.nombre_corto AS dia,
				                                td.descripcion AS tipo_dia,
				                                td.is_laborable,
				                                hc.id_historico_contrato,
				                                hc.f_baja AS f_fin_contrato,
                                                hc.porcentaje_jornada,
				                                ct.centro_trabajo,
                                                cc.centro_cotizacion,
				                                h.tipo_agrupacion,
				                                h.hora_max,
				                                h.hora_min,
				                                GROUP_CONCAT(DISTINCT s.id_hist_picaje) AS ids_hist_picaje,
				                                hc.cod_empleado,
				                                CONCAT(e.apellidos,', ', e.nombre) AS `empleado`,
				                                GROUP_CONCAT(DISTINCT CONCAT(a.asunto, IF(su.siglas_prev <> '' OR su.subasunto <> 0 OR su.siglas_post <> '', 
                                                                CONCAT('-', su.siglas_prev, IF(su.subasunto <> 0, su.subasunto, ''), su.siglas_post), ''))) AS `asuntos`,
				                                GROUP_CONCAT(DISTINCT IF(a.f_cierre > f.fecha OR a.f_cierre IS NULL, 'Abierto', IF(a.estado_asunto_libro <> 'Cerrado', 'Abierto', 'Cerrado'))) AS estados_asuntos_libro,
				                                SUM(IF(agh.tipo_agrupacion = 'Convencionales', s.horas, 0)) AS total_normales,
				                                SUM(IF(agh.tipo_agrupacion = 'Extras', s.horas, 0)) AS total_extra,
				                                SUM(IF(s.id_tipo_hora = 1, s.horas, 0)) AS h_normales,
				                                SUM(IF(s.id_tipo_hora = 2, s.horas, 0)) AS h_extras,
				                                SUM(IF(s.id_tipo_hora = 3, s.horas, 0)) AS h_festivas,
				                                SUM(IF(s.id_tipo_hora = 4, s.horas, 0)) AS h_extras_mant,
				                                SUM(IF(s.id_tipo_hora = 5, s.horas, 0)) AS h_extras_nocturnas,
				                                SUM(IF(s.id_tipo_hora = 6, s.horas, 0)) AS h_nocturnas,
				                                SUM(IF(s.id_tipo_hora = 7, s.horas, 0)) AS h_incap,
				                                SUM(IF(s.id_tipo_hora = 8, s.horas, 0)) AS h_vacaciones,
				                                SUM(IF(s.id_tipo_hora = 9, s.horas, 0)) AS h_descanso,
				                                SUM(IF(s.id_tipo_hora = 10, s.horas, 0)) AS h_medico,
				                                SUM(IF(s.id_tipo_hora = 11, s.horas, 0)) AS h_alta_prev,
				                                SUM(IF(s.id_tipo_hora = 12, s.horas, 0)) AS h_falta_injus,
				                                SUM(IF(s.id_tipo_hora = 13, s.horas, 0)) AS h_sindical,
				                                SUM(IF(s.id_tipo_hora = 14, s.horas, 0)) AS h_perm_retrib,
				                                SUM(IF(s.id_tipo_hora = 15, s.horas, 0)) AS h_perm_noretrib,
				                                SUM(IF(s.id_tipo_hora = 16, s.horas, 0)) AS h_extra_fest_mant,
				                                SUM(IF(s.id_tipo_hora = 17, s.horas, 0)) AS h_extra_noct_mant,
				                                SUM(IF(s.id_tipo_hora = 18, s.horas, 0)) AS h_huelga,
				                                SUM(IF(s.id_tipo_hora = 19, s.horas, 0)) AS h_sanciones,
				                                s.observaciones,
				                                CONCAT(ec.apellidos,', ', ec.nombre) AS creador,
				                                s.fh_creacion_picaje AS f_creacion,
				                                CONCAT(em.apellidos,', ', em.nombre) AS modificador,
				                                s.fh_mod AS f_modificacion
			                                FROM fechas AS f
			                                LEFT JOIN historico_contratos AS hc ON hc.f_alta <= f.fecha AND (f.fecha <= hc.f_baja OR hc.f_baja IS NULL)
			                                LEFT JOIN (
				                                SELECT
					                                hp.id_hist_picaje,
					                                hp.revision,
					                                hp.f_picaje,
					                                hc.id_historico_contrato,
					                                hp.id_empleado AS cod_empleado,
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
				                                LEFT JOIN desglose_picaje as d ON d.id_historico_picaje = hp.id_hist_picaje
			                                ) AS s ON s.f_picaje = f.fecha AND (s.id_historico_contrato = hc.id_historico_contrato OR s.cod_empleado = hc.cod_empleado) 
			                                LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado
			                                LEFT JOIN empleados AS ec ON ec.cod_empleado = s.id_empleado_creacion
			                                LEFT JOIN empleados AS em ON em.cod_empleado = s.id_empleado_mod
			                                LEFT JOIN subasuntos As su ON su.id_subasunto = s.id_subasunto
			                                LEFT JOIN asuntos As a ON a.id_asunto = su.id_asunto
			                                LEFT JOIN dias_semana AS ds On ds.id_dia_semana = f.id_dia_semana
                                            LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= f.fecha AND (f.fecha <= cct.f_fin OR cct.f_fin IS NULL)
                                            LEFT JOIN calendarios_base As cb On cb.id_empresa = " & ValorSql(_id_empresa) & " AND cb.anyo = YEAR(f.fecha)
			                                LEFT JOIN festivos_convenio AS fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = cct.id_centro_trabajo OR fc.id_centro_trabajo IS NULL) AND fc.id_calendario_base = cb.id_calendario_base
                                            LEFT JOIN tipos_dia AS td ON td.id_tipo_dia = IF(fc.id_festivo IS NOT NULL, 3, ds.id_tipo_dia)
			                                LEFT JOIN tipos_horas AS th ON th.id_tipo_hora = s.id_tipo_hora
			                                LEFT JOIN agrupacion_tipos_horas AS agh ON agh.id_agrupacion_horas = th.id_agrupacion_tipo_hora
			                               LEFT JOIN (
	                                            SELECT
		                                            hco.id_centro_trabajo,
		                                            hco_d.id_dia_semana,
		                                            hco.id_tipo_dia,
		                                            hco.tipo_agrupacion,
		                                            hco.hora_min,
		                                            hco.hora_max
	                                            FROM horas_convenio AS hco
	                                            LEFT JOIN horas_convenio_dias AS hco_d ON hco_d.id_hora_conv = hco.id_hora_conv
	                                            WHERE (hco.f_ini <= " & ValorSql(fecha_inicio) & " AND (hco.f_fin >= " & ValorSql(fecha_fin) & " OR hco.f_fin IS NULL))
                                            ) AS h ON IF(fc.id_festivo IS NOT NULL, (h.id_dia_semana IS NULL AND h.id_tipo_dia = 3),((h.id_dia_semana = f.id_dia_semana AND h.id_tipo_dia = 1) OR (h.id_dia_semana IS NULL AND h.id_tipo_dia = 2))) AND h.id_centro_trabajo = cct.id_centro_trabajo AND h.tipo_agrupacion = IF( fc.id_festivo IS NOT NULL OR td.id_tipo_dia = 2, 'Extras', 'Convencionales')
			                                LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
                                            LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion
                                            LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                            LEFT JOIN empresas As empre ON empre.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
			                                WHERE empre.id_empresa = " & ValorSql(_id_empresa) & " AND (f.fecha >= " & ValorSql(fecha_inicio) & " AND f.fecha <= " & ValorSql(fecha_fin) & ") " & str_centro_trab & " " & str_cc_trab & " GROUP BY f.fecha , hc.cod_empleado, h.tipo_agrupacion, hc.id_historico_contrato
		                                ) as r
                                ) AS t
                                LEFT JOIN alertas_picajes AS al On al.cod_alerta = t.cod_alerta
                                GROUP BY t.centro_cotizacion, t.centro_trabajo, t.fecha, t.cod_empleado, t.id_historico_contrato, t.cod_alerta
                                HAVING alerta IS NOT NULL
                                ORDER BY t.centro_cotizacion, t.centro_trabajo, t.empleado"

                Dim resultado As MySqlConnector.MySqlDataReader
                ' bd.consulta returns an open data reader on the connection; it is closed only on
                ' the normal path, in both branches below.
                resultado = bd.consulta(str)
                Dim dt_tabla As DataTable = New DataTable
                ' The whole result is loaded into memory so the row count is known up front for
                ' the progress step and the size of the array.
                dt_tabla.Load(resultado)

                Dim total_registros As Integer = dt_tabla.Rows.Count

                Dim progress As Double = 0.00
                ' Each row adds 100 divided by the row count, rounded to five decimals; with 6
                ' rows each step is 16.66667, and six steps reach 100.00002, which is why the
                ' value is capped at 100 below.
                Dim increment As Double = Math.Round(100 / total_registros, 5, MidpointRounding.AwayFromZero)
                loader.loader.Text = "Generando..."
                If total_registros > 0 Then
                    Dim colCount2 As Integer = 0
                    Dim rowCount2 As Integer = 3
                    Dim rowCount3 As Integer = 0
                    ' A zero-based object array of rows by columns lets all data go to Excel in
                    ' one COM call instead of one call per cell.
                    Dim data2(,) As Object = Nothing
                    ReDim Preserve data2(total_registros - 1, dt_tabla.Columns.Count - 1)

                    ' Headers go into row 4 and take the SQL aliases as names, so renaming an
                    ' alias changes the visible header.
                    For Each column1 In dt_tabla.Columns
                        colCount2 = colCount2 + 1
                        wbXl.Worksheets("Hoja1").Cells(4, colCount2) = column1.ColumnName
                        wbXl.Worksheets("Hoja1").Cells(4, colCount2).font.bold = True
                    Next


                    ' rowCount3 is the array row index; after the loop it equals the number of
                    ' rows written.
                    For Each row1 In dt_tabla.Rows
                        rowCount2 = rowCount2 + 1
                        colCount2 = 0
                        For Each column1 In dt_tabla.Columns
                            ' Values are copied as they are, so dates and numbers reach Excel as
                            ' typed values rather than text.
                            data2(rowCount3, colCount2) = (row1(column1.ColumnName))
                            colCount2 = colCount2 + 1
                        Next
                        ' CInt rounds to the nearest integer, so after the last row a total such
                        ' as 99.99999 still shows as 100.
                        progress = progress + increment
                        If progress > 100 Then
                            loader.loader.Value = 100
                        Else
                            loader.loader.Value = CInt(progress)
                        End If

                        loader.loader.Text = loader.loader.Value & "%"
                        rowCount3 = rowCount3 + 1
                    Next
                    Dim rng_2 As String = String.Empty
                    ' After the loops colCount2 holds the number of columns, so the range runs
                    ' from A5 to the last data column, down to row rowCount3 + 4; with 10 rows
                    ' that is row 14, matching the array size exactly.
                    rng_2 = ExcelColName(colCount2)
                    Dim rng As String = String.Format("A5:{0}{1}", rng_2, rowCount3 + 4)
                    wbXl.Worksheets("Hoja1").Range(rng).Value2 = data2

                    ' Column C is fecha, the third selected column, and gets a date format so it
                    ' shows as a calendar date.
                    wbXl.Worksheets("Hoja1").Range("C:C").NumberFormat = "YYYY-MM-DD"

                    wbXl.Worksheets("Hoja1").Range("AH:AH").NumberFormat = "YYYY-MM-DD"
                    ' Column AJ is f_creacion, the 36th column in the SELECT list; if the list is
                    ' reordered these letters must move with it.
                    wbXl.Worksheets("Hoja1").Range("AJ:AJ").NumberFormat = "YYYY-MM-DD"

                    ' AutoFit runs after the formats are applied so column widths match the
                    ' formatted text.
                    wbXl.Worksheets("Hoja1").Range(rng).EntireColumn.AutoFit()

                    wbXl.Worksheets("Hoja1").select()
                    wbXl.Worksheets("Hoja1").Range("a1").Select()

                    ' The .xlsx extension is added here, so the name from comprobarNombre must
                    ' come without it.
                    wbXl.SaveAs(directorio & "\" & nuevo_nombre & ".xlsx")

                    abrirCarpeta(directorio)
                    tool.log(_auth_id, "", "Info", "El informe " & nuevo_nombre & " se ha generado correctamente", "", True)
                    ' Alerts are turned off so Close does not show a save prompt and block this
                    ' method; in the empty-result branch the workbook was never saved.
                    appXL.DisplayAlerts = False
                    wbXl.Close()
                    ' The COM references are released and cleared before Quit and the process
                    ' sweep, so the Excel instance can shut down.
                    ReleaseComObject(wbXl)
                    wbXl = Nothing

                    appXL.Quit()
                    ReleaseComObject(appXL)
                    appXL = Nothing

                    resultado.Close()
                    ' Any EXCEL process without a main window that did not exist at the start is
                    ' treated as this method's leftover instance and killed.
                    For Each srProcess As Process In Process.GetProcessesByName("EXCEL")
                        If (srProcess.MainWindowTitle.Trim() = "" AndAlso Not excelPrevios.Contains(srProcess.Id)) Then
                            srProcess.Kill()
                        End If
                    Next
                Else
                    ' With no rows the same Excel and reader cleanup runs, but nothing is saved
                    ' and the user is told there is no data.
                    appXL.DisplayAlerts = False
                    wbXl.Close()
                    ReleaseComObject(wbXl)
                    wbXl = Nothing

                    appXL.Quit()
                    ReleaseComObject(appXL)
                    appXL = Nothing

                    resultado.Close()
                    For Each srProcess As Process In Process.GetProcessesByName("EXCEL")
                        If (srProcess.MainWindowTitle.Trim() = "" AndAlso Not excelPrevios.Contains(srProcess.Id)) Then
                            srProcess.Kill()
                        End If
                    Next
                    MsgBox("No hay datos que mostrar", vbOKOnly + MsgBoxStyle.Information)
                End If

                loader.loader.Text = "Completado."

                ' The connection is closed only on the normal path; the Catch blocks leave that to
                ' cerrarRecursosInforme.
                bd.cerrarConexion()
                loader.Close()
                ' "0" is the success code the caller gets back.
                data = "0" 'Ningun error
            Catch myerror As MySqlConnector.MySqlException
                cerrarRecursosInforme(appXL, wbXl, bd)
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", myerror.Message, "Informe Alertas", Nothing, Nothing, myerror.Number), vbOKOnly + MsgBoxStyle.Critical)
                data = myerror.Message
            Catch ex As Exception
                ' The same cleanup as the MySQL case, with 0 as the error number since a general
                ' exception has none.
                cerrarRecursosInforme(appXL, wbXl, bd)
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Alertas", Nothing, Nothing, 0), vbOKOnly + MsgBoxStyle.Critical)
                data = ex.Message
            End Try
        Else 'No se ha introducido un nombre para el fichero
            Dim mensaje As String = ""
            ' For the "-1" case the method returns an empty string, so the caller gets no extra
            ' message.
            If nuevo_nombre = "-1" Then 'Se ha producido un error (nombre incorrecto)
                mensaje = ""
            Else ' Se ha cancelado la introduccion de un nombre mediante el inputbox o el cuadro de dialogo
                mensaje = "No se ha generado el informe nombre incorrecto"
            End If
            data = mensaje
        End If

        Return data
    End Function

    ''' <summary>
    ''' Turns any value into a single-quoted MySQL literal with quotes and backslashes escaped;
    ''' every user-chosen value spliced into the query text goes through here, ids and dates
    ''' included.
    ''' </summary>
    Private Function ValorSql(valor As Object) As String
        Return "'" & MySqlConnector.MySqlHelper.EscapeString(CStr(valor)) & "'"
    End Function

End Class
