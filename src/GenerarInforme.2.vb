' Builds an Excel workbook comparing hours worked with agreed hours per employee, day and work
' centre over a date range, and saves it under the user's Documents folder. A file name is
' obtained first. A MySQL check then refuses the run if any selected centre has no hour schedule
' on a date in the range. Otherwise one multi-statement batch fills three session temporary tables
' and returns rows with running totals and alert text. Those rows are loaded into a DataTable and
' walked in sort order, handing rows to insertar_hora, insertar_centro and insertar_empleado.
' Hoja1 holds the hour-type layout and is very-hidden before saving, and only windowless Excel
' processes started during the run are ended.
Imports Microsoft.Office.Interop
Imports MySqlConnector
Partial Public Class GenerarInforme
    ''' <summary>
    ''' Returns "0" when the workbook is saved or there is no data, and the exception message on
    ''' failure. It returns an empty string when the name prompt yields "-1".
    ''' </summary>
    Public Function Generar_horasCentro() As String
        Dim rst As String
        ' The folder is created on demand so that SaveAs and abrirCarpeta always have an existing
        ' target.
        Dim directorio As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Nobita\Informes"
        If Not System.IO.Directory.Exists(directorio) Then
            System.IO.Directory.CreateDirectory(directorio)
        End If
        ' comprobarNombre checks the name against the target folder. An empty result re-prompts
        ' with the "already exists" text until it returns a usable name or "-1". The code treats
        ' "-1" as giving up without a message.
        Dim _nombreFichero = comprobarNombre(directorio, Me.nombreFichero, "Nombre del fichero")
        Do While _nombreFichero = ""
            _nombreFichero = comprobarNombre(directorio, Me.nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        Loop
        If _nombreFichero <> "" And _nombreFichero <> "-1" Then
            ' These are declared outside the Try so the Finally block can pass whatever was
            ' created to cerrarRecursosInforme, even when an exception is thrown part-way through.
            Dim bd As BBDD = Nothing
            Dim objExcel As Excel.Application = Nothing
            Dim libro As Excel.Workbook = Nothing
            Try
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()
                Dim _where_pais As String = ""
                Dim _where_personal As String = ""
                Dim _inactivos As Boolean = False
                Dim bool_dif_contratos_primer_periodo As Boolean = False
                Dim _con_finiquitos As Boolean = False
                Dim _separar_por_centros As Boolean = False
                bd = New BBDD()
                ' Both dates are escaped and have CR/LF flattened to spaces because they are
                ' spliced inside single-quoted SQL literals in every query below.
                Dim _f_inicio As String = MySqlHelper.EscapeString(Me.fecha_inicio).Replace(vbCr, " ").Replace(vbLf, " ")
                Dim _f_fin As String = MySqlHelper.EscapeString(Me.fecha_fin).Replace(vbCr, " ").Replace(vbLf, " ")

                ' The connection is opened only if BBDD has not already opened it. Every later
                ' query runs on this one connection, which the session temporary tables depend on.
                If bd.isOpen() Then
                Else
                    bd.abrirConexion()
                End If
                Dim _centros_id As String = ""
                ' CLng forces each id to an integer before joining, so the IN list holds only
                ' numbers. For example, ids "3" and "7" give "3,7", and no ids give "". A
                ' non-numeric id throws and ends in the generic Exception handler.
                For i = 0 To Me.centros_id.Count - 1
                    If i = Me.centros_id.Count - 1 Then
                        _centros_id &= CLng(Me.centros_id(i))
                    Else
                        _centros_id &= CLng(Me.centros_id(i)) & ","
                    End If
                Next
                Dim rs As MySqlDataReader
                Dim centro_sin_horario As String = ""
                ' This pre-check pairs every date in the range with every centre and looks for an
                ' applicable schedule row. On holidays that is a weekday-free row with tipo_dia 3.
                ' Otherwise it is a weekday row with tipo_dia 1 or a weekday-free row with
                ' tipo_dia 2. The row is grouped as Extras on holidays or day type 2, and
                ' Convencionales otherwise, and must be valid on that date. The query lists the
                ' selected centres where nothing matched.
                If _centros_id <> "" Then
                    rs = bd.consulta("SELECT 
		                    ct.centro_trabajo,
		                    h.hora_min AS hora_min
                    FROM fechas AS f 
                    LEFT JOIN centros_trabajo As ct ON 1=1
                    LEFT JOIN calendarios_base As cb On cb.id_empresa = " & Me._id_empresa & " AND cb.anyo = YEAR(f.fecha)
                    LEFT JOIN festivos_convenio AS fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = ct.id_centro_trabajo OR fc.id_centro_trabajo IS NULL) AND fc.id_calendario_base = cb.id_calendario_base
                    LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
                    LEFT JOIN tipos_dia AS td On td.id_tipo_dia = d.id_tipo_dia
                    LEFT JOIN (
	                    SELECT
		                    hco.id_centro_trabajo,
		                    hco_d.id_dia_semana,
		                    hco.id_tipo_dia,
		                    hco.tipo_agrupacion,
		                    hco.hora_min,
		                    hco.hora_max,
			                hco.f_ini,
			                hco.f_fin
	                    FROM horas_convenio AS hco
	                    LEFT JOIN horas_convenio_dias AS hco_d ON hco_d.id_hora_conv = hco.id_hora_conv
	                    -- WHERE (hco.f_ini <= '" & _f_inicio & "' AND (hco.f_fin >= '" & _f_fin & "' OR hco.f_fin IS NULL))
                    ) AS h ON IF(fc.id_festivo IS NOT NULL, (h.id_dia_semana IS NULL AND h.id_tipo_dia = 3),((h.id_dia_semana = f.id_dia_semana AND h.id_tipo_dia = 1) OR (h.id_dia_semana IS NULL AND h.id_tipo_dia = 2))) AND h.id_centro_trabajo = ct.id_centro_trabajo AND h.tipo_agrupacion = IF( fc.id_festivo IS NOT NULL OR td.id_tipo_dia = 2, 'Extras', 'Convencionales')  AND h.f_ini <= f.fecha AND (h.f_fin >= f.fecha OR h.f_fin IS NULL)
                    WHERE f.fecha >= '" & _f_inicio & "' AND f.fecha <= '" & _f_fin & "' AND ct.id_centro_trabajo IN (" & _centros_id & ") And h.hora_min Is NULL")

                    ' Each row overwrites the variable, so only the last unscheduled centre read
                    ' is named to the user.
                    Do While rs.Read()
                        centro_sin_horario = CStr(rs("centro_trabajo"))
                    Loop
                    rs.Close()
                End If
                ' An empty value means every selected centre has a schedule on every date, or no
                ' centre was selected, so the report goes ahead.
                If centro_sin_horario = "" Then
                    ' A, B, C and J are exclusive: the first one present, in that order, wins. A
                    ' keeps contracts with no leave date or a leave date on or after the end date.
                    ' B keeps contracts whose leave date falls on or before the end date and marks
                    ' the run as _inactivos.
                    If Me.opciones.Contains("A") Then
                        _where_pais = " WHERE (hc.f_baja IS NULL OR hc.f_baja >= '" & _f_fin & "')"

                    ElseIf Me.opciones.Contains("B") Then
                        _where_pais = " WHERE hc.f_baja IS NOT NULL AND hc.f_baja <= '" & _f_fin & "'"
                        _inactivos = True
                    ElseIf Me.opciones.Contains("C") Then
                        bool_dif_contratos_primer_periodo = True
                    ElseIf Me.opciones.Contains("J") Then
                        ' This filter is applied to the final SELECT over TMP_informe3. Employees
                        ' whose rows all have cuenta_alertas 0 are dropped, so only employees with
                        ' at least one row carrying a non-zero running alert count remain.
                        _where_personal = " WHERE z.cod_empleado NOT IN (SELECT DISTINCT xx.cod_empleado FROM (SELECT x.cod_empleado, SUM(IF(x.cuenta_alertas=0, 0, 1)) as cuenta_alertas FROM TMP_informe3 AS x GROUP BY x.cod_empleado) as xx WHERE xx.cuenta_alertas = 0) "
                    End If
                    ' E and F are independent of the group above and can be combined with any of
                    ' those options.
                    If Me.opciones.Contains("E") Then
                        _con_finiquitos = True
                    End If
                    If Me.opciones.Contains("F") Then
                        _separar_por_centros = True
                    End If
                    ' Excel processes already running are the user's; only new windowless ones are ended.
                    Dim excelPrevios As List(Of Integer) = Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToList()
                    objExcel = New Excel.Application
                    objExcel.ScreenUpdating = False 'Con esto oculto el libro al abrirlo
                    ' The code relies on the new workbook containing a sheet named Hoja1, which is
                    ' addressed by that name throughout.
                    libro = objExcel.Workbooks.Add()

                    ' The reader is opened here but read only after the formatting below.
                    ' Hour-type names arrive in tipos_horas.orden order.
                    rs = bd.consulta("SELECT t.descripcion AS tipo_hora FROM tipos_horas as t ORDER BY t.orden ASC")
                    libro.Worksheets("Hoja1").Select
                    ' This sets up the Hoja1 header: A1:D1 and E1:F1 merged, column B bold for
                    ' type names, and E1 bold, 12 point, centred and grey.
                    libro.Worksheets("Hoja1").Range("a1:d1").Merge()
                    libro.Worksheets("Hoja1").Range("e1:f1").Merge()
                    libro.Worksheets("Hoja1").Range("b:b").font.bold = True
                    libro.Worksheets("Hoja1").Range("e1:e1").font.bold = True
                    libro.Worksheets("Hoja1").Range("e1:e1").font.size = 12
                    libro.Worksheets("Hoja1").Range("e1:e1").HorizontalAlignment = Excel.Constants.xlCenter
                    libro.Worksheets("Hoja1").Range("e1:e1").VerticalAlignment = Excel.Constants.xlCenter
                    libro.Worksheets("Hoja1").Range("e1:e1").Interior.Color = System.Drawing.Color.LightGray
                    ' The E3:H12 block gets extra formatting only when option E is set.
                    If _con_finiquitos Then

                        libro.Worksheets("Hoja1").Range("e3:e3").font.bold = True
                        libro.Worksheets("Hoja1").Range("f4:f4").HorizontalAlignment = Excel.Constants.xlLeft
                        libro.Worksheets("Hoja1").Range("f5:f5").HorizontalAlignment = Excel.Constants.xlLeft
                        libro.Worksheets("Hoja1").Range("f6:f6").HorizontalAlignment = Excel.Constants.xlLeft
                        libro.Worksheets("Hoja1").Range("f7:f7").HorizontalAlignment = Excel.Constants.xlLeft
                        libro.Worksheets("Hoja1").Range("e8:h8").Merge()
                        libro.Worksheets("Hoja1").Range("e8:e8").HorizontalAlignment = Excel.Constants.xlCenter
                        libro.Worksheets("Hoja1").Range("e8:e8").VerticalAlignment = Excel.Constants.xlCenter
                        libro.Worksheets("Hoja1").Range("e8:e8").font.bold = True
                        libro.Worksheets("Hoja1").Range("f9:h9").HorizontalAlignment = Excel.Constants.xlCenter
                        libro.Worksheets("Hoja1").Range("f10:h10").HorizontalAlignment = Excel.Constants.xlCenter
                        libro.Worksheets("Hoja1").Range("f11:h11").HorizontalAlignment = Excel.Constants.xlCenter
                        libro.Worksheets("Hoja1").Range("f12:h12").HorizontalAlignment = Excel.Constants.xlCenter
                    End If
                    ' Hour types are written from row 2, each with its name in B and 0 in C. With
                    ' 5 types, rows 2 to 6 are filled and fila_tipo ends at 7. _ult_fila becomes
                    ' 5, the type count, and A1:P6 is named horas_empleado.
                    Dim fila_tipo = 2
                    Do While rs.Read()
                        libro.Worksheets("Hoja1").Range("b" & fila_tipo).Value = rs("tipo_hora")
                        libro.Worksheets("Hoja1").Range("c" & fila_tipo).Value = 0
                        fila_tipo = fila_tipo + 1
                    Loop
                    Dim _ult_fila = fila_tipo - 2
                    libro.Worksheets("Hoja1").Range("a1:p" & fila_tipo - 1).Name = "horas_empleado"

                    rs.Close()

                    ' This builds the same integer-only comma list as for centres, here for
                    ' contribution-account ids.
                    Dim _cc_ids = ""
                    For gg = 0 To Me.cc_id.Count - 1
                        If gg = Me.cc_id.Count - 1 Then
                            _cc_ids &= CLng(Me.cc_id(gg))
                        Else
                            _cc_ids &= CLng(Me.cc_id(gg)) & ","
                        End If
                    Next
                    ' This builds the same integer-only comma list for employee codes. An empty
                    ' list adds no employee filter.
                    Dim _empleados_ids = ""
                    For hh = 0 To Me.empleados_id.Count - 1
                        If hh = Me.empleados_id.Count - 1 Then
                            _empleados_ids &= CLng(Me.empleados_id(hh))
                        Else
                            _empleados_ids &= CLng(Me.empleados_id(hh)) & ","
                        End If
                    Next

                    Dim _where = ""
                    Dim _where_left_join = ""
                    Dim _where_grupo_total = ""

                    ' WHERE is used when _where_pais is empty, which covers options other than A
                    ' and B. Otherwise AND is used, since _where_pais already opens the WHERE
                    ' clause. The parenthesis opened before the centre list is closed immediately
                    ' when there are no account ids. Otherwise the trailing ")" added with the
                    ' account filter closes it.
                    If _centros_id <> "" Then
                        If _where_pais = "" Then
                            _where = _where & " WHERE (cct.id_centro_trabajo IN(" & _centros_id & ")" & IIf(_cc_ids = "", ")", "") & " "
                        Else
                            _where = _where & " AND (cct.id_centro_trabajo IN(" & _centros_id & ") " & IIf(_cc_ids = "", ")", "") & " "
                        End If
                        _where_grupo_total &= " AND hc.id_centro_trabajo IN(" & _centros_id & ") "
                        _where_left_join &= " AND cct.id_centro_trabajo IN(" & _centros_id & ") "
                    End If

                    If _cc_ids <> "" Then
                        If _where <> "" Then
                            _where = _where & " AND cc.id_cuenta_cotizacion IN(" & _cc_ids & ")) "
                        Else
                            If _where_pais = "" Then
                                _where = _where & " WHERE cc.id_cuenta_cotizacion IN(" & _cc_ids & ") "
                            Else
                                _where = _where & " AND cc.id_cuenta_cotizacion IN(" & _cc_ids & ") "
                            End If
                        End If
                    End If
                    ' The employee filter joins with AND when a filter already exists. Otherwise
                    ' it follows the same WHERE-or-AND rule as above.
                    If _empleados_ids <> "" Then
                        If _where <> "" Then
                            _where = _where & " AND hc.cod_empleado IN(" & _empleados_ids & ") "
                        Else
                            If _where_pais = "" Then
                                _where = _where & " WHERE hc.cod_empleado IN(" & _empleados_ids & ") "
                            Else
                                _where = _where & " AND hc.cod_empleado IN(" & _empleados_ids & ") "
                            End If
                        End If
                    End If
                    ' Every branch appends the same company and delegation rule; only the joining
                    ' keyword differs. A row passes when its account's delegation is linked to the
                    ' authenticated user in relacion_empleado_delegacion, or when it has no
                    ' delegation.
                    If _where <> "" Then
                        _where = _where & " AND empre.id_empresa = " & Me._id_empresa & " AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & Me._auth_id & ")  OR ccc.id_delegacion IS NULL) "
                    Else
                        If _where_pais = "" Then
                            _where = _where & " WHERE empre.id_empresa = " & Me._id_empresa & " AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & Me._auth_id & ")  OR ccc.id_delegacion IS NULL) "
                        Else
                            _where = _where & " AND empre.id_empresa = " & Me._id_empresa & " AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & Me._auth_id & ")  OR ccc.id_delegacion IS NULL) "
                        End If
                    End If
                    ' The sort order drives all grouping below. Running totals reset on a contract
                    ' change, and the loop emits an employee when cod_RRHH or the contract
                    ' changes, so rows of one contract must be adjacent. The "w." prefix is
                    ' stripped for TMP_informe and swapped for "z." in later queries. For any
                    ' _id_empresa other than 1, both option-F branches give the same order.
                    Dim _order_by = ""
                    If _separar_por_centros Then
                        If Me._id_empresa = 1 Then
                            _order_by = "w.centro_trabajo ASC, w.centro_cotizacion ASC, w.f_fin_contrato ASC, w.cod_empleado ASC, w.nombre_trabajador ASC, w.fecha ASC, w.fila ASC "

                        Else
                            _order_by = "w.centro_trabajo ASC, w.f_fin_contrato ASC, w.cod_RRHH ASC, w.nombre_trabajador ASC, w.cod_empleado ASC, w.fecha ASC, w.fila ASC "
                        End If
                    Else
                        If Me._id_empresa = 1 Then
                            _order_by = "w.cuenta_cotizacion ASC, w.f_fin_contrato ASC, w.cod_empleado ASC, w.nombre_trabajador ASC, w.fecha ASC, w.fila ASC "
                        Else
                            _order_by = "w.centro_trabajo ASC, w.f_fin_contrato ASC, w.cod_RRHH ASC, w.nombre_trabajador ASC, w.cod_empleado ASC, w.fecha ASC, w.fila ASC "
                        End If
                    End If
                    ' The batch runs these steps in order. It sets the collation, then builds
                    ' TMP_informe with one row per account, centre, date, employee and hour type.
                    ' It resets the user variables and builds TMP_informe2 with running totals,
                    ' then TMP_informe3, which adds "fecha-descripcion" alert text. A final SELECT
                    ' is the only statement that returns rows. Schedules fall back to the default
                    ' rows with no centre when a centre has none.
                    Dim _sql = "SET collation_connection = 'latin1_spanish_ci'; DROP TABLE IF EXISTS TMP_informe;
