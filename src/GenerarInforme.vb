Imports WinFormAnimation
Imports Org.BouncyCastle.Crypto.Tls

Partial Public Class GenerarInforme

    Private loader As New ventanaLoad
    Private fecha_inicio As String

    Private fecha_fin As String
    Private centros_id As ArrayList
    Private cc_id As ArrayList
    Private empleados_id As ArrayList
    Private asuntos_id As ArrayList
    Private opciones As ArrayList
    Private nombreFichero As String

    Private tool As New Tools
    Private _auth_id As String
    Private _id_empresa As String

    Private err As New ControlErrores
    Private f_fin_OLD As Double = 0
    Private f_alta_OLD As String = ""

    ''' <summary>
    ''' Cost centres (ccA) come before centres in the parameter list, the reverse of the field
    ''' order, so callers must pass them in this order.
    ''' </summary>
    Public Sub New(fecha_inicio As String, fecha_fin As String, ccA As ArrayList, centros_id As ArrayList, empleados_id As ArrayList, asuntos_id As ArrayList, opciones As ArrayList, nombreFichero As String, _auth_id As String, _id_empresa As String)
        Me.fecha_inicio = fecha_inicio
        Me.fecha_fin = fecha_fin
        ' The lists are stored by reference, not copied, so later changes made by the caller show
        ' up here.
        Me.centros_id = centros_id
        Me.cc_id = ccA
        Me.empleados_id = empleados_id
        Me.asuntos_id = asuntos_id
        Me.opciones = opciones
        Me.nombreFichero = nombreFichero
        Me._id_empresa = _id_empresa
        Me._auth_id = _auth_id
    End Sub

End Class
