' Runs the main menu form. On load it hides features the user lacks permission for and starts a
' background load of the user's alert and company settings. That load first creates missing
' default rows, then fills the shared miCnf table. Each menu button works only after the load has
' finished. It shows the loading window and opens the target form in a worker's completion
' handler, passing miCnf and the selected company.
Imports System.ComponentModel
Imports MySqlConnector

Public Class Inicio_form
    ''' <summary>
    ''' Shared by all instances. Each alert row is stored under its cod_alerta value, and each
    ''' company row under "empresa" followed by its id. Every entry is a Hashtable of string fields.
    ''' </summary>
    Public Shared miCnf As New Hashtable
    Public _auth_id As Long
    Public _idsModificar As List(Of String)
    ''' <summary>
    ''' Set only when a load ends with at least one entry in miCnf. Until then the menu buttons
    ''' refuse to open anything.
    ''' </summary>
    Private cargaCompletada As Boolean = False
    ''' <summary>
    ''' Declared as Object, so timer_act and ShowDialog are resolved at run time.
    ''' </summary>
    Public frml As Object = New ventanaLoad()
    Private tool As New Tools()
    ''' <summary>
    ''' Replaced by miConf with the id of a company row marked is_predeterminada = "1". If no row is
    ''' marked, it keeps this value or the one from an earlier load.
    ''' </summary>
    Public empresa_sel As String = "1"
    Private err As New ControlErrores
    Private permisos As New Hashtable


    Private Sub Inicio_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' This local Tools instance shadows the field of the same name, which the other methods
        ' use.
        Dim tool As Tools = New Tools()
        tool.CenterForm(Me, Me.ParentForm)

        ' Comprobación de permisos y ocultación de alguna funcionalidad del formulario
        permisos = tool.getPermisos(_auth_id)
        ' Permission names are matched against the hashtable's values, not its keys. The form
        ' height is set to match: 318 without the subcontractor button, 465 with it.
        If Not permisos.ContainsValue("_gestion_subcontratas") Then
            Me.Subcontratas.Visible = False
            sender.Size = New Size(590, 318)
        Else
            Me.Subcontratas.Visible = True
            sender.Size = New Size(590, 465)
        End If

        'Permite acceder a los controles desde otros hilos
        Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

        ' The settings load runs off the UI thread, and Load returns at once. The buttons stay
        ' locked until RunWorkerCompleted sets cargaCompletada.
        BackgroundWorker1.RunWorkerAsync()

    End Sub


    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' With no connection nothing is loaded, so miCnf stays empty and the completion handler
        ' starts the worker again.
        If tool.hayInternet Then
            getAlertas()
        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' getAlertas catches its own exceptions, so only errors thrown outside it reach this
        ' branch, for example from hayInternet.
        If Not e.Error Is Nothing Then
            tool.log(_auth_id, "", "Error", "Error al cargar la configuración inicial de alertas", e.Error.Message, True)
        Else
            ' A load that leaves miCnf empty starts the worker again. This repeats until at least
            ' one alert or company entry exists.
            If miCnf.Count > 0 Then
                ' Si ya todo está listo mostramos los botones
                cargaCompletada = True
            Else
                ' Si por algún  motivo no hay configuración inicial vuelvo a hacer el proceso
                BackgroundWorker1.RunWorkerAsync()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. The order matters: missing rows are inserted before miConf reads
    ''' the tables, so the new defaults are included. Errors are shown through Invoke so the message
    ''' box opens on the UI thread. After a failure, miCnf may be empty or partly filled.
    ''' </summary>
    Public Sub getAlertas()
        Try
            Dim faltanEstados As List(Of String) = New List(Of String)

            ' Comprobar si el empleado tiene alguna empresa asignada
            If Not comprobarSiFaltaEmpresa() Then
                meterEmpresaPorDefecto()
            End If

            ' Comprobar si tiene dadas de alta todas las alertas
            faltanEstados = comprobarSiFaltanAlertas()

            ' Limpia la configuración para no duplicar elementos
            miCnf.Clear()

            ' Si faltan alertas las meteo con el estado por defecto
            If faltanEstados.Count > 0 Then
                meterPorDefecto(faltanEstados)
            End If

            ' Recoge las alertas y las mete en la configuración 
            miConf()
        Catch mysqlEx As MySqlException
            Dim mensaje As String = err.getError(_auth_id, Nothing, "MySqlException", mysqlEx.Message, "Carga Alertas", Nothing, Nothing, mysqlEx.Number)
            Invoke(Sub() MsgBox(mensaje, MsgBoxStyle.Critical))
        Catch ex As Exception
            Dim mensaje As String = err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Alertas", Nothing, Nothing, 0)
            Invoke(Sub() MsgBox(mensaje, MsgBoxStyle.Critical))
        End Try
    End Sub

    Private Function comprobarSiFaltaEmpresa() As Boolean
        ' Returns True when at least one company row exists for the user, and False when the query
        ' returns none.
        comprobarSiFaltaEmpresa = False

        Dim bbdd As New BBDD

        If Not bbdd.isOpen() Then bbdd.abrirConexion()

        Dim sql = "SELECT e.id_empresa FROM empleados_empresas_picajes As e WHERE e.id_empleado = " & _auth_id

        Dim dts As MySqlDataReader = bbdd.consulta(sql)
        While dts.Read()
            comprobarSiFaltaEmpresa = True
        End While
        dts.Close()

        bbdd.cerrarConexion()
    End Function

    Private Function comprobarSiFaltanAlertas() As List(Of String)
        ' Returns, as strings, the ids of every alert that has no state row for this user yet. The
        ' list is empty when all alerts are configured.
        comprobarSiFaltanAlertas = New List(Of String)

        Dim bbdd As New BBDD

        If Not bbdd.isOpen() Then bbdd.abrirConexion()

        Dim sql = "SELECT ap.id_alerta_picaje FROM alertas_picajes As ap WHERE ap.id_alerta_picaje NOT IN " &
                    "(SELECT eea.id_alerta_picaje FROM empleados_estados_alertas_picajes AS eea WHERE eea.id_empleado = " & _auth_id & ")"

        Dim dts As MySqlDataReader = bbdd.consulta(sql)
        While dts.Read()
            comprobarSiFaltanAlertas.Add(dts("id_alerta_picaje") & "")
        End While
        dts.Close()

        bbdd.cerrarConexion()
    End Function

    ''' <summary>
    ''' Esta funcion mete en la variable de configuración todas las
    ''' alertas y empresas configuradas para el usuario
    ''' </summary>
    Private Sub miConf()
        Dim bbdd As New BBDD 

        If Not bbdd.isOpen() Then bbdd.abrirConexion()

         'Recibo las alertas del usuario desde la BBDD
         '-----------------------------------------------------
         Dim sql = "SELECT
	                            eap.id,
	                            eap.id_empleado,
	                            e.nombre_completo AS empleado,
	                            eap.id_alerta_picaje,
	                            ap.cod_alerta,
	                            ap.descripcion As alerta,
	                            eap.id_estado_alerta,
	                            ep.estado_picaje
                            FROM empleados_estados_alertas_picajes AS eap
                            LEFT JOIN alertas_picajes As ap ON ap.id_alerta_picaje = eap.id_alerta_picaje
                            LEFT JOIN estados_picajes AS ep ON ep.id_estado_picaje = eap.id_estado_alerta
                            LEFT JOIN empleados As e on e.cod_empleado = eap.id_empleado
                            WHERE e.cod_empleado = " & _auth_id & " ORDER BY ap.cod_alerta ASC"

        ' Each field is turned into a string with & "", so every value stored in the entry is a
        ' String.
        Dim dts As MySqlDataReader = bbdd.consulta(sql)
        While dts.read()
            Dim hash As New Hashtable
            hash.Add("id", dts("id") & "")
            hash.Add("id_empleado", dts("id_empleado") & "")
            hash.Add("empleado", dts("empleado") & "")
            hash.Add("id_alerta_picaje", dts("id_alerta_picaje") & "")
            hash.Add("cod_alerta", dts("cod_alerta") & "")
            hash.Add("alerta", dts("alerta") & "")
            hash.Add("id_estado_alerta", dts("id_estado_alerta") & "")
            hash.Add("estado_picaje", dts("estado_picaje") & "")


            ' Se agrega a miCnf
            miCnf.Add(dts("cod_alerta"), hash)
        End While
        dts.Close()

        ' The second query reuses the same open connection after the first reader is closed.
        sql = "SELECT
	                e.id_empresa,
	                e.empresa,
                    eep.is_predeterminada
                FROM empleados_empresas_picajes AS eep
                LEFT JOIN empresas As e ON e.id_empresa = eep.id_empresa
                WHERE eep.id_empleado = " & _auth_id

        dts = bbdd.consulta(Sql)

        While dts.read()
            Dim h_empresas As New Hashtable
            h_empresas.Add("id_empresa", dts("id_empresa") & "")
            h_empresas.Add("empresa", dts("empresa") & "")
            h_empresas.Add("is_predeterminada", dts("is_predeterminada") & "")

            miCnf.Add("empresa" & dts("id_empresa"), h_empresas)


            ' If several companies are marked as default, the last row read wins.
            If dts("is_predeterminada") = "1" Then empresa_sel = dts("id_empresa")


        End While


        dts.Close()
        bbdd.cerrarConexion()
    End Sub

    ''' <summary>
    ''' Only called with a non-empty list. The ids are joined into an IN list, so {"3","5"} gives
    ''' "IN(3,5)". One INSERT is built for each returned alert, using its id_estado_alerta_defecto.
    ''' The statements are joined with "; " and sent in a single manipuladorDatos call.
    ''' </summary>
    Private Sub meterPorDefecto(faltan As List(Of String))
        Dim bbdd As New BBDD

        If Not bbdd.isOpen() Then bbdd.abrirConexion()

        Dim alertas As String = String.Join(",", faltan)

        Dim sql = "SELECT * FROM alertas_picajes As ap WHERE id_alerta_picaje IN(" & alertas & ")"

        Dim dts As MySqlDataReader = bbdd.consulta(sql)
        Dim consulta As String = ""

        While dts.Read()
            consulta &= "INSERT INTO empleados_estados_alertas_picajes (id_empleado, id_alerta_picaje, id_estado_alerta, id_empleado_crea, fh_creacion, id_empleado_mod, fh_mod) VALUES (" & _auth_id & ", " & dts("id_alerta_picaje") & ", " & dts("id_estado_alerta_defecto") & ", NULL, NOW(), NULL, NULL); "
        End While

        dts.Close()

        bbdd.manipuladorDatos(consulta)
        bbdd.cerrarConexion()
    End Sub

    ''' <summary>
    ''' Links the user to company id 1. This matches the initial value of empresa_sel.
    ''' </summary>
    Private Sub meterEmpresaPorDefecto()
        Dim bbdd As New BBDD

        If Not bbdd.isOpen() Then bbdd.abrirConexion()

        Dim sql As String = "INSERT INTO empleados_empresas_picajes (id_empleado, id_empresa) VALUES (" & _auth_id & ", 1); "
        bbdd.manipuladorDatos(sql)
        bbdd.cerrarConexion()
    End Sub

    Private Sub partes_Click(sender As Object, e As EventArgs) Handles partes.Click
        If cargaCompletada Then
            ' Starts the worker before ShowDialog, because ShowDialog blocks this handler until
            ' the loading window closes. The worker's completion opens the window on this thread,
            ' inside the loading window's loop, and the window's Load closes the loading window.
            partes_worker.RunWorkerAsync()

            frml.timer_act = True
            frml.ShowDialog()
        Else
            MsgBox("No se han terminado de cargar las alertas y permisos, prueba de nuevo en unos segundos")
        End If
    End Sub
    ''' <summary>
    ''' Runs on the UI thread while the loading window's dialog loop is active. The new form
    ''' receives the user id, an empty id list, the shared miCnf and the selected company.
    ''' </summary>
    Private Sub partes_worker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles partes_worker.RunWorkerCompleted

        With New NuevoParte_form
            ._auth_id = _auth_id
            ._idsModificar = New List(Of String)
            ._miCnf = miCnf
            ._id_empresa = empresa_sel
            .ShowDialog()
            ' A closed dialog is disposed: under Mono the message boxes it showed stay owned by it, and their
            ' finalizers would lay it out on the GC's thread once its fonts are freed.
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Uses the same worker, loading-window and completion sequence as partes_Click.
    ''' </summary>
    Private Sub ficha_empleado_Click(sender As Object, e As EventArgs) Handles ficha_empleado.Click
        If cargaCompletada Then
            ficha_worker.RunWorkerAsync()

            frml.timer_act = True
            frml.ShowDialog()
        Else
            MsgBox("No se han terminado de cargar las alertas y permisos, prueba de nuevo en unos segundos")
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other forms, this one receives only the company and user id, not miCnf.
    ''' </summary>
    Private Sub ficha_worker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles ficha_worker.RunWorkerCompleted

        With New FichaEmpleado_form
            ._id_empresa = empresa_sel
            ._auth_id = _auth_id
            .ShowDialog()
        End With
    End Sub


    ''' <summary>
    ''' Uses the same worker-then-loading-window sequence as partes_Click.
    ''' </summary>
    Private Sub configuracion_Click(sender As Object, e As EventArgs) Handles configuracion.Click
        If cargaCompletada Then
            configuracion_worker.RunWorkerAsync()

            frml.timer_act = True
            frml.ShowDialog()
        Else
            MsgBox("No se han terminado de cargar las alertas y permisos, prueba de nuevo en unos segundos")
        End If
    End Sub
    ''' <summary>
    ''' Passes this form as _parent as well as miCnf and the selected company.
    ''' </summary>
    Private Sub configuracion_worker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles configuracion_worker.RunWorkerCompleted
        With New configuracion_form()
            ._auth_id = _auth_id
            ._miCnf = miCnf
            ._parent = Me
            ._id_empresa = empresa_sel
            .ShowDialog()

        End With
    End Sub

    ''' <summary>
    ''' The application exits only after a Yes to the first question. If errors are still queued for
    ''' insertion, it also needs a No to the second question. Each exit path writes a logout entry
    ''' before Application.ExitThread.
    ''' </summary>
    Private Sub salir_Click(sender As Object, e As EventArgs) Handles salir.Click
        Dim resp = MsgBox("Salir ordenadamente, ¿Desea desconectarse del sistema?", MsgBoxStyle.YesNo, "Desconectado")
        If resp = MsgBoxResult.Yes Then
            Dim tool As New Tools()
            If tool.getElementosArrayErrores > 0 Then
                resp = MsgBox("Hay consultar pendientes por insertar en el sistema, ¿Esperar a que se terminen de insertar?", MsgBoxStyle.YesNo, "Desconectado")
                ' Answering Yes here returns without exiting, so the session stays open.
                If resp = MsgBoxResult.No Then
                    tool.log(_auth_id, "", "Info", "El usuario ha cerrado sesión", "", False)
                    Application.ExitThread()
                End If
            Else
                tool.log(_auth_id, "", "Info", "El usuario ha cerrado sesión", "", False)
                Application.ExitThread()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same worker-then-loading-window sequence as partes_Click, opening the report
    ''' filters form.
    ''' </summary>
    Private Sub informes_Click(sender As Object, e As EventArgs) Handles informes.Click
        If cargaCompletada Then
            informes_worker.RunWorkerAsync()

            frml.timer_act = True
            frml.ShowDialog()
        Else
            MsgBox("No se han terminado de cargar las alertas y permisos, prueba de nuevo en unos segundos")
        End If

    End Sub

    Private Sub informes_worker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles informes_worker.RunWorkerCompleted
        With New Filtros_form()
            ._auth_id = _auth_id
            ._miCnf = miCnf
            ._id_empresa = empresa_sel
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Opens help page 1 as a modeless window. F1 in Inicio_form_KeyDown opens the same page.
    ''' </summary>
    Private Sub ayuda_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ayuda.LinkClicked
        With New VentanaAyuda
            .indice = 1
            .Show()
        End With
    End Sub

    Private Sub Inicio_form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            With New VentanaAyuda
                .indice = 1
                .Show()
            End With
        End If
    End Sub

    Private Sub Inicio_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Keys.Enter equals the carriage-return character code 13, so pressing Enter is marked
        ' handled here.
        If Asc(e.KeyChar) = Keys.Enter Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Opens the subcontractor form directly with the current miCnf and company. It does not go
    ''' through a worker or the loading window, and it disposes the form after the dialog closes.
    ''' </summary>
    Private Sub Subcontratas_Click(sender As Object, e As EventArgs) Handles Subcontratas.Click
        With New Subcontratas_form
            ._auth_id = _auth_id
            ._idsModificar = New List(Of String)
            ._miCnf = miCnf
            ._id_empresa = empresa_sel
            .ShowDialog()
            .Dispose()
        End With
    End Sub
End Class