CREATE TEMPORARY TABLE TMP_informe
SELECT
IFNULL( ct.id_centro_trabajo, 0 ) AS id_centro_trabajo,
IFNULL( ct.centro_trabajo, 'Sin Centro Trabajo' ) AS centro_trabajo,
IFNULL( cc.id_centro_cotizacion, 0 ) AS id_centro_cotizacion,
IFNULL( cc.centro_cotizacion, 'Desconocida' ) AS centro_cotizacion,
IFNULL( ccc.id_cuenta_cotizacion, 0 ) AS id_cuenta_cotizacion,
IFNULL( ccc.cuenta_cotizacion, 'Desconocida' ) AS cuenta_cotizacion,
hc.id_historico_contrato,
hc.f_alta AS f_alta_contrato,
hc.porcentaje_jornada,
IF(hc.f_baja > '" & _f_fin & "', NULL, hc.f_baja ) AS f_fin_contrato,
e_p.cod_empleado,
e_p.cod_RRHH,
UPPER( CONCAT( IFNULL( e_p.cod_RRHH, '' ), ' ', e_p.apellidos, ', ', e_p.nombre ) ) AS titulo_trabajador,
UPPER( CONCAT( e_p.apellidos, ', ', e_p.nombre ) ) AS nombre_trabajador,
f.fecha,
f.dia_sem,
GROUP_CONCAT(
DISTINCT CONCAT(
a.asunto,
IF(su.siglas_prev <> '' OR su.subasunto <> 0 OR su.siglas_post <> '',CONCAT( '-', su.siglas_prev, IF ( su.subasunto <> 0, su.subasunto, '' ), su.siglas_post ),'' ))) AS asuntos,
GROUP_CONCAT( DISTINCT IF( a.f_cierre > f.fecha OR a.f_cierre IS NULL, 'Abierto', IF(a.estado_asunto_libro <> 'Cerrado', 'Abierto', 'Cerrado'))) AS estados_asuntos_libro,
th.orden AS fila,
ah.tipo_agrupacion,
th.campo_vista AS tipo_hora,
f.Convencionales_min,
f.Convencionales_max,
f.Extras_min,
f.Extras_max,
f.is_laborable,
f.is_festivo,
f.id_tipo_dia,
GROUP_CONCAT( DISTINCT hp.id_hist_picaje ) AS ids_hist_picaje,
dp.id_tipo_hora,
SUM(IF(ct.dividir_horas_extras = 1 AND dp.id_tipo_hora = 2 AND dp.horas > 2, 2, dp.horas)) AS horas,
SUM(IF(ct.dividir_horas_extras = 1 AND dp.id_tipo_hora = 2 AND dp.horas > 2, dp.horas-2, 0)) AS horas_2,
IFNULL( t.Convencionales, 0 ) AS total_convencionales_empleado,
IFNULL( t.Extras, 0 ) AS total_extras_empleado,
IF(f.is_laborable = 1 AND IFNULL( t.Convencionales, 0 ) = 0 AND IFNULL( t.Extras, 0 ) = 0,'G',
IF(f.is_laborable = 0 AND IFNULL( t.Convencionales, 0 ) > 0,'A',
IF(IFNULL( t.Convencionales, 0 ) < ( f.Convencionales_min * ( hc.porcentaje_jornada / 100 ) ),'D',
IF(ah.tipo_agrupacion = 'Convencionales' AND IFNULL( t.Convencionales, 0 ) > ( f.Convencionales_max * ( hc.porcentaje_jornada / 100 ) ),'C',
IF(ah.tipo_agrupacion = 'Extras' AND IFNULL( t.Extras, 0 ) < f.Extras_min, 'H', IF ( ah.tipo_agrupacion = 'Extras' AND IFNULL( t.Extras, 0 ) > f.Extras_max,'I',
IF(GROUP_CONCAT( DISTINCT hp.id_hist_picaje ) IS NOT NULL AND hc.id_historico_contrato IS NULL,'E',
IF(GROUP_CONCAT( DISTINCT IF ( a.f_cierre > f.fecha OR a.f_cierre IS NULL, 'Abierto', IF(a.estado_asunto_libro <> 'Cerrado', 'Abierto', 'Cerrado') ) ) LIKE '%Cerrado%','B',NULL)))))))) AS cod_alerta,
ct.dividir_horas_extras
FROM(
SELECT
s.fecha,
s.dia_sem,
s.id_centro_trabajo,
s.is_laborable,
s.is_festivo,
s.id_tipo_dia,
SUM( IF ( s.tipo_agrupacion = 'Convencionales', s.hora_min, 0 )) AS Convencionales_min,
SUM( IF ( s.tipo_agrupacion = 'Convencionales', s.hora_max, 0 )) AS Convencionales_max,
SUM( IF ( s.tipo_agrupacion = 'Extras', s.hora_min, 0 )) AS Extras_min,
SUM( IF ( s.tipo_agrupacion = 'Extras', s.hora_max, 0 )) AS Extras_max 
FROM(
SELECT 
		f.fecha,
		d.nombre_corto AS dia_sem,
		IF( fc.id_festivo IS NOT NULL, 0, td.is_laborable) As is_laborable,
		IF( fc.id_festivo IS NOT NULL, 1, 0) AS is_festivo,
		IF( fc.id_festivo IS NOT NULL, 3, td.id_tipo_dia) AS id_tipo_dia,
		ct.id_centro_trabajo,
		h.tipo_agrupacion,
		IFNULL(h.hora_min, s_def.hora_min) AS hora_min,
		IFNULL(h.hora_max, s_def.hora_max)AS hora_max
FROM fechas AS f 
LEFT JOIN centros_trabajo As ct ON 1=1
LEFT JOIN calendarios_base As cb On cb.id_empresa = " & Me._id_empresa & " AND cb.anyo = YEAR(f.fecha)
LEFT JOIN festivos_convenio AS fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = ct.id_centro_trabajo OR fc.id_centro_trabajo IS NULL) AND fc.id_calendario_base = cb.id_calendario_base
LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
LEFT JOIN tipos_dia AS td On td.id_tipo_dia = d.id_tipo_dia
LEFT JOIN (
	SELECT
		hco.id_centro_trabajo,
		hco_d.id_dia_semana,
		hco.id_tipo_dia,
		hco.tipo_agrupacion,
		hco.hora_min,
		hco.hora_max,
	    hco.f_ini,
	    hco.f_fin
	FROM horas_convenio AS hco
	LEFT JOIN horas_convenio_dias AS hco_d ON hco_d.id_hora_conv = hco.id_hora_conv
) AS h ON IF(fc.id_festivo IS NOT NULL, (h.id_dia_semana IS NULL AND h.id_tipo_dia = 3),((h.id_dia_semana = f.id_dia_semana AND h.id_tipo_dia = 1) OR (h.id_dia_semana IS NULL AND h.id_tipo_dia = 2))) AND h.id_centro_trabajo = ct.id_centro_trabajo AND h.f_ini <= f.fecha AND (h.f_fin >= f.fecha OR h.f_fin IS NULL)
LEFT JOIN (
	SELECT
		hco_def.id_centro_trabajo,
		hco_def_d.id_dia_semana,
		hco_def.id_tipo_dia,
		hco_def.tipo_agrupacion,
		hco_def.hora_min,
		hco_def.hora_max,
		hco_def.f_ini,
		hco_def.f_fin
	FROM horas_convenio AS hco_def
	INNER JOIN horas_convenio_dias AS hco_def_d ON hco_def_d.id_hora_conv = hco_def.id_hora_conv
) AS s_def ON IF(fc.id_festivo IS NOT NULL, (s_def.id_dia_semana IS NULL AND s_def.id_tipo_dia = 3),((s_def.id_dia_semana = f.id_dia_semana AND s_def.id_tipo_dia = 1) OR (s_def.id_dia_semana IS NULL AND s_def.id_tipo_dia = 2))) AND s_def.id_centro_trabajo IS NULL  AND s_def.f_ini <= f.fecha AND (s_def.f_fin >= f.fecha OR s_def.f_fin IS NULL)
WHERE f.fecha >= '" & _f_inicio & "' AND f.fecha <= '" & _f_fin & "'
GROUP BY f.fecha, ct.id_centro_trabajo, h.tipo_agrupacion ) AS s 
GROUP BY s.fecha, s.id_centro_trabajo
 ) AS f
