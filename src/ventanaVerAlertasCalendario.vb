''' <summary>
''' Caller fills the public fields before showing. The alerts of the centre's calendar for
''' _anyo_sel come from the checks of ReformaCalendarioDetalles.
''' </summary>
Public Class ventanaVerAlertasCalendario
    Public _auth_id As String
    Public _id_empresa As String
    Public _id_centro_trabajo As String
    Public _centro_sel_title As String
    Public _anyo_sel, _id_base As Integer

    Private Sub ventanaVerAlertasCalendario_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        calendario_text.Text = _centro_sel_title
        Using detalles As New ReformaCalendarioDetalles With {._auth_id = _auth_id, ._id_empresa = _id_empresa, ._centro_sel_id = _id_centro_trabajo, ._anyo_sel = _anyo_sel, ._id_base = _id_base}
            detalles.cargarAlertas(grid_alertas)
        End Using

    End Sub
End Class
