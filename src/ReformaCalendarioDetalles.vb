Imports MySqlConnector
Imports System.Globalization
Imports Pabo

''' <summary>
''' Edits one work centre's calendar for the selected year: holidays are marked on twelve month
''' calendars, timetable periods are listed in grid_horario, and missing setup shows in
''' grid_alertas. Holiday clicks only change the in-memory lists and cambiosFechas; nothing reaches
''' festivos_convenio until guardar_calendario_Click writes every pending change in one transaction.
''' Timetable periods are different: adding, deleting or finishing one writes to horas_convenio at
''' once. With _is_base = 1 the window edits only the national holidays of a base calendar, and the
''' other groups are disabled.
''' </summary>
Public Class ReformaCalendarioDetalles

    ''' <summary>
    ''' Filled in by the caller before the form is shown; every query below concatenates these
    ''' values. _centro_sel_id selects the centre in horas_convenio and festivos_convenio, and
    ''' _auth_id is stamped as creator and passed to logging and error text.
    ''' </summary>
    Public _id_empresa, _base_text, _auth_id, _centro_sel_title, _centro_sel_id As String
    ''' <summary>
    ''' _id_base picks the base calendar. A value above 0 is a fixed id and also enables loading of
    ''' centre and extra-day holidays. With 0 the base combo's selection is used instead. With -1 a
    ''' new calendarios_base row is created when saving, and its id replaces this value.
    ''' </summary>
    Public _anyo_sel, _id_base, _is_base As Integer

    ''' <summary>
    ''' getError returns the text that every Catch block below shows in a MsgBox.
    ''' </summary>
    Private err As New ControlErrores
    ''' <summary>
    ''' Dates of national holidays currently shown. DayQueryInfo and DayClick match on exact Date
    ''' equality through IndexOf, so entries must carry no time part, like the parsed database dates
    ''' and the clicked days.
    ''' </summary>
    Private festivosNac As New ArrayList
    ''' <summary>
    ''' Dates currently shown as centre holidays (festivo tipo 2), painted green unless the date is
    ''' also in festivosNac.
    ''' </summary>
    Private festivosCentro As New ArrayList
    ''' <summary>
    ''' Dates currently shown as extra-working-day holidays (tipo 3), painted blue only when the
    ''' date is in neither of the other two lists.
    ''' </summary>
    Private festivosExtraJorn As New ArrayList
    ''' <summary>
    ''' Pending state per date, keyed by Date; each value is a Hashtable with "estado" (0 stored and
    ''' unchanged, 1 insert, 2 delete, 3 move to the combo's base), "tipo" (1 national, 2 centre, 3
    ''' extra day) and "origen" (1 loaded from the database, 0 marked in this session). A date has
    ''' one entry only, so the first loader to see a date decides its tipo.
    ''' </summary>
    Private cambiosFechas As New Hashtable
    Private cambiosHoras As New Hashtable
    ''' <summary>
    ''' Used for the tool.log audit entries written on every calendar or timetable change.
    ''' </summary>
    Private tool As New Tools

    Private Sub ReformaCalendarioDetalles_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim tool As New Tools
        ' Centres the window over its parent form, then the title shows the selected centre.
        tool.CenterForm(Me, Me.ParentForm)

        titulo.Text = _centro_sel_title

        ' Every control in Panel1 is used late-bound as a month calendar. Setting ActiveMonth.Year
        ' moves each one to the selected year while it keeps its own month, so Panel1 must hold
        ' only such calendars.
        For Each mc As Object In Panel1.Controls
            mc.ActiveMonth.Year = _anyo_sel
        Next

        ' Base mode loads only the national holidays and disables the holiday-type, timetable and
        ' alert groups, so the user can only click days and save.
        If _is_base = 1 Then
            Call getFesNacionales()
            Me.GroupBox_cnf_festivos.Enabled = False
            Me.GroupBox_cnf_horario.Enabled = False
            Me.GroupBox_horario.Enabled = False
            Me.GroupBox_alertas.Enabled = False
        Else
            ' Under Mono, controls changed from a worker thread, or from its completion (which Mono
            ' runs on the first thread that showed a window), can hang in X, so all loads run here.
            Call cargarCombos()
            ' The handler is detached while the stored base is preselected. Otherwise the change
            ' would run getFesNacionales here and again through getFestivos below, adding every
            ' national date to festivosNac twice. If _base_text is not found, FindStringExact
            ' gives -1 and the combo is left without a selection.
            If _id_base > 0 Then
                RemoveHandler combo_bases.SelectedIndexChanged, AddressOf combo_bases_SelectedIndexChanged
                combo_bases.SelectedIndex = combo_bases.FindStringExact(_base_text)
                AddHandler combo_bases.SelectedIndexChanged, AddressOf combo_bases_SelectedIndexChanged
            End If
            ' Holidays must be loaded before getDatosCalendario, because the alerts it builds test
            ' whether the three holiday lists are empty.
            Call getFestivos()
            Call getDatosCalendario()
        End If

        ' Brings the window to the top of the z-order after loading.
        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Loads the national holidays of one base calendar into festivosNac and registers each date in
    ''' cambiosFechas as stored, unchanged, tipo 1. Only rows with no centre whose year equals the
    ''' base's own anyo count.
    ''' </summary>
    Private Sub getFesNacionales()
        Dim conexion As BBDD = New BBDD
        Try
            If conexion.isOpen() = False Then
                conexion.abrirConexion()
            End If

            ' The base id is _id_base unless that is 0; then it is the combo's value, or 0 when
            ' nothing is selected, which matches no base. The LEFT JOIN gives one row with a NULL
            ' fecha for a base with no holidays, and that row is skipped below.
            Dim consulta As String = "SELECT
	                            fc.fecha
                            FROM calendarios_base AS f 
                            LEFT JOIN festivos_convenio AS fc ON fc.id_calendario_base = f.id_calendario_base AND fc.id_centro_trabajo IS NULL AND YEAR(fc.fecha) = f.anyo
                            WHERE f.id_calendario_base = " & IIf(_id_base = 0, IIf(IsNothing(combo_bases.SelectedValue), 0, combo_bases.SelectedValue), _id_base) & ";"

            ' conexion.consulta returns an open reader on this connection; it is closed before the
            ' connection.
            Dim dataReader As MySqlDataReader = conexion.consulta(consulta)

            While dataReader.Read()
                If Not IsDBNull(dataReader("fecha")) Then
                    festivosNac.Add(DateTime.Parse(dataReader("fecha")))

                    Dim cF As Hashtable = New Hashtable
                    cF.Add("estado", 0)
                    cF.Add("tipo", 1)
                    cF.Add("origen", 1)
                    ' A date already tracked keeps its existing entry. For example, after a base
                    ' change a date left at estado 3 is not reset to 0 when the new base lists it
                    ' too.
                    If Not cambiosFechas.ContainsKey(DateTime.Parse(dataReader("fecha"))) Then
                        cambiosFechas.Add(DateTime.Parse(dataReader("fecha")), cF)
                    End If
                End If
            End While
            dataReader.Close()
            conexion.cerrarConexion()
        Catch myex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Cargar festivos nacionales.", Nothing, Nothing, myex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar festivos nacionales.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Loads this centre's own holidays (id_tipo_festivo 2) for the base in _id_base and the
    ''' selected year into festivosCentro. The matching cambiosFechas entries start with tipo 2,
    ''' stored and unchanged.
    ''' </summary>
    Private Sub getFesCentro()
        Dim conexion As BBDD = New BBDD
        Try
            If conexion.isOpen() = False Then
                conexion.abrirConexion()
            End If
            ' Unlike getFesNacionales, this query uses _id_base directly and never the combo, so
            ' getFestivos calls it only when _id_base is above 0.
            Dim consulta As String = "SELECT
		                                                fc.fecha
                                                    FROM festivos_convenio As fc 
                                                    WHERE fc.id_calendario_base = " & _id_base & " AND fc.id_centro_trabajo = " & _centro_sel_id & " AND YEAR(fc.fecha) = " & _anyo_sel & " AND fc.id_tipo_festivo = 2;"

            Dim dataReader As MySqlDataReader = conexion.consulta(consulta)

            While dataReader.Read()
                If Not IsDBNull(dataReader("fecha")) Then
                    festivosCentro.Add(DateTime.Parse(dataReader("fecha")))

                    Dim cF As Hashtable = New Hashtable
                    cF.Add("estado", 0)
                    cF.Add("tipo", 2)
                    cF.Add("origen", 1)
                    ' A date already registered, for example as a national holiday, keeps that
                    ' entry and its tipo. The date is still added to festivosCentro.
                    If Not cambiosFechas.ContainsKey(DateTime.Parse(dataReader("fecha"))) Then
                        cambiosFechas.Add(DateTime.Parse(dataReader("fecha")), cF)
                    End If
                End If
            End While
            dataReader.Close()
            conexion.cerrarConexion()
        Catch myex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Cargar festivos centro.", Nothing, Nothing, myex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar festivos centro.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Same load as getFesCentro but for id_tipo_festivo 3, filling festivosExtraJorn and
    ''' registering new dates with tipo 3.
    ''' </summary>
    Private Sub getFesExtraJorn()
        Dim conexion As BBDD = New BBDD
        Try
            If conexion.isOpen() = False Then
                conexion.abrirConexion()
            End If
            ' Filters on the same centre, base and year as the centre-holiday query; only the
            ' holiday type differs.
            Dim consulta As String = "SELECT
		                                                fc.fecha
                                                    FROM festivos_convenio As fc 
                                                    WHERE fc.id_calendario_base = " & _id_base & " AND fc.id_centro_trabajo = " & _centro_sel_id & " AND YEAR(fc.fecha) = " & _anyo_sel & " AND fc.id_tipo_festivo = 3;"

            Dim dataReader As MySqlDataReader = conexion.consulta(consulta)

            While dataReader.Read()
                If Not IsDBNull(dataReader("fecha")) Then
                    festivosExtraJorn.Add(DateTime.Parse(dataReader("fecha")))
                    Dim cF As Hashtable = New Hashtable
                    cF.Add("estado", 0)
                    cF.Add("tipo", 3)
                    cF.Add("origen", 1)
                    ' First registration of a date wins, so an extra-day row on a date already
                    ' loaded as national or centre keeps the earlier tipo in cambiosFechas.
                    If Not cambiosFechas.ContainsKey(DateTime.Parse(dataReader("fecha"))) Then
                        cambiosFechas.Add(DateTime.Parse(dataReader("fecha")), cF)
                    End If
                End If
            End While
            dataReader.Close()
            conexion.cerrarConexion()
        Catch myex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Cargar festivos extra jornada.", Nothing, Nothing, myex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar festivos extra jornada.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the base, day-type and hour-group combos. Each adapter uses the connection string and
    ''' manages its own connection. Each query UNIONs a blank row (id 0 or empty text) that sorts
    ''' first, so index 0 is always "nothing chosen", which iniciarGrupoPeriodo relies on.
    ''' </summary>
    Private Sub cargarCombos()
        Dim consulta As String
        Dim conexion As New BBDD
        Dim dataTable As DataTable
        Dim str As String = conexion.conectionString
        Dim myDatasetAdapter_conf As New MySqlDataAdapter
        Try
            If conexion.isOpen() = False Then
                conexion.abrirConexion()
            End If

            ' Lists the base calendars of this company for the selected year, shown by company
            ' name, plus the blank row with id 0.
            consulta = "SELECT
                    f.id_calendario_base,
	                e.empresa
                FROM calendarios_base AS f
                LEFT JOIN empresas AS e On e.id_empresa = f.id_empresa
                WHERE f.anyo = " & _anyo_sel & " AND f.id_empresa = " & _id_empresa & "
                UNION 
                SELECT 0 AS id_calendario_base, '' AS empresa
                ORDER BY empresa"
            myDatasetAdapter_conf = New MySqlDataAdapter(consulta, str)
            dataTable = New DataTable()
            myDatasetAdapter_conf.Fill(dataTable)

            ' Binding a DataSource raises SelectedIndexChanged. The handler is detached so binding
            ' does not mark stored dates for a base move or reload national holidays.
            RemoveHandler combo_bases.SelectedIndexChanged, AddressOf combo_bases_SelectedIndexChanged
            combo_bases.DataSource = dataTable
            combo_bases.DisplayMember = "empresa"
            combo_bases.ValueMember = "id_calendario_base"
            AddHandler combo_bases.SelectedIndexChanged, AddressOf combo_bases_SelectedIndexChanged

            ' Day types ordered by id, with the blank id 0 first. Id 1 is the one that needs
            ' weekdays; 2 and 3 cannot take Convencionales hours, as comprobarPeriodos checks.
            consulta = "SELECT descripcion, id_tipo_dia FROM tipos_dia UNION SELECT '' AS descripcion, 0 AS id_tipo_dia ORDER BY id_tipo_dia"
            myDatasetAdapter_conf = New MySqlDataAdapter(consulta, str)
            dataTable = New DataTable()
            myDatasetAdapter_conf.Fill(dataTable)
            ' Detached for the same reason as the base combo: binding would run the visibility
            ' handler before ValueMember is set.
            RemoveHandler combo_tipos_dias.SelectedIndexChanged, AddressOf combo_tipos_dias_SelectedIndexChanged
            combo_tipos_dias.DataSource = dataTable
            combo_tipos_dias.DisplayMember = "descripcion"
            combo_tipos_dias.ValueMember = "id_tipo_dia"
            AddHandler combo_tipos_dias.SelectedIndexChanged, AddressOf combo_tipos_dias_SelectedIndexChanged

            ' Hour groups have no id table, so the distinct group text is both the shown text and
            ' the value that is stored and compared, for example against "Convencionales".
            consulta = "SELECT DISTINCT tipo_agrupacion FROM agrupacion_tipos_horas UNION SELECT '' AS tipo_agrupacion ORDER BY tipo_agrupacion"
            myDatasetAdapter_conf = New MySqlDataAdapter(consulta, str)
            dataTable = New DataTable()
            myDatasetAdapter_conf.Fill(dataTable)
            combo_tipos_horas.DataSource = dataTable
            combo_tipos_horas.DisplayMember = "tipo_agrupacion"
            combo_tipos_horas.ValueMember = "tipo_agrupacion"

            conexion.cerrarConexion()
        Catch myex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Cargar combos.", Nothing, Nothing, myex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar combos.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Weekday checkboxes apply only to day type 1. For any other type they are hidden, and
    ''' comprobarPeriodos requires them only for type 1.
    ''' </summary>
    Private Sub combo_tipos_dias_SelectedIndexChanged(sender As Object, e As EventArgs) Handles combo_tipos_dias.SelectedIndexChanged
        If combo_tipos_dias.SelectedValue = 1 Then
            Me.GroupBox_dias.Visible = True
        Else
            Me.GroupBox_dias.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all twelve calendars and sets each day's look when it is drawn. National
    ''' beats centre, and centre beats extra day, so a date in several lists takes the first colour.
    ''' For example, a Saturday that is a centre holiday shows green. A weekend day in no list is
    ''' only bolded and keeps its default colours. OwnerDraw is set for every day so the info is
    ''' applied.
    ''' </summary>
    Private Sub MonthCalendar1_DayQueryInfo(ByVal sender As Object, ByVal e As Pabo.Calendar.DayQueryInfoEventArgs) Handles MonthCalendar1.DayQueryInfo, MonthCalendar2.DayQueryInfo, MonthCalendar3.DayQueryInfo, MonthCalendar4.DayQueryInfo, MonthCalendar5.DayQueryInfo, MonthCalendar6.DayQueryInfo, MonthCalendar7.DayQueryInfo, MonthCalendar8.DayQueryInfo, MonthCalendar9.DayQueryInfo, MonthCalendar10.DayQueryInfo, MonthCalendar11.DayQueryInfo, MonthCalendar12.DayQueryInfo

        If festivosNac.IndexOf(e.Date) > -1 Then
            e.Info.BackColor1 = Color.LightCoral
            e.Info.DateColor = Color.Black
            e.Info.BoldedDate = True
        ElseIf festivosCentro.IndexOf(e.Date) > -1 Then
            e.Info.BackColor1 = Color.LightGreen
            e.Info.DateColor = Color.Black
            e.Info.BoldedDate = True
        ElseIf festivosExtraJorn.IndexOf(e.Date) > -1 Then
            e.Info.BackColor1 = Color.LightSkyBlue
            e.Info.DateColor = Color.Black
            e.Info.BoldedDate = True
        Else
            If e.Date.DayOfWeek = DayOfWeek.Saturday Or e.Date.DayOfWeek = DayOfWeek.Sunday Then
                e.Info.BoldedDate = True
            Else
                e.Info.BackColor1 = Color.White
                e.Info.DateColor = Color.Blue
                e.Info.BoldedDate = False
            End If
        End If
        e.OwnerDraw = True
    End Sub

    ''' <summary>
    ''' Toggles the clicked date in one list: national in base mode, otherwise centre when
    ''' radio_centro is checked, else extra day. The change is recorded in cambiosFechas for saving.
    ''' Unmarking assumes the date already has an entry, which holds because every listed date got
    ''' one when it was loaded or marked.
    ''' </summary>
    Private Sub MonthCalendar5_DayClick(ByVal sender As Object, ByVal e As Pabo.Calendar.DayClickEventArgs) Handles MonthCalendar1.DayClick, MonthCalendar2.DayClick, MonthCalendar3.DayClick, MonthCalendar4.DayClick, MonthCalendar5.DayClick, MonthCalendar6.DayClick, MonthCalendar7.DayClick, MonthCalendar8.DayClick, MonthCalendar9.DayClick, MonthCalendar10.DayClick, MonthCalendar11.DayClick, MonthCalendar12.DayClick
        Dim campos As New Hashtable
        ' The clicked day is turned into a Date so it compares equal to the stored list entries.
        Dim fecha As Date = DateTime.Parse(e.Date)

        If _is_base > 0 Then
            If festivosNac.IndexOf(fecha) > -1 Then
                festivosNac.Remove(fecha)
                ' The entry is kept and flagged for deletion; a stored date unmarked and saved
                ' becomes a DELETE.
                cambiosFechas(fecha)("estado") = 2
            Else
                festivosNac.Add(fecha)
                campos.Add("tipo", 1)
                campos.Add("origen", 0)
                If cambiosFechas.ContainsKey(fecha) Then
                    If cambiosFechas(fecha)("origen") = 1 Then
                        ' A stored holiday marked again stays stored: the delete that unmarking it set is undone.
                        campos("origen") = 1
                        ' Example: a stored national day unmarked gets estado 2; marking it again
                        ' brings it back to 0, so saving writes nothing. A pending 1 or 3 is
                        ' carried over unchanged.
                        campos.Add("estado", IIf(cambiosFechas(fecha)("estado") = 2, 0, cambiosFechas(fecha)("estado")))
                    Else
                        ' The existing entry was created in this session (origen 0), so marking
                        ' the date again is a plain insert.
                        campos.Add("estado", 1)
                    End If
                    cambiosFechas(fecha) = campos
                Else
                    ' A date never seen before becomes a new insert of this tipo.
                    campos.Add("estado", 1)
                    cambiosFechas.Add(fecha, campos)
                End If
            End If
        Else
            If radio_centro.Checked Then
                If festivosCentro.IndexOf(fecha) > -1 Then
                    festivosCentro.Remove(fecha)
                    ' Same rule as for national days: a stored centre holiday that is unmarked is
                    ' deleted on save.
                    cambiosFechas(fecha)("estado") = 2
                Else
                    festivosCentro.Add(fecha)
                    campos.Add("tipo", 2)
                    campos.Add("origen", 0)
                    If cambiosFechas.ContainsKey(fecha) Then
                        If cambiosFechas(fecha)("origen") = 1 Then
                            ' A stored holiday marked again stays stored: the delete that unmarking it set is undone.
                            campos("origen") = 1
                            ' A stored centre holiday that is unmarked and then marked again
                            ' returns to its previous state; a pending delete becomes 0, so
                            ' nothing is written.
                            campos.Add("estado", IIf(cambiosFechas(fecha)("estado") = 2, 0, cambiosFechas(fecha)("estado")))
                        Else
                            campos.Add("estado", 1)
                        End If
                        cambiosFechas(fecha) = campos
                    Else
                        campos.Add("estado", 1)
                        cambiosFechas.Add(fecha, campos)
                    End If
                End If
            Else
                If festivosExtraJorn.IndexOf(fecha) > -1 Then
                    festivosExtraJorn.Remove(fecha)
                    ' Unmarking an extra-day holiday flags its existing entry for deletion.
                    cambiosFechas(fecha)("estado") = 2
                Else
                    festivosExtraJorn.Add(fecha)
                    campos.Add("tipo", 3)
                    campos.Add("origen", 0)
                    If cambiosFechas.ContainsKey(fecha) Then
                        If cambiosFechas(fecha)("origen") = 1 Then
                            ' A stored holiday marked again stays stored: the delete that unmarking it set is undone.
                            campos("origen") = 1
                            ' The stored origin is kept, so re-marking cancels a pending delete
                            ' instead of queuing a duplicate insert.
                            campos.Add("estado", IIf(cambiosFechas(fecha)("estado") = 2, 0, cambiosFechas(fecha)("estado")))
                        Else
                            campos.Add("estado", 1)
                        End If
                        cambiosFechas(fecha) = campos
                    Else
                        campos.Add("estado", 1)
                        cambiosFechas.Add(fecha, campos)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' National holidays always load. Centre and extra-day holidays need a fixed base id, because
    ''' their queries filter on _id_base.
    ''' </summary>
    Private Sub getFestivos()
        Call getFesNacionales()
        If _id_base > 0 Then
            Call getFesCentro()
            Call getFesExtraJorn()
        End If
    End Sub

    ''' <summary>
    ''' The timetable must load first, because cargarAlertasCalCentro reads grid_horario's rows.
    ''' porDefecto decides whether an empty timetable is filled with the default one.
    ''' </summary>
    Private Sub getDatosCalendario(Optional porDefecto As Boolean = True)
        Call cargarHorario(porDefecto)
        Call cargarAlertasCalCentro()
    End Sub

    ''' <summary>
    ''' Reloads grid_horario with this centre's periods that overlap the selected year. A period
    ''' counts when its start year is not after the selected year and its end year is not before it,
    ''' or it has no end. Clearing the columns first removes the image columns from the previous
    ''' load, so they are not added twice.
    ''' </summary>
    Private Sub cargarHorario(Optional porDefecto As Boolean = True)
        Dim conexion As New BBDD
        Me.grid_horario.DataSource = Nothing
        Me.grid_horario.Refresh()
        Me.grid_horario.Columns.Clear()
        Try
            If conexion.isOpen() = False Then
                conexion.abrirConexion()
            End If
            ' Column order is relied on by index elsewhere: 2 day type, 3 weekdays, 4 hour group
            ' and 7 id are read by the alerts, delete and finish code. GROUP_CONCAT gives one
            ' comma-separated list of short day names per period, in weekday id order.
            Dim consulta As String = "SELECT 
		                                h.f_ini AS `Fecha Inicio`, 
		                                h.f_fin AS `Fecha fin`,
		                                td.descripcion AS `Tipo Día`,
		                                GROUP_CONCAT(ds.nombre_corto ORDER BY ds.id_dia_semana) AS `Días`,
		                                h.tipo_agrupacion AS `Grupo Hora`, 
		                                h.hora_max AS `Hora Max`, 
		                                h.hora_min AS `Hora Min`,
                                        h.id_hora_conv
                                FROM horas_convenio AS h 
                                LEFT JOIN horas_convenio_dias AS hcd ON hcd.id_hora_conv = h.id_hora_conv
                                LEFT JOIN tipos_dia AS td On td.id_tipo_dia = h.id_tipo_dia 
                                LEFT JOIN dias_semana AS ds ON ds.id_dia_semana = hcd.id_dia_semana
                                WHERE h.id_centro_trabajo = " & _centro_sel_id & " AND YEAR(h.f_ini) <= " & _anyo_sel & " AND (YEAR(h.f_fin) >= " & _anyo_sel & " OR YEAR(h.f_fin) IS NULL)
                                GROUP BY h.id_hora_conv ORDER BY td.id_tipo_dia, h.tipo_agrupacion, h.f_ini"

            Dim str As String = conexion.conectionString

            Dim myDatasetAdapter As New MySqlDataAdapter
            Dim mbind As New BindingSource
            myDatasetAdapter = New MySqlDataAdapter(consulta, str)

            ' Mostrar los datos en el DataGridView
            Dim mbuild As New MySqlCommandBuilder(myDatasetAdapter)
            ' The adapter was built from the connection string and opens its own connection for
            ' Fill, so this connection is not needed for loading.
            conexion.cerrarConexion()

            Dim myTable As New DataTable()
            ' InvariantCulture keeps the table's culture-sensitive operations independent of the
            ' machine's culture.
            myTable.Locale = CultureInfo.InvariantCulture
            myDatasetAdapter.Fill(myTable)
            mbind.DataSource = myTable
            Me.grid_horario.DataSource = myTable

            ' Hides the period id column; it stays in the row so delete and finish can read it.
            Me.grid_horario.Columns(7).Visible = False

            Dim btne = New DataGridViewImageColumn()
            btne.HeaderText = "Eliminar"
            btne.Image = My.Resources.trash
            btne.Name = "btne"
            ' Image columns at 8 (delete) and 9 (finish) come right after the id;
            ' grid_horario_CellContentClick acts on exactly these two indexes.
            Me.grid_horario.Columns.Insert(8, btne)

            Dim btnf = New DataGridViewImageColumn()
            btnf.HeaderText = "Finalizar"
            btnf.Image = My.Resources.finalizarPeriodo
            btnf.Name = "btnf"
            Me.grid_horario.Columns.Insert(9, btnf)

            Me.grid_horario.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.grid_horario.ColumnHeadersDefaultCellStyle.Font = New Font(Me.grid_horario.Font.FontFamily, 7, FontStyle.Bold)
            ' Centres the Hora Max and Hora Min columns.
            Me.grid_horario.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.grid_horario.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' When the centre has no periods and porDefecto is set, the default timetable is
            ' copied in and the grid is reloaded.
            conexion.cerrarConexion()

            'Si no hay datos para cargar inserto el horario por defecto
            If myTable.Rows.Count = 0 AndAlso porDefecto Then
                'Insertar horario por defecto
                Call cargarHorarioPorDef()
            End If

        Catch myex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Carga Horas Calendario", Nothing, Nothing, myex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Horas Calendario", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every template period (rows with no centre) and its weekday rows to the selected
    ''' centre, then reloads the grid. The template is read on one connection while the inserts run
    ''' in a transaction on a second one, because a connection with an open reader cannot run other
    ''' commands.
    ''' </summary>
    Private Sub cargarHorarioPorDef()
        Dim conexion As BBDD = New BBDD
        Dim conexion2 As BBDD = New BBDD

        Dim consulta As String = ""
        Dim consulta2 As String = ""

        Try
            If conexion.isOpen() = False Then
                conexion.abrirConexion()
            End If

            If conexion2.isOpen() = False Then
                conexion2.abrirConexion()
            End If

            ' GROUP_CONCAT packs each template period's weekday ids into one comma list, so one
            ' reader row carries everything needed to copy a period.
            consulta = "SELECT
                    h.id_tipo_dia, 
                    h.tipo_agrupacion, 
                    h.hora_min, 
                    h.hora_max, 
                    h.f_ini,
                    h.f_fin, 
                    GROUP_CONCAT(d.id_dia_semana) As dias
                 FROM horas_convenio AS h 
                LEFT JOIN horas_convenio_dias As d ON d.id_hora_conv = h.id_hora_conv
                WHERE h.id_centro_trabajo IS NULL
                GROUP BY h.id_hora_conv"

            Dim dataReader As MySqlDataReader = conexion.consulta(consulta)

            ' All copies share one transaction; an error before Commit leaves none of them stored.
            conexion2.myTrans = conexion2.conexion.BeginTransaction()

            While dataReader.Read()

                ' DBNull stays as the value for an open-ended template period, so the copy is
                ' open-ended too.
                Dim fFin As Object = DBNull.Value

                If Not IsDBNull(dataReader("f_fin")) Then
                    ' Reorders the date's text from day/month/year to year-month-day. For example,
                    ' "31/12/2024" becomes "2024-12-31". This relies on the value's text being
                    ' split by "/" in that order.
                    fFin = Split(dataReader("f_fin"), "/")(2) & "-" & Split(dataReader("f_fin"), "/")(1) & "-" & Split(dataReader("f_fin"), "/")(0)
                End If

                consulta2 = "INSERT INTO horas_convenio (id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini, f_fin, cod_empleado_creacion, fh_creacion) " &
                            "VALUES(@id_centro_trabajo, @id_tipo_dia, @tipo_agrupacion, @hora_min, @hora_max, @f_ini, @f_fin, @cod_empleado_creacion, NOW())"

                Using cmd As New MySqlCommand(consulta2, conexion2.conexion, conexion2.myTrans)
                    cmd.Parameters.AddWithValue("@id_centro_trabajo", _centro_sel_id)
                    cmd.Parameters.AddWithValue("@id_tipo_dia", dataReader("id_tipo_dia"))
                    cmd.Parameters.AddWithValue("@tipo_agrupacion", dataReader("tipo_agrupacion"))
                    cmd.Parameters.AddWithValue("@hora_min", dataReader("hora_min"))
                    cmd.Parameters.AddWithValue("@hora_max", dataReader("hora_max"))
                    cmd.Parameters.AddWithValue("@f_ini", Split(dataReader("f_ini"), "/")(2) & "-" & Split(dataReader("f_ini"), "/")(1) & "-" & Split(dataReader("f_ini"), "/")(0))
                    cmd.Parameters.AddWithValue("@f_fin", fFin)
                    cmd.Parameters.AddWithValue("@cod_empleado_creacion", _auth_id)
                    cmd.ExecuteNonQuery()
                End Using

                ' The id of the row just inserted on conexion2, used to attach the weekday rows to
                ' the copy.
                Dim id_hora_conv As Integer = conexion2.ultimo_id("horas_convenio")

                ' Stays empty when the template period has no weekdays, so no weekday rows are
                ' inserted.
                Dim arrayDias_semana() As String = New String() {}
                If Not IsDBNull(dataReader("dias")) Then
                    arrayDias_semana = Split(dataReader("dias"), ",")
                End If

                For Each dia As String In arrayDias_semana
                    consulta2 = "INSERT INTO horas_convenio_dias (id_hora_conv, id_dia_semana) VALUES(@id_hora_conv, @id_dia_semana)"
                    Using cmd As New MySqlCommand(consulta2, conexion2.conexion, conexion2.myTrans)
                        cmd.Parameters.AddWithValue("@id_hora_conv", id_hora_conv)
                        cmd.Parameters.AddWithValue("@id_dia_semana", dia)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End While

            ' Commit comes only after every period and weekday row is written. The Finally block
            ' closes both connections whatever happens.
            conexion2.myTrans.Commit()
            dataReader.Close()
            conexion.cerrarConexion()
            conexion2.cerrarConexion()

            ' Reloads the grid with the default porDefecto, now showing the copied periods.
            Call cargarHorario()

        Catch myex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Insertar horario por defecto.", Nothing, Nothing, myex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Insertar horario por defecto.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        Finally
            conexion.cerrarConexion()
            conexion2.cerrarConexion()
        End Try
    End Sub

    ' ventanaVerAlertasCalendario: the same checks written into its grid, on this window unshown
    ' and without inserting the default timetable.
    Friend Sub cargarAlertas(grid As DataGridView)
        ' The caller's grid replaces this form's alert grid, so the alert checks write into it.
        ' The timetable still loads into this form's own grid_horario, because the checks read it.
        ' Passing False keeps an empty timetable from being filled with the default one.
        grid_alertas = grid
        Call getFestivos()
        Call getDatosCalendario(False)
    End Sub

    ''' <summary>
    ''' Rebuilds the single-column alert list. It warns when any holiday list is empty, when a
    ''' required day type and hour group pair has no period in grid_horario, when fewer than five
    ''' weekdays have conventional hours, and when some date of the year has no hours at all.
    ''' </summary>
    Private Sub cargarAlertasCalCentro()

        ' Setting ColumnCount to 1 keeps or creates exactly one text column before the old rows
        ' are cleared.
        Me.grid_alertas.ColumnCount = 1
        Me.grid_alertas.Columns(0).Name = "Descripción"
        Me.grid_alertas.Rows.Clear()

        'Validaciones

        Try

            ' festivosNac is empty when the base has no holidays or no base is selected, which
            ' this check reports as no base calendar assigned.
            If festivosNac.Count = 0 Then
                Dim row As String() = New String() {"No hay asignado un calendario base."}
                Me.grid_alertas.Rows.Add(row)
            End If

            If festivosCentro.Count = 0 Then
                Dim row As String() = New String() {"No hay definidos días festivos para el centro."}
                Me.grid_alertas.Rows.Add(row)
            End If

            If festivosExtraJorn.Count = 0 Then
                Dim row As String() = New String() {"No hay definidos días festivos por exceso de jornada."}
                Me.grid_alertas.Rows.Add(row)
            End If

            ' Flags set to 1 when grid_horario has at least one row for: weekday conventional
            ' hours (hC), weekday extra hours (hE), weekend extra hours (hEF) and holiday extra
            ' hours (hF). cC counts weekday entries across all weekday conventional rows.
            Dim hC As Integer = 0
            Dim hE As Integer = 0
            Dim hEF As Integer = 0
            Dim hF As Integer = 0
            Dim cC As Integer = 0
            For Each dr As DataGridViewRow In Me.grid_horario.Rows
                ' Rows are classified by the shown text of day type (column 2) and hour group
                ' (column 4). A NULL is read as "" so it matches no case.
                If IIf(IsDBNull(dr.Cells(2).Value), "", dr.Cells(2).Value) = "Entre semana" And IIf(IsDBNull(dr.Cells(4).Value), "", dr.Cells(4).Value) = "Convencionales" Then
                    hC = 1
                    If IIf(IsDBNull(dr.Cells(3).Value), "", dr.Cells(3).Value) <> "" Then
                        ' Adds the number of days in this row's list. For example, rows listing
                        ' two and three days give cC = 5. The same day in two rows counts twice.
                        cC += Split(dr.Cells(3).Value, ",").Count
                    End If
                ElseIf IIf(IsDBNull(dr.Cells(2).Value), "", dr.Cells(2).Value) = "Entre semana" And IIf(IsDBNull(dr.Cells(4).Value), "", dr.Cells(4).Value) = "Extras" Then
                    hE = 1
                ElseIf IIf(IsDBNull(dr.Cells(2).Value), "", dr.Cells(2).Value) = "Fin de semana" And IIf(IsDBNull(dr.Cells(4).Value), "", dr.Cells(4).Value) = "Extras" Then
                    hEF = 1
                ElseIf IIf(IsDBNull(dr.Cells(2).Value), "", dr.Cells(2).Value) = "Festivo" And IIf(IsDBNull(dr.Cells(4).Value), "", dr.Cells(4).Value) = "Extras" Then
                    hF = 1
                End If

            Next

            If hC = 0 Then
                Dim row As String() = New String() {"No esta definido el horario para días Laborables en horas Convencionales."}
                Me.grid_alertas.Rows.Add(row)
            End If

            If hE = 0 Then
                Dim row As String() = New String() {"No esta definido el horario para días Laborables en horas Extras."}
                Me.grid_alertas.Rows.Add(row)
            End If

            If hEF = 0 Then
                Dim row As String() = New String() {"No esta definido el horario para Fines de semana en horas Extras."}
                Me.grid_alertas.Rows.Add(row)
            End If

            If hF = 0 Then
                Dim row As String() = New String() {"No esta definido el horario para días Festivos en horas Extras."}
                Me.grid_alertas.Rows.Add(row)
            End If

            ' Five is the threshold: fewer than five weekday entries across the conventional rows
            ' gives this alert.
            If cC < 5 Then
                Dim row As String() = New String() {"No esta definido el horario para todos los días Laborables en horas Convencionales."}
                Me.grid_alertas.Rows.Add(row)
            End If

            'validar si hay algun dia sin horario
            Dim conexion As New BBDD
            If conexion.isOpen() = False Then
                conexion.abrirConexion()
            End If

            ' For each date of the year, hora_min comes from the conventional weekday period
            ' covering that date's weekday when the day is laborable and not a holiday. Otherwise
            ' it comes from the Extras period for the day's type, where any national or centre
            ' holiday counts as type 3. HAVING keeps the dates where neither exists.
            Dim consulta As String = "SELECT
	                            f.fecha,
	                            IF(t.is_laborable = 1 AND IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) = 1, hc.hora_min, he.hora_min ) AS hora_min 
                            FROM fechas AS f 
                            LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
                            LEFT JOIN tipos_dia AS t ON t.id_tipo_dia = d.id_tipo_dia
                            LEFT JOIN festivos_convenio As fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = " & _centro_sel_id & "  OR fc.id_centro_trabajo IS NULL) AND fc.id_calendario_base = " & _id_base & "
                            LEFT JOIN (
	                            SELECT 
	                            hc.id_hora_conv,
	                            hc.f_ini,
	                            hc.f_fin,
	                            hd.id_dia_semana
                            FROM horas_convenio AS hc
                            LEFT JOIN horas_convenio_dias AS hd ON hd.id_hora_conv = hc.id_hora_conv 
                            WHERE hc.id_centro_trabajo = " & _centro_sel_id & " AND hc.id_tipo_dia = 1 AND hc.tipo_agrupacion = 'Convencionales'
                            ) AS s ON s.id_dia_semana = d.id_dia_semana AND s.f_ini <= f.fecha AND (s.f_fin >= f.fecha Or s.f_fin IS NULL)
                            LEFT JOIN horas_convenio AS hc ON hc.id_hora_conv = s.id_hora_conv 
                            LEFT JOIN horas_convenio AS he ON he.f_ini <= f.fecha AND (he.f_fin >= f.fecha Or he.f_fin IS NULL) AND he.id_centro_trabajo = " & _centro_sel_id & " AND he.id_tipo_dia = IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) AND he.tipo_agrupacion = 'Extras'                         
                            WHERE YEAR(f.fecha) = " & _anyo_sel & "  
                            HAVING hora_min IS NULL
                            ORDER BY f.fecha ASC"
            Dim dataReader As MySqlDataReader = conexion.consulta(consulta)
            Dim aList As New ArrayList
            While dataReader.Read()
                ' Appending "" turns each date value into text for the list.
                aList.Add(dataReader("fecha") & "")
            End While
            dataReader.Close()
            conexion.cerrarConexion()

            Dim oArray As Object() = aList.ToArray()
            Dim rowDias As String = ""
            ' Dates are joined into one string, each followed by ", ".
            For Each dia In oArray
                rowDias += dia & ", "
            Next

            If rowDias <> "" Then
                ' All uncovered dates go into one alert row, not one row per date.
                Dim row As String() = New String() {"Hay días no cubiertos en el horario. (" & rowDias.TrimEnd(",") & ")"}
                Me.grid_alertas.Rows.Add(row)
            End If

            ' Header style is set after the rows, matching the timetable grid's bold 7-point
            ' centred headers.
            Me.grid_alertas.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.grid_alertas.ColumnHeadersDefaultCellStyle.Font = New Font(Me.grid_alertas.Font.FontFamily, 7, FontStyle.Bold)

        Catch myex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Cargar alertas centro.", Nothing, Nothing, myex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar alertas centro.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the period form. On success it inserts the period and its weekdays, clears the
    ''' centre's validation for the year and logs both actions, all in one transaction. The form is
    ''' then reset and the alerts rebuilt. Any other result shows the message for that code.
    ''' </summary>
    Private Sub anadir_periodo_Click(sender As Object, e As EventArgs) Handles anadir_periodo.Click

        ' Read before validation; it is the quoted list of checked day texts, empty when none are
        ' checked.
        Dim strDias As String = getDiasCheck()
        Dim conexion As BBDD = New BBDD
        Dim consulta As String = ""
        Dim validacion As Integer = 0

        ' 1 means valid; 2 to 6 match the messages in the Else branch below.
        validacion = comprobarPeriodos()

        If validacion = 1 Then

            Try

                If conexion.isOpen() = False Then
                    conexion.abrirConexion()
                End If
                Dim strLog As String = ""
                ' The period row, its weekday rows and the unvalidation are committed together.
                conexion.myTrans = conexion.conexion.BeginTransaction()

                consulta = "INSERT INTO horas_convenio (id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini, f_fin, cod_empleado_creacion, fh_creacion) 
                VALUES(@id_centro_trabajo, @id_tipo_dia, @tipo_agrupacion, @hora_min, @hora_max, @f_ini, @f_fin, @cod_empleado_creacion, NOW())"

                Using cmd As New MySqlCommand(consulta, conexion.conexion, conexion.myTrans)
                    cmd.Parameters.AddWithValue("@id_centro_trabajo", _centro_sel_id)
                    cmd.Parameters.AddWithValue("@id_tipo_dia", combo_tipos_dias.SelectedValue)
                    cmd.Parameters.AddWithValue("@tipo_agrupacion", combo_tipos_horas.SelectedValue)
                    cmd.Parameters.AddWithValue("@hora_min", min.Value)
                    cmd.Parameters.AddWithValue("@hora_max", max.Value)
                    ' The start date's short date text is reordered to year-month-day. For
                    ' example, a ToShortDateString of "01/03/2024" becomes "2024-03-01", assuming
                    ' day/month/year with "/".
                    cmd.Parameters.AddWithValue("@f_ini", Split(f_ini_periodo.Value.ToShortDateString, "/")(2) & "-" & Split(f_ini_periodo.Value.ToShortDateString, "/")(1) & "-" & Split(f_ini_periodo.Value.ToShortDateString, "/")(0))
                    ' An open period stores NULL as its end date; the end picker's value is
                    ' ignored then.
                    cmd.Parameters.AddWithValue("@f_fin", IIf(periodo_abierto.Checked, DBNull.Value, Split(f_fin_periodo.Value.ToShortDateString, "/")(2) & "-" & Split(f_fin_periodo.Value.ToShortDateString, "/")(1) & "-" & Split(f_fin_periodo.Value.ToShortDateString, "/")(0)))
                    cmd.Parameters.AddWithValue("@cod_empleado_creacion", _auth_id)
                    cmd.ExecuteNonQuery()
                End Using

                ' The log always quotes the end picker's date, even for an open period.
                strLog = "Sel ha insertado el periodo (" & Split(f_ini_periodo.Value.ToShortDateString, "/")(2) & "-" & Split(f_ini_periodo.Value.ToShortDateString, "/")(1) & "-" & Split(f_ini_periodo.Value.ToShortDateString, "/")(0) & " - " & Split(f_fin_periodo.Value.ToShortDateString, "/")(2) & "-" & Split(f_fin_periodo.Value.ToShortDateString, "/")(1) & "-" & Split(f_fin_periodo.Value.ToShortDateString, "/")(0) & ") para " & combo_tipos_dias.Text & " - " & combo_tipos_horas.SelectedValue & " del centro " & _centro_sel_title & "."


                ' Weekday rows are added only when days are checked. The ids come from matching
                ' dias_semana.nombre_corto to the checkbox texts in one INSERT ... SELECT.
                If strDias <> "" Then
                    ' Read on the same connection inside the transaction, so it is the id of the
                    ' period just inserted.
                    Dim id_hora_conv As Integer = conexion.ultimo_id("horas_convenio")

                    consulta = "INSERT INTO horas_convenio_dias (id_hora_conv, id_dia_semana)
                    SELECT " & id_hora_conv & " As id_hora_conv, d.id_dia_semana FROM dias_semana AS d WHERE d.nombre_corto IN (" & strDias & ")"

                    conexion.manipuladorDatos(consulta)

                    ' The log text is rebuilt to include the chosen days.
                    strLog = "Sel ha insertado el periodo (" & Split(f_ini_periodo.Value.ToShortDateString, "/")(2) & "-" & Split(f_ini_periodo.Value.ToShortDateString, "/")(1) & "-" & Split(f_ini_periodo.Value.ToShortDateString, "/")(0) & " - " & Split(f_fin_periodo.Value.ToShortDateString, "/")(2) & "-" & Split(f_fin_periodo.Value.ToShortDateString, "/")(1) & "-" & Split(f_fin_periodo.Value.ToShortDateString, "/")(0) & ") para " & combo_tipos_dias.Text & " - " & combo_tipos_horas.SelectedValue & " para los días " & strDias & " del centro " & _centro_sel_title & "."
                End If

                ' Any timetable change clears the centre's validation for this year by stamping
                ' who unvalidated it and when.
                consulta = "UPDATE calendarios_validaciones SET cod_empleado_desvalida = " & _auth_id & ", fh_desvalida = NOW() WHERE id_centro_trabajo = " & _centro_sel_id & " AND anyo = " & _anyo_sel
                conexion.manipuladorDatos(consulta)
                tool.log(_auth_id, "", "Info", _auth_id & " desvalida el calendario del centro " & _centro_sel_title, "Modificación Calendario", True)
                tool.log(_auth_id, "", "Info", strLog, "Modificación Calendario", True)

                conexion.myTrans.Commit()
                conexion.cerrarConexion()
                ' iniciarGrupoPeriodo also reloads grid_horario, which must happen before the
                ' alerts read it.
                Call iniciarGrupoPeriodo()
                Call cargarAlertasCalCentro()

            Catch myex As MySqlException
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Insertar periodo.", Nothing, Nothing, myex.Number), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Insertar periodo.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
            Finally
                conexion.cerrarConexion()
            End Try

        Else

            If validacion = 2 Then
                MsgBox("No se pueden definir horas Convencionales para el tipo de día seleccionado.", MsgBoxStyle.Critical)
            ElseIf validacion = 3 Then
                MsgBox("Fecha inicio no puede ser mayor que la fecha fin.", MsgBoxStyle.Critical)
            ElseIf validacion = 4 Then
                MsgBox("El valor máximo de horas no puede ser 0.", MsgBoxStyle.Critical)
            ElseIf validacion = 5 Then
                MsgBox("No has elegido ningún día de la semana.", MsgBoxStyle.Critical)
            ElseIf validacion = 6 Then
                MsgBox("El intervalo que intentas insertar se solapa con la fila marcada.", MsgBoxStyle.Critical)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the first failing check in a fixed order: 2 conventional hours on day type 2 or 3, 3
    ''' start after end on a closed period, 4 zero maximum, 5 type 1 without weekdays, 6 overlap
    ''' with a stored period. Otherwise it returns 1.
    ''' </summary>
    Private Function comprobarPeriodos() As Integer
        Dim resp As Integer
        If (combo_tipos_dias.SelectedValue = 2 Or combo_tipos_dias.SelectedValue = 3) And combo_tipos_horas.SelectedValue = "Convencionales" Then
            resp = 2
        ElseIf f_ini_periodo.Value.Date > f_fin_periodo.Value.Date And periodo_abierto.Checked = False Then
            resp = 3
        ElseIf max.Value = 0 Then
            resp = 4
        ElseIf combo_tipos_dias.SelectedValue = 1 And getDiasCheck() = "" Then
            resp = 5
        Else
            ' Two ranges overlap when each starts no later than the other ends, with a NULL end
            ' meaning no end. For example, a stored period from 2024-01-01 with no end and a new
            ' one for June 2024 overlap. The INNER JOIN on weekdays means only stored periods
            ' sharing at least one checked weekday are found. With no day checked, IN (NULL)
            ' matches nothing and this check passes.
            Dim consulta As String = "SELECT
                                    IF(hd.id_hora_conv IS NULL, 0, 1) AS solapados
                                FROM horas_convenio As h
                                INNER JOIN horas_convenio_dias AS hd ON hd.id_hora_conv = h.id_hora_conv AND hd.id_dia_semana IN (SELECT d.id_dia_semana FROM dias_semana AS d WHERE d.nombre_corto IN (" & IIf(getDiasCheck() = "", "NULL", getDiasCheck()) & "))
                                WHERE h.id_centro_trabajo = @id_centro_trabajo AND h.id_tipo_dia = @id_tipo_dia AND h.tipo_agrupacion = @tipo_agrupacion AND 
                                (
		                            (h.f_fin IS NULL OR @f_ini <= h.f_fin) AND (@f_fin IS NULL OR h.f_ini <= @f_fin)
	                            )
                                GROUP BY h.id_hora_conv"
            Dim conexion As BBDD = New BBDD
            If conexion.isOpen() = False Then
                conexion.abrirConexion()
            End If
            Dim cmd As New MySqlCommand(consulta, conexion.conexion)
            cmd.Parameters.AddWithValue("@id_centro_trabajo", _centro_sel_id)
            cmd.Parameters.AddWithValue("@id_tipo_dia", combo_tipos_dias.SelectedValue)
            cmd.Parameters.AddWithValue("@tipo_agrupacion", combo_tipos_horas.SelectedValue)
            ' Dates go in as invariant yyyy-MM-dd text, so this query does not depend on the short
            ' date format.
            cmd.Parameters.AddWithValue("@f_ini", f_ini_periodo.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
            ' An open period passes NULL, which takes the "@f_fin IS NULL" branch and extends the
            ' new range without end.
            cmd.Parameters.AddWithValue("@f_fin", IIf(periodo_abierto.Checked, DBNull.Value, f_fin_periodo.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)))
            Dim dataReader As MySqlDataReader = cmd.ExecuteReader()
            While dataReader.Read()
                ' The first overlapping period found ends the check with code 6.
                If Integer.Parse(dataReader("solapados")) = "1" Then
                    resp = 6
                    Return resp
                End If
            End While
            ' No overlapping row was found, so the period is valid.
            resp = 1
        End If
        Return resp
    End Function

    ''' <summary>
    ''' Index 0 is the blank row from cargarCombos. Selecting it on the day-type combo raises its
    ''' handler, which hides the weekday checkboxes. Checking periodo_abierto disables the end date
    ''' through its own handler. The grid is then reloaded to show the new period.
    ''' </summary>
    Private Sub iniciarGrupoPeriodo()
        combo_tipos_dias.SelectedIndex = 0
        combo_tipos_horas.SelectedIndex = 0
        periodo_abierto.CheckState = CheckState.Checked
        f_ini_periodo.Value = Date.Now
        min.Value = 0
        max.Value = 0
        Call cargarHorario()
    End Sub

    ''' <summary>
    ''' Every control in GroupBox_dias is cast to CheckBox by the loop. The result is each checked
    ''' box's text in single quotes, joined by commas; for boxes A and B that is 'A','B'. It is used
    ''' as an SQL IN list, and "" means none are checked.
    ''' </summary>
    Private Function getDiasCheck() As String
        Dim resp As String = ""
        For Each chk As CheckBox In Me.GroupBox_dias.Controls
            If chk.Checked Then
                resp += "'" & chk.Text & "',"
            End If
        Next
        Return resp.TrimEnd(",")
    End Function

    ''' <summary>
    ''' Acts only on the two image columns added by cargarHorario. Column 8 deletes the row's period
    ''' and column 9 opens the finish dialog. Both read the period id from hidden column 7.
    ''' </summary>
    Private Sub grid_horario_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_horario.CellContentClick
        Dim dgw As DataGridView = CType(sender, DataGridView)
        Dim conexion As BBDD = New BBDD
        Dim consultaDelete As String = ""
        Dim consultaDeleteDias As String = ""

        If TypeOf (dgw.Columns(e.ColumnIndex)) Is DataGridViewImageColumn Then
            If conexion.isOpen() = False Then
                conexion.abrirConexion()
            End If
            If e.ColumnIndex = 8 Then

                Try

                    conexion.myTrans = conexion.conexion.BeginTransaction()

                    ' The period id comes from the hidden column 7 of the clicked row.
                    consultaDelete = "DELETE FROM horas_convenio WHERE id_hora_conv = " & grid_horario.Rows(e.RowIndex).Cells(7).Value
                    consultaDeleteDias = "DELETE FROM horas_convenio_dias WHERE id_hora_conv = " & grid_horario.Rows(e.RowIndex).Cells(7).Value

                    ' The weekday rows are removed before their period, inside one transaction, so
                    ' no weekday rows are left for a deleted period.
                    conexion.manipuladorDatos(consultaDeleteDias)
                    conexion.manipuladorDatos(consultaDelete)
                    tool.log(_auth_id, "", "Info", "Borrado el periodo (" & grid_horario.Rows(e.RowIndex).Cells(0).Value & " - " & grid_horario.Rows(e.RowIndex).Cells(1).Value & ") para " & grid_horario.Rows(e.RowIndex).Cells(2).Value & " - " & grid_horario.Rows(e.RowIndex).Cells(4).Value & IIf(IsDBNull(grid_horario.Rows(e.RowIndex).Cells(3).Value), "", " para alos días " & grid_horario.Rows(e.RowIndex).Cells(3).Value) & " del centro " & _centro_sel_title & ".", "Modificación Calendario", True)

                    conexion.myTrans.Commit()

                Catch myex As MySqlException
                    MsgBox(err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Eliminar periodo.", Nothing, Nothing, myex.Number), MsgBoxStyle.Critical)
                Catch ex As Exception
                    MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Eliminar periodo.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                End Try

                ' The grid and alerts are reloaded whether or not the delete succeeded.
                conexion.cerrarConexion()
                Call cargarHorario()
                Call cargarAlertasCalCentro()

            ElseIf e.ColumnIndex = 9 Then
                ' Opens a modal dialog for this period. When it closes, the FormClosed handler
                ' reloads the grid and alerts before Dispose runs.
                Dim vFinalizacion As New ventanaFinalizarPeriodo With {._auth_id = _auth_id, ._id_hora_conv = grid_horario.Rows(e.RowIndex).Cells(7).Value}
                AddHandler vFinalizacion.FormClosed, AddressOf ChildFormClosedVentana
                vFinalizacion.ShowDialog()
                vFinalizacion.Dispose()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reloads after the finish dialog, in the grid-then-alerts order the alert checks need.
    ''' </summary>
    Private Sub ChildFormClosedVentana(ByVal sender As Object, ByVal e As EventArgs)
        Call cargarHorario()
        Call cargarAlertasCalCentro()
    End Sub

    ''' <summary>
    ''' Writes every pending holiday change in cambiosFechas in one transaction, then closes the
    ''' window. On an error the message is shown and the window stays open with its changes kept.
    ''' The Finally block closes the connection either way.
    ''' </summary>
    Private Sub guardar_calendario_Click(sender As Object, e As EventArgs) Handles guardar_calendario.Click
        Dim conexion As BBDD = New BBDD
        Dim consulta As String = ""
        Dim insert As Boolean = False
        Try
            If conexion.isOpen() = False Then
                conexion.abrirConexion()
            End If

            conexion.myTrans = conexion.conexion.BeginTransaction()

            ' A -1 base means a new calendarios_base row is created for this company and year. Its
            ' id replaces _id_base, so the rows below attach to it.
            If _id_base = -1 Then
                consulta = "INSERT INTO calendarios_base (id_empresa, anyo, cod_empleado_crea, fh_creacion) VALUES(" & _id_empresa & ", " & _anyo_sel & ", " & _auth_id & ", NOW())"
                conexion.manipuladorDatos(consulta)

                _id_base = conexion.ultimo_id("calendarios_base")
                consulta = ""
            End If

            ' Each entry's estado decides the SQL: 1 insert, 2 delete, 3 move to the combo's base.
            ' Entries at 0 produce nothing.
            Dim myEnumerator As IDictionaryEnumerator = cambiosFechas.GetEnumerator()
            'Insert y delete
            While myEnumerator.MoveNext()
                Dim ent As DictionaryEntry = CType(myEnumerator.Current, DictionaryEntry)
                ' The Date key is split from its text as day/month/year and put back together as
                ' year-month-day. For example, 25/12/2024 becomes '2024-12-25'.
                Dim fechas() As String = Split(ent.Key, "/")
                If cambiosFechas(ent.Key)("estado") = 1 Then 'Debo insertar

                    If cambiosFechas(ent.Key)("tipo") = 1 Then
                        'Cuando el id tiene valor 0 quiere decir que se ha cambiado el calendario conveniado por lo tanto en vez de fijar un id constante miro que option del combo esta marcada asi al definir la consulta los festivos insertados a true y borrados a false tienen el id_combo properidad destino del calendario

                        consulta = "INSERT INTO festivos_convenio (fecha, id_centro_trabajo, id_calendario_base, id_tipo_festivo, cod_empleado_creacion, fh_creacion) VALUES('" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & "', null, " & IIf(_id_base = 0, combo_bases.SelectedValue, _id_base) & ", 1, " & _auth_id & ", NOW())"
                        ' National rows are stored with no centre and id_tipo_festivo 1; centre
                        ' and extra-day inserts below carry _centro_sel_id with 2 or 3.
                        tool.log(_auth_id, "", "Info", "Nuevo tipo festivo Nacional (" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & ") para " & combo_bases.Text, "Modificación Calendario", True)
                    ElseIf cambiosFechas(ent.Key)("tipo") = 2 Then
                        consulta = "INSERT INTO festivos_convenio (fecha, id_centro_trabajo, id_calendario_base, id_tipo_festivo, cod_empleado_creacion, fh_creacion) VALUES('" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & "', " & _centro_sel_id & ", " & IIf(_id_base = 0, combo_bases.SelectedValue, _id_base) & ", 2, " & _auth_id & ", NOW())"
                        tool.log(_auth_id, "", "Info", "Nuevo tipo festivo Centro (" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & ") para " & _centro_sel_title, "Modificación Calendario", True)
                    ElseIf cambiosFechas(ent.Key)("tipo") = 3 Then
                        consulta = "INSERT INTO festivos_convenio (fecha, id_centro_trabajo, id_calendario_base, id_tipo_festivo, cod_empleado_creacion, fh_creacion) VALUES('" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & "', " & _centro_sel_id & ", " & IIf(_id_base = 0, combo_bases.SelectedValue, _id_base) & ", 3, " & _auth_id & ", NOW())"
                        tool.log(_auth_id, "", "Info", "Nuevo tipo festivo Extra Jornada (" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & ") para " & _centro_sel_title, "Modificación Calendario", True)
                    End If
                    insert = True

                ElseIf cambiosFechas(ent.Key)("estado") = 2 Then
                    If cambiosFechas(ent.Key)("tipo") = 1 Then
                        ' Deletes match date, centre (or no centre for national), base and holiday
                        ' type, so only the row of the unmarked type is removed.
                        consulta = "DELETE FROM festivos_convenio WHERE fecha = '" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & "' AND id_centro_trabajo IS NULL AND id_calendario_base = " & _id_base & " AND id_tipo_festivo = 1"
                        tool.log(_auth_id, "", "Info", "Quitar tipo festivo Nacional (" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & ") para " & combo_bases.Text, "Modificación Calendario", True)
                    ElseIf cambiosFechas(ent.Key)("tipo") = 2 Then
                        consulta = "DELETE FROM festivos_convenio WHERE fecha = '" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & "' AND id_centro_trabajo = " & _centro_sel_id & " AND id_calendario_base = " & _id_base & " AND id_tipo_festivo = 2"
                        tool.log(_auth_id, "", "Info", "Quitar tipo festivo Centro (" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & ") para " & _centro_sel_title, "Modificación Calendario", True)
                    ElseIf cambiosFechas(ent.Key)("tipo") = 3 Then
                        consulta = "DELETE FROM festivos_convenio WHERE fecha = '" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & "' AND id_centro_trabajo = " & _centro_sel_id & " AND id_calendario_base = " & _id_base & " AND id_tipo_festivo = 3"
                        tool.log(_auth_id, "", "Info", "Quitar tipo festivo Extra Jornada (" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & ") para " & _centro_sel_title, "Modificación Calendario", True)
                    End If
                    insert = True

                    'Update
                ElseIf cambiosFechas(ent.Key)("estado") = 3 Then
                    If cambiosFechas(ent.Key)("tipo") = 2 Then
                        ' Moves a stored centre holiday from the current base to the one now
                        ' chosen in the combo. The WHERE uses the old _id_base to find it.
                        consulta = "UPDATE festivos_convenio SET id_calendario_base = " & combo_bases.SelectedValue & " WHERE fecha = '" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & "' AND id_centro_trabajo = " & _centro_sel_id & " AND id_calendario_base = " & _id_base & " AND id_tipo_festivo = 2"
                    ElseIf cambiosFechas(ent.Key)("tipo") = 3 Then
                        consulta = "UPDATE festivos_convenio SET id_calendario_base= " & combo_bases.SelectedValue & "  WHERE fecha = '" & fechas(2) & "-" & fechas(1) & "-" & fechas(0) & "' AND id_centro_trabajo = " & _centro_sel_id & " AND id_calendario_base = " & _id_base & " AND id_tipo_festivo = 3"
                    End If
                    ' The log and the insert flag are set for every estado 3 entry, even when
                    ' neither update branch built a query.
                    tool.log(_auth_id, "", "Info", "Asignado calendario base para " & _centro_sel_title, "Modificación Calendario", True)
                    insert = True
                End If

                ' An entry that built no query is skipped. Resetting consulta keeps a query from
                ' running again for the next entry.
                If consulta <> "" Then
                    conexion.manipuladorDatos(consulta)
                    consulta = ""
                End If
            End While

            ' Any write clears the centre's validation for the year, as adding a period does.
            If insert Then
                consulta = "UPDATE calendarios_validaciones SET cod_empleado_desvalida = " & _auth_id & ", fh_desvalida = NOW() WHERE id_centro_trabajo = " & _centro_sel_id & " AND anyo = " & _anyo_sel
                conexion.manipuladorDatos(consulta)
                tool.log(_auth_id, "", "Info", _auth_id & " desvalida el calendario del centro " & _centro_sel_title, "Modificación Calendario", True)
            End If

            ' Commit before Close. If any statement failed, nothing was committed and the form
            ' stays open.
            conexion.myTrans.Commit()
            conexion.cerrarConexion()
            Close()
        Catch myex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Guardar fechas.", Nothing, Nothing, myex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Guardar Fechas.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        Finally
            conexion.cerrarConexion()
        End Try
    End Sub

    ''' <summary>
    ''' A new base selection marks every stored, unchanged date to be moved to the new base on save,
    ''' then redraws the calendars with the national holidays read again.
    ''' </summary>
    Private Sub combo_bases_SelectedIndexChanged(sender As Object, e As EventArgs) Handles combo_bases.SelectedIndexChanged
        ' Only the inner Hashtables are changed while enumerating, not cambiosFechas' own keys, so
        ' the enumeration is not broken.
        Dim myEnumerator As IDictionaryEnumerator = cambiosFechas.GetEnumerator()
        While myEnumerator.MoveNext()
            Dim ent As DictionaryEntry = CType(myEnumerator.Current, DictionaryEntry)
            ' Only stored days move to the new base; days marked or unmarked keep their insert or delete.
            If cambiosFechas(ent.Key)("estado") = 0 Then cambiosFechas(ent.Key)("estado") = 3
        End While
        ' The national holidays shown are the new base's alone.
        festivosNac.Clear()
        ' The query takes the combo's value only while _id_base is 0; with any other id it reads
        ' that base again.
        Call getFesNacionales()
        ' ResetDateInfo on each calendar makes every day be queried through DayQueryInfo again, so
        ' the new lists take effect.
        For Each mc As Object In Panel1.Controls
            mc.ResetDateInfo()
        Next
    End Sub

    ''' <summary>
    ''' An open period disables the end date picker; validation and insert then treat the end as
    ''' NULL.
    ''' </summary>
    Private Sub periodo_abierto_CheckedChanged(sender As Object, e As EventArgs) Handles periodo_abierto.CheckedChanged
        If periodo_abierto.Checked Then
            f_fin_periodo.Enabled = False
        Else
            f_fin_periodo.Enabled = True
        End If
    End Sub
End Class