INNER JOIN contratos_centros_trabajo AS cct ON cct.id_centro_trabajo = f.id_centro_trabajo 
AND cct.f_inicio <= f.fecha 
AND ( f.fecha <= cct.f_fin OR cct.f_fin IS NULL )
INNER JOIN historico_contratos AS hc ON hc.id_historico_contrato = cct.id_historico_contrato 
AND hc.f_alta <= f.fecha 
AND ( f.fecha <= hc.f_baja OR hc.f_baja IS NULL )
LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion
LEFT JOIN empleados AS ec ON ec.cod_empleado = hc.cod_empleado
LEFT JOIN historico_picajes AS hp ON f.fecha = hp.f_picaje 
AND hp.id_historico_contrato = hc.id_historico_contrato
LEFT JOIN empleados AS e_p ON hc.cod_empleado = e_p.cod_empleado
LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje
LEFT JOIN tipos_horas AS th ON dp.id_tipo_hora = th.id_tipo_hora
LEFT JOIN agrupacion_tipos_horas AS ah ON th.id_agrupacion_tipo_hora = ah.id_agrupacion_horas
LEFT JOIN subasuntos AS su ON su.id_subasunto = hp.id_subasunto
LEFT JOIN asuntos AS a ON a.id_asunto = su.id_asunto
LEFT JOIN centros_trabajo AS ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
LEFT JOIN empresas AS empre ON empre.cod_empresa = IFNULL( ct.cod_empresa, cc.cod_empresa )
LEFT JOIN (
SELECT
hp.f_picaje,
cct.id_centro_trabajo,
e_p.cod_RRHH,
SUM( IF ( ah.tipo_agrupacion = 'Convencionales', dp.horas, 0 ) ) AS Convencionales,
SUM( IF ( ah.tipo_agrupacion = 'Extras', dp.horas, 0 ) ) AS Extras 
FROM
historico_picajes AS hp
LEFT JOIN historico_contratos AS hcp ON hp.id_historico_contrato = hcp.id_historico_contrato
LEFT JOIN contratos_centros_trabajo AS cct ON cct.id_historico_contrato = hcp.id_historico_contrato 
AND cct.f_inicio <= hp.f_picaje 
AND ( hp.f_picaje <= cct.f_fin OR cct.f_fin IS NULL )
LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hcp.id_centro_cotizacion
LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje
LEFT JOIN empleados AS e_p ON hcp.cod_empleado = e_p.cod_empleado
LEFT JOIN tipos_horas AS th ON dp.id_tipo_hora = th.id_tipo_hora
LEFT JOIN agrupacion_tipos_horas AS ah ON th.id_agrupacion_tipo_hora = ah.id_agrupacion_horas
-- LEFT JOIN contratos AS c ON c.cod_contrato = hcp.id_contrato 
WHERE hp.f_picaje >= '" & _f_inicio & "' 
AND hp.f_picaje <= '" & _f_fin & "' 
GROUP BY hp.f_picaje, e_p.cod_empleado) AS t ON f.id_centro_trabajo = t.id_centro_trabajo AND f.fecha = t.f_picaje AND e_p.cod_RRHH = t.cod_RRHH " & _where_pais & " " & _where & " GROUP BY ccc.id_cuenta_cotizacion, cc.id_centro_cotizacion, ct.id_centro_trabajo, f.fecha, e_p.cod_RRHH, dp.id_tipo_hora ORDER BY " & _order_by.Replace("w.", "") & ";

