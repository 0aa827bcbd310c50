''' <summary>
''' Lets the user end a contract history entry on a chosen date. The caller sets _id_hist_contrato
''' and _fecha before showing the form. Button1 closes the contract, its work-centre links and its
''' conditions on that date, then sets _finalizado. Button2 closes the form with _finalizado still
''' False.
''' </summary>
Public Class Ventana_FinalizarContrato
    Public _id_hist_contrato As String
    Public _fecha As String
    Public _finalizado As Boolean = False

    Private Sub Ventana_FinalizarContrato_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' _fecha is converted implicitly to a date, so it must be parseable date text or loading
        ' fails.
        DateTimePicker1.Value = _fecha
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim fecha As String = DateTimePicker1.Value.ToString("yyyy-MM-dd")

        finalizarContrato(_id_hist_contrato, fecha)

    End Sub

    Private Sub finalizarContrato(ByVal id_hist_contrato As String, ByVal fecha As String)

        Dim bd As New BBDD

        If bd.isOpen = False Then
            bd.abrirConexion()
        End If

        ' The date is quoted in the SQL but the id is not, so _id_hist_contrato must be numeric
        ' text.
        Dim consulta As String = "UPDATE historico_contratos SET f_baja = '" & fecha & "' WHERE id_historico_contrato = " & id_hist_contrato
        bd.manipuladorDatos(consulta)
        'centros_trabajo
        consulta = "UPDATE contratos_centros_trabajo SET f_fin = '" & fecha & "' WHERE id_historico_contrato = " & id_hist_contrato
        bd.manipuladorDatos(consulta)
        consulta = "UPDATE historico_contratos_condiciones SET f_fin_condicion = '" & fecha & "' WHERE id_historico_contrato = " & id_hist_contrato
        bd.manipuladorDatos(consulta)

        bd.cerrarConexion()
        ' This is set only after all three updates run, so the caller can tell confirm from
        ' cancel.
        _finalizado = True
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
