''' <summary>The environment choice, the session start and Salir. Ids 300-399.</summary>
Public Class InicioTests
    Implements IDisposable

    Public Sub New()
        Ui.Empezar()
        Datos.Cargar()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Entorno_form.entorno = 0
        Ui.CerrarTodo()
    End Sub

    Private Sub ElegirEntorno(login As auth_form, preproduccion As Boolean)
        login.btn_entorno.PerformClick()
        Dim entorno As Entorno_form = Ui.Esperar(Of Entorno_form)()
        If preproduccion Then entorno.RadioButton2.Checked = True Else entorno.RadioButton1.Checked = True
        entorno.aceptar_entorno.PerformClick()
        Ui.Bombear()
    End Sub

    <Fact>
    Public Sub Preproduccion_lleva_las_lecturas_y_escrituras_a_Preproduccion_y_Produccion_a_intranet()
        Dim login As New auth_form()
        login.Show()
        ElegirEntorno(login, True)
        Dim sql As String = "SELECT COUNT(*) FROM {0}.log_picajes WHERE id_empleado = 1 AND mensaje LIKE '%demo ha iniciado sesión'"
        Dim preAntes As Long = Datos.Valor(String.Format(sql, "Preproduccion"))
        Dim prodAntes As Long = Datos.Valor(String.Format(sql, "intranet"))
        login.email.Text = "demo"
        login.password.Text = "demopw"
        login.btn_autenticar.PerformClick()
        Ui.Esperar(Of Inicio_form)()
        Ui.EsperarA(Function() Datos.Valor(String.Format(sql, "Preproduccion")) = preAntes + 1)
        Assert.Equal("Preproduccion", New BBDD().conexion.Database)
        Assert.Equal(prodAntes, Datos.Valor(String.Format(sql, "intranet")))

        Dim otro As New auth_form()
        otro.Show()
        ElegirEntorno(otro, False)
        Assert.Equal("intranet", New BBDD().conexion.Database)
    End Sub

    <Fact>
    Public Sub Un_empleado_sin_alertas_ni_empresa_recibe_los_estados_por_defecto_y_la_empresa_1()
        Datos.Ejecutar("INSERT IGNORE INTO empleados (cod_empleado, nombre, apellidos, nombre_completo, is_activo_doraemon) VALUES (300, 'Eva', 'Nueva', 'NUEVA, EVA', 1)")
        Dim inicio As New Inicio_form With {._auth_id = 300, ._idsModificar = New List(Of String)}
        inicio.Show()
        Ui.EsperarA(Function() Inicio_form.miCnf.ContainsKey("A") AndAlso Inicio_form.miCnf("A")("id_empleado") = "300" AndAlso Inicio_form.miCnf.ContainsKey("empresa1"))
        Assert.Equal(1L, Datos.Valor("SELECT id_empresa FROM empleados_empresas_picajes WHERE id_empleado = 300"))
        Assert.Equal(Datos.Valor("SELECT COUNT(*) FROM alertas_picajes"), Datos.Valor("SELECT COUNT(*) FROM empleados_estados_alertas_picajes WHERE id_empleado = 300"))
        Assert.Equal(Datos.Valor("SELECT id_estado_alerta_defecto FROM alertas_picajes WHERE cod_alerta = 'A'") & "", Inicio_form.miCnf("A")("id_estado_alerta"))
        ' The menu opens once the load has finished.
        Ui.EsperarA(Function()
                        inicio.ficha_empleado.PerformClick()
                        Return Application.OpenForms.OfType(Of FichaEmpleado_form)().Any()
                    End Function)
    End Sub

    <Fact>
    Public Sub Salir_registra_la_desconexion_y_cierra_el_programa()
        Dim inicio As New Inicio_form With {._auth_id = 1, ._idsModificar = New List(Of String)}
        inicio.Show()
        Ui.Bombear()
        Dim antes As Long = Datos.Valor("SELECT COUNT(*) FROM log_picajes WHERE id_empleado = 1 AND mensaje = 'El usuario ha cerrado sesión'")
        Ui.Respuestas.Enqueue("No")
        inicio.salir.PerformClick()
        Assert.True(inicio.Visible)
        inicio.salir.PerformClick()
        Assert.Equal({"Salir ordenadamente, ¿Desea desconectarse del sistema?", "Salir ordenadamente, ¿Desea desconectarse del sistema?"}, Ui.Mensajes)
        Ui.EsperarA(Function() Datos.Valor("SELECT COUNT(*) FROM log_picajes WHERE id_empleado = 1 AND mensaje = 'El usuario ha cerrado sesión'") = antes + 1)
        Ui.EsperarA(Function() Not inicio.Visible)
    End Sub
End Class
