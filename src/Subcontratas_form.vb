' Declares the controls and state fields of a designer-generated Windows Forms form whose class is
' split across partial files; the controls are declared WithEvents so that Handles clauses
' elsewhere in the class can attach event handlers to them, and the remaining fields hold ids, a
' date string and Hashtable lookups shared by the form's code.
Imports System.DirectoryServices.AccountManagement
Imports MySqlConnector
Imports System.Deployment.Application
Imports System.Security.Permissions.FileIOPermission

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Subcontratas_form
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend lets any code in the same assembly reach these controls directly.
    ''' </summary>
    Friend WithEvents Label58 As Label
    Friend WithEvents cb_empresa As ComboBox
    Friend WithEvents grid_contratos_ett As DataGridView
    Friend WithEvents CheckBox6 As CheckBox
    Friend WithEvents tb_DirectoIndirecto As ComboBox
    Friend WithEvents lock_ett As Button
    Friend WithEvents lock_empresa As Button
    Friend WithEvents lock_f_baja As Button
    Friend WithEvents lock_f_alta As Button
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents Label60 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents Label59 As Label
    Friend WithEvents Lista_categorias As ListBox
    Friend WithEvents tb_categorias As TextBox
    Friend WithEvents lb_categoria_empleado As Label
    Friend WithEvents Condiciones_etts_comision_ett As Button
    Friend WithEvents TextBox11 As TextBox
    Friend WithEvents Label35 As Label
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents Label34 As Label
    Friend WithEvents TextBox9 As TextBox
    Friend WithEvents Label33 As Label
    Friend WithEvents tb_categorias_portugal As TextBox
    Friend WithEvents Lista_categorias_portugal As ListBox
    Friend WithEvents Panel8 As Panel
    Friend WithEvents bt_incidencias_personal As Button
    Friend WithEvents Panel7 As Panel
    Friend WithEvents bt_preciohora_personal As Button
    Friend WithEvents Panel9 As Panel
    Friend WithEvents TabPage_certificar As TabPage
    Friend WithEvents tlp_certificar As TableLayoutPanel

    ''' <summary>
    ''' These are Public so that code outside the form can read or assign them, while the
    ''' class-level Dim fields below are Private.
    ''' </summary>
    Public _auth_id As Long
    Public _miCnf As Hashtable

    Public _id_empresa As String

    ''' <summary>
    ''' None of these Hashtables is created here, so each stays Nothing until assigned, and any
    ''' lookup made before then throws a NullReferenceException.
    ''' </summary>
    Dim subcontratas_ids As Hashtable

    ''' <summary>
    ''' This is 0 until the form's code assigns it.
    ''' </summary>
    Dim id_empresa_solvirel As Integer

    Dim CodigoCuentascotizacion_ids As Hashtable

    Dim Centroscotizacion_ids As Hashtable

    Dim asuntos_ids As Hashtable


    Dim pedidos_ids As Hashtable

    Dim categorias_ids As Hashtable

    Dim categoriasPortugal_ids As Hashtable

    Dim pedidos_empleados_ids As Hashtable

    Dim proveedores_ids As Hashtable

    Dim Etts_ids As Hashtable

    Dim Empleados_ids As Hashtable

    ''' <summary>
    ''' This is Nothing until assigned, so string operations on it need a prior assignment.
    ''' </summary>
    Dim fechaSelect As String

    Dim idsEtts_centro_cotiz As Hashtable


End Class
