<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class LoginTests
    Implements IDisposable

    Public Sub New()
        Ui.Empezar()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.CerrarTodo()
    End Sub

    <Fact>
    Public Sub Sin_usuario_o_contrasena_muestra_Incompleted_Auth()
        Dim login As New auth_form()
        login.Show()
        Ui.Bombear()
        login.email.Text = "demo"
        login.password.Text = ""
        login.btn_autenticar.PerformClick()
        Assert.Equal("Error de autenticación, compruebe que todos los campos estan rellenos.", login.status.Text)
        login.email.Text = ""
        login.password.Text = "demopw"
        login.btn_autenticar.PerformClick()
        Assert.Equal("", login.password.Text)
        Assert.StartsWith("Error de autenticación", login.status.Text)
        Assert.True(login.Visible)
    End Sub
End Class
