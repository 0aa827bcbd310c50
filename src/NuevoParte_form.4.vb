Imports MySqlConnector
Imports System.Threading

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

#Disable Warning BC42105 ' La función no devuelve un valor en todas las vías de acceso del código
#Disable Warning BC42105 ' La función no devuelve un valor en todas las vías de acceso del código

    Private Sub NuevoParte_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
#Disable Warning BC42105 ' La función no devuelve un valor en todas las vías de acceso del código
            ' Permissions are read on the UI thread before any of the later workers are started.
            permisos = tool.getPermisos(_auth_id)
#Disable Warning BC42105 ' La función no devuelve un valor en todas las vías de acceso del código

            inicializarFecha()
            cargaInicial_worker.RunWorkerAsync()
            CheckForIllegalCrossThreadCalls = False

            ToolTip_block_dia.SetToolTip(lock_day, "Bloquear/Desbloquear (F2)")
            ToolTip_block_mes.SetToolTip(lock_month, "Bloquear/Desbloquear (F3)")
            ToolTip_block_ano.SetToolTip(lock_year, "Bloquear/Desbloquear (F4)")
            ToolTip_block_empleado.SetToolTip(lock_empleado, "Bloquear/Desbloquear (F5)")
            ToolTip_block_asunto.SetToolTip(lock_asunto, "Bloquear/Desbloquear (F6)")
            ToolTip_resumen.SetToolTip(ver_total, "Resumen Picajes")
            ToolTip_nuevo_asunto.SetToolTip(new_subasunto, "Nuevo Subasunto")
            ToolTip_guardar.SetToolTip(guardar, "Guardar (F12)")
            ToolTip_cancelar.SetToolTip(cancelar, "Cancelar (ESC)")
            ToolTip_guardar.SetToolTip(guardar_mult, "Guardar (F12)")
            ToolTip_cancelar.SetToolTip(cancel_mult, "Cancelar (ESC)")
            ToolTip_new_calendario.SetToolTip(new_calendario, "Nuevo calendario")
            ToolTip_limpiar_lista.SetToolTip(limpiar_empleados, "Limpiar listado empleados")
            ToolTip_limpiar_lista.SetToolTip(limpiar_horas, "Limpiar listado fechas")
            ToolTip_borrar_subasunto.SetToolTip(btn_borrar_subasunto, "Borrar subasunto")
            ToolTip_renombrar_subasunto.SetToolTip(bt_renombrar_subasunto, "Renombrar subasunto")
            ToolTip1_asignar_delegacion.SetToolTip(bt_asignar_delegacion, "Autorizar a picar en un subasunto concreto a una delegacion proxima")
            ToolTip_btn_subasuntoEmpl.SetToolTip(cargar_emple_subasunto, "Cargar empleados con 5 ultimos picajes en el subasunto seleccionado")
            ToolTip_todosSubasuntosEmpl.SetToolTip(cargar_emple_todos_subasuntos, "Cargar empleados con 5 ultimos picajes en todos los subasuntos del asunto seleccionado")

            empl = New Empleados(_id_empresa)
            asunt = New Asuntos(_id_empresa, _auth_id)
            cent = New Centros(_id_empresa, _auth_id)
            deleg = New Delegaciones(_id_empresa, _auth_id)

            tipos_horas_worker.RunWorkerAsync()

            ' The date key is read here, after inicializarFecha has filled the controls and before
            ' edit mode blanks them. The parts are not zero-padded, so 2024, 3 and 7 give
            ' "2024-3-7".
            fechaSelect = ano.Text & "-" & mes.Text & "-" & dia.Text
            cargaDatos_worker.RunWorkerAsync()

            ' _idsModificar must be set before the form loads. If it is Nothing, the resulting
            ' exception is caught below and the form closes.
            If _idsModificar.Count > 0 Then

                guardar.Text = " Mod (F12)"
                cod_parte.Enabled = True
                asunto.Enabled = True
                lock_asunto.Visible = False
                lock_asunto.Image = My.Resources.candadoAbierto
                empleados.Enabled = True
                lock_empleado.Visible = False
                ' The date fields are cleared so the date shown comes from the record loaded by
                ' cargarPicaje_work.
                dia.Text = ""
                mes.Text = ""
                ano.Text = ""
                mes.Enabled = True
                ano.Enabled = True
                ver_total.Visible = False
                TabPage_multiple.Enabled = False
                lock_day.Visible = False
                lock_month.Visible = False
                lock_year.Visible = False
                lock_empleado.Visible = False
                new_subasunto.Visible = True
                Importar.Visible = False
                btn_borrar_subasunto.Hide()

                ' Ids are joined and re-split, so an entry holding commas counts as several ids.
                ' The worker starts only when there is exactly one id in total, so it is started
                ' at most once; with several ids no record is loaded here.
                For Each id In String.Join(",", _idsModificar).Split(",")
                    If System.Linq.Enumerable.Count(String.Join(",", _idsModificar).Split(",")) = 1 Then
                        cargarPicaje_work.RunWorkerAsync(id)
                    End If
                Next
            Else
                ' RunWorkerAsync on a busy worker throws InvalidOperationException. So a running
                ' lookup is cancelled first, and messages are pumped until it stops, before it is
                ' started again. The wait ends only once the worker's handler stops after seeing
                ' CancellationPending.
                If ultimo_picaje_worker.IsBusy = True Then
                    ultimo_picaje_worker.CancelAsync()
                    While ultimo_picaje_worker.IsBusy
                        Application.DoEvents()
                    End While
                    ultimo_picaje_worker.RunWorkerAsync()

                Else
                    ultimo_picaje_worker.RunWorkerAsync()

                End If
            End If

            Timer1.Enabled = True
            Me.BringToFront()
            tool.cerrarLoad()
        Catch ex As MySqlException
            ' A MySQL failure is logged with its server error number, while other failures log 0.
            ' Either way the user is told and the form closes without finishing the load.
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga Inicial Partes", Nothing, Nothing, ex.Number)
            MsgBox("No se pueden cargar datos", MsgBoxStyle.Critical)
            Me.Close()
            Return
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Inicial Partes", Nothing, Nothing, 0)
            MsgBox("No se pueden cargar datos", MsgBoxStyle.Critical)
            Me.Close()
            Return
        End Try

    End Sub
