' Login window: both fields must be filled, then the pair is checked against the LDAP server named
' in the settings. Success starts the Tools timer, hands the employee id and an empty change list
' to a new Inicio_form and hides this form; failure only clears the password. Enter runs the same
' check, F1 and the help button open help page 0, and btn_entorno opens Entorno_form.
' InstallUpdateSyncWithInfo installs a ClickOnce update and restarts.
Imports System.ComponentModel
Public Class auth_form
    Dim frml = New ventanaLoad
    ' Holds the Tools whose timer replays the queued saves, so the timer lives as long as the session.
    Dim t As Tools
    Private Sub btn_autenticar_Click(sender As Object, e As EventArgs) Handles btn_autenticar.Click
        ' A fresh Tools is made on each attempt; only a successful one calls cargarTempo.
        t = New Tools
        Dim e_c As ControlErrores = New ControlErrores

        t.CenterForm(Me, Me.ParentForm)
        ' In VB a string compared with Nothing equals it when empty, so an empty email or password
        ' takes the Else branch.
        If Not email.Text = Nothing And Not password.Text = Nothing Then

            Dim auth As autenticarLDAP = New autenticarLDAP
            If (auth.autenticarUsuarioLDAP("LDAP://", My.Settings.servidor_ldap, email.Text, password.Text)) Then
                t.cargarTempo()
                Dim Inicio_form As Inicio_form = New Inicio_form()

                Inicio_form._auth_id = auth.id_empleado_auth 'Mandamos el valor del empleado cruce.
                Inicio_form._idsModificar = New List(Of String) 'Iniciamos la coleccion.
                Inicio_form.Show()
                Me.Hide()
            Else
                password.Text = ""
            End If
        Else
            password.Text = ""
            status.Text = e_c.getError(Nothing, Nothing, "Incompleted-Auth", Nothing, "Loging", Nothing, Nothing, 0)

        End If

    End Sub

    Private Sub auth_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim t As Tools = New Tools
        ' This is a shared setting: once this form loads, WinForms no longer throws when any
        ' control is touched from a thread other than the one that created it.
        Control.CheckForIllegalCrossThreadCalls = False
        t.CenterForm(Me, Me.ParentForm)
        ' The Windows user name prefills the email, so focus goes straight to the password.
        email.Text = Environment.UserName
        password.Select()
        status.Text = ""


    End Sub
    Private Sub auth_form_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' The KeyEventArgs is passed on as the click's EventArgs; the handler reads neither
            ' argument.
            btn_autenticar_Click(sender, e)

        End If
        If e.KeyCode = Keys.F1 Then
            Dim help = New VentanaAyuda()
            status.Text = ""
            help.indice = 0
            help.Show()
        End If
    End Sub

    Private Sub btn_entorno_Click(sender As Object, e As EventArgs) Handles btn_entorno.Click
        Dim ent = New Entorno_form()
        status.Text = ""
        ' _auth is shared, so the email set here stays visible to the new window and to any other
        ' code.
        Entorno_form._auth = email.Text
        ent.Show()
    End Sub

    ' Install Updates -----------------------------------------------------------------------
    Public Sub InstallUpdateSyncWithInfo()
        Dim info As System.Deployment.Application.UpdateCheckInfo = Nothing
        If (System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed) Then
            Dim ad As System.Deployment.Application.ApplicationDeployment = System.Deployment.Application.ApplicationDeployment.CurrentDeployment
            Try
                info = ad.CheckForDetailedUpdate()
            Catch dde As System.Deployment.Application.DeploymentDownloadException
                ' The application can't download the new
                ' version; do not install the update.
                Return
            Catch ioe As InvalidOperationException

                ' This will happen only if the application is not
                ' deployed; do not install the update.
                Return
            End Try

            ' info is set by this point, because both failures of the check return first.
            If (info.UpdateAvailable) Then
                Try
                    ad.Update()
                    ' Restart runs only after Update succeeds, so the new version is the one that
                    ' starts; a failed download keeps the current one running.
                    System.Windows.Forms.Application.Restart()
                Catch dde As System.Deployment.Application.DeploymentDownloadException

                    Return
                End Try
            End If

        End If
    End Sub
    ' ---------------------------------------------------------------------------------------------------------
    Private Sub auth_form_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles MyBase.HelpButtonClicked
        Dim help = New VentanaAyuda()
        help.indice = 0
        help.Show()
    End Sub

    Private Sub password_TextChanged(sender As Object, e As EventArgs) Handles password.TextChanged
        status.Text = ""
    End Sub

    Private Sub email_TextChanged(sender As Object, e As EventArgs) Handles email.TextChanged
        status.Text = ""
    End Sub

    Private Sub Aut_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Asc of Enter is 13, the value of Keys.Enter; marking it handled stops the Enter
        ' character from going further after KeyDown has run the login.
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
        End If
    End Sub

End Class
