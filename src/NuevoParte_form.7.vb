Imports System.DirectoryServices
Imports System.Threading
Imports MySqlConnector

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    Private Sub eleccion_empleado_worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles eleccion_empleado_worker.RunWorkerCompleted
        ' The columns are cleared before rebinding so the button column is not added again on
        ' every reload. Mono's grid keeps its first shown column when the columns go, and then fails
        ' to paint: the first visible cell takes it back to the left.
        If grid_picaje_dia.RowCount > 0 Then grid_picaje_dia.CurrentCell = grid_picaje_dia(1, 0)
        grid_picaje_dia.DataSource = Nothing
        grid_picaje_dia.Refresh()
        grid_picaje_dia.Columns.Clear()
        ' Only a successful run with a non-Nothing result is bound. On an error the grid stays
        ' empty with no columns, the hour check is skipped, and the total keeps its last colour.
        If e.Error Is Nothing AndAlso e.Result IsNot Nothing Then
            grid_picaje_dia.DataSource = e.Result
            ' The code below formats columns 0 to 6 of the bound data. The button column is
            ' appended after them, so it lands at index 7, and that column only gets a width.
            Dim cmdBtn1 As New DataGridViewButtonColumn
            cmdBtn1.Name = "acciones"
            cmdBtn1.HeaderText = ""
            cmdBtn1.Text = "Editar"
            cmdBtn1.UseColumnTextForButtonValue = True
            grid_picaje_dia.Columns.Add(cmdBtn1)

            ' Headers, widths and sorting are set only when there is at least one row. With an
            ' empty result the columns keep their default headers and the hour check does not run.
            If e.Result.Count > 0 Then
                ' Column 0 holds the row id that the cell click handler reads, so it is hidden but
                ' must stay first.
                grid_picaje_dia.Columns(0).Visible = False
                grid_picaje_dia.Columns(1).HeaderText = "Asunto"
                grid_picaje_dia.Columns(1).Width = 75
                grid_picaje_dia.Columns(1).SortMode = DataGridViewColumnSortMode.Automatic
                grid_picaje_dia.Columns(2).HeaderText = "Tipo Hora"
                grid_picaje_dia.Columns(2).Width = 85
                grid_picaje_dia.Columns(2).SortMode = DataGridViewColumnSortMode.Automatic
                grid_picaje_dia.Columns(3).HeaderText = "Horas"
                grid_picaje_dia.Columns(3).Width = 47
                grid_picaje_dia.Columns(3).SortMode = DataGridViewColumnSortMode.Automatic
                grid_picaje_dia.Columns(4).HeaderText = "Usuario Ult. Picada"
                grid_picaje_dia.Columns(4).Width = 210
                grid_picaje_dia.Columns(4).SortMode = DataGridViewColumnSortMode.Automatic
                grid_picaje_dia.Columns(5).HeaderText = "Fecha Ult. Picada"
                grid_picaje_dia.Columns(5).Width = 110
                grid_picaje_dia.Columns(5).SortMode = DataGridViewColumnSortMode.Automatic
                grid_picaje_dia.Columns(6).Visible = False
                grid_picaje_dia.Columns(7).Width = 50


                grid_picaje_dia.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                grid_picaje_dia.ColumnHeadersDefaultCellStyle.Font = New Font(grid_picaje_dia.Font.FontFamily, 7, FontStyle.Bold)

                ' The hour check takes lists of employees and dates. Here each list holds just the
                ' shown employee and the date string built in recalcularEmpleados.
                Dim empleadosAcomprobar As New List(Of String)
                empleadosAcomprobar.Add(empleados.Text)

                Dim fechasAcomprobar As New List(Of String)
                fechasAcomprobar.Add(fechaSelect)

                Dim validacionHoras As Integer = 0
                ' With no employees loaded the check is skipped and validacionHoras stays 0, which
                ' falls through to the black total below.
                If empleados_ids.Count > 0 Then
                    validacionHoras = comprobarHorasNormalesMax(empleadosAcomprobar, fechasAcomprobar, "0")
                End If

                ' A result of 2 means normal hours are under the minimum. Alert state 4 shows a
                ' critical box, 3 a plain box, and 2 tints the group 1 hour fields. All three
                ' paint the total red.
                If validacionHoras = 2 Then
                    Dim a = _miCnf("D")("id_estado_alerta")
                    If a = "4" Then
                        MsgBox(_miCnf("D")("alerta"), MsgBoxStyle.Critical)
                    ElseIf a = "3" Then
                        MsgBox(_miCnf("D")("alerta"))
                        'resaltar horas convencionales
                    ElseIf a = "2" Then
                        Dim elemento As DictionaryEntry
                        ' Each entry's value is read by key: "id_grupo" selects the group and
                        ' "campo" is the control whose background is tinted. Entries of other
                        ' groups are left untouched.
                        For Each elemento In camposHoras
                            If elemento.Value("id_grupo") = 1 Then
                                elemento.Value("campo").BackColor = Color.FromArgb(255, 204, 204)
                            End If
                        Next
                    End If
                    Me.total_convencionales.ForeColor = Color.Red
                Else
                    ' Any other result, including 0 from a skipped check, sets the total back to
                    ' black.
                    Me.total_convencionales.ForeColor = Color.Black
                End If

            End If

        End If
    End Sub

    Private Sub grid_picaje_dia_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_picaje_dia.CellClick
        ' Header clicks report -1 for the row or the column, so both are excluded before the grid
        ' is indexed.
        If e.ColumnIndex > -1 AndAlso e.RowIndex > -1 Then
            If grid_picaje_dia.Columns(e.ColumnIndex).Name = "acciones" Then
                Dim ids As New List(Of String)
                ' The id comes from the hidden column 0 of the clicked row.
                ids.Add(grid_picaje_dia.Rows(e.RowIndex).Cells(0).Value)
                If ids.Count > 0 Then
                    'abro ventana de edicion
                    Dim newParte As New NuevoParte_form
                    ' A fresh instance of this same form is opened with the ids to modify. It
                    ' shares this form's user, configuration and company, and its formResumen is
                    ' set to Nothing.
                    newParte._idsModificar = ids
                    newParte._auth_id = _auth_id
                    newParte._miCnf = _miCnf
                    newParte._id_empresa = _id_empresa
                    newParte.formResumen = Nothing
                    ' ShowDialog blocks until the editor closes. Dispose then frees it, because a
                    ' form shown modally is not disposed when it closes.
                    newParte.ShowDialog()
                    newParte.Dispose()
                Else
                    MsgBox("no has seleccionado ningún parte")
                End If
            End If
        End If
    End Sub

    Private Sub ano_ValueChanged(sender As Object, e As EventArgs) Handles ano.ValueChanged
        cerrarAsincronas()
        If Convert.ToInt32(sender.Value) < 2000 Then
            ano.Text = 2000
        End If
        ' And binds tighter than Or, so this reads as (divisible by 4 and not by 100) or divisible
        ' by 400. 2024 gives 29 days, 2100 gives 28 and 2000 gives 29. The day and month handlers
        ' read February's length from meses(2).
        If sender.Value Mod 4 = 0 And sender.Value Mod 100 <> 0 Or sender.Value Mod 400 = 0 Then 'bisiesto
            meses(2) = 29
        Else
            meses(2) = 28
        End If

        ' A BackgroundWorker cannot be started while busy, so it is cancelled and the loop waits
        ' for it to stop. The pumping matters: the worker's completion is posted to this thread,
        ' and without DoEvents IsBusy would never clear and the loop would hang.
        If festivo_worker.IsBusy Then
            festivo_worker.CancelAsync()
            Do While festivo_worker.IsBusy
                Application.DoEvents()
            Loop
            festivo_worker.RunWorkerAsync()
        Else
            festivo_worker.RunWorkerAsync()
        End If

        ' The employee worker gets the same cancel, wait and restart. Its DoWork checks
        ' cancellation only before starting, so a run already inside recalcularEmpleados is waited
        ' out in full, and its Invoke calls are served by the pumping.
        If recalcularEmpleados_worker.IsBusy Then
            recalcularEmpleados_worker.CancelAsync()
            Do While recalcularEmpleados_worker.IsBusy
                Application.DoEvents()
            Loop
            recalcularEmpleados_worker.RunWorkerAsync()
        Else
            recalcularEmpleados_worker.RunWorkerAsync()
        End If

        If responsable.Text <> "" Then
            ' Setting -1 clears the selected part before the parts list reloads for the new date.
            ' The parts worker runs only when a responsable is chosen.
            cod_parteSelect = -1
            If partes_worker.IsBusy Then
                partes_worker.CancelAsync()
                Do While partes_worker.IsBusy
                    Application.DoEvents()
                Loop
                partes_worker.RunWorkerAsync()
            Else
                partes_worker.RunWorkerAsync()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the employee worker's thread. It rebuilds fechaSelect from the boxes. It then either
    ''' reloads the employee list for that date or, when an employee is already chosen, checks that
    ''' employee's contract dates and drops the employees the contract update reports as changed.
    ''' Errors are logged and not rethrown.
    ''' </summary>
    Private Sub recalcularEmpleados()
        Dim empl_fbaja As String = ""
        Dim empl_falta As String = ""

        Dim empleadosCambiados As New ArrayList
        Dim cambio_contrato As Boolean
        Try


            ' The boxes are read on the window's thread, as Windows does for a worker: once ValueChanged
            ' has ended, they show the new date.
            Dim empleado_sel As String = ""
            Invoke(Sub()
                       empleado_sel = empleados.Text
                       If dia.Text <> "" And mes.Text <> "" And ano.Text <> "" Then
                           ' The month is not padded but the day is, so year 2024, month 3, day 5
                           ' gives "2024-3-05". Convert.ToDateTime parses this string further
                           ' down.
                           Me.fechaSelect = ano.Text & "-" & mes.Text & "-" & dia.Text.PadLeft(2, "0")
                       Else
                           Me.fechaSelect = Nothing
                       End If
                   End Sub)

            ' With no complete date the list is loaded for Nothing. The second argument is 0 when
            ' config E's alert state is 4 and 1 otherwise, the same choice made for a known date
            ' below.
            If IsNothing(Me.fechaSelect) Then
                If _miCnf("E")("id_estado_alerta") = 4 Then
                    Me.todosEmpleados = empl.getEmpleados(Me.fechaSelect, 0, False)
                Else
                    Me.todosEmpleados = empl.getEmpleados(Me.fechaSelect, 1, False)
                End If
                Me.empleados_ids = empl.getIds()
            Else
                cambio_contrato = False
                If empleado_sel <> "" Then
                    'si existe empleados.text y el empleado de la nueva fecha no es el mismo, ponerlo y refrescar horas
                    If empleados_ids(empleado_sel)("f_baja") <> "" Then
                        ' Stored dates are split on "/" as day, month, year and rejoined as
                        ' year-month-day. For example, "15/03/2024" becomes "2024-03-15", the same
                        ' order as fechaSelect.
                        empl_fbaja = empleados_ids(empleado_sel)("f_baja").split("/")(2) & "-" & empleados_ids(empleado_sel)("f_baja").split("/")(1) & "-" & empleados_ids(empleado_sel)("f_baja").split("/")(0)
                    Else
                        empl_fbaja = empleados_ids(empleado_sel)("f_baja")
                    End If
                    If empleados_ids(empleado_sel)("f_alta") <> "" Then
                        empl_falta = empleados_ids(empleado_sel)("f_alta").split("/")(2) & "-" & empleados_ids(empleado_sel)("f_alta").split("/")(1) & "-" & empleados_ids(empleado_sel)("f_alta").split("/")(0)
                    Else
                        empl_falta = empleados_ids(empleado_sel)("f_alta")
                    End If
                    ' The contract check runs only when a leave date exists. The selected date
                    ' counts as outside the contract when it falls after the leave date or before
                    ' the start date, e.g. 2024-07-01 against a leave date of 2024-06-30.
                    If empl_fbaja <> "" Then
                        Dim date1 As DateTime = Convert.ToDateTime(fechaSelect)
                        Dim date2 As DateTime = Convert.ToDateTime(empl_fbaja)
                        Dim date3 As DateTime = Convert.ToDateTime(empl_falta)
                        If (DateTime.Compare(date1, date2) > 0 Or DateTime.Compare(date1, date3) < 0) Then
                            ' actualizarContrato fills empleadosCambiados, which the loop below
                            ' uses for pruning. Its Boolean result decides whether the chosen
                            ' employee is cleared.
                            cambio_contrato = empl.actualizarContrato(Me.todosEmpleados, Me.empleados_ids, _miCnf("E")("id_estado_alerta"), fechaSelect, Me.empleados_ids(empleado_sel)("cod_empleado"), empleado_sel, empleadosCambiados)
                        End If
                    End If
                    If _miCnf("E")("id_estado_alerta") = 4 Then
                        empl.traerNuevos(Me.todosEmpleados, Me.empleados_ids, Me.fechaSelect)
                    End If
                    If empleadosCambiados.Count > 0 Then
                        For Each e As Object In empleadosCambiados
                            ' List entries read "(code) name", so the text is rebuilt from the
                            ' dictionary: code 12 and name X give "(12) X". This lookup needs the
                            ' key, so it must happen before Remove drops it.
                            If Me.todosEmpleados.IndexOf("(" & Me.empleados_ids(e)("cod_empleado") & ") " & e) > -1 Then
                                Me.todosEmpleados.RemoveAt(Me.todosEmpleados.IndexOf("(" & Me.empleados_ids(e)("cod_empleado") & ") " & e))
                            End If
                            Me.empleados_ids.Remove(e)
                        Next
                        empleadosCambiados.Clear()
                    End If
                    If cambio_contrato Then
                        ' The controls are changed on the window's thread. A locked employee box
                        ' is first unlocked through its own click handler, then the choice is
                        ' emptied, so the completion handler skips the refill.
                        Invoke(Sub()
                                   If Not empleados.Enabled Then
                                       lock_empleado_Click(lock_empleado, New EventArgs)
                                   End If
                                   empleados.Text = ""
                               End Sub)
                    End If
                Else
                    'si no existe empleados.text, ir a por las horas de la nueva fecha
                    If _miCnf("E")("id_estado_alerta") = 4 Then
                        Me.todosEmpleados = empl.getEmpleados(Me.fechaSelect, 0, False)
                    Else
                        Me.todosEmpleados = empl.getEmpleados(Me.fechaSelect, 1, False)
                    End If
                    Me.empleados_ids = empl.getIds()
                End If
            End If

        Catch my As MySqlException
            ' MySQL errors are logged with their error number and other exceptions with 0. Neither
            ' is rethrown, so RunWorkerCompleted sees no error from this method.
            err.getError(Me._auth_id, Nothing, "MySqlException", my.Message, "Recalcular Empleados", Nothing, Nothing, my.Number)
        Catch ex As Exception
            err.getError(Me._auth_id, Nothing, "Exception", ex.Message, "Recalcular Empleados", Nothing, Nothing, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the month, year and day consistent when the month box steps past its ends, then
    ''' restarts the workers as the year handler does.
    ''' </summary>
    Private Sub mes_ValueChanged(sender As Object, e As EventArgs) Handles mes.ValueChanged
        Dim n As NumericUpDown = CType(sender, NumericUpDown)
        cerrarAsincronas()
        If dia.Text <> "" And mes.Text <> "" Then
            ' The box's text is taken as the value before the change. Text above Value means the
            ' month went down; otherwise it went up.
            If Convert.ToInt32(n.Text) > n.Value Then
                ' Stepping down from January reaches 0. That wraps to December of the previous
                ' year, and the day is cut to December's length.
                If (Int32.Parse(n.Value) = 0) Then
                    mes.Text = 12
                    ano.Text = Int32.Parse(ano.Text) - 1
                    If Int32.Parse(dia.Text) > meses(Int32.Parse(mes.Text)) Then
                        dia.Text = meses(Int32.Parse(mes.Text))
                    End If
                ElseIf Int32.Parse(dia.Text) > meses(Int32.Parse(n.Value)) Then
                    ' Moving into a shorter month cuts the day to that month's last day: going
                    ' from May 31 down to April gives 30.
                    dia.Text = meses(Int32.Parse(n.Value))
                End If
            Else
                ' Stepping up from December reaches 13, which wraps to January of the next year.
                If Int32.Parse(n.Value) > 12 Then
                    mes.Text = 1
                    ano.Text = Int32.Parse(ano.Text) + 1
                    If Int32.Parse(dia.Text) > meses(Int32.Parse(mes.Text)) Then
                        dia.Text = meses(Int32.Parse(mes.Text))
                    End If
                ElseIf Int32.Parse(dia.Text) > meses(Int32.Parse(n.Value)) Then
                    ' Going up into a shorter month clamps the day too: January 31 up to February
                    ' gives 28 or 29, taken from meses.
                    dia.Text = meses(Int32.Parse(n.Value))
                End If
            End If

            If festivo_worker.IsBusy Then
                festivo_worker.CancelAsync()
                Do While festivo_worker.IsBusy
                    Application.DoEvents()
                Loop
                festivo_worker.RunWorkerAsync()
            Else
                festivo_worker.RunWorkerAsync()
            End If
        Else
            ' With the day empty only the wrap is done. No day is clamped, the holiday worker is
            ' not started, and the holiday text and flag are cleared.
            If n.Value = 13 Then
                mes.Text = "1"
                ano.Text = Int32.Parse(ano.Text) + 1
            ElseIf n.Value = 0 Then
                mes.Text = "12"
                ano.Text = Int32.Parse(ano.Text) - 1
            End If
            festivo.Text = ""
            is_festivo = 0
        End If
        If recalcularEmpleados_worker.IsBusy Then
            recalcularEmpleados_worker.CancelAsync()
            Do While recalcularEmpleados_worker.IsBusy
                Application.DoEvents()
            Loop
            recalcularEmpleados_worker.RunWorkerAsync()
        Else
            recalcularEmpleados_worker.RunWorkerAsync()
        End If

        If responsable.Text <> "" Then
            cod_parteSelect = -1
            If partes_worker.IsBusy Then
                partes_worker.CancelAsync()
                Do While partes_worker.IsBusy
                    Application.DoEvents()
                Loop
                partes_worker.RunWorkerAsync()
            Else
                partes_worker.RunWorkerAsync()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves the date by one day across month and year ends, reading month lengths from meses, then
    ''' restarts the workers.
    ''' </summary>
    Public Sub dia_ValueChanged(sender As Object, e As EventArgs) Handles dia.ValueChanged
        Dim n As NumericUpDown = CType(sender, NumericUpDown)
        cerrarAsincronas()
        If n.Text <> "" And mes.Text <> "" And ano.Text <> "" Then
            If Convert.ToInt32(n.Text) > n.Value Then
                ' Stepping below day 1 reaches 0. The month goes back one and the day becomes that
                ' month's last; from January it becomes December 31 of the previous year.
                If (Int32.Parse(n.Value) = 0) Then
                    mes.Text = Int32.Parse(mes.Text) - 1
                    If Int32.Parse(mes.Text) = 0 Then
                        ' mes is set to 12 before meses is read, so the day takes December's
                        ' length.
                        mes.Text = 12
                        dia.Text = meses(Int32.Parse(mes.Text))
                        ano.Text = Int32.Parse(ano.Text) - 1
                    Else
                        dia.Text = meses(Int32.Parse(mes.Text))
                    End If
                End If
            Else
                ' Past the month's last day the date rolls to the 1st of the next month: February
                ' 29, 2024 stepped up gives March 1. From December it becomes January 1 of the
                ' next year.
                If Int32.Parse(n.Value) > meses(Int32.Parse(mes.Text)) Then
                    dia.Text = 1
                    If Int32.Parse(mes.Text) = 12 Then
                        mes.Text = 1

                        ano.Text = Int32.Parse(ano.Text) + 1
                    Else
                        mes.Text = Int32.Parse(mes.Text) + 1
                    End If
                End If
            End If

            If festivo_worker.IsBusy Then
                festivo_worker.CancelAsync()
                Do While festivo_worker.IsBusy
                    Application.DoEvents()
                Loop
                festivo_worker.RunWorkerAsync()
            Else
                festivo_worker.RunWorkerAsync()
            End If

        Else
            If n.Text <> "" And mes.Text <> "" Then
                ' When only the year is empty, a value of 0 or 2 snaps to 1, and a value one away
                ' from the month's length snaps to that length. For April, 29 or 31 becomes 30.
                If (n.Value = 0 Or n.Value = 2) Then
                    n.Text = "1"
                ElseIf (n.Value = meses(Int32.Parse(mes.Text)) - 1 Or n.Value = meses(Int32.Parse(mes.Text)) + 1) Then
                    n.Text = meses(Int32.Parse(mes.Text))
                End If
            End If
            ' With no complete date the grid is emptied the same way as in the hours grid's
            ' completion handler, moving the current cell before unbinding.
            If grid_picaje_dia.RowCount > 0 Then grid_picaje_dia.CurrentCell = grid_picaje_dia(1, 0)
            grid_picaje_dia.DataSource = Nothing
            grid_picaje_dia.Refresh()
            festivo.Text = ""
            is_festivo = 0
        End If

        ' The employee worker restarts even with an incomplete date. recalcularEmpleados then
        ' loads the list for Nothing.
        If recalcularEmpleados_worker.IsBusy Then
            recalcularEmpleados_worker.CancelAsync()
            Do While recalcularEmpleados_worker.IsBusy
                Application.DoEvents()
            Loop
            recalcularEmpleados_worker.RunWorkerAsync()
        Else
            recalcularEmpleados_worker.RunWorkerAsync()
        End If


        If responsable.Text <> "" Then
            cod_parteSelect = -1
            If partes_worker.IsBusy Then
                partes_worker.CancelAsync()
                Do While partes_worker.IsBusy
                    Application.DoEvents()
                Loop
                partes_worker.RunWorkerAsync()
            Else
                partes_worker.RunWorkerAsync()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Cancellation is checked once, before any work starts. abrirAsincrona is called even on a
    ''' cancelled run.
    ''' </summary>
    Private Sub recalcularEmpleados_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles recalcularEmpleados_worker.DoWork
        abrirAsincrona()
        If recalcularEmpleados_worker.CancellationPending Then
            e.Cancel = True
        Else
            recalcularEmpleados()
        End If
    End Sub

    ''' <summary>
    ''' Runs on the window's thread after recalcularEmpleados. A cancelled run also arrives with no
    ''' error. An employee box emptied by a contract change skips the refill, and an empty
    ''' dictionary shows a message asking the user to pick the employee again.
    ''' </summary>
    Private Sub recalcularEmpleados_worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles recalcularEmpleados_worker.RunWorkerCompleted
        If e.Error Is Nothing AndAlso empleados.Text <> "" Then
            If empleados_ids.Count > 0 Then
                rellenarCampos()
            Else
                MsgBox("No se ha podido cargar la información del empleado seleccionado, vuelva a seleccionarlo.")
            End If
        End If
    End Sub


    Private Sub lista_autocomplete_KeyUp(sender As Object, e As KeyEventArgs) Handles lista_autocomplete.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' With nothing highlighted, Enter takes the first item, so the list must not be empty
            ' at this point.
            If lista_autocomplete.SelectedItem = Nothing Then
                lista_autocomplete.SelectedIndex = 0
            End If
            'aquí solo actúa cuando le das a la tecla intro
            empleados.Text = lista_autocomplete.SelectedItem.ToString
            ' The list is hidden once the choice is copied into the employee box, and
            ' elegirEmpleado then acts on that text.
            lista_autocomplete.Hide()
            'la función elegirEmpleado se va a ejecutar mediante un asynch, motivo: si se ejecuta a pelo, al no tener
            'un thread aparte, se congela el formulario
            elegirEmpleado()
        End If
    End Sub

End Class
