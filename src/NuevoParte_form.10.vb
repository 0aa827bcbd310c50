Imports System.ComponentModel
Imports MySqlConnector
Imports System.Threading


Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form


#Region "Comprobaciones"
    ''' <summary>
    ''' Returns True when, on any date in lista_fechas, any of the employees has a clocking for the
    ''' given subasunto on a weekend-type day (id_tipo_dia 2) or an agreement holiday, and its
    ''' breakdown lines with hour types 5 and 6 add up to more than 1 hour. si_max holds 0 or -1,
    ''' and the Boolean return turns -1 into True.
    ''' </summary>
    Private Function comprobarSiTengoHorasFestivas(ByVal lista_empleados As List(Of String), ByVal lista_fechas As List(Of String), ByVal id_asunto As String) As Boolean
        ' Set to -1 once a hit is found and never reset. Later dates can't turn it back to False.
        Dim si_max = 0
        Dim bd As New BBDD
        If bd.isOpen() = False Then
            bd.abrirConexion()
        End If
        ' Every date is checked against every employee. Each pair runs one query, so the cost
        ' grows with dates × employees.
        For Each fecha_actual As String In lista_fechas
            For Each empleado In lista_empleados
                ' The query uses SUM without GROUP BY, so MySQL returns a single row even when
                ' nothing matches. Only the contract active on fecha_actual is joined. Holidays
                ' count when they have no center or when their center is the contract's center.
                Dim query As String = "SELECT hp.id_hist_picaje, " &
                    "if(td.id_tipo_dia = 2 OR fes.id_festivo IS NOT NULL, If(IFNULL(SUM(dp.horas),0) > 1, 1, 0), 0) AS is_max " &
                    "FROM fechas As f " &
                    "INNER JOIN dias_semana As d ON d.id_dia_semana = f.id_dia_semana " &
                    "INNER JOIN tipos_dia AS td ON td.id_tipo_dia = d.id_tipo_dia " &
                    "INNER JOIN historico_contratos AS hc ON hc.cod_empleado= " & empleados_ids(empleado)("cod_empleado") & " " &
                        "AND (hc.f_alta <= '" & fecha_actual & "' AND (hc.f_baja IS NULL OR '" & fecha_actual & "' <= hc.f_baja)) " &
                    "LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato " &
                        "AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL) " &
                    "LEFT JOIN festivos_convenio AS fes On fes.fecha = f.fecha " &
                        "AND (fes.id_centro_trabajo IS NULL OR fes.id_centro_trabajo = cct.id_centro_trabajo) " &
                    "INNER JOIN historico_picajes AS hp ON (hp.id_historico_contrato = hc.id_historico_contrato OR hp.id_empleado = " & empleados_ids(empleado)("cod_empleado") & ") " &
                        "AND hp.f_picaje = '" & fecha_actual & "' AND hp.id_subasunto = " & id_asunto & " " &
                        "INNER JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje " &
                        "AND dp.id_tipo_hora IN (5, 6) " &
                    "WHERE f.fecha = '" & fecha_actual & "'"
                Dim c_max As MySqlDataReader = bd.consulta(query)
                While c_max.Read()
                    ' When no clocking matched, the aggregate row carries a NULL id_hist_picaje.
                    ' Appending "" turns DBNull into an empty string, so that row is skipped
                    ' instead of read as a hit.
                    If c_max("id_hist_picaje") & "" <> "" Then
                        If c_max("is_max") = "1" Then
                            si_max = -1
                            c_max.Close()
                            ' Exit For leaves the employee loop, not the While. The reader is
                            ' closed just before, because the Close after the loop is skipped. The
                            ' date loop then continues with the next date.
                            Exit For
                        End If
                    End If
                End While
                c_max.Close()
            Next
        Next
        bd.cerrarConexion()
        Return si_max
    End Function

    ''' <summary>
    ''' Returns 0 when within limits, 1 when the new hours would pass the daily maximum, and 2 when
    ''' they would fall short of the minimum. For each date and employee, the hours already clocked
    ''' in grouping 1 (or with no hour type) are added to h_normales. The sum is compared with the
    ''' agreement's hora_max and hora_min, scaled by the contract's porcentaje_jornada.
    ''' </summary>
    Private Function comprobarHorasNormalesMax(ByVal lista_empleados As List(Of String), ByVal lista_fechas As List(Of String), ByVal h_normales As String) As Integer
        ' Holds the last flag set across the loops. A later date reporting is_min can replace an
        ' earlier 1 with 2.
        Dim aviso = 0
        Dim c_max As MySqlDataReader
        Dim bd As New BBDD
        If bd.isOpen() = False Then
            bd.abrirConexion()
        End If

        For Each fecha_actual As String In lista_fechas
            For Each empleado In lista_empleados
                ' When empleados_ids is empty, no query runs and aviso stays 0.
                If empleados_ids.Count > 0 Then
                    ' h_normales has its comma turned into a dot so SQL reads it as a decimal. The
                    ' center-specific limits (s) win, and the agreement rows with no center
                    ' (s_def) fill in. Example: "7,5" becomes 7.5; with hora_max 8 at
                    ' porcentaje_jornada 50 the cap is 4, and 0 + 7.5 > 4 gives is_max 1. When
                    ' neither limit exists, both flags are 0.
                    Dim query As String = "SELECT
		                                            IF(IFNULL(s.hora_max, s_def.hora_max) IS NULL, 0, If(IFNULL(SUM(dp.horas),0) +   " & h_normales.Replace(",", ".") & "   > (IFNULL(s.hora_max, s_def.hora_max) * (IFNULL(hc.porcentaje_jornada, 100) / 100)), 1, 0)) As is_max, 
		                                            IF(IFNULL(s.hora_min, s_def.hora_min) IS NULL, 0, If(IFNULL(SUM(dp.horas),0) +   " & h_normales.Replace(",", ".") & "  < (IFNULL(s.hora_min, s_def.hora_min) * (IFNULL(hc.porcentaje_jornada, 100) / 100)), 1, 0)) As is_min 
                                            FROM historico_contratos AS hc
                                            LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= '" & fecha_actual & "' AND ('" & fecha_actual & "' <= cct.f_fin OR cct.f_fin IS NULL) 
                                            INNER JOIN fechas AS f ON f.fecha = '" & fecha_actual & "'
                                            INNER JOIN dias_semana AS d On d.id_dia_semana = f.id_dia_semana
                                            LEFT JOIN (
	                                            SELECT
		                                            hco_def.id_centro_trabajo,
		                                            hco_def_d.id_dia_semana,
		                                            hco_def.hora_min,
		                                            hco_def.hora_max
	                                            FROM horas_convenio AS hco_def
	                                            INNER JOIN horas_convenio_dias AS hco_def_d ON hco_def_d.id_hora_conv = hco_def.id_hora_conv
	                                            WHERE hco_def.tipo_agrupacion = 'Convencionales' AND (hco_def.f_ini <= '" & fecha_actual & "' AND (hco_def.f_fin >= '" & fecha_actual & "' OR hco_def.f_fin IS NULL))
                                            ) AS s_def ON s_def.id_dia_semana = d.id_dia_semana AND s_def.id_centro_trabajo IS NULL
                                            LEFT JOIN (
	                                            SELECT
		                                            hco.id_centro_trabajo,
		                                            hco_d.id_dia_semana,
		                                            hco.hora_min,
		                                            hco.hora_max
	                                            FROM horas_convenio AS hco
	                                            INNER JOIN horas_convenio_dias AS hco_d ON hco_d.id_hora_conv = hco.id_hora_conv
	                                            WHERE hco.tipo_agrupacion = 'Convencionales' AND (hco.f_ini <= '" & fecha_actual & "' AND (hco.f_fin >= '" & fecha_actual & "' OR hco.f_fin IS NULL))
                                            ) AS s ON s.id_dia_semana = d.id_dia_semana AND s.id_centro_trabajo = cct.id_centro_trabajo
                                            LEFT JOIN historico_picajes AS hp ON hp.id_historico_contrato = hc.id_historico_contrato AND hp.f_picaje = '" & fecha_actual & "' 
                                            LEFT JOIN desglose_picaje AS dp On dp.id_historico_picaje = hp.id_hist_picaje 
                                            LEFT JOIN tipos_horas AS th ON th.id_tipo_hora = dp.id_tipo_hora
                                            WHERE hc.cod_empleado =  " & empleados_ids(empleado)("cod_empleado") & "  AND ('" & fecha_actual & "' >= hc.f_alta AND ('" & fecha_actual & "' <= hc.f_baja OR hc.f_baja IS NULL)) AND (th.id_agrupacion_tipo_hora IS NULL OR th.id_agrupacion_tipo_hora = 1)
                                            GROUP BY hc.id_historico_contrato"
                    ' A previous pass may have left Exit For with the reader still open. That
                    ' reader is closed here before the variable is reused.
                    If Not IsNothing(c_max) Then
                        c_max.Close()
                    End If

                    c_max = bd.consulta(query)
                    While c_max.Read()
                        If c_max("is_max") = "1" Then
                            aviso = 1
                            ' Exits the employee loop, skipping the Close below. The reader is
                            ' closed on the next pass or after the loops.
                            Exit For
                        ElseIf c_max("is_min") = "1" Then
                            aviso = 2
                        End If
                    End While
                    c_max.Close()
                End If
            Next
        Next
        If Not IsNothing(c_max) Then
            c_max.Close()
        End If
        bd.cerrarConexion()
        Return aviso
    End Function

    ''' <summary>
    ''' Returns the first employee in the list whose entry in empleados_ids has no
    ''' id_historico_contrato. Returns "-1" when every employee has one.
    ''' </summary>
    Private Function comprobarEstadoEmpleados(ByVal lista_empleados As List(Of String)) As String
        For Each empleado As String In lista_empleados
            ' In VB, comparing a String with Nothing is also True for "". Or evaluates both sides,
            ' so both lookups always run.
            If empleados_ids(empleado)("id_historico_contrato") = Nothing Or empleados_ids(empleado)("id_historico_contrato") = "" Then
                Return empleado
            End If
        Next
        Return "-1"
    End Function

    ''' <summary>
    ''' For each employee, finds the calendar rows for fechaSelect at the employee's work center
    ''' where no agreement hours row matched (h.hora_min IS NULL). It returns that center's name. It
    ''' returns "1" when every employee's center has an hours definition for the day.
    ''' </summary>
    Private Function comprobaHorasCalendario(ByVal lista_empleados As List(Of String)) As String
        For Each empleado As String In lista_empleados
            Dim bd As New BBDD
            If bd.isOpen() = False Then
                bd.abrirConexion()
            End If
            ' A holiday makes the day type 3. Holidays and weekend-type days (2) look for 'Extras'
            ' rows, and other days look for 'Convencionales' rows. Weekday rows must match the day
            ' of the week with tipo 1. Rows with no day of the week match on the computed day type
            ' instead. An empty center id becomes IN (NULL), which matches no center, so that
            ' employee yields no rows.
            Dim c_trabajo As MySqlDataReader = bd.consulta("SELECT 
		                                                        f.fecha,
		                                                        IF( fc.id_festivo IS NOT NULL, 3, td.id_tipo_dia) AS id_tipo_dia,
		                                                        ct.centro_trabajo,
		                                                        h.hora_min AS hora_min
                                                        FROM fechas AS f 
                                                        LEFT JOIN centros_trabajo As ct ON 1=1
                                                        LEFT JOIN festivos_convenio AS fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = ct.id_centro_trabajo OR fc.id_centro_trabajo IS NULL)
                                                        LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
                                                        LEFT JOIN tipos_dia AS td On td.id_tipo_dia = d.id_tipo_dia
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
	                                                        WHERE (hco.f_ini <= '" & fechaSelect & "' AND (hco.f_fin >= '" & fechaSelect & "' OR hco.f_fin IS NULL))
                                                        ) AS h ON ((h.id_dia_semana = f.id_dia_semana AND h.id_tipo_dia = 1) OR (h.id_dia_semana IS NULL AND h.id_tipo_dia = IF( fc.id_festivo IS NOT NULL, 3, 2))) AND h.id_centro_trabajo = ct.id_centro_trabajo AND h.tipo_agrupacion = IF( fc.id_festivo IS NOT NULL OR td.id_tipo_dia = 2, 'Extras', 'Convencionales')
                                                        WHERE f.fecha >= '" & fechaSelect & "' AND f.fecha <= '" & fechaSelect & "' AND ct.id_centro_trabajo IN (" & IIf(empleados_ids(empleado)("id_centro_trabajo") = "", "NULL", empleados_ids(empleado)("id_centro_trabajo")) & ") And h.hora_min Is NULL")
            While c_trabajo.Read()
                ' The first row found ends the whole search and returns its center name.
                Return c_trabajo("centro_trabajo")
            End While
            c_trabajo.Close()
            bd.cerrarConexion()
        Next

        Return "1"
    End Function

    ''' <summary>
    ''' Sets the day, month and year boxes to the date of the clocking most recently created by the
    ''' signed-in user (_auth_id). Ties on creation time go to the highest id. It then restarts the
    ''' holiday check for that date.
    ''' </summary>
    Private Sub inicializarFecha()
        Dim bd As New BBDD
        Dim dateFinal As String = ""
        If bd.isOpen() = False Then
            bd.abrirConexion()
        End If
        Dim fechas As MySqlDataReader = bd.consulta("Select 
	                            h.f_picaje As fecha  
                            FROM historico_picajes AS h
                            WHERE h.fh_creacion_picaje = (SELECT MAX(h2.fh_creacion_picaje) FROM historico_picajes AS h2 WHERE h2.id_empleado_creacion = " & _auth_id & ")
                            ORDER BY h.id_hist_picaje DESC LIMIT 1")
        While fechas.Read()
            ' A zero date from MySQL is replaced with today's day/month/year.
            If fechas("fecha").ToString.Contains("0000-00-00") Then
                dateFinal = DateTime.Now.Date.Day & "/" & DateTime.Now.Date.Month & "/" & DateTime.Now.Date.Year
            Else
                dateFinal = fechas("fecha") & ""
            End If
        End While
        fechas.Close()
        bd.cerrarConexion()

        ' The handlers are removed so that writing the three boxes one by one doesn't fire their
        ' ValueChanged logic on partial dates. They are added back at the end.
        RemoveHandler ano.ValueChanged, AddressOf ano_ValueChanged
        RemoveHandler dia.ValueChanged, AddressOf dia_ValueChanged
        RemoveHandler mes.ValueChanged, AddressOf mes_ValueChanged
        If dateFinal <> "" Then
            ' The split assumes the text is in day/month/year order, split on "/".
            dia.Text = dateFinal.Split("/")(0)
            mes.Text = dateFinal.Split("/")(1)
            ano.Text = dateFinal.Split("/")(2)
        Else
            ' With no previous clocking, the date falls back to day 1 of the previous month.
            ' Example: in month 3 this gives 1/2 of the current year. In January it stays on month
            ' 1 of the current year, since the year isn't moved back.
            dia.Text = 1
            mes.Text = IIf(DateTime.Now.Date.Month = 1, DateTime.Now.Date.Month, DateTime.Now.Date.Month - 1)
            ano.Text = DateTime.Now.Date.Year
        End If

        ' RunWorkerAsync throws while the worker is busy. Cancellation is requested and the loop
        ' pumps messages until the running pass ends, and only then is a new pass started.
        If festivo_worker.IsBusy Then
            festivo_worker.CancelAsync()
            While festivo_worker.IsBusy
                Application.DoEvents()
            End While
            festivo_worker.RunWorkerAsync()
        Else
            festivo_worker.RunWorkerAsync()
        End If
        AddHandler ano.ValueChanged, AddressOf ano_ValueChanged
        AddHandler mes.ValueChanged, AddressOf mes_ValueChanged
        AddHandler dia.ValueChanged, AddressOf dia_ValueChanged
    End Sub

    ''' <summary>
    ''' Runs off the window's thread. It builds a "year-month-day" string from the three numeric
    ''' boxes and asks comprobarFechaFestiva whether that day is a holiday for emplPick. The answer
    ''' goes into e.Result.
    ''' </summary>
    Private Sub festivo_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles festivo_worker.DoWork

        Dim lista_fecha As New System.Collections.Generic.List(Of String)
        abrirAsincrona()
        ' Reading Value validates what was typed and rewrites the box, so it is read on the window's thread.
        Dim fecha As String = Invoke(Function() ano.Value & "-" & mes.Value & "-" & dia.Value)
        lista_fecha.Add(fecha)

        ' Checked after the date is read and before the database query. A cancel from
        ' inicializarFecha here skips the query.
        If festivo_worker.CancellationPending Then
            e.Cancel = True
            Return
        End If
        comprobarFechaFestiva(lista_fecha, e, emplPick)


    End Sub

    ''' <summary>
    ''' When the worker was cancelled, reading e.Result throws InvalidOperationException. The
    ''' general Catch then leaves the label and lock state as they were.
    ''' </summary>
    Private Sub festivo_worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles festivo_worker.RunWorkerCompleted
        ' The check that an editor's save starts ends after the editor has closed (disposed in FormClosing): there is
        ' nothing left to lock.
        If e.Error Is Nothing AndAlso Not IsDisposed Then
            Try

                ' Defaults to "0" when no employee is typed or empleados_ids is Nothing. Otherwise
                ' it is the selected employee's work center.
                Dim id_c_trabajo As String = "0"
                If Not IsNothing(empleados_ids) Then
                    If empleados.Text <> "" Then
                        id_c_trabajo = empleados_ids(empleados.Text)("id_centro_trabajo")
                    End If
                End If
                ' e.Result is the Boolean set by comprobarFechaFestiva. is_festivo keeps 1 or 0
                ' for other code in the form, and bloquearTiposHoras is told the result in both
                ' branches.
                If e.Result Then
                    festivo.Text = "Festivo"
                    is_festivo = 1
                    bloquearTiposHoras(id_c_trabajo, tipos_horas_asunto, is_festivo)
                Else
                    festivo.Text = ""
                    is_festivo = 0
                    bloquearTiposHoras(id_c_trabajo, tipos_horas_asunto, is_festivo)
                End If
            Catch ex As MySqlException
                err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Fecha Festiva", Nothing, Nothing, ex.Number)
            Catch ex As Exception
            End Try
        End If

    End Sub


    ''' <summary>
    ''' e is passed so the result can be written straight into the worker's DoWork arguments.
    ''' </summary>
    Private Sub comprobarFechaFestiva(ByVal lista_fecha As List(Of String), ByRef e As System.ComponentModel.DoWorkEventArgs, ByVal cod_empleado_sel As String)
        ' Starts at False, so a date missing from the fechas table counts as a working day.
        e.Result = False
        Dim bd As New BBDD
        If bd.isOpen() = False Then
            bd.abrirConexion()
        End If
        For Each fecha As String In lista_fecha
            ' The contract is LEFT joined, so the date still yields a row when the employee has no
            ' contract. Without a contract, only holidays with no center, or the weekend-type day,
            ' can make it festive. Center links are limited to centers of the company _id_empresa.
            ' MAX over the grouped date gives 1 when any joined row is festive.
            Dim query As String = "SELECT MAX(IF(td.id_tipo_dia = 2 OR fes.id_festivo IS NOT NULL, 1, 0)) AS is_festivo 
                                        FROM fechas As f 
                                        INNER JOIN dias_semana As d ON d.id_dia_semana = f.id_dia_semana 
                                        INNER JOIN tipos_dia AS td ON td.id_tipo_dia = d.id_tipo_dia 
                                        LEFT JOIN historico_contratos AS hc ON hc.cod_empleado= " & cod_empleado_sel & " 
                                        LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato 
                                                AND cct.f_inicio <= f.fecha 
                                                AND (f.fecha <= cct.f_fin OR cct.f_fin IS NULL)
                                                AND cct.id_centro_trabajo IN (SELECT c.id_centro_trabajo FROM centros_trabajo c 
                                                        LEFT JOIN empresas e on e.cod_empresa=c.cod_empresa WHERE e.id_empresa = " & _id_empresa & ")
                                        LEFT JOIN festivos_convenio AS fes ON fes.fecha = f.fecha 
                                                AND ( fes.id_centro_trabajo IS NULL OR fes.id_centro_trabajo = cct.id_centro_trabajo )
                                                
                                 WHERE f.fecha = '" & fecha & "' 
                                                AND (hc.id_historico_contrato IS NULL OR (hc.f_alta <= '" & fecha & "' AND (hc.f_baja IS NULL OR '" & fecha & "' <= hc.f_baja))) 
                                    GROUP BY f.fecha;"

            Dim consulta2 As MySqlDataReader = bd.consulta(query)

            While consulta2.Read
                If consulta2("is_festivo") = "1" Then
                    e.Result = True
                    ' Exits the date loop at the first festive date. It skips the per-date Close
                    ' and goes straight to closing the connection.
                    Exit For
                End If
            End While
            consulta2.Close()
        Next
        bd.cerrarConexion()
    End Sub

    ''' <summary>
    ''' Same question as comprobarFechaFestiva, but returned as a Boolean. Database and other errors
    ''' are logged through err.getError and give False instead of propagating.
    ''' </summary>
    Private Function comprobarFechaFestiva2(ByVal lista_fecha As List(Of String), ByVal cod_empleado_sel As String) As Boolean
        Dim interruptor As Boolean = False
        Dim bd As New BBDD
        Try
            If bd.isOpen() = False Then
                bd.abrirConexion()
            End If
            For Each fecha As String In lista_fecha
                ' There is no MAX or GROUP BY, so each joined contract and center yields its own
                ' row, and any row with 1 is enough. The company filter applies to the holiday's
                ' center here. A holiday with a NULL center fails the IN test, so only
                ' weekend-type days and holidays of the company's centers count.
                Dim query As String = "SELECT if(td.id_tipo_dia = 2 OR fes.id_festivo IS NOT NULL, 1, 0) AS is_festivo 
                                        FROM fechas As f 
                                        INNER JOIN dias_semana As d ON d.id_dia_semana = f.id_dia_semana 
                                        INNER JOIN tipos_dia AS td ON td.id_tipo_dia = d.id_tipo_dia 
                                        LEFT JOIN historico_contratos AS hc ON hc.cod_empleado= " & cod_empleado_sel & " 
                                        LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato 
                                                AND cct.f_inicio <= f.fecha 
                                                AND (f.fecha <= cct.f_fin OR cct.f_fin IS NULL) 
                                        LEFT JOIN festivos_convenio AS fes ON fes.fecha = f.fecha 
                                                AND ( fes.id_centro_trabajo IS NULL OR fes.id_centro_trabajo = cct.id_centro_trabajo )
                                                AND fes.id_centro_trabajo IN (SELECT c.id_centro_trabajo FROM centros_trabajo c 
																							LEFT JOIN empresas e on e.cod_empresa=c.cod_empresa WHERE e.id_empresa = " & _id_empresa & ") 
                                 WHERE f.fecha = '" & fecha & "' 
                                                AND (hc.id_historico_contrato IS NULL OR (hc.f_alta <= '" & fecha & "' AND (hc.f_baja IS NULL OR '" & fecha & "' <= hc.f_baja)))"


                Dim c_festivo As MySqlDataReader = bd.consulta(query)
                While c_festivo.Read
                    If c_festivo("is_festivo") = "1" Then
                        interruptor = True
                        Exit For
                    End If
                End While
                c_festivo.Close()
            Next
            bd.cerrarConexion()
        Catch ex As MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Fecha Festiva 2", Nothing, Nothing, ex.Number)
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Fecha Festiva 2", Nothing, Nothing, 0)
        End Try
        Return interruptor
    End Function

    ''' <summary>
    ''' Moves the date boxes forward one day. The month's day count comes from meses, indexed by
    ''' month number. Example: day 31 of month 12 in year N becomes day 1 of month 1 in year N+1.
    ''' The boxes' handlers stay attached, so each assignment can fire them.
    ''' </summary>
    Private Sub incrementarDia()
        dia.Text = Integer.Parse(dia.Text) + 1
        If Integer.Parse(dia.Text) > meses(Integer.Parse(mes.Text)) Then
            dia.Text = 1
            If Integer.Parse(mes.Text) = 12 Then
                mes.Text = 1
                ano.Text = Integer.Parse(ano.Text) + 1
            Else
                mes.Text = Integer.Parse(mes.Text) + 1
            End If
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Items are shown as "asunto-subasunto". Picking one fills both boxes, and when there is no
    ''' "-" part the subasunto is set to 0.
    ''' </summary>
    Private Sub lista_asuntos_Click(sender As Object, e As EventArgs) Handles lista_asuntos.Click
        If lista_asuntos.SelectedIndex >= 0 Then
            AsuntoSel = lista_asuntos.Items(lista_asuntos.SelectedIndex)
            Dim datos_asunto() As String = AsuntoSel.Split("-")
            ' asunto_TextChanged is detached so this programmatic write doesn't run that handler.
            RemoveHandler asunto.TextChanged, AddressOf asunto_TextChanged
            asunto.Text = datos_asunto(0)
            AddHandler asunto.TextChanged, AddressOf asunto_TextChanged

            lista_asuntos.Items.Clear()
            lista_asuntos.Hide()
            If datos_asunto.Length > 1 Then
                subasunto.Text = datos_asunto(1)
            Else
                subasunto.Text = 0
            End If
            ' Extra information for the chosen asunto is loaded only when no existing entries are
            ' being modified (_idsModificar empty).
            If _idsModificar.Count = 0 Then
                cargarInformacionExtra(asuntos_ids(AsuntoSel)("id_subasunto"), AsuntoSel)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Enter works like a click, but with nothing selected it takes the first item. This path keeps
    ''' asunto_TextChanged attached while writing asunto, and it hides the list without clearing it.
    ''' </summary>
    Private Sub lista_asuntos_KeyUp(sender As Object, e As KeyEventArgs) Handles lista_asuntos.KeyUp
        If e.KeyCode = Keys.Enter Then
            If lista_asuntos.SelectedItem = Nothing Then
                lista_asuntos.SelectedIndex = 0
            End If
            AsuntoSel = lista_asuntos.SelectedItem.ToString
            Dim datos_asunto() As String = AsuntoSel.Split("-")
            asunto.Text = datos_asunto(0)
            lista_asuntos.Hide()
            If datos_asunto.Length > 1 Then
                subasunto.Text = datos_asunto(1)
            Else
                subasunto.Text = 0
            End If
            If _idsModificar.Count = 0 Then
                cargarInformacionExtra(asuntos_ids(AsuntoSel)("id_subasunto"), AsuntoSel)
            End If

        End If

    End Sub
End Class