#Disable Warning BC42105 ' La función no devuelve un valor en todas las vías de acceso del código

    ''' <summary>
    ''' This replaces any existing source without cancelling it, so cerrarAsincronas should run
    ''' first if an operation may still be pending.
    ''' </summary>
    Private Sub abrirAsincrona()
        cts = New CancellationTokenSource()
    End Sub
    ''' <summary>
    ''' This is safe to call when nothing is open. It cancels the pending operation and drops the
    ''' source, so a later abrirAsincrona starts fresh.
    ''' </summary>
    Private Sub cerrarAsincronas()
        If cts IsNot Nothing Then
            cts.Cancel()
        End If
        cts = Nothing
    End Sub
    ''' <summary>
    ''' This drops the source without signalling cancellation, for use once the operation has
    ''' already finished.
    ''' </summary>
    Private Sub liberarAsincrona()
        cts = Nothing
    End Sub

    ''' <summary>
    ''' This shows the count of pending error entries. It does nothing while the label or the
    ''' window does not exist, and any failure reading the count shows 0 rather than raising. It
    ''' runs on the timer's thread, so the label is written on the window's thread.
    ''' </summary>
    Private Sub estadoArrayError()

        If Not IsNothing(pdteError) AndAlso IsHandleCreated Then
            Dim texto As String
            Try
                texto = "Pendientes: " & tool.getElementosArrayErrores()
            Catch ex As Exception
                texto = "Pendientes: 0"
            End Try
            Try
                BeginInvoke(Sub() pdteError.Text = texto)
            Catch ex As Exception
            End Try
        End If

    End Sub
#Disable Warning BC42105 ' La función no devuelve un valor en todas las vías de acceso del código

End Class
