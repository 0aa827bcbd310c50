''' <summary>
''' Dialog for picking production or development, with the choice kept in the shared field entorno,
''' so it outlives each instance and any code can read it.
''' </summary>
Public Class Entorno_form

    Public Shared _auth As String
    ''' <summary>
    ''' Starts as Produccion (0) until the development button is checked.
    ''' </summary>
    Public Shared entorno As Integer = E_Entorno.Produccion
    Public Enum E_Entorno
        Produccion = 0
        Desarrollo = 1
    End Enum
    Private Sub Entorno_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Tools As New Tools
        Tools.CenterForm(Me, Me.ParentForm)

        If entorno = E_Entorno.Desarrollo Then
            RadioButton2.Checked = True
        Else
            RadioButton1.Checked = True
        End If

        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Only RadioButton2 is watched; with two exclusive buttons, clearing it means production was
    ''' picked.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            entorno = E_Entorno.Desarrollo
        Else
            entorno = E_Entorno.Produccion
        End If

    End Sub

    Private Sub aceptar_entorno_Click(sender As Object, e As EventArgs) Handles aceptar_entorno.Click
        Me.Close()

    End Sub

    Private Sub Entorno_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        ' Enter's character code 13 equals Keys.Enter, so Enter presses are marked handled.
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
        End If
    End Sub
End Class
