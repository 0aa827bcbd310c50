''' <summary>
''' The hour boxes of Partes. The program empties an hour box by setting its Text to "". Windows'
''' NumericUpDown leaves an emptied box empty, with its value, until the value changes; Mono's writes
''' the value back at once ("0,00"). This box keeps the empty text as Windows does.
''' </summary>
Public Class CampoHoras
    Inherits NumericUpDown

    Private valorCambiado As Boolean

    Protected Overrides Sub OnValueChanged(e As EventArgs)
        valorCambiado = True
        MyBase.OnValueChanged(e)
    End Sub

    Protected Overrides Sub UpdateEditText()
        If Text = "" AndAlso Not valorCambiado Then
            UserEdit = False
        Else
            valorCambiado = False
            MyBase.UpdateEditText()
        End If
    End Sub
End Class
