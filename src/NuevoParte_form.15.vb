' Loads one stored time entry, by its id, into this form as a read-only view and then prepares the
' parte and employee lists around it. cargarPicaje_work reads the record on a background thread
' into form-level fields instead of e.Result. Its RunWorkerCompleted handler copies those fields
' into the controls on the UI thread. That handler then restarts ultimo_picaje_worker, binds the
' responsible's partes for the record's day and reloads the employee list. The calendar button
' runs calendario_worker while frml is shown modally, and that worker's completion opens
' NuevoCalendario_form.
Imports System.Threading
Imports MySqlConnector

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' e.Argument is the historico_picajes id, converted with CLng. Every value read here is stored
    ''' in shared fields that the completion handler reads.
    ''' </summary>
    Private Sub cargarPicaje_work_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles cargarPicaje_work.DoWork

        ' The record's hours go into the boxes that tipos_horas_worker finds and then empties, so
        ' its completion runs first.
        While tipos_horas_worker.IsBusy
            ' Polls every 20 ms and blocks only this background thread, not the UI.
            Thread.Sleep(20)
        End While

        ' The reader and connection are declared outside the Try so the Finally block can close
        ' whichever of them was created.
        Dim bbdd As BBDD = Nothing
        Dim rd As MySqlDataReader = Nothing
        Try
            bbdd = New BBDD

            ' The connection is opened only if the BBDD constructor did not already open it.
            If Not bbdd.isOpen Then
                bbdd.abrirConexion()
            End If

            ' The LEFT JOIN on desglose_picaje returns one row per hour type of the record. The
            ' header columns repeat on each row, so the loop rewrites the same fields and only
            ' horas_old grows. cod_empleado falls back to h.id_empleado when the record has no
            ' contract, and the responsible comes from the employee who owns the linked parte.
            rd = bbdd.consulta("SELECT 
                                        hc.id_historico_contrato AS id_historico_contrato_old,
                                        ct.centro_trabajo,
                                        CONCAT(IFNULL(tr.cod_retribucion, ''),IFNULL(hc.id_contrato, '')) AS retribucion,
                                        null AS d_i,
                                        h.id_empleado AS empleado_old,
                                        h.revision AS revision_old,
                                        h.id_subasunto AS id_subasunto_old,
                                        a.asunto AS asunto_old,
                                        su.subasunto AS subasunto_old_num,
                                        su.siglas_prev AS subasunto_old_letra,
                                        su.siglas_post AS subasunto_old_letra_post,
                                        h.f_picaje As f_picaje_old,
                                        h.observaciones AS observaciones_old,
                                        h.is_pdte_revisar AS is_pdte_revisar_old,
                                        h.id_empleado_creacion AS id_empleado_creacion_old,
                                        h.fh_creacion_picaje AS fh_creacion_picaje_old,
                                        h.id_empleado_mod AS id_empleado_mod_old,
                                        h.fh_mod AS fh_mod_old,
                                        d.id_tipo_hora AS id_tipo_hora_old,
                                        d.horas AS horas_old,
		                                IFNULL(hc.cod_empleado, h.id_empleado) AS cod_empleado ,
                                        UPPER(CONCAT(em.apellidos, ', ', em.nombre)) AS empleado_picaje,
                                        em.cod_RRHH,
                                        hc.porcentaje_jornada,
                                        UPPER(CONCAT(emp.apellidos, ', ', emp.nombre)) As responsable,
                                        emp.cod_empleado As cod_responsable,
                                        h.id_parte_hora
                                    FROM historico_picajes AS h
                                    LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = h.id_historico_contrato
                                    LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = h.id_hist_picaje
                                    LEFT JOIN empleados As em ON em.cod_empleado = IFNULL(hc.cod_empleado, h.id_empleado)
                                    LEFT JOIN subasuntos AS su On su.id_subasunto = h.id_subasunto
                                    LEFT JOIN asuntos AS a ON a.id_asunto = su.id_asunto
                                    LEFT JOIN tipos_retribucion AS tr ON tr.id_tipo_retribucion = null
                                    LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                                    LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                    LEFT JOIN partes_horas AS ph ON ph.id_parte_hora = h.id_parte_hora
                                    LEFT JOIN empleados As emp ON emp.cod_empleado = ph.id_empleado_parte
                                    WHERE h.id_hist_picaje = " & CLng(e.Argument))

            ' Cleared so hour types from a record loaded earlier do not stay in the dictionary.
            horas_old.Clear()

            While rd.Read()

                ' A NULL column concatenated with "" gives "", which maps to 0 here, so a record
                ' without an employee yields code 0.
                cod_empleado = If(rd.Item("cod_empleado") & "" = "", 0, Long.Parse(rd.Item("cod_empleado")))

                ' Shown as "(cod_RRHH) SURNAMES, NAME", or "N/A" when the record has no employee.
                empleado_picaje = IIf(rd.Item("empleado_picaje") & "" = "", "N/A", "(" & rd.Item("cod_RRHH") & ") " & rd.Item("empleado_picaje"))
                ' A missing employee is kept as the text "Null", not as an empty string.
                empleado_old = IIf(rd.Item("empleado_old") & "" = "", "Null", rd.Item("empleado_old") & "")


                ' "& """ turns a NULL date into "". Split then has no third part, which throws,
                ' and the load ends through the Catch below.
                fecha = rd.Item("f_picaje_old") & ""

                ' Reorders the text "dd/mm/yyyy" into "yyyy-mm-dd". The completion handler and the
                ' parte query both rely on that order.
                fecha = fecha.Split("/")(2) + "-" + fecha.Split("/")(1) & "-" & fecha.Split("/")(0)

                fecha_old = fecha

                ' As with empleado_old, a record without a contract gives the text "Null".
                id_historico_contrato_old = IIf(rd.Item("id_historico_contrato_old") & "" = "", "Null", rd.Item("id_historico_contrato_old") & "")


                revision = rd.Item("revision_old") & ""

                id_subasunto_old = rd.Item("id_subasunto_old") & ""

                ' An empty subasunto id parses to 0; any other value must be numeric text or
                ' Long.Parse throws.
                id_asunto = If(id_subasunto_old = "", 0, Long.Parse(id_subasunto_old))

                observaciones_old = rd.Item("observaciones_old") & ""

                is_pdte_revisar_old = rd.Item("is_pdte_revisar_old") & ""

                id_empleado_creacion_old = rd.Item("id_empleado_creacion_old") & ""

                fh_creacion_picaje_old = rd.Item("fh_creacion_picaje_old") & ""

                ' The third "/" part holds "yyyy hh:mm:ss". Splitting it on the space separates
                ' the year from the time, giving "yyyy-mm-dd hh:mm:ss".
                fh_creacion_picaje_old = fh_creacion_picaje_old.Split("/")(2).Split(" ")(0) + "-" + fh_creacion_picaje_old.Split("/")(1) + "-" + fh_creacion_picaje_old.Split("/")(0) & " " & fh_creacion_picaje_old.Split("/")(2).Split(" ")(1)

                id_empleado_mod_old = rd.Item("id_empleado_mod_old") & ""

                fh_mod_old = rd.Item("fh_mod_old") & ""

                ' The modification stamp may be NULL, so it is reformatted only when present. The
                ' creation stamp above is always reformatted.
                If fh_mod_old <> "" Then

                    fh_mod_old = fh_mod_old.Split("/")(2).Split(" ")(0) + "-" + fh_mod_old.Split("/")(1) + "-" + fh_mod_old.Split("/")(0) & " " & fh_mod_old.Split("/")(2).Split(" ")(1)

                End If

                asunto_old = rd.Item("asunto_old") & ""

                subasunto_old_num = rd.Item("subasunto_old_num") & ""
                subasunto_old_letra = rd.Item("subasunto_old_letra") & ""
                subasunto_old_letra_post = rd.Item("subasunto_old_letra_post") & ""
                ' One entry per desglose row, keyed by hour type id. The completion handler looks
                ' up these keys through camposHoras.
                horas_old.Add(rd.Item("id_tipo_hora_old"), rd.Item("horas_old"))

                ' These columns are kept as display text, and a NULL becomes "".
                cuenta_cot_old = rd.Item("centro_trabajo") & ""
                retri_old = rd.Item("retribucion") & ""
                d_i_old = rd.Item("d_i") & ""
                cod_RRHH_old = rd.Item("cod_RRHH") & ""
                jornada_old = rd.Item("porcentaje_jornada") & ""

                responsableOld = rd.Item("responsable") & ""
                codResponsableOld = rd.Item("cod_responsable") & ""
                parteOld = rd.Item("id_parte_hora") & ""


            End While

        Catch ex As MySqlException
            ' Errors are logged and passed on, so RunWorkerCompleted sees them in e.Error and
            ' does not fill the form.
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga Picaje", Nothing, Nothing, ex.Number)
            ' Throw without an argument rethrows the same exception, and the worker reports it in
            ' e.Error.
            Throw
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Picaje", Nothing, Nothing, 0)
            Throw
        Finally
            ' Runs on success and on failure. The reader is closed before the connection it reads
            ' from.
            If rd IsNot Nothing AndAlso Not rd.IsClosed Then
                rd.Close()
            End If
            If bbdd IsNot Nothing Then
                bbdd.cerrarConexion()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Runs on the UI thread once DoWork ends, so it can write to the controls.
    ''' </summary>
    Private Sub cargarPicaje_work_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles cargarPicaje_work.RunWorkerCompleted

        If e.Error Is Nothing Then

            ' These change handlers are detached so that filling the boxes from code does not run
            ' them. They are attached again only after every field is set.
            RemoveHandler dia.ValueChanged, AddressOf dia_ValueChanged
            RemoveHandler mes.ValueChanged, AddressOf mes_ValueChanged
            RemoveHandler ano.ValueChanged, AddressOf ano_ValueChanged
            RemoveHandler empleados.TextChanged, AddressOf empleados_TextChanged
            RemoveHandler asunto.TextChanged, AddressOf asunto_TextChanged
            RemoveHandler responsable.TextChanged, AddressOf responsable_TextChanged

            ' For a String, "<> Nothing" and "<> """ test the same thing. fecha is "yyyy-mm-dd",
            ' so part 2 is the day, part 1 the month and part 0 the year.
            If fecha <> Nothing And fecha <> "" Then
                dia.Text = fecha.Split("-")(2)
                dia.ReadOnly = True

                mes.Text = fecha.Split("-")(1)
                mes.ReadOnly = True
                mes.Enabled = True

                ano.Text = fecha.Split("-")(0)
                ano.ReadOnly = True
                ano.Enabled = True

            End If

            empleados.Text = empleado_picaje
            empleados.ReadOnly = True

            responsable.Text = responsableOld
            responsable.ReadOnly = True

            ' Keeps the responsible's code. The parte query below also filters by that code.
            responsableSelect = codResponsableOld

            asunto.Text = asunto_old
            ' Shown joined without a separator. For example, "A", "12" and "X" give "A12X", and a
            ' number "0" is shown as "0".
            subasunto.Text = subasunto_old_letra & subasunto_old_num & subasunto_old_letra_post
            asunto.ReadOnly = True
            subasunto.ReadOnly = True

            ' camposHoras and horas_old share hour type ids as keys. A type missing from the
            ' record reads as Nothing, which equals 0, so both missing and zero hours show as
            ' blank. The hours are in their boxes before cargarInformacionExtra locks the types
            ' that the asunto and the day don't permit: it asks about a locked type with hours.
            For Each old As DictionaryEntry In camposHoras

                If horas_old(old.Key) = 0 Then
                    old.Value("campo").Text = ""
                Else
                    old.Value("campo").Text = horas_old(old.Key)
                End If
                old.Value("campo").ReadOnly = True

            Next

            If Not IsNothing(asuntos_ids) Then
                ' The coding is built as Asuntos.getAsuntos builds its keys: "ASUNTO" for the base
                ' subasunto, "ASUNTO-A12X" otherwise. The key must exist in asuntos_ids.
                Dim codificacion As String = asunto_old + IIf(subasunto_old_letra <> "" Or subasunto_old_num <> "0" Or subasunto_old_letra_post <> "", "-" + subasunto_old_letra + IIf(subasunto_old_num <> "0", subasunto_old_num, "") + subasunto_old_letra_post, "")
                Dim id_sub As String = asuntos_ids(codificacion)("id_subasunto")
                cargarInformacionExtra(id_sub, codificacion)
            End If


            ' Only the text "1" checks the box; "" or any other value leaves it unchecked.
            If is_pdte_revisar_old = "1" Then
                pendiente_rev.Checked = True
            Else
                pendiente_rev.Checked = False
            End If

            notas.Text = observaciones_old
            notas.ReadOnly = True
            cc.Text = cuenta_cot_old
            retribucion.Text = retri_old
            d_i.Text = d_i_old
            cod_RRHH.Text = cod_RRHH_old
            porcentaje_jornada.Text = jornada_old

            AddHandler dia.ValueChanged, AddressOf dia_ValueChanged
            AddHandler mes.ValueChanged, AddressOf mes_ValueChanged
            AddHandler ano.ValueChanged, AddressOf ano_ValueChanged
            AddHandler empleados.TextChanged, AddressOf empleados_TextChanged
            AddHandler asunto.TextChanged, AddressOf asunto_TextChanged
            AddHandler responsable.TextChanged, AddressOf responsable_TextChanged

            ' RunWorkerAsync throws while a worker is busy, so a running pass is cancelled first.
            ' DoEvents lets it finish and run its completion. The cancel only ends it early if
            ' that worker checks CancellationPending.
            If ultimo_picaje_worker.IsBusy Then
                ultimo_picaje_worker.CancelAsync()
                While ultimo_picaje_worker.IsBusy
                    Application.DoEvents()
                End While
                ultimo_picaje_worker.RunWorkerAsync()
            Else
                ultimo_picaje_worker.RunWorkerAsync()
            End If

            Try
                ' Partes are looked up only when all three date boxes hold a value, which happens
                ' when the record had a date.
                If ano.Text <> "" And mes.Text <> "" And dia.Text <> "" Then

                    Dim Connstr As String

                    ' The connection string is chosen by the environment picked in Entorno_form.
                    If Entorno_form.entorno = Entorno_form.E_Entorno.Desarrollo Then
                        Connstr = My.Settings.db_dev
                    Else
                        Connstr = My.Settings.db_prod
                    End If

                    Using conn As New MySqlConnector.MySqlConnection(Connstr)
                    conn.Open()

                    Dim sql As String
                    Dim resp As String

                    resp = ""
                    ' With no responsible code, the text " -1 " is bound as @resp instead of an
                    ' empty value.
                    If codResponsableOld <> "" Then
                        resp = codResponsableOld
                    Else
                        resp = " -1 "
                    End If
                    ' @fecha is bound as the "yyyy-mm-dd" text built in DoWork and is compared
                    ' with fh_parte_hora.
                    sql = "SELECT DISTINCT CONCAT(ph.id_parte_hora) AS id_parte_hora FROM partes_horas AS ph WHERE ph.id_empleado_parte = @resp AND ph.fh_parte_hora = @fecha"


                    Dim cmd3 As MySqlCommand = New MySqlCommand
                    cmd3.CommandText = sql
                    cmd3.CommandType = CommandType.Text
                    cmd3.Connection = conn
                    cmd3.Parameters.AddWithValue("@resp", resp)
                    cmd3.Parameters.AddWithValue("@fecha", fecha)

                    Dim adapter3 As New MySqlDataAdapter(cmd3)
                    Dim dset3 As New DataSet
                    adapter3.Fill(dset3)

                    ' "Nuevo" is placed at index 0, so more than one row means the responsible has
                    ' at least one parte that day. Only then is the combo enabled.
                    Dim nuevaFila3 As DataRow = dset3.Tables(0).NewRow
                    nuevaFila3("id_parte_hora") = "Nuevo"
                    dset3.Tables(0).Rows.InsertAt(nuevaFila3, 0)

                    If dset3.Tables(0).Rows.Count > 1 Then
                        cod_parte.Enabled = True
                    Else
                        cod_parte.Enabled = False
                    End If

                    ' Detached while the DataSource is replaced. It is attached again before
                    ' SelectedIndex is set, so the selection below does raise it.
                    RemoveHandler cod_parte.SelectedIndexChanged, AddressOf cod_parte_SelectedIndexChanged
                    cod_parte.DataSource = dset3.Tables(0)
                    cod_parte.DisplayMember = "id_parte_hora"
                    cod_parte.ValueMember = "id_parte_hora"
                    AddHandler cod_parte.SelectedIndexChanged, AddressOf cod_parte_SelectedIndexChanged
                    ' With no stored parte, "Nuevo" is selected and cod_parteSelect is 0.
                    ' Otherwise the rows are compared as text with parteOld. If none matches, the
                    ' selection and cod_parteSelect stay as they were.
                    If parteOld = "" Then
                        cod_parte.SelectedIndex = 0
                        cod_parteSelect = 0
                    Else
                        Dim index As Integer = 0
                        For Each fila In dset3.Tables(0).Rows
                            If fila("id_parte_hora") = parteOld Then
                                cod_parte.SelectedIndex = index
                                cod_parteSelect = cod_parte.SelectedValue
                                Exit For
                            End If
                            index += 1
                        Next
                    End If


                    End Using
                End If
            Catch ex As MySqlException
                ' These errors are logged but not rethrown, so the form stays open with the record
                ' already shown.
                err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cods Partes Responsable", Nothing, Nothing, ex.Number)
            Catch ex As Exception
                err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cods Partes Responsable", Nothing, Nothing, 0)
            End Try

            ' The employee list is reloaded for the record's date. The second argument is 0 or 1
            ' depending on id_estado_alerta in entry "E" of _miCnf, and empleados_ids is refreshed
            ' after it.
            If _miCnf.Item("E").Item("id_estado_alerta") = 4 Then
                todosEmpleados = empl.getEmpleados(fecha, 0, False)
            Else
                todosEmpleados = empl.getEmpleados(fecha, 1, False)
            End If
            empleados_ids = empl.getIds()

        Else
            ' Any DoWork error has already been logged there. The user only sees this message, and
            ' the form closes.
            MsgBox("No se pueden cargar datos", MsgBoxStyle.Critical)
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' The worker is started before frml is shown. ShowDialog blocks here, and the worker's
    ''' completion runs through the dialog's message loop.
    ''' </summary>
    Private Sub new_calendario_Click(sender As Object, e As EventArgs) Handles new_calendario.Click
        calendario_worker.RunWorkerAsync()

        frml.timer_act = True
        frml.ShowDialog()
    End Sub

    Private Sub calendario_worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles calendario_worker.RunWorkerCompleted
        ' The new form gets the company and user ids. It is disposed explicitly because a form
        ' shown with ShowDialog is not disposed when it closes.
        With New NuevoCalendario_form
            ._id_empresa = _id_empresa
            ._auth_id = _auth_id
            .ShowDialog()
            .Dispose()
        End With
    End Sub

End Class
