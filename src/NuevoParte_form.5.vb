' Drives a Windows Forms entry form for time records, using three background workers and a save
' handler. When the initial load completes, the form sets buttons by the user's permissions, fills
' a month-to-days table and hides its pop-up lists and multi-date tools. cargaDatos_worker loads
' employees and matters, and the lookup id lists that the save calls need. ultimo_picaje_worker
' fetches the user's most recent entry and spreads its hour breakdown into one grid column per
' hour type; the grid's Editar button reopens the form on that entry. The save handler gathers
' employees, dates and hour values, then either modifies the entries in _idsModificar or inserts
' new ones, logging failures through err.getError.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports MySqlConnector

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the UI thread once the initial load worker finishes, so it can touch controls
    ''' directly. Any failure is logged under the label "Carga Vista Partes" and the form stays
    ''' open.
    ''' </summary>
    Private Sub cargainicial_worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles cargaInicial_worker.RunWorkerCompleted
        Try
            ' Sorting is switched on here so the lists show their items in order however they were
            ' filled.
            lista_subasuntos.Sorted = True
            lista_asuntos.Sorted = True
            lista_autocomplete.Sorted = True
            lista_responsables.Sorted = True
            tool.CenterForm(Me, Me.ParentForm)
            ' Keys are month numbers and values are day counts. Dictionary Add throws on a
            ' repeated key, so this relies on meses being empty when the load completes.
            meses.Add(1, 31)
            ' And binds tighter than Or in VB, so this reads (divisible by 4 and not by 100) or
            ' divisible by 400. A year divisible by 100 but not by 400 gets 28 days, and one
            ' divisible by 400 gets 29. The year is read once, at load.
            If ano.Value Mod 4 = 0 And ano.Value Mod 100 <> 0 Or ano.Value Mod 400 = 0 Then
                meses.Add(2, 29)
            Else
                meses.Add(2, 28)
            End If
            meses.Add(3, 31)
            meses.Add(4, 30)
            meses.Add(5, 31)
            meses.Add(6, 30)
            meses.Add(7, 31)
            meses.Add(8, 31)
            meses.Add(9, 30)
            meses.Add(10, 31)
            meses.Add(11, 30)
            meses.Add(12, 31)
            ' Each button is shown only when its permission string appears among the permission
            ' values. With no permissions at all, every guarded button is hidden.
            If permisos.Count > 0 Then

                If permisos.ContainsValue("_borrar_subasuntos") Then
                    btn_borrar_subasunto.Show()
                Else
                    btn_borrar_subasunto.Hide()
                End If
                If permisos.ContainsValue("_crear_asuntos") Then
                    nuevo_asunto.Show()
                Else
                    nuevo_asunto.Hide()
                End If
                If permisos.ContainsValue("_renombrar_subasuntos") Then
                    bt_renombrar_subasunto.Show()
                Else
                    bt_renombrar_subasunto.Hide()
                End If

                If permisos.ContainsValue("_asignar_delegacion") Then
                    bt_asignar_delegacion.Show()
                Else
                    bt_asignar_delegacion.Hide()
                End If

            Else
                btn_borrar_subasunto.Hide()
                nuevo_asunto.Hide()
                bt_renombrar_subasunto.Hide()
                bt_asignar_delegacion.Hide()
            End If


            ' These controls start hidden and are shown by other handlers when needed. Subasunto
            ' stays disabled until a matter is chosen, and the matter padlock starts open.
            lista_responsables.Hide()
            lista_autocomplete.Hide()
            lista_asuntos.Hide()
            lista_subasuntos.Hide()
            subasunto.Enabled = False
            lock_asunto.Image = My.Resources.candadoAbierto
            listado_fechas.Hide()
            total_fechas.Hide()
            limpiar_horas.Hide()
            calendario.Hide()
            Label25.Hide()
            Importar.Hide()


            ' Limits the calendar to the span from January 1 of last year to December 31 of next
            ' year, with the view opening on January of this year.
            Dim date_max As Date = DateTime.Today
            calendario.MaxDate = New DateTime(date_max.Year + 1, 12, 31)
            calendario.MinDate = New DateTime(date_max.Year - 1, 1, 1)
            calendario.ViewStart = New DateTime(date_max.Year, 1, 1)

            new_calendario.Hide()

        Catch ex As MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga Vista Partes", Nothing, Nothing, ex.Number)
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Vista Partes", Nothing, Nothing, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A ScrollChange of 12 makes each calendar arrow click move the view by a whole year inside
    ''' the three-year range set at load. The value is set on every mouse press, whatever year is in
    ''' view.
    ''' </summary>
    Private Sub MonthCalendar1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles calendario.MouseDown
        Dim xPos As Integer = e.X
        Dim yPos As Integer = e.Y
        Dim date_max As Date = DateTime.Today
        If calendario.ViewStart.Year = date_max.Year - 1 Then
            calendario.ScrollChange = 12
        Else
            calendario.ScrollChange = 12
        End If
    End Sub

    ''' <summary>
    ''' Runs off the UI thread. That is why the error message and the Close call are marshalled with
    ''' Invoke: controls may only be touched from the thread that created them.
    ''' </summary>
    Private Sub cargaDatos_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles cargaDatos_worker.DoWork
        Try
            ' The configuration value under "E" chooses the second argument to getEmpleados, 0
            ' when the alert state is 4 and 1 otherwise.
            If _miCnf("E")("id_estado_alerta") = 4 Then
                todosEmpleados = empl.getEmpleados(fechaSelect, 0, False)
            Else
                todosEmpleados = empl.getEmpleados(fechaSelect, 1, False)
            End If


            ' The id lists are read after the loads above and are later passed to the save and
            ' modify calls.
            empleados_ids = empl.getIds()
            todosAsuntos = asunt.getAsuntos(buscarAsuntosCerrados)
            asuntos_ids = asunt.getIds()
        Catch ex As MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga datos Partes", Nothing, Nothing, ex.Number)
            ' A failed load closes the form after the message, so it never opens without its data.
            Invoke(Sub() MsgBox("No se pueden cargar datos", MsgBoxStyle.Critical))
            Invoke(Sub() Me.Close())
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga datos Partes", Nothing, Nothing, Nothing)
            Invoke(Sub() MsgBox("No se pueden cargar datos", MsgBoxStyle.Critical))
            Invoke(Sub() Me.Close())
        End Try
    End Sub

    Private Sub ultimo_picaje_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ultimo_picaje_worker.DoWork
        getUltimoPicaje(e)
    End Sub

    ''' <summary>
    ''' Passes its DataTable back through e.Result for the completed handler. If anything throws,
    ''' e.Result stays Nothing and the handler shows no grid.
    ''' </summary>
    Private Sub getUltimoPicaje(ByRef e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim conexionBD As New BBDD
            If Not conexionBD.isOpen Then conexionBD.abrirConexion
            ' The inner query keeps only the highest id_hist_picaje created by the current user,
            ' so it returns at most one row. The employee name comes from the contract's employee,
            ' or the entry's own employee when that is null. The matter code takes a dash and
            ' suffix only when one of the subasunto parts is set. The outer query packs every hour
            ' type as name#hours, comma-separated, into desglose.
            Dim strSQL As String = "SELECT
                                s.id_hist_picaje,
	                            s.f_picaje,
	                            s.empleado,
	                            s.asunto,
	                            GROUP_CONCAT(CONCAT(th.campo_vista,'#',d.horas)) AS desglose
                            FROM
                            (SELECT 
	                            h.f_picaje,
	                            h.id_hist_picaje,
	                            UPPER(CONCAT(IFNULL(e.apellidos, e2.apellidos), ', ', IFNULL(e.nombre, e2.nombre))) AS empleado,
	                            CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                    CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto
                            FROM historico_picajes AS h
                            INNER JOIN (
		                            SELECT
			                            MAX(h.id_hist_picaje) AS id_hist_picaje
		                            FROM historico_picajes AS h
		                            WHERE h.id_empleado_creacion = @auth_id
		                            GROUP BY h.id_empleado_creacion
	                            ) AS t ON t.id_hist_picaje = h.id_hist_picaje
                            LEFT JOIN subasuntos AS s ON s.id_subasunto = h.id_subasunto
                            LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto
                            LEFT JOIN historico_contratos As hc On hc.id_historico_contrato = h.id_historico_contrato
                            LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado
                            LEFT JOIN empleados AS e2 ON e2.cod_empleado = h.id_empleado) AS s
                            LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = s.id_hist_picaje
                            LEFT JOIN tipos_horas AS th ON th.id_tipo_hora = d.id_tipo_hora
                            GROUP BY s.id_hist_picaje"

            Dim constring As String = conexionBD.conectionString

            Dim adaptadorUP = New MySqlDataAdapter
            Dim BindingUP As New BindingSource

            ' The adapter is built from the connection string and not from conexionBD, so Fill
            ' opens and closes its own connection. That is why closing conexionBD before Fill does
            ' not stop the query.
            adaptadorUP = New MySqlDataAdapter(strSQL, constring)
            adaptadorUP.SelectCommand.Parameters.AddWithValue("@auth_id", _auth_id)
            Dim commandbuilderUP = New MySqlCommandBuilder(adaptadorUP)
            conexionBD.cerrarConexion()

            Dim tableUP = New System.Data.DataTable
            ' An invariant locale keeps the table's culture-sensitive operations independent of
            ' the user's regional settings.
            tableUP.Locale = CultureInfo.InvariantCulture
            adaptadorUP.Fill(tableUP)

            If tableUP.Rows.Count > 0 Then
                ' Expands desglose into one column per hour type, each holding that type's hours
                ' in row 0. For example, "Normales#8,Extra#1.5" adds a Normales column with 8 and
                ' an Extra column with 1.5. An entry without hours has a NULL desglose and adds none.
                If Not IsDBNull(tableUP.Rows(0).Item(4)) AndAlso tableUP.Rows(0).Item(4) <> Nothing Then
                    ' Each pair is split on '#' into a column name and the hours. A name used
                    ' twice would make Columns.Add throw, which the generic catch logs.
                    Dim columnas() As String = tableUP.Rows(0).Item(4).Split(",")
                    For Each columna As String In columnas
                        Dim valored() As String = columna.Split("#")
                        tableUP.Columns.Add(valored(0))
                        ' The column just added is always the last one, so Count - 1 addresses it.
                        tableUP.Rows(0).Item(tableUP.Columns.Count - 1) = valored(1)
                    Next
                End If
            End If
            ' Drops the raw desglose column at index 4. The expanded hour columns were appended
            ' after it, so they move down one place and stay.
            If tableUP.Columns.Count > 0 Then tableUP.Columns.RemoveAt(4)

            BindingUP.DataSource = tableUP

            e.Result = BindingUP
        Catch ex As MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Ultimo Picaje", Nothing, Nothing, ex.Number)
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Ultimo Picaje", Nothing, Nothing, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the old source and columns first, because each entry can bring a different set of
    ''' hour-type columns.
    ''' </summary>
    Private Sub ultimo_picaje_worker_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ultimo_picaje_worker.RunWorkerCompleted
        If grid_ult_picaje.RowCount > 0 Then grid_ult_picaje.CurrentCell = grid_ult_picaje(1, 0)
        grid_ult_picaje.DataSource = Nothing
        grid_ult_picaje.Refresh()
        grid_ult_picaje.Columns.Clear()
        ' Binds only when the worker succeeded and returned a table. Otherwise the grid stays
        ' empty.
        If Not (e.Error IsNot Nothing OrElse e.Result Is Nothing) Then
            grid_ult_picaje.DataSource = e.Result
            ' The button column is added after the bound columns, so it is always last.
            Dim butonUP As New DataGridViewButtonColumn
            butonUP.Name = "acciones"
            butonUP.HeaderText = ""
            butonUP.Text = "Editar"
            butonUP.UseColumnTextForButtonValue = True
            grid_ult_picaje.Columns.Add(butonUP)

            ' Column 0 is id_hist_picaje. It is hidden but CellClick still reads it.
            grid_ult_picaje.Columns(0).Visible = False
            grid_ult_picaje.Columns(1).HeaderText = "Fecha"
            grid_ult_picaje.Columns(1).Width = 70
            grid_ult_picaje.Columns(1).SortMode = DataGridViewColumnSortMode.Automatic
            grid_ult_picaje.Columns(2).HeaderText = "Empleado"
            grid_ult_picaje.Columns(2).Width = 230
            grid_ult_picaje.Columns(2).SortMode = DataGridViewColumnSortMode.Automatic
            grid_ult_picaje.Columns(3).HeaderText = "Asunto"
            grid_ult_picaje.Columns(3).Width = 70
            grid_ult_picaje.Columns(3).SortMode = DataGridViewColumnSortMode.Automatic
            ' Columns past index 3 are the hour types and the button. After the loop, cont holds
            ' the total column count. For example, 4 fixed columns, 2 hour types and the button
            ' make 7, so the height is 45, and a third hour type makes 8 and a height of 55.
            Dim cont As Integer = 0
            For Each columna As DataGridViewColumn In grid_ult_picaje.Columns
                If cont > 3 Then
                    If grid_ult_picaje.Columns(cont).Name = "acciones" Then
                        grid_ult_picaje.Columns(cont).Width = 55
                    Else
                        grid_ult_picaje.Columns(cont).Width = 75
                    End If
                End If
                cont += 1
            Next

            If cont > 7 Then
                grid_ult_picaje.Height = 55
            Else
                grid_ult_picaje.Height = 45
            End If

            grid_ult_picaje.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_ult_picaje.ColumnHeadersDefaultCellStyle.Font = New Font(grid_ult_picaje.Font.FontFamily, 7, FontStyle.Bold)
        End If
    End Sub

    ''' <summary>
    ''' Negative indexes mean a header cell, so only clicks on the Editar button of a data row act.
    ''' </summary>
    Private Sub grid_ult_picaje_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grid_ult_picaje.CellClick
        If e.ColumnIndex > -1 AndAlso e.RowIndex > -1 Then
            If grid_ult_picaje.Columns(e.ColumnIndex).Name = "acciones" Then
                Dim ids As New List(Of String)
                ids.Add(grid_ult_picaje.Rows(e.RowIndex).Cells(0).Value)
                If ids.Count > 0 Then
                    ' Opens a second copy of this form in modify mode for the one clicked id,
                    ' sharing the user, configuration and company. ShowDialog blocks until it
                    ' closes, and the copy is then disposed.
                    Dim partes_modif = New NuevoParte_form With {._idsModificar = ids, ._auth_id = Me._auth_id, ._miCnf = Me._miCnf, ._id_empresa = Me._id_empresa, .formResumen = Nothing}
                    partes_modif.ShowDialog()
                    partes_modif.Dispose()
                Else
                    MsgBox("No has seleccionado ningún parte")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The three lock handlers toggle whether their date field can be edited, and show a closed
    ''' padlock while it is locked.
    ''' </summary>
    Private Sub lock_month_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lock_month.Click
        If mes.Enabled = True Then
            mes.Enabled = False
            lock_month.Image = My.Resources.candadoCerrado
        Else
            mes.Enabled = True
            lock_month.Image = My.Resources.candadoAbierto
        End If
    End Sub

    Private Sub lock_year_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lock_year.Click
        If ano.Enabled = True Then
            ano.Enabled = False
            lock_year.Image = My.Resources.candadoCerrado
        Else
            ano.Enabled = True
            lock_year.Image = My.Resources.candadoAbierto
        End If
    End Sub

    Private Sub lock_day_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lock_day.Click
        If dia.Enabled = True Then
            dia.Enabled = False
            lock_day.Image = My.Resources.candadoCerrado
        Else
            dia.Enabled = True
            lock_day.Image = My.Resources.candadoAbierto
        End If
    End Sub


    ''' <summary>
    ''' One handler serves both save buttons.
    ''' </summary>
    Private Sub guardar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles guardar.Click, guardar_mult.Click
        ' Detaching both handlers and disabling both buttons stops a second click from starting
        ' another save while this one runs. Finally undoes both.
        RemoveHandler guardar.Click, AddressOf guardar_Click
        RemoveHandler guardar_mult.Click, AddressOf guardar_Click
        guardar.Enabled = False
        guardar_mult.Enabled = False
        Try
            'Comprobamos si se esta insertando multiple.
            Dim a_empleados As New List(Of String)
            Dim a_fechas As New List(Of String)
            ' Multiple mode starts when extra employees or extra dates are listed. Then every
            ' employee is saved on every date.
            If emple_select.Items.Count > 0 Or listado_fechas.Items.Count > 0 Then
                multiple = True
            Else
                multiple = False
            End If
            If multiple = True Then
                festivo.Text = ""
                ' With no listed employees, the current employee alone is used. The same rule
                ' applies to the dates below.
                If emple_select.Items.Count = 0 Then
                    'Metemos en un array con los empleados a modificar.
                    a_empleados.Add(empleados.Text)
                Else
                    For Each item As String In emple_select.Items
                        a_empleados.Add(item)
                    Next
                End If

                If listado_fechas.Items.Count = 0 Then
                    Dim fecha_punt As String = ano.Text & "-" & mes.Text & "-" & dia.Text
                    a_fechas.Add(fecha_punt)
                Else
                    For Each item As String In listado_fechas.Items
                        ' Date list items are day/month/year. They are reversed into
                        ' year-month-day to match the format built from the date fields.
                        Dim fecha_barra() As String = item.Split("/")
                        Dim fecha_punt As String = fecha_barra(2) & "-" & fecha_barra(1) & "-" & fecha_barra(0)
                        a_fechas.Add(fecha_punt)
                    Next
                End If


            Else
                ' The date is joined from the field texts without padding, so month 3 stays "3".
                Dim fecha As String = ano.Text & "-" & mes.Text & "-" & dia.Text
                a_fechas.Add(fecha)
                a_empleados.Add(empleados.Text)
            End If

            Dim pend_rev As Integer = 0
            If pendiente_rev.Checked = True Then
                pend_rev = 1
            End If

            ' A non-empty _idsModificar means the form was opened to edit existing entries, as
            ' CellClick does. An empty one means a new insert.
            If _idsModificar.Count > 0 Then
                Dim horas As New Hashtable
                For Each Dato As DictionaryEntry In camposHoras
                    Dim NodoTmp As DictionaryEntry = Dato
                    Dim Temp As New Hashtable
                    ' In modify mode every non-empty hour field is sent, zero included. The insert
                    ' branch below drops zeros.
                    If NodoTmp.Value("campo").Text <> "" Then
                        ' The value is parsed with the current culture and written back with a dot
                        ' decimal. For example, "1,5" under a comma-decimal culture becomes "1.5".
                        Temp.Add("valor", Double.Parse(IIf(NodoTmp.Value("campo").Text = "", 0, NodoTmp.Value("campo").Text)).ToString.Replace(",", "."))
                        Temp.Add("grupo", NodoTmp.Value("id_grupo"))
                        horas.Add(NodoTmp.Key, Temp)
                    End If
                Next
                Try
                    modificarPicaje(_idsModificar,
                                                horas,
                                                dia.Text,
                                                mes.Text,
                                                ano.Text,
                                                empleados.Text,
                                                asunto.Text,
                                                subasunto.Text,
                                                AsuntoSel,
                                                notas.Text,
                                                pend_rev,
                                                empleados_ids,
                                                asuntos_ids, _auth_id, Nothing, responsableSelect, cod_parteSelect)
                Catch ex As MySqlException
                    ' Packed in modificarPicaje argument order, without the Nothing after
                    ' _auth_id, and logged with the "modificar" tag.
                    Dim _parameters As New ArrayList

                    _parameters.Add(_idsModificar)
                    _parameters.Add(horas)
                    _parameters.Add(dia.Text)
                    _parameters.Add(mes.Text)
                    _parameters.Add(ano.Text)
                    _parameters.Add(empleados.Text)
                    _parameters.Add(asunto.Text)
                    _parameters.Add(subasunto.Text)
                    _parameters.Add(AsuntoSel)
                    _parameters.Add(notas.Text)
                    _parameters.Add(pend_rev)
                    _parameters.Add(empleados_ids)
                    _parameters.Add(asuntos_ids)
                    _parameters.Add(_auth_id)
                    _parameters.Add(responsableSelect)
                    _parameters.Add(cod_parteSelect)

                    err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Modificar Partes", "modificar", _parameters, ex.Number)
                Catch ex As Exception
                    err.getError(_auth_id, Nothing, "Exception", ex.Message, "Modificar Partes", Nothing, Nothing, Nothing)
                End Try
            Else
                Dim hash_aux As New Hashtable
                For Each Dato As DictionaryEntry In camposHoras
                    Dim NodoTmp As DictionaryEntry = Dato
                    Dim Temp As New Hashtable
                    ' Only fields that are neither empty nor zero become hour entries. For
                    ' example, "0" and "" are skipped and "2,5" is kept. Comparing text that is
                    ' not a number with 0 throws, and the outer filter catches it.
                    If IIf(NodoTmp.Value("campo").Text = "", 0, NodoTmp.Value("campo").Text) <> 0 And Not Double.Parse(IIf(NodoTmp.Value("campo").Text = "", 0, NodoTmp.Value("campo").Text)) = 0 Then
                        Temp.Add("valor", Double.Parse(IIf(NodoTmp.Value("campo").Text = "", 0, NodoTmp.Value("campo").Text)).ToString.Replace(",", "."))
                        Temp.Add("grupo", NodoTmp.Value("id_grupo"))
                        hash_aux.Add(NodoTmp.Key, Temp)
                    End If
                Next

                Try
                    guardarPicaje(a_empleados, a_fechas, hash_aux, AsuntoSel, pend_rev, _
                                                 empleados_ids,
                                                 asuntos_ids, _auth_id, Nothing, responsableSelect, cod_parteSelect)
                Catch exSQL As MySqlException
                    ' Packed in the same order as the guardarPicaje arguments, without the Nothing
                    ' after _auth_id, and then the notes, which guardarPicaje reads from the form.
                    ' Keep both lists in step if the call changes.
                    Dim _parameters As New ArrayList

                    _parameters.Add(a_empleados)
                    _parameters.Add(a_fechas)
                    _parameters.Add(hash_aux)
                    _parameters.Add(AsuntoSel)
                    _parameters.Add(pend_rev)
                    _parameters.Add(empleados_ids)
                    _parameters.Add(asuntos_ids)
                    _parameters.Add(_auth_id)
                    _parameters.Add(responsableSelect)
                    _parameters.Add(cod_parteSelect)
                    _parameters.Add(notas.Text)

                    err.getError(_auth_id, Nothing, "MySqlException", exSQL.Message, "Insertar Partes", "insertar", _parameters, exSQL.Number)
                Catch ex As Exception
                    err.getError(_auth_id, Nothing, "Exception", ex.Message, "Insertar Partes", Nothing, Nothing, Nothing)
                End Try
            End If
        Catch ex As Exception When TypeOf ex Is FormatException Or TypeOf ex Is InvalidCastException
            ' An hour box holding text that is not a number (typed, then saved with F12): Parse
            ' throws FormatException, and comparing it with 0 InvalidCastException.
            MsgBox("Formato de horas incorrecto", MsgBoxStyle.Exclamation)
        Finally
            ' Restores the buttons and handlers after either branch, or after a failure. The
            ' handlers are re-attached in the same pair that was removed at the start.
            guardar_mult.Enabled = True
            guardar.Enabled = True
            AddHandler guardar.Click, AddressOf guardar_Click
            AddHandler guardar_mult.Click, AddressOf guardar_Click
        End Try
    End Sub

End Class
