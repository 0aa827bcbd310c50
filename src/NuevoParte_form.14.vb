Option Explicit On



Imports MySqlConnector
Imports System.DirectoryServices


Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    Private Sub bloquearTiposHoras(ByVal id_centro_trabajo As String, ByVal tipos_horas_asunto As String(), ByVal festivo As Integer)
        'Busco que tipos de horas no son las permitidas en el Centro de Trabajo
        Dim miBD As New BBDD
        ' This stays "0" when the query fails or returns no row, so the enable-everything branch
        ' at the loop is never taken in that case.
        Dim str_permitidos As String = "0"

        'Primero, compruebo que el centro de trabajo permite el uso de todas las horas
        Try
            If Not miBD.isOpen() Then miBD.abrirConexion()

            Dim id_numerico As Long
            ' Only a parsed Long goes into the query text. An empty, missing or non-numeric centre
            ' id becomes 0.
            Dim qry As String = "SELECT 
                                        ct.permitir_todas_horas
                                FROM centros_trabajo AS ct 
                                WHERE ct.id_centro_trabajo = " & IIf(id_centro_trabajo = "" Or id_centro_trabajo = Nothing Or Not Long.TryParse(id_centro_trabajo, id_numerico), "0", id_numerico.ToString())

            Dim res = miBD.consulta(qry)

            While res.Read
                str_permitidos = res.Item("permitir_todas_horas")
            End While

            res.Close()
            miBD.cerrarConexion()

        Catch ex As MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Permite Horas", Nothing, Nothing, ex.Number)
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Permite Horas", Nothing, Nothing)
        End Try

        'Segundo, busco si el asunto permite el uso de todas las horas
        For Each entry As DictionaryEntry In camposHoras
            ' Both operands become numbers and are combined bit by bit. A centre value of "1" with
            ' festivo 1 gives 1, so every field is enabled. With festivo 0 the result is always 0,
            ' and the subject rules below apply.
            If (str_permitidos And festivo) <> 0 Then
                entry.Value("campo").Enabled = True
            Else
                'El día y el dia de la semana seleccionado no es festivo, puedo permitir todas las horas definidas en el asunto
                If tipos_horas_asunto.Count > 0 Then
                    'Si en el asunto no tenemos tipos de horas en concreto, puedo definir todos
                    'EXISTEN TIPOS DE HORAS EN EL ASUNTO
                    If Not tipos_horas_asunto.Contains(entry.Key) Then
                        ' A list holding only an empty string counts as no restriction from the
                        ' subject, so the field stays enabled.
                        If tipos_horas_asunto.Count = 1 And tipos_horas_asunto(0) = "" Then
                            'EXISTEN TIPOS DE HORAS EN EL ASUNTO, existe 1, pero es vacío. Habilitado
                            entry.Value("campo").Enabled = True
                        Else
                            'Para el que no esta, desactivo si está
                            'Uno o mas asunto
                            entry.Value("campo").Enabled = False
                            entry.Value("campo").Text = ""
                        End If
                    Else
                        entry.Value("campo").Enabled = True
                    End If

                    ' When the alert state is 1, the holiday rules for groups 1, 2, 4, 5 and 6 are
                    ' skipped and only the subject rules apply.
                    If _miCnf("A")("id_estado_alerta") <> 1 Then
                        ' Any non-zero festivo counts as a holiday here.
                        If festivo Then
                            'Es un festivo, deshabilito horas normales y extras
                            If entry.Value("id_grupo") = 1 Or entry.Value("id_grupo") = 2 Or entry.Value("id_grupo") = 4 Then
                                entry.Value("campo").Enabled = False
                                entry.Value("campo").Text = ""
                            End If
                        Else
                            'Si no es festivo, desactivo las fest oextr fest
                            If entry.Value("id_grupo") = 5 Or entry.Value("id_grupo") = 6 Then
                                entry.Value("campo").Enabled = False
                                entry.Value("campo").Text = ""
                            End If
                        End If
                    End If

                    'Quitar horas puestas en caso de que esten inhabilitadas
                    If Not entry.Value("campo").Enabled Then
                        ' The confirmation is asked only while existing records are being
                        ' modified. The box was emptied above and keeps its value: a value tells
                        ' that it held hours.
                        If _idsModificar.Count > 0 Then
                            If entry.Value("campo").Value <> 0 Then
                                'Aviso de que se van a quitar horas.
                                If MsgBox("Tienes horas cargadas en tipos de horas no permitidas. Si continuas se borraran. ¿Quieres continuar?", vbYesNo) = vbYes Then
                                    entry.Value("campo").Value = 0
                                    entry.Value("campo").Text = ""
                                Else
                                    'Se cancela la modificación. Revertir cambios en los campos que se modificaron
                                    RemoveHandler asunto.TextChanged, AddressOf asunto_TextChanged
                                    asunto.Text = asunto_old
                                    AddHandler asunto.TextChanged, AddressOf asunto_TextChanged

                                    'Permitir cambiar fecha solo si se permite acceso al asunto
                                    RemoveHandler dia.ValueChanged, AddressOf dia_ValueChanged
                                    RemoveHandler mes.ValueChanged, AddressOf mes_ValueChanged
                                    RemoveHandler ano.ValueChanged, AddressOf ano_ValueChanged

                                    ' fecha_old is read in year-month-day order: part 0 is the
                                    ' year, part 1 the month and part 2 the day.
                                    dia.Text = fecha_old.Split("-")(2)
                                    mes.Text = fecha_old.Split("-")(1)
                                    ano.Text = fecha_old.Split("-")(0)

                                    AddHandler dia.ValueChanged, AddressOf dia_ValueChanged
                                    AddHandler mes.ValueChanged, AddressOf mes_ValueChanged
                                    AddHandler ano.ValueChanged, AddressOf ano_ValueChanged

                                    ' The box keeps its hours, shown and editable, and nothing more is asked.
                                    entry.Value("campo").Enabled = True
                                    entry.Value("campo").Text = entry.Value("campo").Value
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Else
                    ' An empty subject list enables every hour type.
                    entry.Value("campo").Enabled = True
                End If

            End If

        Next


    End Sub


    Private Sub limpiar_empleados_Click(sender As Object, e As EventArgs) Handles limpiar_empleados.Click
        emple_select.Items.Clear()

        For i = 0 To listado_empleados.Items.Count - 1
            listado_empleados.SetItemCheckState(i, CheckState.Unchecked)
        Next
        ' Writing "0" makes total_empleados_TextChanged enable the single employee box again.
        total_empleados.Text = "0"
    End Sub
    Private Sub calendario_MouseClick(sender As Object, e As MouseEventArgs) Handles calendario.MouseClick
        If e.Button = MouseButtons.Left Then
            Dim date_diff As TimeSpan = calendario.SelectionEnd - calendario.SelectionStart
            ' The loop includes both ends of the range, so a single-day click (difference 0) still
            ' runs once.
            For j As Integer = 0 To CInt(date_diff.TotalDays)
                ' Clicking a date that is already listed removes it, so each click toggles the
                ' dates in the range.
                If listado_fechas.FindString(calendario.SelectionStart.AddDays(j).ToShortDateString) = -1 Then
                    'No hay fecha que añadir en el listBox... la añado.
                    calendario.BoldedDates.Add(DateTime.Parse(calendario.SelectionStart.AddDays(j).ToShortDateString))
                    listado_fechas.Items.Add(calendario.SelectionStart.AddDays(j).ToShortDateString)
                Else
                    'Como existe, lo borro
                    calendario.BoldedDates.Remove(DateTime.Parse(calendario.SelectionStart.AddDays(j).ToShortDateString))
                    listado_fechas.Items.Remove(calendario.SelectionStart.AddDays(j).ToShortDateString)
                End If
            Next
            ' The selection is cleared so the next click starts a new range.
            calendario.SelectionRanges.Clear()
            ' Setting the count fires total_fechas_TextChanged, which switches between multi-date
            ' and single-date entry.
            total_fechas.Text = listado_fechas.Items.Count
        End If

    End Sub

    Private Sub total_empleados_TextChanged(sender As Object, e As EventArgs) Handles total_empleados.TextChanged
        ' Both "" and "0" count as no employees selected.
        If total_empleados.Text <> "" And total_empleados.Text <> "0" Then
            Dim texto As String = "(" & total_empleados.Text & " items seleccionados)"

            info_empleados.Text = texto

            empleados.Text = ""
            empleados.Enabled = False
            lock_empleado.Visible = False
        Else
            info_empleados.Text = ""

            empleados.Text = ""
            empleados.Enabled = True
            lock_empleado.Visible = True
        End If
    End Sub
    Private Sub total_fechas_TextChanged(sender As Object, e As EventArgs) Handles total_fechas.TextChanged
        If total_fechas.Text <> "" And total_fechas.Text <> "0" Then
            dia.Text = ""
            dia.Enabled = False
            lock_day.Visible = False

            mes.Text = ""
            mes.Enabled = False
            lock_month.Visible = False

            ano.Text = ""
            ano.Enabled = False
            lock_year.Visible = False


            Dim texto As String = "(" & total_fechas.Text & " items seleccionados)"

            info_fechas.Text = texto
        Else
            ' With no dates listed, only the day is editable. Month and year stay disabled, with
            ' their lock buttons shown.
            inicializarFecha()
            dia.Enabled = True
            lock_day.Visible = True

            mes.Enabled = False
            lock_month.Visible = True

            ano.Enabled = False
            lock_year.Visible = True

            info_fechas.Text = ""
        End If
    End Sub

    'CONTROL DE INFORMACION

    '################################################################################################################
    '###### Worker Tipos de Horas ######
    Private Sub tipos_horas_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles tipos_horas_worker.DoWork
        Try
            Dim miBD As New BBDD

            If Not miBD.isOpen() Then
                miBD.abrirConexion()
            End If

            'Guardo los respectivos valores de los tipos de horas los guardo en el hashtable
            Dim qry As String = "SELECT
                                th.id_tipo_hora,
                                th.id_agrupacion_tipo_hora AS id_grupo,
                                th.campo_vista
                             FROM tipos_horas AS th"
            Dim res = miBD.consulta(qry)

            While res.Read()
                Dim campos As New Hashtable
                ' The search covers child containers. If no control carries that name, "campo" is
                ' Nothing.
                Dim campo_hora As NumericUpDown = Me.Controls.Find(res.Item("campo_vista"), True).FirstOrDefault
                campos.Add("campo", campo_hora)
                campos.Add("id_grupo", res.Item("id_grupo"))
                ' Keys are id_tipo_hora values, and each value holds the field control and its
                ' group id. A repeated id throws on Add and lands in the catch below.
                camposHoras.Add(res.Item("id_tipo_hora"), campos)
            End While

            res.Close()

            miBD.cerrarConexion()

        Catch ex As MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga Tipos Horas", Nothing, Nothing, ex.Number)
            Invoke(Sub() MsgBox("No se pueden cargar datos", vbCritical))
            Invoke(Sub() Me.Close())
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Tipos Horas", Nothing, Nothing)
            Invoke(Sub() MsgBox("No se pueden cargar datos", vbCritical))
            Invoke(Sub() Me.Close())
        End Try

    End Sub

    Private Sub tipos_horas_worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles tipos_horas_worker.RunWorkerCompleted
        If e.Error Is Nothing Then
            For Each entry As DictionaryEntry In camposHoras
                ' Every loaded hour field starts empty.
                entry.Value("campo").Text = ""
            Next
        End If
    End Sub
    '###### END Worker Tipos de Horas ######
    '################################################################################################################

    Private Sub campo_MouseUp(sender As Object, e As MouseEventArgs) Handles dia.MouseUp, ano.MouseUp, mes.MouseUp, notas.MouseUp, h_huelga.MouseUp, h_sanciones.MouseUp, h_noct.MouseUp, h_festivos.MouseUp, h_normales.MouseUp, h_extras.MouseUp, h_extras_nocturnas.MouseUp, h_extras_mantenimiento.MouseUp, h_extra_fest_mant.MouseUp, h_extra_noct_mant.MouseUp, h_vacaciones.MouseUp, h_incapac.MouseUp, h_permNoRet.MouseUp, h_permRet.MouseUp, h_sindicales.MouseUp, h_faltaInjust.MouseUp, h_altaPrev.MouseUp, h_medico.MouseUp, h_compensado.MouseUp
        ' sender is late bound, so every control in this list must expose a ReadOnly property.
        ' MouseUp: under Mono a click on a NumericUpDown's text raises no MouseClick on it.
        sender.ReadOnly = False
    End Sub

End Class
