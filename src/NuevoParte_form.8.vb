' Handles the keyboard shortcuts of the time-entry form and saves entries to MySQL. guardarPicaje
' loops over every selected employee and every selected date, calling insertarBBDD for each pair.
' It updates the progress bars when it runs in the foreground, then resets the form and restarts
' ultimo_picaje_worker. insertarBBDD finds or creates the partes_horas row for the responsible
' person and date, inserts the historico_picajes row, reads its id back, and adds one
' desglose_picaje row per hour type, all in one transaction. limpiarCampos clears the form but
' keeps fields whose controls were disabled with the F keys, re-running the background workers
' that reload their data.
Imports System.ComponentModel
Imports System.Threading
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileIO
Imports MySqlConnector

Partial Public Class NuevoParte_form
    Inherits Form


    ''' <summary>
    ''' Pressing Enter in the responsible-person list confirms the choice. The text is copied into
    ''' responsable, the list is hidden, and elegirResponsable runs with that value.
    ''' </summary>
    Private Sub lista_responsables_KeyUp(sender As Object, e As KeyEventArgs) Handles lista_responsables.KeyUp
        If e.KeyCode = Keys.Enter Then

            ' If no item is highlighted, Enter takes the first entry of the list.
            If lista_responsables.SelectedItem = Nothing Then
                lista_responsables.SelectedIndex = 0
            End If
            responsable.Text = lista_responsables.SelectedItem.ToString
            lista_responsables.Hide()
            elegirResponsable()
        End If

    End Sub

    ''' <summary>
    ''' Form-level shortcut handler. It detaches itself on entry and reattaches on exit, so key
    ''' events raised while it runs (focus moves, simulated clicks, other handlers it calls) cannot
    ''' re-enter it.
    ''' </summary>
    Private Sub NuevoParte_form_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        RemoveHandler Me.KeyUp, AddressOf NuevoParte_form_KeyUp

        ' F12 saves exactly as if the save button had been clicked.
        If e.KeyCode = Keys.F12 Then
            guardar_Click(guardar, New System.EventArgs())

        ElseIf e.KeyCode = Keys.Enter Then
            ' With a suggestion list open, Enter first returns focus to that list's text box. The
            ' TAB below then moves on from there rather than from the list.
            If lista_autocomplete.Visible Then
                empleados.Select()
            End If

            If lista_responsables.Visible Then
                responsable.Select()
            End If

            If lista_asuntos.Visible Then
                asunto.Select()
            End If

            ' Sends a TAB keystroke so that Enter advances to the next control like Tab does.
            SendKeys.Send("{TAB}")
            e.Handled = False

        ElseIf e.KeyCode = Keys.Down Then
            ' Down arrow moves focus into whichever suggestion list is open, so an item can be
            ' picked with the arrow keys.
            If lista_autocomplete.Visible Then
                lista_autocomplete.Select()
            End If

            If lista_responsables.Visible Then
                lista_responsables.Select()
            End If

            If lista_asuntos.Visible Then
                lista_asuntos.Select()
            End If

        ElseIf e.KeyCode = Keys.Back Then
            ' Backspace on the day field re-runs the same logic as a change of the date.
            If dia.Focused Then
                dia_ValueChanged(dia, New System.EventArgs())
            ElseIf empleados.Focused Then
                ' Backspace with the caret at position 0 and more than one character wipes the
                ' whole picked value and unlocks the box. For example, "ABCD" with the caret at 0
                ' becomes "" and editable. A one-character text is left to the normal Backspace.
                If empleados.Text.Count > 1 And empleados.SelectionStart = 0 Then
                    empleados.Text = ""
                    empleados.ReadOnly = False
                End If
            ElseIf responsable.Focused Then
                If responsable.Text.Count > 1 And responsable.SelectionStart = 0 Then
                    responsable.Text = ""
                    responsable.ReadOnly = False
                End If
            ElseIf asunto.Focused Then
                If asunto.Text.Count > 1 And asunto.SelectionStart = 0 Then
                    asunto.Text = ""
                    asunto.ReadOnly = False
                End If
            ElseIf centro.Focused Then
                If centro.Text.Count > 1 And centro.SelectionStart = 0 Then
                    centro.Text = ""
                    centro.ReadOnly = False
                End If
            End If


        ElseIf e.KeyCode = Keys.Escape Then
            'quita la alerta del asunto
            RemoveHandler subasunto.Leave, AddressOf subasunto_Leave
            ' Escape abandons the current picks by hiding every suggestion list and clearing
            ' employee, responsible and subject.
            lista_autocomplete.Hide()
            lista_responsables.Hide()
            empleados.Text = ""
            responsable.Text = ""
            lista_asuntos.Hide()
            lista_subasuntos.Hide()
            asunto.Text = ""
            ' Reattached only after the clearing, so focus changes caused above do not trigger the
            ' subasunto leave check.
            AddHandler subasunto.Leave, AddressOf subasunto_Leave
        ElseIf e.KeyCode = Keys.F1 Then
            If TabPicaje.SelectedIndex = 0 Then
                indiceAyuda = 2
            Else
                indiceAyuda = 3
            End If

            ' The help window is not modal. indiceAyuda is 2 on the first tab and 3 on any other.
            lanzarAyuda()
        ElseIf e.KeyCode = Keys.F2 Then
            ' F2 to F7 toggle whether dia, mes, ano, responsable, empleados and asunto can be
            ' edited. A disabled field keeps its value across saves, because limpiarCampos only
            ' clears enabled fields. Re-enabling a field also moves focus to it.
            If dia.Enabled Then
                dia.Enabled = False
            Else
                dia.Enabled = True
                dia.Select()
            End If
        ElseIf e.KeyCode = Keys.F3 Then
            If mes.Enabled Then
                mes.Enabled = False
            Else
                mes.Enabled = True
                mes.Select()
            End If
        ElseIf e.KeyCode = Keys.F4 Then
            If ano.Enabled Then
                ano.Enabled = False
            Else
                ano.Enabled = True
                ano.Select()
            End If
        ElseIf e.KeyCode = Keys.F5 Then
            If responsable.Enabled Then
                responsable.Enabled = False
            Else
                responsable.Enabled = True
                responsable.Select()
            End If
        ElseIf e.KeyCode = Keys.F6 Then
            If empleados.Enabled Then
                empleados.Enabled = False
            Else
                empleados.Enabled = True
                empleados.Select()
            End If
        ElseIf e.KeyCode = Keys.F7 Then
            If asunto.Enabled Then
                asunto.Enabled = False
                subasunto.Enabled = False
            Else
                ' Subasunto depends on a chosen subject, so it is re-enabled only when asunto
                ' already has text.
                asunto.Enabled = True
                If asunto.Text <> "" Then
                    subasunto.Enabled = True
                End If

                asunto.Select()
            End If
        ElseIf e.KeyCode = Keys.Tab Then
            ' Tab with a suggestion list open accepts the top suggestion. The list is hidden,
            ' index 0 is selected, and the list's click handler runs as if the user had clicked
            ' it.
            If lista_autocomplete.Visible Then
                lista_autocomplete.Hide()
                lista_autocomplete.SelectedIndex = 0
                lista_autocomplete_Click(lista_autocomplete, New System.EventArgs())
            End If

            If lista_responsables.Visible Then
                lista_responsables.Hide()
                lista_responsables.SelectedIndex = 0
                lista_responsables_Click(lista_responsables, New System.EventArgs())
            End If

            If lista_asuntos.Visible Then
                lista_asuntos.Hide()
                lista_asuntos.SelectedIndex = 0
                lista_asuntos_Click(lista_asuntos, New System.EventArgs())
            End If

            If lista_subasuntos.Visible Then
                lista_subasuntos.Hide()
                lista_subasuntos.SelectedIndex = 0
                lista_subasuntos_Click(lista_subasuntos, New System.EventArgs())
            End If

        ElseIf empleados.Focused And empleados.Text.Count > 1 And empleados.SelectionLength > 0 And (Not e.KeyCode = Keys.Tab) And (Not e.KeyCode = Keys.ShiftKey) Then
            ' Any other key except Tab or Shift, typed while part of a filled box is selected,
            ' clears the box and unlocks it. Typing over a picked value therefore restarts the
            ' search from empty.
            empleados.Text = ""
            empleados.ReadOnly = False
        ElseIf responsable.Focused And responsable.Text.Count > 1 And responsable.SelectionLength > 0 And (Not e.KeyCode = Keys.Tab) And (Not e.KeyCode = Keys.ShiftKey) Then
            responsable.Text = ""
            responsable.ReadOnly = False
        ElseIf asunto.Focused And asunto.Text.Count > 1 And asunto.SelectionLength > 0 And (Not e.KeyCode = Keys.Tab) And (Not e.KeyCode = Keys.ShiftKey) Then
            asunto.Text = ""
            asunto.ReadOnly = False
        ElseIf centro.Focused And centro.Text.Count > 1 And centro.SelectionLength > 0 And (Not e.KeyCode = Keys.Tab) And (Not e.KeyCode = Keys.ShiftKey) Then
            centro.Text = ""
            centro.ReadOnly = False
        End If

        AddHandler Me.KeyUp, AddressOf NuevoParte_form_KeyUp
    End Sub

    ''' <summary>
    ''' Saves one entry per employee and date pair; for example, 3 employees and 2 dates give 6
    ''' inserts. segundoPlano set to True skips every UI update: progress, focus and form reset. The
    ''' background worker is still restarted at the end. Nothing is written when comprobarCampos
    ''' returns False.
    ''' </summary>
    Public Sub guardarPicaje(
        empleadosApicar As List(Of String),
        fechasApicar As List(Of String),
        horas As Hashtable,
        asuntoS As String,
        pendiente As Integer,
        empleados_ids As Hashtable,
        asuntos_ids As Hashtable,
        auth As String,
        segundoPlano As Boolean,
        responsableSelect As String,
        codParteSelect As String
    )

        Dim id_subasunto
        Dim contador As Integer

        'Limpieza del asunto y control de nulos
        If comprobarCampos(multiple, empleadosApicar, fechasApicar, horas, asuntoS, segundoPlano, responsableSelect) Then
            ' The subject's subasunto id is looked up once by the subject text and shared by every
            ' insert.
            id_subasunto = asuntos_ids.Item(asuntoS)("id_subasunto")
            contador = 0
            ' Progress counts employees, not inserts. With 4 employees and 5 dates, the bar moves
            ' by one after each employee's 5 inserts: 25 %, 50 %, 75 %, 100 %.
            For Each e As String In empleadosApicar
                If segundoPlano = False Then
                    ProgressBar.Maximum = empleadosApicar.Count
                    ProgressBar2.Maximum = empleadosApicar.Count
                End If

                For Each f As String In fechasApicar
                    insertarBBDD(e, id_subasunto, f, notas.Text, pendiente, horas, empleados_ids, auth, responsableSelect, codParteSelect)
                Next
                If segundoPlano = False Then
                    contador += 1
                    ProgressBar.Value = contador
                    ProgressBar2.Value = contador
                    ' CLng rounds the percentage. With 3 of 8 done, 3*100/8 = 37.5, which is shown
                    ' as 38 %.
                    porcentaje.Text = CLng((ProgressBar.Value * 100) / ProgressBar.Maximum) & " %"
                    porcentaje2.Text = CLng((ProgressBar.Value * 100) / ProgressBar.Maximum) & " %"
                    ' Lets the form repaint the bars while the loop still runs on the UI thread.
                    Application.DoEvents()
                End If

            Next
            ' Focus goes to the first still-editable field: the day, else the employee, else the
            ' subject.
            If segundoPlano = False Then
                If dia.Enabled = False Then
                    If empleados.Enabled = False Then
                        asunto.Select()
                    Else
                        empleados.Select()
                    End If

                Else
                    dia.Select()
                End If
                limpiarCampos()
            End If

            ' RunWorkerAsync throws while a BackgroundWorker is busy. The code therefore requests
            ' cancellation and pumps messages until the worker stops before restarting it. The
            ' same pattern is used for every worker in limpiarCampos.
            If ultimo_picaje_worker.IsBusy Then
                ultimo_picaje_worker.CancelAsync()
                While ultimo_picaje_worker.IsBusy
                    Application.DoEvents()
                End While
                ultimo_picaje_worker.RunWorkerAsync()
            Else
                ultimo_picaje_worker.RunWorkerAsync()
            End If


        End If

    End Sub

    ''' <summary>
    ''' Writes one entry for one employee and one date. Connection, transaction and cleanup are all
    ''' local to the call, so each pair commits or rolls back on its own.
    ''' </summary>
    Private Sub insertarBBDD(e As String, id_subasunto As String, f As String, notas As String, pendiente As Integer, horas As Hashtable, empleados_ids As Hashtable, auth As String, responsableSelect As String, codParteSelect As String)
        Dim id_historico_contrato As String = ""
        Dim cod_empleado As String = ""

        ' An employee with no contract-history id is stored by employee code instead and is always
        ' flagged pending review (pendiente = 1). An employee with a contract id stores that id
        ' and leaves the employee column null.
        If empleados_ids(e)("id_historico_contrato") = Nothing Then
            id_historico_contrato = "null"
            cod_empleado = empleados_ids(e)("cod_empleado")
            pendiente = 1
        Else
            id_historico_contrato = empleados_ids(e)("id_historico_contrato")
            cod_empleado = "null"
        End If

        Dim id_hist_picaje As String = ""
        Dim tempQuery As String = ""

        ' Every statement below is bound to this transaction, so the parte, the picaje and its
        ' breakdown are committed together.
        Dim conn As BBDD = New BBDD
        If conn.isOpen = False Then
            conn.abrirConexion()
        End If
        conn.myTrans = conn.conexion.BeginTransaction

        Try
            Dim id_parte_hora As Integer = 0
            ' A parte id of -1 means no specific parte was chosen, so an existing one for this
            ' responsible person and date is looked for. The id becomes 0 when none exists; if
            ' several match, the last row read wins.
            If codParteSelect = -1 Then
                ' si está elegido todo el día conseguimos el parte si ya existe
                Dim queryParte As String = "SELECT DISTINCT " &
                                               "CONCAT(ph.id_parte_hora) AS id_parte_hora " &
                                           "FROM partes_horas AS ph " &
                                           "WHERE ph.id_empleado_parte = @responsable AND ph.fh_parte_hora = @fecha"

                Dim cmdParte As New MySqlCommand(queryParte, conn.conexion, conn.myTrans)
                cmdParte.Parameters.AddWithValue("@responsable", responsableSelect)
                cmdParte.Parameters.AddWithValue("@fecha", f)
                Dim reader As MySqlDataReader = cmdParte.ExecuteReader()
                codParteSelect = 0
                While reader.Read = True
                    codParteSelect = reader("id_parte_hora")
                End While
                reader.Close()
            End If

            ' Si es 0 no existe y lo creamos
            If codParteSelect = 0 Then
                ' A new parte is created, and its id is obtained from conn.ultimo_id on the same
                ' connection.
                Dim queryCrearParte As String = "INSERT INTO partes_horas (fh_parte_hora, id_empleado_parte) VALUES (@fecha, @responsable);"

                Dim cmdCrearParte As New MySqlCommand(queryCrearParte, conn.conexion, conn.myTrans)
                cmdCrearParte.Parameters.AddWithValue("@fecha", f)
                cmdCrearParte.Parameters.AddWithValue("@responsable", responsableSelect)
                cmdCrearParte.ExecuteNonQuery()
                id_parte_hora = conn.ultimo_id("partes_horas")

            Else
                ' An explicitly chosen parte id is reused as-is for every date.
                id_parte_hora = codParteSelect

            End If


            'añade
            tempQuery = "INSERT INTO historico_picajes" &
                    " (id_historico_contrato, id_empleado, revision, id_subasunto, f_picaje, observaciones, id_empleado_creacion, fh_creacion_picaje, is_pdte_revisar, origen_picaje, id_parte_hora)" &
                    " VALUES (@id_historico_contrato, @id_empleado, 1, @id_subasunto, @f_picaje, @observaciones, @id_empleado_creacion, NOW(), @pendiente, 'Nobita', @id_parte_hora)" & ";"

            ' The "null" and "" markers used by this method are turned into real database NULLs
            ' through valorONulo.
            Dim cmdPicaje As New MySqlCommand(tempQuery, conn.conexion, conn.myTrans)
            cmdPicaje.Parameters.AddWithValue("@id_historico_contrato", valorONulo(id_historico_contrato, "null"))
            cmdPicaje.Parameters.AddWithValue("@id_empleado", valorONulo(cod_empleado, "null"))
            cmdPicaje.Parameters.AddWithValue("@id_subasunto", valorONulo(id_subasunto, ""))
            cmdPicaje.Parameters.AddWithValue("@f_picaje", f)
            cmdPicaje.Parameters.AddWithValue("@observaciones", notas)
            cmdPicaje.Parameters.AddWithValue("@id_empleado_creacion", auth)
            cmdPicaje.Parameters.AddWithValue("@pendiente", pendiente)
            cmdPicaje.Parameters.AddWithValue("@id_parte_hora", id_parte_hora)
            cmdPicaje.ExecuteNonQuery()

            ' Reads back the id of the new row as the highest id matching the same values. Null
            ' columns are tested with IS NULL because "= NULL" never matches in SQL. The query
            ' runs inside the transaction, so it sees the uncommitted insert.
            Dim cmdFinal As New MySqlCommand("SELECT MAX(s.id_hist_picaje) AS ult FROM historico_picajes AS s WHERE s.id_historico_contrato " & IIf(id_historico_contrato = "null", "IS NULL", "= @id_historico_contrato") & " AND s.id_empleado " & IIf(cod_empleado = "null", "IS NULL", "= @id_empleado") & " AND s.id_subasunto " & IIf(id_subasunto = "", "IS NULL", "= @id_subasunto") & " AND s.f_picaje = @f_picaje AND s.id_empleado_creacion = @id_empleado_creacion AND s.id_parte_hora = @id_parte_hora", conn.conexion, conn.myTrans)
            cmdFinal.Parameters.AddWithValue("@id_historico_contrato", valorONulo(id_historico_contrato, "null"))
            cmdFinal.Parameters.AddWithValue("@id_empleado", valorONulo(cod_empleado, "null"))
            cmdFinal.Parameters.AddWithValue("@id_subasunto", valorONulo(id_subasunto, ""))
            cmdFinal.Parameters.AddWithValue("@f_picaje", f)
            cmdFinal.Parameters.AddWithValue("@id_empleado_creacion", auth)
            cmdFinal.Parameters.AddWithValue("@id_parte_hora", id_parte_hora)
            Dim final As MySqlDataReader = cmdFinal.ExecuteReader()
            While final.Read
                ' Appending "" turns a DBNull MAX, which occurs when no row matched, into an empty
                ' string.
                id_hist_picaje = final("ult") & ""
            End While
            final.Close()

            tempQuery = "INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (@id_historico_picaje, @id_tipo_hora, @horas);"
            ' Adds one breakdown row per entry in horas. The key is the hour-type id and the
            ' entry's "valor" item is the number of hours.
            For Each item As DictionaryEntry In horas
                Dim cmdDesglose As New MySqlCommand(tempQuery, conn.conexion, conn.myTrans)
                cmdDesglose.Parameters.AddWithValue("@id_historico_picaje", id_hist_picaje)
                cmdDesglose.Parameters.AddWithValue("@id_tipo_hora", item.Key)
                cmdDesglose.Parameters.AddWithValue("@horas", item.Value("valor"))
                cmdDesglose.ExecuteNonQuery()
            Next

            conn.myTrans.Commit()
            conn.cerrarConexion()

        Catch ex As Exception
            ' Undoes any parte and picaje rows written for this pair and logs the employee and
            ' date. The message box appears only while the form is visible, so background saves
            ' fail quietly apart from the log.
            conn.myTrans.Rollback()
            conn.cerrarConexion()
            tool.log(auth, "", "Error", "Error insertando picaje " & e & " " & f & ": " & ex.Message, "", True)
            If Me.Visible Then MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Returns DBNull when the value equals the given marker, otherwise returns the value
    ''' unchanged. For example, ("null", "null") gives DBNull and ("42", "null") gives "42".
    ''' </summary>
    Private Shared Function valorONulo(valor As String, nulo As String) As Object
        If valor = nulo Then
            Return DBNull.Value
        End If
        Return valor
    End Function

    ''' <summary>
    ''' Resets the form after a save. Only enabled (unlocked) fields are cleared. Locked fields keep
    ''' their value and have their dependent data reloaded by the workers.
    ''' </summary>
    Private Sub limpiarCampos()
        'Vaciamos los campos de horas
        Dim iterador2 As IDictionaryEnumerator
        iterador2 = camposHoras.GetEnumerator
        While iterador2.MoveNext
            Dim Elt As DictionaryEntry = iterador2.Current
            Elt.Value("campo").Text = ""
        End While

        'Limpiar barra de progreso
        ProgressBar.Value = ProgressBar.Maximum
        ProgressBar2.Value = ProgressBar2.Maximum
        ProgressBar.Value = 0
        ProgressBar2.Value = 0
        porcentaje.Text = "0 %"
        porcentaje2.Text = "0 %"


        ' A locked employee is kept, and eleccion_empleado_worker is re-run with its cod_empleado
        ' to refresh the employee's details.
        If empleados.Enabled = True Then
            empleados.Text = ""
            cc.Text = ""
            d_i.Text = ""
            retribucion.Text = ""
            baja.Text = ""

            'Eliminamos el color del campo empleado
            empleados.BackColor = Color.Empty

        Else
            If empleados.Text <> "" Then
                If eleccion_empleado_worker.IsBusy Then
                    eleccion_empleado_worker.CancelAsync()
                    While eleccion_empleado_worker.IsBusy
                        Application.DoEvents()
                    End While
                    eleccion_empleado_worker.RunWorkerAsync(empleados_ids(empleados.Text)("cod_empleado"))
                Else
                    eleccion_empleado_worker.RunWorkerAsync(empleados_ids(empleados.Text)("cod_empleado"))
                End If

            End If

        End If

        If responsable.Enabled = True Then
            responsable.Text = ""

            'Eliminamos el color del campo responsable
            responsable.BackColor = Color.White
        Else
            ' A locked responsible person is kept, but the parte choice returns to -1 and
            ' partes_worker reloads that person's partes.
            If responsable.Text <> "" Then
                cod_parteSelect = -1
                If partes_worker.IsBusy Then
                    partes_worker.CancelAsync()
                    While partes_worker.IsBusy
                        Application.DoEvents()
                    End While
                    partes_worker.RunWorkerAsync()
                Else
                    partes_worker.RunWorkerAsync()
                End If

            End If

        End If

        ' With no responsible person, all parte state is dropped and the parte selector is
        ' disabled until one is chosen.
        If responsable.Text = "" Then
            responsableSelect = ""
            cod_parteSelect = -1
            cod_parte.DataSource = Nothing
            grid_partes.DataSource = Nothing
            cod_parte.Enabled = False
        End If

        If dia.Enabled = True Then
            'Eliminamos el color del campo dia
            dia.BackColor = Color.Empty
        End If

        ' The subject, subasunto and AsuntoSel are cleared together, and only when the subject is
        ' unlocked.
        If asunto.Enabled = True Then
            asunto.Text = ""
            subasunto.Text = ""
            AsuntoSel = ""

            'Eliminamos el color del campo asunto
            asunto.BackColor = Color.White
            subasunto.BackColor = Color.White
        End If


        notas.Text = ""

        ' The date and employee selections are always emptied, even when the single-value fields
        ' are locked.
        listado_fechas.Items.Clear()
        listado_empleados.Items.Clear()

        emple_select.Items.Clear()


        total_empleados.Text = ""
        total_fechas.Text = ""

        'Mover el focus a datos
        TabPicaje.SelectedTab = TabPage_datos

        pendiente_rev.Checked = False
        empleados.ReadOnly = False

        ' Removes any highlight left on the hour inputs; their text was emptied at the start.
        Dim iterador As IDictionaryEnumerator
        iterador = camposHoras.GetEnumerator
        While iterador.MoveNext
            Dim Elt As DictionaryEntry = iterador.Current
            Elt.Value("campo").BackColor = Color.Empty
        End While

        ' festivo_worker is restarted after every reset, using the same cancel-and-wait pattern.
        If festivo_worker.IsBusy Then
            festivo_worker.CancelAsync()
            While festivo_worker.IsBusy
                Application.DoEvents()
            End While
            festivo_worker.RunWorkerAsync()
        Else
            festivo_worker.RunWorkerAsync()
        End If

        ' Bold dates are cleared and then refilled with the national dates, so marks from the
        ' previous selection do not remain.
        calendario.BoldedDates.Clear()

        cargarCalendarioFechasNacionales()

        alertaActiva = False
        estado_asunto.Text = ""
        ' Resets the subject alert, its status text and the picked-employee marker to their
        ' starting values.
        emplPick = "-1"
    End Sub
End Class
