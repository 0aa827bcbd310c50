Imports MySqlConnector
''' <summary>
''' Ends an open horas_convenio period on the chosen date. Opened from the "Finalizar" column of
''' ReformaCalendarioDetalles; _finalizado is True only after Aceptar saved the date.
''' </summary>
Public Class ventanaFinalizarPeriodo
    Public _auth_id As String
    Public _id_hora_conv As String
    Public _finalizado As Boolean = False
    Private tool As New Tools
    Private err As New ControlErrores

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim bd As New BBDD
        Try
            If bd.isOpen = False Then
                bd.abrirConexion()
            End If
            Using cmd As New MySqlCommand("UPDATE horas_convenio SET f_fin = @f_fin WHERE id_hora_conv = @id_hora_conv", bd.conexion)
                ' .Date drops the picker's time, so f_fin is stored as the start of the chosen
                ' day.
                cmd.Parameters.AddWithValue("@f_fin", DateTimePicker1.Value.Date)
                cmd.Parameters.AddWithValue("@id_hora_conv", _id_hora_conv)
                cmd.ExecuteNonQuery()
            End Using
            bd.cerrarConexion()
            ' The log records the period id and the chosen date as yyyy-MM-dd.
            tool.log(_auth_id, "", "Info", "Finalizado el periodo " & _id_hora_conv & " el " & DateTimePicker1.Value.ToString("yyyy-MM-dd") & ".", "Modificación Calendario", True)
            _finalizado = True
            Me.Close()
        Catch myex As MySqlException
            ' On a database error the window stays open with _finalizado False, so another date
            ' can be tried or the window cancelled.
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Finalizar periodo.", Nothing, Nothing, myex.Number), MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Closes without saving; _finalizado keeps its False default.
        Me.Close()
    End Sub
End Class
