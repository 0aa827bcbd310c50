Namespace My
    ' The login window starts the program.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ControlDeHoras.auth_form
        End Sub
    End Class
End Namespace
