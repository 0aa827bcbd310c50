''' <summary>
''' Lets the user pick one delegation: the caller binds a table with CargarValores, shows the form
''' modally, then reads IdSeleccionado after an OK result, which Aceptar returns only once a row is
''' selected.
''' </summary>
Public Class FrmInputCombo

    Public Sub CargarValores(dt As DataTable)
        cmbValores.DataSource = dt
        cmbValores.DisplayMember = "delegacion"
        cmbValores.ValueMember = "id_delegacion"

    End Sub

    ' Propiedad para acceder al ID seleccionado
    Public ReadOnly Property IdSeleccionado As Integer
        Get
            ' Converts the id_delegacion value of the selected row.
            Return CInt(cmbValores.SelectedValue)
        End Get
    End Property

    Private Sub FrmInputCombo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' DropDownList blocks typed text, so a selection must be one of the bound rows.
        cmbValores.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        If cmbValores.SelectedIndex < 0 Then
            MessageBox.Show("Seleccione un valor.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
