''' <summary>
''' Resumen Picajes: the entries that match the filters of the Partes window.
''' </summary>
Public Class ResumenMensual_form
    Inherits System.Windows.Forms.Form
    Public miCnf As Hashtable
    Public _id_empresa As String
    Public _ano, _mes, _dia As String
    Public _emple, _asuntoV, _responsable As Object
    Public _pdte As Boolean
    Public _auth As Long
    Public _diaObj As NumericUpDown
    Private tool As New Tools

    Private Sub ResumenMensual_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        tool.cerrarLoad()
    End Sub
End Class
