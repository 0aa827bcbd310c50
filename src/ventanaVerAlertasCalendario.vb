''' <summary>
''' Caller fills the public fields before showing; only _centro_sel_title is used on load.
''' </summary>
Public Class ventanaVerAlertasCalendario
    Public _auth_id As String
    Public _id_empresa As String
    Public _id_centro_trabajo As String
    Public _centro_sel_title As String

    Private Sub ventanaVerAlertasCalendario_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        calendario_text.Text = _centro_sel_title

    End Sub
End Class
