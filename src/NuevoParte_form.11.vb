Imports MySqlConnector
Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    Private Sub asunto_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles asunto.TextChanged
        subasunto.Text = ""
        lista_subasuntos.Items.Clear()
        lista_subasuntos.Hide()
        ' Filtering needs at least two characters; with fewer, the related fields are cleared
        ' through limpiarCamposAsuntosRelacionados.
        If sender.Text.ToString.Count > 1 Then
            Dim palabras = asunto.Text.ToLower.Split(" ")

            Dim EncontradosArr As String()
            lista_asuntos.Items.Clear()

            EncontradosArr = todosAsuntos.ToArray

            For Each palabra In palabras
                ' Each non-empty word must appear, ignoring case, in a surviving entry, so "ma re"
                ' keeps only entries containing both "ma" and "re"; empty words from repeated
                ' spaces are skipped.
                If palabra <> "" Then EncontradosArr = EncontradosArr.Where(Function(s) s.ToLower.Contains(palabra)).Select(Function(s) s).ToArray
            Next

            ' A single match is selected and committed through lista_asuntos_Click, then the box
            ' is made read-only so further typing cannot restart the search.
            If EncontradosArr.Count = 1 Then
                lista_asuntos.Items.AddRange(EncontradosArr)
                lista_asuntos.SetSelected(0, True)
                lista_asuntos_Click(sender, e)
                lista_asuntos.Hide()
                asunto.ReadOnly = True
                asunto.BackColor = Color.White
            ElseIf EncontradosArr.Count = 0 Then
                ' With no match, the last typed character is removed and the caret moves to the
                ' end; setting Text raises TextChanged again, which filters the shorter text.
                asunto.Text = asunto.Text.Remove(asunto.Text.Length - 1)
                asunto.Select(asunto.Text.Length, 0)
            Else
                lista_asuntos.Items.AddRange(EncontradosArr)
                lista_asuntos.Show()
                lista_asuntos.BringToFront()
            End If

            ' The list is one row taller than its items and has at least two rows: 3 items give 4
            ' rows, and 0 items give 2.
            lista_asuntos.Height = lista_asuntos.ItemHeight * (Math.Max(lista_asuntos.Items.Count, 1) + 1)

        Else
            limpiarCamposAsuntosRelacionados()
        End If

    End Sub

    Private Sub new_subasunto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles new_subasunto.Click
        ' The typed text must be a key of asuntos_ids, because that entry's id_asunto_padre
        ' becomes the child's parent id.
        If asunto.Text <> "" And asuntos_ids.ContainsKey(asunto.Text) Then
            Dim opc As New NuevoSubasunto_form
            opc._auth_id = _auth_id
            opc._id_empresa = _id_empresa
            opc._asuntoSel = asunto.Text
            opc._id_padre = asuntos_ids(asunto.Text)("id_asunto_padre")

            ' FormClosed fires before ShowDialog returns, so ChildFormClosed reads the dialog's
            ' results before Dispose.
            AddHandler opc.FormClosed, AddressOf ChildFormClosed
            opc.ShowDialog()
            opc.Dispose()

            asunto.Select()
        Else
            MsgBox("No has seleccionado el asunto", MsgBoxStyle.Exclamation, Nothing)
        End If

    End Sub

    Private Sub ChildFormClosed(ByVal sender As Object, ByVal e As EventArgs)
        ' sender is late-bound. The new sub-entry is stored under asunto, a dash and the created
        ' value, so "X" and "Y" give "X-Y", and that key becomes AsuntoSel.
        If Not IsNothing(sender._creado) Then
            todosAsuntos.Add(asunto.Text & "-" & sender._creado)
            asuntos_ids.Add(asunto.Text & "-" & sender._creado, sender._datos_creado)
            lista_asuntos.Items.Clear()
            lista_asuntos.Items.AddRange(todosAsuntos.ToArray)
            subasunto.Text = sender._creado
            lista_subasuntos.Items.Add(sender._creado)
            AsuntoSel = asunto.Text & "-" & sender._creado

        Else
            ' If nothing was created, subasunto falls back to "0" and AsuntoSel becomes the asunto
            ' text plus "-0".
            subasunto.Text = "0"
            AsuntoSel = asunto.Text + "-0"
        End If

        lista_subasuntos.Hide()

        sender._creado = ""
        sender._datos_creado = New Hashtable
    End Sub

    Private Sub ChildFormClosedAsunto(ByVal sender As Object, ByVal e As EventArgs)
        ' This is the same merge as ChildFormClosed, but the created value is a top-level entry
        ' stored under its own text, and subasunto is left unchanged.
        If Not IsNothing(sender._creado) Then
            todosAsuntos.Add(sender._creado)
            asuntos_ids.Add(sender._creado, sender._datos_creado)
            lista_asuntos.Items.Clear()
            lista_asuntos.Items.AddRange(todosAsuntos.ToArray)
            sender._creado = ""
            sender._datos_creado = New Hashtable
        End If

    End Sub

    Private Sub ver_total_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ver_total.Click
        ' And binds tighter than Or, so this condition holds whenever dia is filled and mes is
        ' empty, whatever ano holds.
        If dia.Text <> Nothing And mes.Text = Nothing And ano.Text = Nothing Or
            dia.Text <> Nothing And mes.Text = Nothing And ano.Text <> Nothing Then
            ' If ano is filled, only mes is requested; otherwise both mes and ano are.
            If mes.Text = Nothing And ano.Text <> Nothing Then
                MsgBox("Fecha incorrecta debes poner el mes", MsgBoxStyle.Exclamation, Nothing)
            Else
                MsgBox("Fecha incorrecta debes poner al menos el mes y el año", MsgBoxStyle.Exclamation, Nothing)
            End If
        Else
            ' The worker's completion shows the summary form on this thread, inside frml's loop.
            resumen_worker.RunWorkerAsync()
            frml.timer_act = True
            frml.ShowDialog()
        End If
    End Sub

    Private Sub resumen_worker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles resumen_worker.RunWorkerCompleted
        Dim resumen = New ResumenMensual_form
        resumen.miCnf = _miCnf
        resumen._id_empresa = _id_empresa
        ' Blank date fields become "0", and a blank empleados, asunto or responsable becomes 0;
        ' filled ones are replaced by ids from the lookup tables.
        If ano.Text = "" Then resumen._ano = "0" Else resumen._ano = ano.Text
        If mes.Text = "" Then resumen._mes = "0" Else resumen._mes = mes.Text
        If dia.Text = "" Then resumen._dia = "0" Else resumen._dia = dia.Text
        If empleados.Text = "" Then resumen._emple = 0 Else resumen._emple = empleados_ids(empleados.Text)("cod_empleado")
        ' The id comes from the AsuntoSel key, not from asunto.Text, so it reflects the last
        ' subasunto chosen.
        If asunto.Text <> "" Then resumen._asuntoV = asuntos_ids(AsuntoSel)("id_subasunto") Else resumen._asuntoV = 0
        If responsable.Text <> "" Then resumen._responsable = empleados_ids(responsable.Text)("cod_empleado") Else resumen._responsable = 0
        resumen._pdte = pendiente_rev.Checked
        resumen._auth = _auth_id
        ' dia is passed as the control itself, not as its text.
        resumen._diaObj = dia

        resumen.ShowDialog()
        resumen.Dispose()
    End Sub

    Private Sub h_normales_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles h_compensado.KeyPress, h_extra_fest_mant.KeyPress, h_extra_noct_mant.KeyPress, h_extras_mantenimiento.KeyPress, h_extras_nocturnas.KeyPress, h_extras.KeyPress, h_festivos.KeyPress, h_normales.KeyPress, h_medico.KeyPress, h_noct.KeyPress, h_permNoRet.KeyPress, h_permRet.KeyPress, h_sindicales.KeyPress, h_sanciones.KeyPress, h_vacaciones.KeyPress, h_altaPrev.KeyPress, h_huelga.KeyPress, h_incapac.KeyPress, h_faltaInjust.KeyPress
        ' In every hours field, a typed period is entered as a comma.
        If e.KeyChar = "."c Then
            e.KeyChar = ","c
        End If
    End Sub

    Private Sub lock_asunto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lock_asunto.Click

        ' asunto and subasunto are enabled or disabled together, and the padlock image shows
        ' closed while they are disabled.
        If asunto.Enabled = True Then
            asunto.Enabled = False
            subasunto.Enabled = False
            lock_asunto.Image = My.Resources.candadoCerrado
        Else
            asunto.Enabled = True
            subasunto.Enabled = True
            lock_asunto.Image = My.Resources.candadoAbierto
        End If


    End Sub

End Class
