Imports MySqlConnector

''' <summary>
''' The caller sets _id_empresa and _auth_id before showing the form. _id_empresa filters every
''' query, and _auth_id goes into error reports, the log and validation rows.
''' </summary>
Public Class ReformaCalendario_form
    Public _id_empresa As String
    Public _auth_id As String
    Public anyo_sel As String
    Public empresa_text As String
    Dim err As New ControlErrores
    Dim tool As New Tools

    Private Sub ReformaCalendario_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim centrar As New Tools
        centrar.CenterForm(Me, ParentForm)

        ' Under Mono, controls changed from a worker thread, or from its completion (which Mono
        ' runs on the first thread that showed a window), can hang in X, so the years load here.
        cargarComboAños()
        ' The year list is ordered newest first and reaches the current year plus one, so index 1
        ' is usually the current year when next year's dates already exist. Setting the index
        ' fires SelectedIndexChanged, which first loads both grids, because the handler was
        ' detached only while binding. The list must hold at least two years.
        ano_sel.SelectedIndex = 1
    End Sub

    'Aquí cargamos los datos de los años para que el usuario elija en cuál se quiere fichar.
    Private Sub cargarComboAños()
        Dim basedatosE As New BBDD

        Try

            'Si la base de datos esta cerrada que la abra 
            If Not basedatosE.isOpen Then
                basedatosE.abrirConexion()
            End If

            Dim sql As String

            'Seleccionab los años que están comprendidos entre el año 2010 y el actual más 1 
            'El más 1 para que pueda preparar el siguiente año.
            sql = "SELECT
	                DISTINCT YEAR(f.fecha) AS anos
                FROM fechas AS f
                WHERE YEAR(f.fecha) >= 2010 AND YEAR(f.fecha) <= YEAR(NOW()) + 1 ORDER BY anos DESC"

            'Declaramos un adaptador que almacena los resultados de la consulta anterior.
            Dim consulta As New MySqlDataAdapter
            consulta = New MySqlDataAdapter(sql, basedatosE.conectionString)
            'Llenamos la tabla
            Dim tablaAños As New DataTable
            consulta.Fill(tablaAños)

            'Ocultamos el evento de selección de año para que no se produzca al cargar los datos del combo
            RemoveHandler ano_sel.SelectedIndexChanged, AddressOf ano_sel_SelectedIndexChanged
            'Rellenamos la tabla del combo y las claves.
            ano_sel.DataSource = tablaAños
            ano_sel.DisplayMember = "anos"
            ano_sel.ValueMember = "anos"
            'Le metemos de nuevo el evento al combo.
            AddHandler ano_sel.SelectedIndexChanged, AddressOf ano_sel_SelectedIndexChanged

            basedatosE.cerrarConexion()

        Catch myex As MySqlException
            MsgBox(err.getError(_auth_id, , "MySqlException", myex.Message, "Cargar combo años.", , , myex.ErrorCode), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, , "MySqlException", ex.Message, "Cargar combo años.", , , ), MsgBoxStyle.Critical)
        End Try
    End Sub
    'Aquí se carga la primera tabla de detalles la que tiene el calendario base
    Private Sub cargarGridCalendarioBase(ByVal anyo As String)
        'Limpieza de la tabla para que no haya errores a la hora de cargar datos
        grid_calendario_base.DataSource = Nothing
        grid_calendario_base.Refresh()
        grid_calendario_base.Columns.Clear()

        Dim basedatosE As New BBDD

        Try

            'Si la base de datos esta cerrada que la abra 
            If Not basedatosE.isOpen Then
                basedatosE.abrirConexion()
            End If

            Dim sql As String

            'Seleccionar los datos de la empresa base 
            'Esta consulta buscará los datos del calendario base (fechas y horarios)
            sql = "SELECT
                                        f.id_calendario_base AS id_calendario_base,
	                                    e.empresa AS Empresa,
	                                    IF(COUNT(fc.fecha) = 0, null, COUNT(fc.fecha)) AS `Días Festivos Nacionales`,
                                        h.hora_min AS `Total Horas Laborables`
                                    FROM empresas As e
                                    LEFT JOIN calendarios_base AS f On e.id_empresa = f.id_empresa And f.anyo = @anyo
                                    LEFT JOIN festivos_convenio AS fc ON fc.id_calendario_base = f.id_calendario_base AND fc.id_tipo_festivo = 1 AND YEAR(fc.fecha) = f.anyo
                                    LEFT JOIN (
                                        SELECT
	                                        GROUP_CONCAT(DISTINCT fc.id_calendario_base) AS id_calendario_base,
	                                        SUM(IFNULL(
	                                        IF(t.is_laborable = 1 AND IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) = 1, hc.hora_min, he.hora_min )
	                                        , 0)) 
	                                        AS hora_min 
                                        FROM fechas AS f 
                                        LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
                                        LEFT JOIN tipos_dia AS t ON t.id_tipo_dia = d.id_tipo_dia
                                        LEFT JOIN festivos_convenio As fc ON fc.fecha = f.fecha AND fc.id_centro_trabajo IS NULL AND fc.id_calendario_base = (SELECT x.id_calendario_base FROM  calendarios_base AS x WHERE x.id_empresa = @id_empresa And x.anyo = @anyo)
                                        LEFT JOIN (
	                                        SELECT 
	                                        hc.id_hora_conv,
	                                        hc.f_ini,
	                                        hc.f_fin,
	                                        hd.id_dia_semana
                                        FROM horas_convenio AS hc
                                        LEFT JOIN horas_convenio_dias AS hd ON hd.id_hora_conv = hc.id_hora_conv 
                                        WHERE hc.id_centro_trabajo IS NULL AND hc.id_tipo_dia = 1 AND hc.tipo_agrupacion = 'Convencionales'
                                        ) AS s ON s.id_dia_semana = d.id_dia_semana AND s.f_ini <= f.fecha AND (s.f_fin >= f.fecha Or s.f_fin IS NULL)
                                        LEFT JOIN horas_convenio AS hc ON hc.id_hora_conv = s.id_hora_conv 
                                        LEFT JOIN horas_convenio AS he ON he.f_ini <= f.fecha AND (he.f_fin >= f.fecha Or he.f_fin IS NULL) AND he.id_centro_trabajo IS NULL AND he.id_tipo_dia = IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) AND he.tipo_agrupacion = 'Extras'                         
                                        WHERE YEAR(f.fecha) = @anyo
                                    ) AS h ON h.id_calendario_base = f.id_calendario_base
                                    WHERE e.id_empresa = @id_empresa
                                    GROUP BY e.id_empresa"

            'Declaramos un adaptador y un builder que almacena los resultados de la consulta anterior.
            Dim adaptadorc As New MySqlDataAdapter
            Dim bindingc As New BindingSource
            adaptadorc = New MySqlDataAdapter(sql, basedatosE.conectionString)
            ' The left joins from empresas keep one row for the company even when it has no base
            ' calendar for the year. The total hours use the same per-date rule as the centres,
            ' limited to rules and holidays with no centre.
            adaptadorc.SelectCommand.Parameters.AddWithValue("@anyo", anyo)
            adaptadorc.SelectCommand.Parameters.AddWithValue("@id_empresa", _id_empresa)
            Dim builder As MySqlCommandBuilder = New MySqlCommandBuilder(adaptadorc)

            ' The adapter was given the connection string rather than the BBDD connection, so Fill
            ' opens and closes its own connection. Closing basedatosE here does not affect the
            ' load.
            basedatosE.cerrarConexion()

            'Llenamos la tabla
            Dim tablaCentros As New DataTable
            tablaCentros.Locale = System.Globalization.CultureInfo.InvariantCulture
            adaptadorc.Fill(tablaCentros)
            bindingc.DataSource = tablaCentros
            grid_calendario_base.DataSource = tablaCentros

            'No vamos a mostra el id
            grid_calendario_base.Columns(0).Visible = False

            'Generamos un botón "carita" para ver los detalles del mes en cuestión
            Dim colImg = New DataGridViewImageColumn()
            colImg.HeaderText = "Editar"
            colImg.Image = My.Resources.editarCal
            colImg.Name = "btne"

            'Añadimos la imagen a la tabla
            grid_calendario_base.Columns.Insert(4, colImg)

            're nombramos la id para posteriores usos
            If (Not IsDBNull(tablaCentros.Rows(0).Item(0))) Then
                empresa_text = tablaCentros.Rows(0).Item(0)
            Else
                empresa_text = ""
            End If

            'Centramos la cabecera
            grid_calendario_base.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_calendario_base.ColumnHeadersDefaultCellStyle.Font = New Font(grid_calendario_base.Font.FontFamily, 7, FontStyle.Bold)

            'Centramos los datos
            grid_calendario_base.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_calendario_base.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' Zero national holidays come back as NULL, so both NULL and 0 end as dias = 0 and
            ' mark the row salmon.
            Dim dias As Integer = 0
            If (Not IsDBNull(grid_calendario_base.Rows(0).Cells(2).Value)) Then
                dias = Integer.Parse(grid_calendario_base.Rows(0).Cells(2).Value)
            End If
            If dias = 0 Then
                grid_calendario_base.Rows(0).DefaultCellStyle.BackColor = Color.LightSalmon
            End If

        Catch myex As MySqlException
            MsgBox(err.getError(_auth_id, , "MySqlException", myex.Message, "Cargar Calendario Base", , , myex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, , "Exception", ex.Message, "Cargar Calendario Base", , , ), MsgBoxStyle.Critical)
        End Try
    End Sub
    'Aquí se carga la segunda parte de la tabla de detalles la que tiene los calendarios de los centros de trabajo de la empresa seleccionada
    Private Sub cargarGridCalendariosCentros(ByVal anyo As String)
        'Limpieza de la tabla para que no haya errores a la hora de cargar datos
        grid_calendarios_centros.DataSource = Nothing
        grid_calendarios_centros.Refresh()
        grid_calendarios_centros.Columns.Clear()

        Dim basedatosE As New BBDD

        Try

            'Si la base de datos esta cerrada que la abra 
            If Not basedatosE.isOpen Then
                basedatosE.abrirConexion()
            End If
            Dim sql As String

            'Seleccionar los datos de los centros de trabajo de la empresa 
            'Esta consulta buscará los datos de los calendarios de los diferentes centros de la empresa seleccionada.
            'Utilizamos diferentes left join para hacer subconsultas y sacar datos en base a esas consultas.
            sql = "SELECT
		                                    ct.id_centro_trabajo,
		                                    c.id_calendario_base,
		                                    d.delegacion As `Delegación`, 
		                                    ct.centro_trabajo As Centro,
		                                    e.empresa AS `Calendario Base`,
		                                    IF(SUM(IF(fc.id_tipo_festivo = 2, 1, 0)) = 0, NULL, SUM(IF(fc.id_tipo_festivo = 2, 1, 0)))  AS `Días Festivos Centro`,
		                                    IF(SUM(IF(fc.id_tipo_festivo = 3, 1, 0)) = 0, NULL, SUM(IF(fc.id_tipo_festivo = 3, 1, 0))) AS `Días Festivos Exceso Jornada`,
		                                    h.hora_min AS `Total horas laborables`,
                                            '...' AS `Nº Alertas`,
                                            IFNULL(emp.nombre_completo, '') AS `Validado Por`
                                        FROM centros_trabajo AS ct
                                        LEFT JOIN delegaciones AS d ON d.id_delegacion = ct.id_delegacion
                                        LEFT JOIN festivos_convenio As fc On fc.id_centro_trabajo = ct.id_centro_trabajo AND YEAR(fc.fecha) = @anyo
                                        LEFT JOIN calendarios_base AS c On c.id_calendario_base = fc.id_calendario_base 
                                        LEFT JOIN calendarios_validaciones AS v ON v.id_centro_trabajo = ct.id_centro_trabajo AND v.anyo = @anyo AND v.cod_empleado_desvalida IS NULL
                                        LEFT JOIN empleados AS emp On emp.cod_empleado = v.cod_empleado_valida
                                        LEFT JOIN empresas AS e On e.id_empresa = c.id_empresa
                                        LEFT JOIN (
			                                    SELECT
			                                        ct.id_centro_trabajo,
			                                        SUM(IFNULL(IF(t.is_laborable = 1 AND IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) = 1, hc.hora_min, he.hora_min ), 0)) AS hora_min 
		                                        FROM fechas AS f 
		                                        LEFT JOIN centros_trabajo AS ct ON 1=1
                                                LEFT JOIN empresas AS emp ON emp.cod_empresa=ct.cod_empresa
		                                        LEFT JOIN calendarios_base As cb On cb.id_empresa = emp.id_empresa AND cb.anyo = @anyo
		                                        LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
		                                        LEFT JOIN tipos_dia AS t ON t.id_tipo_dia = d.id_tipo_dia
		                                        LEFT JOIN festivos_convenio As fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = ct.id_centro_trabajo OR fc.id_centro_trabajo IS NULL) AND cb.id_calendario_base = fc.id_calendario_base
		                                        LEFT JOIN (
			                                        SELECT 
			                                            hc.id_hora_conv,
			                                            hc.id_centro_trabajo,
			                                            hc.f_ini,
			                                            hc.f_fin,
			                                            hd.id_dia_semana
		                                            FROM horas_convenio AS hc
		                                            LEFT JOIN horas_convenio_dias AS hd ON hd.id_hora_conv = hc.id_hora_conv 
		                                            WHERE hc.id_tipo_dia = 1 AND hc.tipo_agrupacion = 'Convencionales'
		                                            ) AS s ON s.id_dia_semana = d.id_dia_semana AND s.f_ini <= f.fecha AND (s.f_fin >= f.fecha Or s.f_fin IS NULL) AND s.id_centro_trabajo = ct.id_centro_trabajo
		                                            LEFT JOIN horas_convenio AS hc ON hc.id_hora_conv = s.id_hora_conv 
		                                            LEFT JOIN horas_convenio AS he ON he.f_ini <= f.fecha AND (he.f_fin >= f.fecha Or he.f_fin IS NULL) AND he.id_centro_trabajo = ct.id_centro_trabajo AND he.id_tipo_dia = IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) AND he.tipo_agrupacion = 'Extras'                        
		                                            WHERE YEAR(f.fecha) = @anyo 
		                                            GROUP BY ct.id_centro_trabajo
                                        ) AS h ON h.id_centro_trabajo = ct.id_centro_trabajo
                                        WHERE d.id_empresa = @id_empresa 
                                        GROUP BY ct.id_centro_trabajo
                                        ORDER BY d.delegacion"

            'Declaramos un adaptador y un builder que almacena los resultados de la consulta anterior.
            Dim adaptadorc As New MySqlDataAdapter
            Dim bindingc As New BindingSource
            adaptadorc = New MySqlDataAdapter(sql, basedatosE.conectionString)
            ' Per date of the year, the total hours use the centre's conventional hora_min on type
            ' 1 working days that are not holidays. Other days use the extras hora_min for the day
            ' type, with a holiday counted as type 3, and missing values count as 0. Zero holiday
            ' counts come back as NULL, so those cells stay blank.
            adaptadorc.SelectCommand.Parameters.AddWithValue("@anyo", anyo)
            adaptadorc.SelectCommand.Parameters.AddWithValue("@id_empresa", _id_empresa)
            Dim builder As MySqlCommandBuilder = New MySqlCommandBuilder(adaptadorc)

            ' The adapter was given the connection string rather than the BBDD connection, so Fill
            ' opens and closes its own connection. Closing basedatosE here does not affect the
            ' load.
            basedatosE.cerrarConexion()

            'Llenamos la tabla
            Dim tablaCentros As New DataTable
            tablaCentros.Locale = System.Globalization.CultureInfo.InvariantCulture
            adaptadorc.Fill(tablaCentros)
            bindingc.DataSource = tablaCentros
            grid_calendarios_centros.DataSource = tablaCentros

            'No vamos a mostra el id
            grid_calendarios_centros.Columns(0).Visible = False
            'No vamos a mostra el id del calendario
            grid_calendarios_centros.Columns(1).Visible = False

            'Generamos un botón "carita" para ver los detalles del mes en cuestión
            Dim colImgC = New DataGridViewImageColumn()
            colImgC.HeaderText = "Editar"
            colImgC.Image = My.Resources.editarCal
            colImgC.Name = "btn"

            Dim colImgCc = New DataGridViewImageColumn()
            colImgCc.HeaderText = "Copiar"
            colImgCc.Image = My.Resources.copiar
            colImgCc.Name = "btnc"

            Dim colImgCv = New DataGridViewImageColumn()
            colImgCv.HeaderText = "Validar"
            colImgCv.Image = My.Resources.validar
            colImgCv.Name = "btnv"

            'Añadimos la imagen a la tabla
            grid_calendarios_centros.Columns.Insert(10, colImgC)
            grid_calendarios_centros.Columns.Insert(11, colImgCc)
            grid_calendarios_centros.Columns.Insert(12, colImgCv)

            'Centramos la cabecera
            grid_calendarios_centros.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_calendarios_centros.ColumnHeadersDefaultCellStyle.Font = New Font(grid_calendarios_centros.Font.FontFamily, 7, FontStyle.Bold)
            'Centramos los datos
            grid_calendarios_centros.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_calendarios_centros.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_calendarios_centros.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_calendarios_centros.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Catch myex As MySqlException
            MsgBox(err.getError(_auth_id, , "MySqlException", myex.Message, "Cargar Calendario Centros", , , myex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, , "Exception", ex.Message, "Cargar Calendario Centros", , , ), MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub cargarAlertasCentro(ByVal anyo As String)
        Dim basedatosE As New BBDD
        Dim i As Integer = 0


        ProgressBar1.Visible = True
        ' The grid does not allow the new-row placeholder, so Rows.Count equals the number of
        ' centres and the last increment reaches exactly Maximum.
        ProgressBar1.Maximum = grid_calendarios_centros.Rows.Count

        ' Each centre runs four queries on one shared connection. Every reader is closed before
        ' the next query, since one connection serves one open reader at a time. The loop runs on
        ' the UI thread, so the form waits until all centres are checked.
        For Each fila As DataGridViewRow In grid_calendarios_centros.Rows
            Dim alertas_Centro As Integer
            alertas_Centro = 0

            Dim id_calendario As Integer
            Dim id_centro As Integer
            ' A centre without a base calendar id counts as one alert and is then queried with id
            ' 0.
            id_calendario = IIf(IsDBNull(fila.Cells(1).Value), 0, fila.Cells(1).Value)
            id_centro = IIf(IsDBNull(fila.Cells(0).Value), 0, fila.Cells(0).Value)

            If id_calendario = 0 Then
                alertas_Centro += 1
            End If

            Try

                'Si la base de datos esta cerrada que la abra 
                If Not basedatosE.isOpen Then
                    basedatosE.abrirConexion()
                End If
                Dim myLector As MySqlConnector.MySqlDataReader
                ' This counts the centre's type 2 holidays for its base calendar and the year. With
                ' no GROUP BY one row always comes back, and a total of 0 adds an alert.
                myLector = basedatosE.consulta("SELECT
                                                        fc.id_centro_trabajo,
		                                                IFNULL(COUNT(fc.fecha), 0) AS total
                                                    FROM festivos_convenio As fc 
                                                    WHERE fc.id_calendario_base = " & id_calendario & " AND fc.id_centro_trabajo = " & id_centro & " AND YEAR(fc.fecha) = " & anyo & " AND fc.id_tipo_festivo = 2;")
                While myLector.Read
                    If myLector("total") = 0 Then
                        alertas_Centro += 1
                    End If
                End While
                myLector.Close()

            Catch myex As MySqlException
                MsgBox(err.getError(_auth_id, , "MySqlException", myex.Message, "Comprobar si el centro tiene días festivos.", , , myex.ErrorCode), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, , "MySqlException", ex.Message, "Comprobar si el centro tiene días festivos.", , , ), MsgBoxStyle.Critical)
            End Try

            Try

                'Si la base de datos esta cerrada que la abra 
                If Not basedatosE.isOpen Then
                    basedatosE.abrirConexion()
                End If
                Dim myLector As MySqlConnector.MySqlDataReader
                ' This is the same count for type 3 holidays ("exceso jornada"), with the same
                ' alert rule.
                myLector = basedatosE.consulta("SELECT
                                                        fc.id_centro_trabajo,
		                                                IFNULL(COUNT(fc.fecha), 0) AS total
                                                    FROM festivos_convenio As fc 
                                                    WHERE fc.id_calendario_base = " & id_calendario & " AND fc.id_centro_trabajo = " & id_centro & " AND YEAR(fc.fecha) = " & anyo & " AND fc.id_tipo_festivo = 3;")
                While myLector.Read
                    If myLector("total") = 0 Then
                        alertas_Centro += 1
                    End If
                End While
                myLector.Close()

            Catch myex As MySqlException
                MsgBox(err.getError(_auth_id, , "MySqlException", myex.Message, "Comprobar si el centro tiene días exceso jornada.", , , myex.ErrorCode), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, , "MySqlException", ex.Message, "Comprobar si el centro tiene días exceso jornada.", , , ), MsgBoxStyle.Critical)
            End Try

            Try

                'Si la base de datos esta cerrada que la abra 
                If Not basedatosE.isOpen Then
                    basedatosE.abrirConexion()
                End If
                Dim myLector As MySqlConnector.MySqlDataReader
                ' This reports five flags, and each adds one alert when it is 1. They cover a
                ' missing conventional rule and a missing extras rule for day type 1, a missing
                ' weekday link for conventional hours, and a missing extras rule for day type 2 or
                ' day type 3. MIN makes a flag 1 only when no date of the year has the rule (not
                ' just the first date). The centre id is selected as a constant, so the grouping
                ' gives at most one row per centre.
                myLector = basedatosE.consulta("SELECT
	                                                        " & id_centro & " AS id_centro_trabajo,
	                                                        MIN(IF(hcsc.id_hora_conv IS NULL, 1, 0)) As falta_normal,                                                      
	                                                        MIN(IF(hcse.id_hora_conv IS NULL, 1, 0)) As falta_normal_extra,                                                      
	                                                        MIN(IF(s.id_hora_conv IS NULL, 1, 0)) As falta_dias,                                                      
	                                                        MIN(IF(he.id_hora_conv IS NULL, 1, 0)) As falta_extra,                                                      
	                                                        MIN(IF(hf.id_hora_conv IS NULL, 1, 0)) As falta_festivo   
                                                        FROM fechas AS f 
                                                        LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
                                                        LEFT JOIN tipos_dia AS t ON t.id_tipo_dia = d.id_tipo_dia
                                                        LEFT JOIN (
	                                                        SELECT 
	                                                        hc.id_hora_conv,
	                                                        hc.f_ini,
	                                                        hc.f_fin,
	                                                        hd.id_dia_semana
                                                        FROM horas_convenio AS hc
                                                        LEFT JOIN horas_convenio_dias AS hd ON hd.id_hora_conv = hc.id_hora_conv 
                                                        WHERE hc.id_centro_trabajo = " & id_centro & " AND hc.id_tipo_dia = 1 AND hc.tipo_agrupacion = 'Convencionales'
                                                        ) AS s ON s.id_dia_semana = d.id_dia_semana AND s.f_ini <= f.fecha AND (s.f_fin >= f.fecha Or s.f_fin IS NULL)
                                                        LEFT JOIN horas_convenio AS hc ON hc.id_hora_conv = s.id_hora_conv 
                                                        LEFT JOIN horas_convenio AS he ON he.f_ini <= f.fecha AND (he.f_fin >= f.fecha Or he.f_fin IS NULL) AND he.id_centro_trabajo = " & id_centro & " AND he.id_tipo_dia = 2 AND he.tipo_agrupacion = 'Extras'                         
                                                        LEFT JOIN horas_convenio AS hf ON hf.f_ini <= f.fecha AND (hf.f_fin >= f.fecha Or hf.f_fin IS NULL) AND hf.id_centro_trabajo = " & id_centro & " AND hf.id_tipo_dia = 3 AND hf.tipo_agrupacion = 'Extras'                         
                                                        LEFT JOIN horas_convenio AS hcse ON hcse.f_ini <= f.fecha AND (hcse.f_fin >= f.fecha Or hcse.f_fin IS NULL) AND hcse.id_centro_trabajo = " & id_centro & " AND hcse.id_tipo_dia = 1 AND hcse.tipo_agrupacion = 'Extras'                         
                                                        LEFT JOIN horas_convenio AS hcsc ON hcsc.f_ini <= f.fecha AND (hcsc.f_fin >= f.fecha Or hcsc.f_fin IS NULL) AND hcsc.id_centro_trabajo = " & id_centro & " AND hcsc.id_tipo_dia = 1 AND hcsc.tipo_agrupacion = 'Convencionales'                         
                                                        WHERE YEAR(f.fecha) = " & anyo & " GROUP BY id_centro_trabajo")
                While myLector.Read
                    If myLector("falta_normal") = 1 Then
                        alertas_Centro += 1
                    End If
                    If myLector("falta_normal_extra") = 1 Then
                        alertas_Centro += 1
                    End If
                    If myLector("falta_dias") = 1 Then
                        alertas_Centro += 1
                    End If
                    If myLector("falta_extra") = 1 Then
                        alertas_Centro += 1
                    End If
                    If myLector("falta_festivo") = 1 Then
                        alertas_Centro += 1
                    End If

                End While
                myLector.Close()

            Catch myex As MySqlException
                MsgBox(err.getError(_auth_id, , "MySqlException", myex.Message, "Comprobar si el centro tiene todos los tipos de horas y días definidos.", , , myex.ErrorCode), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, , "MySqlException", ex.Message, "Comprobar si el centro tiene todos los tipos de horas y días definidos.", , , ), MsgBoxStyle.Critical)
            End Try

            Try
                Dim arrayFaltaDias As New ArrayList
                'Si la base de datos esta cerrada que la abra 
                If Not basedatosE.isOpen Then
                    basedatosE.abrirConexion()
                End If
                Dim myLector As MySqlConnector.MySqlDataReader
                ' This lists the year's dates whose effective hora_min is null. That is a type 1
                ' working day that is not a holiday and has no conventional hours, or any other
                ' day with no extras rule for its day type, where a holiday of the centre's base
                ' calendar counts as type 3.
                ' However many dates come back, they add a single alert, so twelve uncovered dates
                ' still add one.
                myLector = basedatosE.consulta("SELECT
	                                                        f.fecha,
	                                                        IF(t.is_laborable = 1 AND IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) = 1, hc.hora_min, he.hora_min ) AS hora_min 
                                                        FROM fechas AS f 
                                                        LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
                                                        LEFT JOIN tipos_dia AS t ON t.id_tipo_dia = d.id_tipo_dia
                                                        LEFT JOIN festivos_convenio As fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = " & id_centro & " OR fc.id_centro_trabajo IS NULL) AND fc.id_calendario_base = " & id_calendario & "
                                                        LEFT JOIN (
	                                                        SELECT 
	                                                        hc.id_hora_conv,
	                                                        hc.f_ini,
	                                                        hc.f_fin,
	                                                        hd.id_dia_semana
                                                        FROM horas_convenio AS hc
                                                        LEFT JOIN horas_convenio_dias AS hd ON hd.id_hora_conv = hc.id_hora_conv 
                                                        WHERE hc.id_centro_trabajo = " & id_centro & " AND hc.id_tipo_dia = 1 AND hc.tipo_agrupacion = 'Convencionales'
                                                        ) AS s ON s.id_dia_semana = d.id_dia_semana AND s.f_ini <= f.fecha AND (s.f_fin >= f.fecha Or s.f_fin IS NULL)
                                                        LEFT JOIN horas_convenio AS hc ON hc.id_hora_conv = s.id_hora_conv 
                                                        LEFT JOIN horas_convenio AS he ON he.f_ini <= f.fecha AND (he.f_fin >= f.fecha Or he.f_fin IS NULL) AND he.id_centro_trabajo = " & id_centro & " AND he.id_tipo_dia = IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) AND he.tipo_agrupacion = 'Extras'                         
                                                        WHERE YEAR(f.fecha) = " & anyo & "  
                                                        HAVING hora_min IS NULL
                                                        ORDER BY f.fecha ASC")
                While myLector.Read
                    arrayFaltaDias.Add(myLector("fecha") & "")
                End While
                myLector.Close()
                If arrayFaltaDias.Count > 0 Then
                    alertas_Centro += 1
                End If


            Catch myex As MySqlException
                MsgBox(err.getError(_auth_id, , "MySqlException", myex.Message, "Comprobar si el centro tiene todos los días con horario.", , , myex.ErrorCode), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, , "MySqlException", ex.Message, "Comprobar si el centro tiene todos los días con horario.", , , ), MsgBoxStyle.Critical)
            End Try

            ' Column 8 is "Nº Alertas" and column 9 is "Validado Por", which the query turns into
            ' an empty string when there is no active validation. With no alerts the cell reads
            ' "OK" if validated and "Sin validar" otherwise. With alerts it shows the count, so
            ' three missing items show "3".
            fila.Cells(8).Value = IIf(alertas_Centro = 0, IIf(fila.Cells(9).Value = "", "Sin validar", "OK"), alertas_Centro.ToString)

            ' Row colour follows the same rule: salmon for any alert, light yellow for no alerts
            ' but unvalidated, green for no alerts and validated.
            If alertas_Centro > 0 Then
                fila.DefaultCellStyle.BackColor = Color.LightSalmon
            ElseIf fila.Cells(9).Value = "" Then
                fila.DefaultCellStyle.BackColor = Color.LightGoldenrodYellow
            ElseIf fila.Cells(9).Value <> "" Then
                fila.DefaultCellStyle.BackColor = Color.LightGreen
            End If

            i += 1
            ' i counts processed centres, so the bar fills in step with the rows.
            ProgressBar1.Value = i
        Next
        ' The shared connection is closed once, after every centre has been checked.
        basedatosE.cerrarConexion()
        ProgressBar1.Visible = False

    End Sub
    Private Sub grid_calendario_base_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_calendario_base.CellContentClick
        If TypeOf CType(sender, DataGridView).Columns(e.ColumnIndex) Is DataGridViewImageColumn AndAlso e.RowIndex >= 0 Then
            Dim FormularioDetalles As New ReformaCalendarioDetalles

            'Le metemos el id de empresa, el del detalle, y el del usuario que ha iniciado sesión.
            FormularioDetalles._auth_id = _auth_id
            FormularioDetalles._id_empresa = _id_empresa

            FormularioDetalles._centro_sel_title = "Calendario Base " & empresa_text
            'Enviamos como id -1 para que sistema entienda que es el calendario base
            FormularioDetalles._centro_sel_id = "-1"
            FormularioDetalles._anyo_sel = anyo_sel

            ' A company without a base calendar for the year passes -1 as the base id.
            FormularioDetalles._id_base = IIf(IsDBNull(grid_calendario_base.Rows(e.RowIndex).Cells(0).Value), -1, grid_calendario_base.Rows(e.RowIndex).Cells(0).Value)
            'le damos un 1 para que sepa que es calendario base
            FormularioDetalles._is_base = 1
            FormularioDetalles._base_text = empresa_text

            'Le ponemos el evento de destrucción del formulario para que si se cierra debajo se ejecute y 
            'cargue de nuevo al tabla y 
            AddHandler FormularioDetalles.FormClosed, AddressOf ChildFormClosed
            FormularioDetalles.ShowDialog()
            FormularioDetalles.Dispose()
        End If

    End Sub
    Private Sub grid_calendarios_centros_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_calendarios_centros.CellContentClick
        If TypeOf CType(sender, DataGridView).Columns(e.ColumnIndex) Is DataGridViewImageColumn AndAlso e.RowIndex >= 0 Then
            If e.ColumnIndex = 10 Then
                Dim FormularioDetallesCalendario As New ReformaCalendarioDetalles
                FormularioDetallesCalendario._auth_id = _auth_id
                FormularioDetallesCalendario._id_empresa = _id_empresa
                FormularioDetallesCalendario._centro_sel_title = "Calendario " & grid_calendarios_centros.Rows(e.RowIndex).Cells(3).Value
                FormularioDetallesCalendario._centro_sel_id = grid_calendarios_centros.Rows(e.RowIndex).Cells(0).Value
                FormularioDetallesCalendario._anyo_sel = anyo_sel
                ' A centre with no base calendar id passes 0.
                FormularioDetallesCalendario._id_base = IIf(IsDBNull(grid_calendarios_centros.Rows(e.RowIndex).Cells(1).Value), 0, grid_calendarios_centros.Rows(e.RowIndex).Cells(1).Value)
                FormularioDetallesCalendario._is_base = 0
                ' Column 4 is the base calendar's company name, and 0 is passed when it is
                ' missing.
                FormularioDetallesCalendario._base_text = IIf(IsDBNull(grid_calendarios_centros.Rows(e.RowIndex).Cells(4).Value), 0, grid_calendarios_centros.Rows(e.RowIndex).Cells(4).Value)
                ' ShowDialog blocks until the window closes, and the close handler then reloads
                ' both grids so totals and holiday counts reflect the edits.
                AddHandler FormularioDetallesCalendario.FormClosed, AddressOf ChildFormClosed
                FormularioDetallesCalendario.ShowDialog()
                FormularioDetallesCalendario.Dispose()

            ElseIf e.ColumnIndex = 11 Then
                Dim FormularioDetallesCalendariocopiar As New ventanaCopiarcalendario
                FormularioDetallesCalendariocopiar._auth_id = _auth_id
                FormularioDetallesCalendariocopiar._id_empresa = _id_empresa
                FormularioDetallesCalendariocopiar._centro_sel_title = "Calendario " & grid_calendarios_centros.Rows(e.RowIndex).Cells(3).Value
                FormularioDetallesCalendariocopiar._id_centro_trabajo = grid_calendarios_centros.Rows(e.RowIndex).Cells(0).Value
                FormularioDetallesCalendariocopiar._anyo_sel = anyo_sel
                ' Only the centre grid is reloaded after copying, since the copy targets a centre
                ' calendar.
                AddHandler FormularioDetallesCalendariocopiar.FormClosed, AddressOf ChildFormClosedCopiaCal
                FormularioDetallesCalendariocopiar.ShowDialog()
                FormularioDetallesCalendariocopiar.Dispose()
            ElseIf e.ColumnIndex = 12 Then
                Dim basedatosE As New BBDD
                Dim sql As String = ""
                ' Column 9 is empty only when no validation row for the centre and year lacks
                ' cod_empleado_desvalida. In that case a new validation is inserted with the
                ' selected year and _auth_id as the validating employee code.
                If grid_calendarios_centros.Rows(e.RowIndex).Cells(9).Value = "" Then
                    Try
                        'Si la base de datos esta cerrada que la abra 
                        If Not basedatosE.isOpen Then
                            basedatosE.abrirConexion()
                        End If

                        sql = "INSERT INTO calendarios_validaciones (id_centro_trabajo, anyo, cod_empleado_valida, fh_validacion) VALUES(" &
                             grid_calendarios_centros.Rows(e.RowIndex).Cells(0).Value & ", " & anyo_sel & ", " & _auth_id & ", NOW())"

                        'Hacemos la consulta
                        basedatosE.manipuladorDatos(sql)
                        tool.log(_auth_id, "", "Info", _auth_id & " valida el calendario del centro " & grid_calendarios_centros.Rows(e.RowIndex).Cells(3).Value, "Modificación Calendario", True)


                        'Cerramos la conexion a la bd.
                        basedatosE.cerrarConexion()
                    Catch ex As MySqlException
                        MsgBox(err.getError(_auth_id, , "MySqlException", ex.Message, "Validar calendario.", , , ex.ErrorCode), MsgBoxStyle.Critical)
                    Catch ex As Exception
                        MsgBox(err.getError(_auth_id, , "MySqlException", ex.Message, "Validar calendario.", , , ), MsgBoxStyle.Critical)
                    End Try

                    ' Reloading writes '...' back into "Nº Alertas" and drops the row colours, so
                    ' alerts must be checked again with the button.
                    cargarGridCalendariosCentros(anyo_sel)
                Else
                    MsgBox("Ya está validado")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The alert count opens the list of that centre's alerts for the selected year, on a click
    ''' anywhere in the cell (Mono puts a text cell's content at its left edge, away from the
    ''' centred count).
    ''' </summary>
    Private Sub grid_calendarios_centros_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_calendarios_centros.CellClick
        If e.ColumnIndex = 8 AndAlso e.RowIndex >= 0 Then
            Dim FormularioAlertas As New ventanaVerAlertasCalendario
            FormularioAlertas._auth_id = _auth_id
            FormularioAlertas._id_empresa = _id_empresa
            FormularioAlertas._centro_sel_title = "Calendario " & grid_calendarios_centros.Rows(e.RowIndex).Cells(3).Value
            FormularioAlertas._id_centro_trabajo = grid_calendarios_centros.Rows(e.RowIndex).Cells(0).Value
            FormularioAlertas._anyo_sel = anyo_sel
            FormularioAlertas._id_base = IIf(IsDBNull(grid_calendarios_centros.Rows(e.RowIndex).Cells(1).Value), 0, grid_calendarios_centros.Rows(e.RowIndex).Cells(1).Value)
            FormularioAlertas.ShowDialog()
            FormularioAlertas.Dispose()
        End If
    End Sub
    Private Sub ChildFormClosedCopiaCal(sender As Object, e As EventArgs)
        ' Recargar el DataGridView principal
        cargarGridCalendariosCentros(anyo_sel)
    End Sub
    Private Sub ChildFormClosed(sender As Object, e As EventArgs)
        ' Recargar el DataGridView principal
        cargarGridCalendarioBase(anyo_sel)
        cargarGridCalendariosCentros(anyo_sel)
    End Sub
    Private Sub ano_sel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ano_sel.SelectedIndexChanged
        ' anyo_sel keeps the selected year for later reloads from child windows, validation and
        ' the alerts button.
        anyo_sel = ano_sel.SelectedValue

        cargarGridCalendarioBase(anyo_sel)
        cargarGridCalendariosCentros(anyo_sel)
    End Sub
    Private Sub grid_calendarios_centros_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles grid_calendarios_centros.DataError
        ' Manejo el error sin anunciarlo con el mensaje estándar
        e.ThrowException = False
    End Sub
    Private Sub comprobarAlertas_Click(sender As Object, e As EventArgs) Handles comprobarAlertas.Click
        ' Alerts are computed only on demand. After any grid load the alerts column shows '...'
        ' until this runs.
        cargarAlertasCentro(anyo_sel)
    End Sub
End Class