SET @contrato_ant :=- 1;
SET @dia_ant :=- 1;
SET @dias_lab := 0;
SET @total_horas_conv_emple := 0;
SET @total_horas_ext_emple := 0;
SET @cuenta_alertas := 0;
SET @total_horas_conv_teoricas_min := 0;
SET @total_horas_conv_teoricas_max := 0;
SET @total_horas_ext_teoricas_min := 0;
SET @total_horas_ext_teoricas_max := 0;

DROP TABLE IF EXISTS TMP_informe2;
CREATE TEMPORARY TABLE TMP_informe2
SELECT
w.*,
@total_horas_conv_emple :=
IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1,
IF(( w.tipo_agrupacion = 'Convencionales' OR w.tipo_agrupacion IS NULL ),
@total_horas_conv_emple + IFNULL( w.horas, 0.0 ),
@total_horas_conv_emple + 0.0),
IF( w.tipo_agrupacion = 'Convencionales', IFNULL( w.horas, 0 ), 0 )) AS total_horas_conv_emple,
@total_horas_ext_emple :=
IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1,
IF(( w.tipo_agrupacion = 'Extras' OR w.tipo_agrupacion IS NULL ),
@total_horas_ext_emple + IFNULL( w.horas, 0.0 ) + IFNULL( w.horas_2, 0.0 ),
@total_horas_ext_emple + 0.0 ),
IF( w.tipo_agrupacion = 'Extras', IFNULL( w.horas, 0 ) + IFNULL( w.horas_2, 0 ), 0 ) ) AS total_horas_ext_emple,
@dias_lab :=
IF(( w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1 ),
IF(w.is_laborable = 1 AND ( DAY ( w.fecha ) <> @dia_ant ),@dias_lab + 1,@dias_lab + 0 ),
IF(w.is_laborable = 1 AND ( DAY ( w.fecha ) <> @dia_ant ),1,
IF( w.is_laborable = 1, 1, 0 ) ) ) AS total_dias_lab,
@total_horas_conv_teoricas_min :=
IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1,
IF(( DAY ( w.fecha ) <> @dia_ant ),
@total_horas_conv_teoricas_min + ( IFNULL( w.Convencionales_min, 0.0 ) * ( w.porcentaje_jornada / 100 ) ),
@total_horas_conv_teoricas_min + 0.0 ),
( IFNULL( w.Convencionales_min, 0.0 ) * ( w.porcentaje_jornada / 100 ))) AS total_horas_conv_teoricas_min,
@total_horas_conv_teoricas_max :=
IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1,
IF(( DAY ( w.fecha ) <> @dia_ant ),
@total_horas_conv_teoricas_max + ( IFNULL( w.Convencionales_max, 0.0 ) * ( w.porcentaje_jornada / 100 ) ),
@total_horas_conv_teoricas_max + 0.0 
),( IFNULL( w.Convencionales_max, 0.0 ) * ( w.porcentaje_jornada / 100 ))) AS total_horas_conv_teoricas_max,
@total_horas_ext_teoricas_min :=
IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1,
IF(( DAY ( w.fecha ) <> @dia_ant ),
@total_horas_ext_teoricas_min + IFNULL( w.Extras_min, 0.0 ),
@total_horas_ext_teoricas_min + 0.0 ),
IFNULL( w.Extras_min, 0 )) AS total_horas_ext_teoricas_min,
@total_horas_ext_teoricas_max := IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1, IF(( DAY ( w.fecha ) <> @dia_ant ),@total_horas_ext_teoricas_max + IFNULL( w.Extras_max, 0.0 ),@total_horas_ext_teoricas_max + 0.0 ),IFNULL( w.Extras_max, 0 )) AS total_horas_ext_teoricas_max,
IF( w.cod_alerta IN ( 'G', 'D', 'C', 'H', 'I' ), 1, 0 ) AS dias_alerta_por_horas,
@cuenta_alertas := IF(w.id_historico_contrato = @contrato_ant OR @contrato_ant = - 1,IF(IF( w.cod_alerta IN ( 'A', 'G', 'D', 'C', 'H', 'I' ), 1, 0 ) = 1,@cuenta_alertas + 1,@cuenta_alertas + 0), IF(IF( w.cod_alerta IN ( 'A','G', 'D', 'C', 'H', 'I' ), 1, 0 ) = 1,1,IF(IF( w.cod_alerta IN ( 'A','G', 'D', 'C', 'H', 'I' ), 1, 0 ) = 1,1,0))) AS cuenta_alertas,
@dia_ant := DAY ( w.fecha ) AS fecha2,
@contrato_ant := w.id_historico_contrato AS id_historico_contrato2 
FROM TMP_informe AS w
ORDER BY " & _order_by & ";

