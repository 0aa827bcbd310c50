Imports MySqlConnector
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class Subcontratas_form
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

    Public _idsModificar As New List(Of String)

    Private meses As New Hashtable

    Private todasSubcontratas As New List(Of String) ' Define la lista en la parte superior de tu formulario
    Private subcontrataSelect As String = ""

    Private tabla01 As New DataTable


    Private tabla02 As New DataTable

    Private todasCodigoCuentaCotizacion As New List(Of String)
    Private cccSelect As String = ""

    Private todasCentrosCotizacion As New List(Of String)
    Private centroscotizacionSelect As String = ""

    Private todosAsuntos As New List(Of String)

    Private todosPedidosAbiertos As New DataTable
    Private EmpleadosContrato As New DataTable

    Private todosPedidos As New List(Of String)
    Private pedidosSelect As String = ""

    Private todosCategorias As New List(Of String)
    Private CategoriasSelect As String = ""
    Private id_puestoSelect As String = ""

    Private todosCategoriasPortugal As New List(Of String)
    Private CategoriasPortugalSelect As String = ""

    Private todosPedidos_empleados As New List(Of String)
    Private pedidos_empleadosSelect As String = ""

    Dim subcontratas As Subcontratas

    Private todasEtts As New List(Of String)
    Private EttsSelect As String = ""

    Private todosEmpleados As New List(Of String)
    Private empleadosSelect As String = ""

    Private todasEtts_centro_cotiz As New List(Of String)

    Private modificar_documento As Integer = 0

    Private ruta_archivos As String = ""

    ''' <summary>
    ''' Every field initializer above runs before this body, so none of them can use the controls
    ''' that InitializeComponent creates. The Subcontratas instance is created on Load, once the
    ''' opener has set _id_empresa and _auth_id.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base class release its window handle and controls even if disposing
        ' the components throws.
        Try
            ' Components stays Nothing when the designer has added no components, so the check is
            ' needed before calling Dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
