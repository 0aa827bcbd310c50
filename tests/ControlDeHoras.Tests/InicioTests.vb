''' <summary>The environment choice, the session start and Salir. Ids 300-399.</summary>
Public Class InicioTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test starts by bringing up
    ''' the UI with Ui.Empezar and then loading the data with Datos.Cargar, in that order.
    ''' </summary>
    Public Sub New()
        Ui.Empezar()
        Datos.Cargar()
    End Sub

    ''' <summary>
    ''' Entorno_form.entorno is shared, and the first test switches it to preproduction, which moves
    ''' where a new BBDD connects. Setting it back to Produccion before closing the windows keeps
    ''' the next test on production.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Entorno_form.entorno = Entorno_form.E_Entorno.Produccion
        Ui.CerrarTodo()
    End Sub

    ''' <summary>
    ''' Drives the environment dialog the way a user would: click the login window's environment
    ''' button, wait for Entorno_form, pick a radio button and accept.
    ''' </summary>
    Private Sub ElegirEntorno(login As auth_form, preproduccion As Boolean)
        Ui.Hacer(Sub() login.btn_entorno.PerformClick())
        Dim entorno As Entorno_form = Ui.Esperar(Of Entorno_form)()
        Ui.Hacer(Sub()
                     ' RadioButton2 selects preproduction and RadioButton1 selects production. The
                     ' first test checks this through the database name of a new BBDD connection.
                     If preproduccion Then entorno.RadioButton2.Checked = True Else entorno.RadioButton1.Checked = True
                     entorno.aceptar_entorno.PerformClick()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Preproduccion_lleva_las_lecturas_y_escrituras_a_Preproduccion_y_Produccion_a_intranet()
        Dim login As auth_form = Ui.En(Function() New auth_form())
        Ui.En(Sub() login.Show())
        ElegirEntorno(login, True)
        ' The {0} placeholder takes a schema name, so String.Format gives the same login-log count
        ' for "Preproduccion.log_picajes" and for "intranet.log_picajes".
        Dim sql As String = "SELECT COUNT(*) FROM {0}.log_picajes WHERE id_empleado = 1 AND mensaje LIKE '%demo ha iniciado sesión'"
        ' Both counts are taken before logging in, so the test can later demand exactly one more
        ' row in preproduction and no change in production.
        Dim preAntes As Long = Datos.Valor(String.Format(sql, "Preproduccion"))
        Dim prodAntes As Long = Datos.Valor(String.Format(sql, "intranet"))
        Ui.Hacer(Sub()
                     login.email.Text = "demo"
                     login.password.Text = "demopw"
                     login.btn_autenticar.PerformClick()
                 End Sub)
        Ui.Esperar(Of Inicio_form)()
        ' The log row can be written after Inicio_form appears, so the test polls until the
        ' preproduction count reaches preAntes + 1.
        Ui.EsperarA(Function() Datos.Valor(String.Format(sql, "Preproduccion")) = preAntes + 1)
        Assert.Equal("Preproduccion", New BBDD().conexion.Database)
        Assert.Equal(prodAntes, Datos.Valor(String.Format(sql, "intranet")))

        ' A second login window that picks production must switch new connections back to the
        ' intranet schema.
        Dim otro As auth_form = Ui.En(Function() New auth_form())
        Ui.En(Sub() otro.Show())
        ElegirEntorno(otro, False)
        Assert.Equal("intranet", New BBDD().conexion.Database)
    End Sub

    <Fact>
    Public Sub Un_empleado_sin_alertas_ni_empresa_recibe_los_estados_por_defecto_y_la_empresa_1()
        ' INSERT IGNORE leaves the row alone if employee 300 already exists, so the test can be
        ' run again. The row gets no company and no alert rows.
        Datos.Ejecutar("INSERT IGNORE INTO empleados (cod_empleado, nombre, apellidos, nombre_completo, is_activo_doraemon) VALUES (300, 'Eva', 'Nueva', 'NUEVA, EVA', 1)")
        ' Inicio_form is built directly with _auth_id 300, skipping the login, and is given an
        ' empty _idsModificar list.
        Dim inicio As Inicio_form = Ui.En(Function() New Inicio_form With {._auth_id = 300, ._idsModificar = New List(Of String)})
        Ui.En(Sub() inicio.Show())
        ' Polls the shared Inicio_form.miCnf until it holds alert "A" for employee 300 and the key
        ' "empresa1", which shows that the load wrote the defaults.
        Ui.EsperarA(Function() Inicio_form.miCnf.ContainsKey("A") AndAlso Inicio_form.miCnf("A")("id_empleado") = "300" AndAlso Inicio_form.miCnf.ContainsKey("empresa1"))
        Assert.Equal(1L, Datos.Valor("SELECT id_empresa FROM empleados_empresas_picajes WHERE id_empleado = 300"))
        ' One state row per defined alert: the count for employee 300 must equal the number of
        ' rows in alertas_picajes.
        Assert.Equal(Datos.Valor("SELECT COUNT(*) FROM alertas_picajes"), Datos.Valor("SELECT COUNT(*) FROM empleados_estados_alertas_picajes WHERE id_empleado = 300"))
        ' & "" turns the database value into a string so it can be compared with the string kept
        ' in miCnf.
        Assert.Equal(Datos.Valor("SELECT id_estado_alerta_defecto FROM alertas_picajes WHERE cod_alerta = 'A'") & "", Inicio_form.miCnf("A")("id_estado_alerta"))
        ' The menu opens once the load has finished.
        Ui.Listo()
        Ui.Abrir(Of FichaEmpleado_form)(inicio.ficha_empleado)
    End Sub

    <Fact>
    Public Sub Salir_registra_la_desconexion_y_cierra_el_programa()
        ' Only one "No" is queued, so the first Salir is declined and the window stays. The second
        ' click finds the queue empty and goes on to log out and close.
        Dim inicio As Inicio_form = Ui.Inicio(1)
        Dim antes As Long = Datos.Valor("SELECT COUNT(*) FROM log_picajes WHERE id_empleado = 1 AND mensaje = 'El usuario ha cerrado sesión'")
        Ui.Respuestas.Enqueue("No")
        Ui.En(Sub() inicio.salir.PerformClick())
        Assert.True(inicio.Visible)
        Ui.En(Sub() inicio.salir.PerformClick())
        ' Both clicks showed the same confirmation question.
        Assert.Equal({"Salir ordenadamente, ¿Desea desconectarse del sistema?", "Salir ordenadamente, ¿Desea desconectarse del sistema?"}, Ui.Mensajes)
        Ui.EsperarA(Function() Datos.Valor("SELECT COUNT(*) FROM log_picajes WHERE id_empleado = 1 AND mensaje = 'El usuario ha cerrado sesión'") = antes + 1)
        Ui.EsperarA(Function() Not inicio.Visible)
    End Sub
End Class
