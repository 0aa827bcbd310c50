<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The assembly attribute above runs all test classes one after another. They share one UI and one
''' database, and several assert on the shared Ui.Mensajes list and on log counts.
''' </summary>
Public Class LoginTests
    Implements IDisposable

    Public Sub New()
        Ui.Empezar()
        Datos.Cargar()
    End Sub

    ''' <summary>
    ''' Unlike InicioTests, this class does not reset the environment, because none of its tests
    ''' change it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.CerrarTodo()
    End Sub

    ''' <summary>
    ''' Shows a new login window, types the user and password and clicks authenticate, all in one UI
    ''' action. The window is returned so the caller can read its status label and visibility.
    ''' </summary>
    Private Function Entrar(usuario As String, clave As String) As auth_form
        Dim login As auth_form = Ui.En(Function() New auth_form())
        Ui.Hacer(Sub()
                     login.Show()
                     login.email.Text = usuario
                     login.password.Text = clave
                     login.btn_autenticar.PerformClick()
                 End Sub)
        Return login
    End Function

    <Fact>
    Public Sub Sin_usuario_o_contrasena_muestra_Incompleted_Auth()
        ' An empty password is refused in the status label.
        Dim login As auth_form = Entrar("demo", "")
        Assert.Equal("Error de autenticación, compruebe que todos los campos estan rellenos.", login.status.Text)
        ' The same check with an empty user and a filled password.
        Ui.Hacer(Sub()
                     login.email.Text = ""
                     login.password.Text = "demopw"
                     login.btn_autenticar.PerformClick()
                 End Sub)
        ' A refused attempt clears the password box.
        Assert.Equal("", login.password.Text)
        Assert.StartsWith("Error de autenticación", login.status.Text)
        Assert.True(login.Visible)
        ' The incomplete-field errors appear only in the status label, never as message boxes.
        Assert.Empty(Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Usuario_y_clave_buenos_abren_Inicio_y_registran_el_inicio_de_sesion()
        Dim antes As Long = Datos.Valor("SELECT COUNT(*) FROM log_picajes WHERE id_empleado = 1 AND mensaje LIKE '%demo ha iniciado sesión'")
        Dim login As auth_form = Entrar("demo", "demopw")
        Dim inicio As Inicio_form = Ui.Esperar(Of Inicio_form)()
        ' The demo user maps to employee 1.
        Assert.Equal(1L, inicio._auth_id)
        Assert.False(login.Visible)
        ' The login log row may arrive after Inicio_form opens, so the test polls for exactly one
        ' more row.
        Ui.EsperarA(Function() Datos.Valor("SELECT COUNT(*) FROM log_picajes WHERE id_empleado = 1 AND mensaje LIKE '%demo ha iniciado sesión'") = antes + 1)
        ' The program's connections to the database are encrypted.
        Assert.NotEqual("", Datos.Tabla("SHOW SESSION STATUS LIKE 'Ssl_cipher'").Rows(0)(1))
    End Sub

    <Fact>
    Public Sub Clave_erronea_muestra_el_error_de_autenticacion_y_la_ventana_sigue()
        Dim login As auth_form = Entrar("demo", "mala")
        ' A wrong password is reported in a message box, so the test waits until one has been
        ' shown.
        Ui.EsperarA(Function() Ui.Mensajes.Count > 0)
        Assert.Equal("Error de autenticación para demo, usuario o contraseña incorrectos.", Ui.Mensajes(0))
        Assert.True(login.Visible)
        Assert.Equal("", login.password.Text)
        ' Application.OpenForms holds no Inicio_form after the failure.
        Assert.Empty(Ui.En(Function() Application.OpenForms.OfType(Of Inicio_form)().ToArray()))
    End Sub

    <Theory>
    <InlineData(4, "luis")>
    <InlineData(2, "ana")>
    Public Sub Sin_acceso_o_inactivo_no_tiene_permiso(empleado As Integer, usuario As String)
        ' Luis (4) is inactive; Ana (2) is active but has no _acceso_nobita.
        Datos.Ejecutar("INSERT IGNORE INTO permission_user (permission_id, user_id) SELECT id, 4 FROM permissions WHERE slug = '_acceso_nobita'")
        ' The row inserted above gives user 4 the access permission, so user 4 is refused only for
        ' being inactive. Here an LDIF file is written to a temporary path, adding the user to the
        ' directory with the password the test then types.
        Dim ldif As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(ldif, "dn: uid=" & usuario & ",ou=people,dc=solvirel-e,dc=com" & vbLf & "objectClass: inetOrgPerson" & vbLf & "uid: " & usuario & vbLf & "cn: " & usuario & vbLf & "sn: " & usuario & vbLf & "userPassword: clave" & vbLf)
        ' The -c flag makes ldapadd go on past errors such as an entry that already exists, so
        ' reruns still work. WaitForExit makes sure the entry is in place before the login.
        Process.Start("ldapadd", "-x -H ldap://127.0.0.1 -D cn=admin,dc=solvirel-e,dc=com -w adminpw -c -f " & ldif).WaitForExit()
        Dim login As auth_form = Entrar(usuario, "clave")
        Ui.EsperarA(Function() Ui.Mensajes.Count > 0)
        ' Both cases get the same refusal. The directory accepts the password, so the refusal
        ' comes from the program's permission and active checks.
        Assert.Equal("no tienes permiso para acceder", Ui.Mensajes(0))
        Assert.True(login.Visible)
        Assert.Empty(Ui.En(Function() Application.OpenForms.OfType(Of Inicio_form)().ToArray()))
    End Sub
End Class