DROP TABLE IF EXISTS TMP_informe3;
CREATE TEMPORARY TABLE TMP_informe3
SELECT
z.*,
CONCAT( z.fecha, '-', al.descripcion ) AS alerta
FROM
TMP_informe2 AS z
LEFT JOIN alertas_picajes AS al ON al.cod_alerta = z.cod_alerta 
ORDER BY " & _order_by.Replace("w.", "z.") & ";

SET @alerta := '';
SET @cont_aux := -1;

SELECT
z.*,
@alerta := IF(z.id_historico_contrato = @cont_aux OR @cont_aux = - 1,
IF(z.alerta IS NOT NULL,
IF(@alerta = '',
IF(INSTR(@alerta, z.alerta ) > 0,CONCAT( @alerta, '' ),CONCAT( @alerta, z.alerta )),
IF(INSTR(@alerta, z.alerta ) > 0,CONCAT( @alerta, '' ),CONCAT( @alerta, ', ', z.alerta ))
), @alerta),
IF( z.alerta IS NOT NULL, z.alerta, '' )) AS alerta_concat,
@cont_aux := z.id_historico_contrato2
FROM TMP_informe3 AS z " & _where_personal & "
ORDER BY " & _order_by.Replace("w.", "z.") & ";"
                    rs = bd.consulta(_sql)
                    ' TMP_informe2's totals rely on rows arriving in _order_by order. They also
                    ' rely on each assignment seeing the previous row's @contrato_ant and
                    ' @dia_ant, which are assigned last, and they reset when the contract changes.
                    ' Comparing only the day of the month stops several hour-type rows of one day
                    ' from repeating theoretical hours and working days. For example, two rows on
                    ' day 3 and one on day 4 give total_dias_lab 1, 1, 2. The final SELECT appends
                    ' each new alert once per contract, comma-separated.
                    Dim dt As DataTable = New DataTable()
                    ' Loading into a DataTable lets the loop reach the previous row by index,
                    ' which the employee flush depends on.
                    dt.Load(rs)
                    '' 'Fin creacion tablas'''
                    Dim tot_filas = dt.Rows.Count()
                    ' Row 3 and column 3 are the starting position passed to insertar_centro and
                    ' insertar_empleado.
                    Dim _fila As Long = 3
                    Dim _col As Long = 3
                    ' The value "0" means nothing has been seen yet for centre, contract and
                    ' employee, which lets the first row skip the employee flush.
                    Dim _cc_id_act = "0"
                    Dim _id_contrato_ant = "0"
                    Dim _id_emp_Rrhh = "0"
                    Dim _nombre_hoja = ""
                    Dim _nombre_hoja_act = ""
                    Dim advance As Double = 0.0
                    ' Each row advances the bar by 100 divided by the row count, rounded to 5
                    ' places. With 6 rows that is 16.66667, which sums to 100.00002, hence the
                    ' clamp below. With no rows the division gives infinity, but the loop is
                    ' skipped.
                    Dim _increm_loader As Double = Math.Round(100 / tot_filas, 5, MidpointRounding.AwayFromZero)
                    Dim _utima_f_baja = False
                    Dim veces As Integer = 0
                    loader.loader.Text = "Generando..."
                    If tot_filas > 0 Then

                        For Each fila As DataRow In dt.Rows


                            ' On the first row only, if its centre has dividir_horas_extras set,
                            ' B3 is relabelled and a row is inserted in Hoja1 for a second extras
                            ' line. This happens before any employee is written.
                            If veces = 0 Then
                                If fila("dividir_horas_extras") <> "0" Then
                                    libro.Worksheets("Hoja1").Range("B3") = "Extras 1 y 2"
                                    libro.Worksheets("Hoja1").Range("A4").EntireRow.Insert()
                                    libro.Worksheets("Hoja1").Range("B4") = "Extras 3"
                                End If
                            End If
                            ' A new employee or contract closes the previous block. The previous
                            ' row is passed to insertar_empleado with the sheet, position and
                            ' option flags, and the current row then starts the next block through
                            ' insertar_hora. A null cod_RRHH compares as "-1". _utima_f_baja
                            ' records whether the finished contract ends within the range.
                            If (IIf(IsDBNull(fila("cod_RRHH")), "-1", fila("cod_RRHH")) <> _id_emp_Rrhh Or fila("id_historico_contrato") <> _id_contrato_ant) And _id_emp_Rrhh <> "0" Then

                                If IsDBNull(dt.Rows(veces - 1)("f_fin_contrato")) Then
                                    _utima_f_baja = False
                                Else
                                    _utima_f_baja = True
                                End If

                                Me.insertar_empleado(libro, _nombre_hoja_act, _fila, _col, dt.Rows(veces - 1), _ult_fila, _con_finiquitos, bool_dif_contratos_primer_periodo, _utima_f_baja, _separar_por_centros)
                                Me.insertar_hora(libro, fila)
                            Else
                                Me.insertar_hora(libro, fila)
                            End If
                            ' On a centre change, the previous centre's sheet, and its finiquitos
                            ' sheet when option C is set, is left with A1 selected. The first row
                            ' creates the first sheet and remembers its name. Later centres get
                            ' their own sheet only with option F; otherwise rows keep going to the
                            ' current sheet.
                            If fila("id_centro_trabajo") <> _cc_id_act Then
                                If _cc_id_act <> "0" Then
                                    libro.Worksheets(_nombre_hoja_act).Select()
                                    libro.Worksheets(_nombre_hoja_act).Range("a1").Select()
                                    If (bool_dif_contratos_primer_periodo And _separar_por_centros) Then
                                        ' The per-centre finiquitos sheet name is "Fiq " plus the
                                        ' centre sheet name, cut to 30 characters. The same form
                                        ' is used after the loop.
                                        libro.Worksheets(Strings.Left("Fiq " & _nombre_hoja_act, 30)).Select()
                                        libro.Worksheets(Strings.Left("Fiq " & _nombre_hoja_act, 30)).Range("a1").Select()
                                    ElseIf (bool_dif_contratos_primer_periodo And Not _separar_por_centros) Then
                                        libro.Worksheets("Finiquitos").Select()
                                        libro.Worksheets("Finiquitos").Range("a1").Select()
                                    End If
                                End If
                                If _cc_id_act = "0" Then
                                    _nombre_hoja_act = Me.insertar_centro(libro, fila, bool_dif_contratos_primer_periodo, _separar_por_centros, _fila, _col, _inactivos)
                                    _nombre_hoja = _nombre_hoja_act
                                ElseIf _separar_por_centros Then
                                    _nombre_hoja_act = Me.insertar_centro(libro, fila, bool_dif_contratos_primer_periodo, _separar_por_centros, _fila, _col, _inactivos)
                                End If
                            End If
                            ' These values are stored for comparison with the next row.
                            _cc_id_act = fila("id_centro_trabajo")
                            _id_contrato_ant = fila("id_historico_contrato")
                            _id_emp_Rrhh = IIf(IsDBNull(fila("cod_RRHH")), "-1", fila("cod_RRHH"))

                            advance = advance + _increm_loader
                            ' Rounding can carry the sum slightly past 100, so it is capped before
                            ' being assigned to the bar.
                            If advance > 100 Then
                                loader.loader.Value = 100
                            Else
                                loader.loader.Value = advance
                            End If
                            loader.loader.Text = loader.loader.Value & "%"
                            ' veces counts processed rows, so dt.Rows(veces - 1) is the previous
                            ' row inside the loop and the last row after it.
                            veces = veces + 1

                        Next
                        ' The loop emits an employee only when the next one starts, so the last
                        ' employee is written here.
                        If IsDBNull(dt.Rows(veces - 1)("f_fin_contrato")) Then
                            _utima_f_baja = False
                        Else
                            _utima_f_baja = True
                        End If
                        Me.insertar_empleado(libro, _nombre_hoja_act, _fila, _col, dt.Rows(veces - 1), _ult_fila, _con_finiquitos, bool_dif_contratos_primer_periodo, _utima_f_baja, _separar_por_centros)

                        ' VeryHidden keeps Hoja1 in the saved file but out of Excel's Unhide list.
                        libro.Worksheets("Hoja1").Visible = Excel.XlSheetVisibility.xlSheetVeryHidden

                        libro.Worksheets(_nombre_hoja_act).Select()
                        libro.Worksheets(_nombre_hoja_act).Range("a1").Select()
                        If (bool_dif_contratos_primer_periodo And _separar_por_centros) Then
                            libro.Worksheets(Strings.Left("Fiq " & _nombre_hoja_act, 30)).Select()
                            libro.Worksheets(Strings.Left("Fiq " & _nombre_hoja_act, 30)).Range("a1").Select()
                        ElseIf (bool_dif_contratos_primer_periodo And Not _separar_por_centros) Then
                            libro.Worksheets("Finiquitos").Select()
                            libro.Worksheets("Finiquitos").Range("a1").Select()
                        End If
                        ' Selecting the first centre sheet last makes the saved workbook open on
                        ' it.
                        libro.Worksheets(_nombre_hoja).select
                        libro.Worksheets(_nombre_hoja).Range("a1").Select()
                        libro.SaveAs(directorio & "\" & _nombreFichero & ".xlsx")

                        abrirCarpeta(directorio)
                        tool.log(Me._auth_id, "", "Info", "El informe " & _nombreFichero & " se ha generado correctamente", "", True)
                        ' DisplayAlerts is turned off so Close raises no save prompt. The workbook
                        ' and application are released and set to Nothing, so the Finally block
                        ' receives Nothing for both.
                        objExcel.DisplayAlerts = False
                        libro.Close()
                        ReleaseComObject(libro)
                        libro = Nothing
                        objExcel.Quit()
                        ReleaseComObject(objExcel)
                        objExcel = Nothing
                        ' The reader is closed only after DataTable.Load has consumed it.
                        rs.Close()

                        Dim myproc As Process()
                        Dim eachproc As Process
                        myproc = Process.GetProcessesByName("EXCEL")

                        ' Processes are compared against the snapshot taken before Excel was
                        ' created, and only windowless ones are ended. An Excel process that
                        ' started during the run with a visible window is spared.
                        For Each eachproc In myproc
                            If eachproc.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(eachproc.Id) Then
                                eachproc.Kill()
                            End If
                        Next
                    Else
                        ' With no rows, the workbook is closed unsaved, the same cleanup runs, and
                        ' the user is then told there is no data.
                        objExcel.DisplayAlerts = False
                        libro.Close()
                        ReleaseComObject(libro)
                        libro = Nothing
                        objExcel.Quit()
                        ReleaseComObject(objExcel)
                        objExcel = Nothing
                        Dim myproc As Process()
                        Dim eachproc As Process
                        myproc = Process.GetProcessesByName("EXCEL")

                        For Each eachproc In myproc
                            If eachproc.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(eachproc.Id) Then
                                eachproc.Kill()
                            End If
                        Next
                        MsgBox("No hay datos que mostrar", vbInformation)
                    End If
                    ' rst becomes "0" for both the saved and the no-data outcomes.
                    loader.loader.Text = "Completado."
                    bd.cerrarConexion()
                    loader.Close()
                    rst = "0"
                Else
                    ' The report is refused, and the message names only the last unscheduled
                    ' centre found by the pre-check.
                    MsgBox("No se puede generar informe porque estos centros estan sin horario: " & centro_sin_horario, MsgBoxStyle.Critical)
                    loader.Close()
                    bd.cerrarConexion()
                End If
            Catch ex As MySqlException
                ' MySqlException is caught before the general Exception because it is more
                ' specific. Both handlers report through err.getError and return the exception
                ' message.
                MsgBox(err.getError(Me._auth_id, , "MySqlException", ex.Message, "Informe Nóminas", , , ex.Number), MsgBoxStyle.Critical)
                loader.Close()
                rst = ex.Message
            Catch ex As Exception
                loader.Close()
                MsgBox(err.getError(Me._auth_id, , "Exception", ex.Message, "Informe Nóminas"), MsgBoxStyle.Critical)
                rst = ex.Message
            Finally
                ' This runs on every path through the Try, including after a caught exception, so
                ' leftover Excel and database resources are always passed on.
                cerrarRecursosInforme(objExcel, libro, bd)
            End Try
        Else
            Dim msg_nombre_f = ""
            ' A "-1" from the name prompt produces an empty result with no message.
            If _nombreFichero = "-1" Then
                msg_nombre_f = ""
            Else
                msg_nombre_f = "No se ha generado el informe nombre incorrecto"
            End If
            rst = msg_nombre_f
        End If
        Return rst
    End Function

End Class
