' Declares the controls and state of a Windows Forms form: text boxes paired with list boxes for
' pick-lists, numeric up-downs for a day, month and year and for hour counts, data grids, a
' checked list of entries, three background workers, a timer, status labels and tooltips. Each
' control is declared WithEvents, so event handlers can attach to it through Handles clauses. The
' imports bring PDF generation, mail, MySQL access, component and threading types into scope for
' the form's members.
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Net.Mail
Imports MySqlConnector
Imports System.ComponentModel
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

    Friend WithEvents lock_empleado As Button
    Friend WithEvents empleados As TextBox
    Friend WithEvents lista_autocomplete As ListBox
    ''' <summary>
    ''' The date is held as three separate numeric controls rather than one date value, so any
    ''' combined date must be assembled from dia, mes and ano.
    ''' </summary>
    Friend WithEvents dia As NumericUpDown
    Friend WithEvents ano As NumericUpDown
    Friend WithEvents mes As NumericUpDown
    Friend WithEvents ver_total As Button
    Friend WithEvents h_extras_nocturnas As NumericUpDown
    Friend WithEvents h_extras_mantenimiento As NumericUpDown
    Friend WithEvents l As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents d_i As TextBox
    Friend WithEvents asunto As TextBox
    Friend WithEvents lista_asuntos As ListBox
    Friend WithEvents h_extra_fest_mant As NumericUpDown
    Friend WithEvents Label20 As Label
    Friend WithEvents lock_asunto As Button
    Friend WithEvents Label23 As Label
    Friend WithEvents listado_fechas As ListBox
    ''' <summary>
    ''' A CheckedListBox keeps checked items apart from selected ones, so CheckedItems rather than
    ''' SelectedItems gives the entries that are ticked.
    ''' </summary>
    Friend WithEvents listado_empleados As CheckedListBox
    Friend WithEvents lista_centros As ListBox
    Friend WithEvents centro As TextBox
    Friend WithEvents total_fechas As TextBox
    Friend WithEvents Label25 As Label
    Friend WithEvents total_empleados As TextBox
    Friend WithEvents Label24 As Label
    Friend WithEvents cancel_mult As Button
    Friend WithEvents guardar_mult As Button
    Friend WithEvents limpiar_horas As Button
    Friend WithEvents Label26 As Label
    Friend WithEvents grid_picaje_dia As DataGridView
    Friend WithEvents Label27 As Label
    Friend WithEvents emple_select As ListBox
    Friend WithEvents cod_RRHH As TextBox
    Friend WithEvents Label28 As Label
    Friend WithEvents pendiente_rev As CheckBox
    Friend WithEvents empleado_mult As TextBox
    Friend WithEvents Label29 As Label
    Friend WithEvents Splitter1 As Splitter
    Friend WithEvents grupo_informacion As GroupBox
    Friend WithEvents tlf_responsable As Label
    Friend WithEvents responsable_asunto As Label
    Friend WithEvents nombre_asunto As Label
    Friend WithEvents tlf_empleado As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents grid_ult_picaje As DataGridView
    Friend WithEvents Label33 As Label
    Friend WithEvents porcentaje_jornada As TextBox
    Friend WithEvents jornada As Label
    ''' <summary>
    ''' DoWork handlers of these workers run on a thread-pool thread and must not touch controls
    ''' directly, while ProgressChanged and RunWorkerCompleted are raised on the UI thread when the
    ''' worker is started from it.
    ''' </summary>
    Friend WithEvents cargaInicial_worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents cargaDatos_worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents pdteError As Label
    Friend WithEvents nuevo_asunto As Button
    Friend WithEvents responsable As TextBox
    Friend WithEvents block_responsable As Button
    Friend WithEvents Label41 As Label
    Friend WithEvents lista_responsables As ListBox
    Friend WithEvents Label42 As Label
    Friend WithEvents grid_partes As DataGridView
    Friend WithEvents Label43 As Label
    Friend WithEvents cod_parte As ComboBox
    Friend WithEvents partes_worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents cargar_emple_todos_subasuntos As Button
    Friend WithEvents cargar_emple_subasunto As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ToolTip_btn_subasuntoEmpl As ToolTip
    Friend WithEvents ToolTip_todosSubasuntosEmpl As ToolTip
    Friend WithEvents h_huelga As NumericUpDown
    Friend WithEvents Label45 As Label
    Friend WithEvents h_sanciones As NumericUpDown
    Friend WithEvents Label44 As Label
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handler may update controls, but
    ''' the form does not respond while that handler runs.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripStatusLabel3 As ToolStripStatusLabel
    Friend WithEvents BackgroundWorkerCola As System.ComponentModel.BackgroundWorker
    Friend WithEvents buscarCerrados As CheckBox
    Friend WithEvents bt_renombrar_subasunto As Button
    Friend WithEvents ToolTip_renombrar_subasunto As ToolTip
    Friend WithEvents bt_asignar_delegacion As Button
    Friend WithEvents ToolTip1_asignar_delegacion As ToolTip

    ''' <summary>
    ''' Hashtable is non-generic, so values come back as Object and need conversion, and reading a
    ''' missing key yields Nothing instead of throwing; the same holds for the three tables below.
    ''' </summary>
    Private empleados_ids As Hashtable ' Relacion de id empleado y su nombre para el autocompletado
    Private asuntos_ids As Hashtable ' Relacion de id asunto y su nombre para el autocompletado
    Private centros_ids As Hashtable ' Relacion de id centro y su nombre para el autocompletado
    Private delegaciones_ids As Hashtable ' Relacion de id delegacion y su nombre para el autocompletado

    ''' <summary>
    ''' These public fields have no initializer, so they hold 0, Nothing and Nothing until something
    ''' assigns them.
    ''' </summary>
    Public _auth_id As Long
    Public _miCnf As Hashtable
    Public _id_empresa As String


    Private entorno As Entorno_form
    Private empl As Empleados
    Private asunt As Asuntos
    Private cent As Centros
    Private deleg As Delegaciones
    Private fechaSelect As String


    ' VARIABLES PARA EDICION MULTIPLE

    ' Variables de pickaje cargado

    ' Variables para historial

    Public t As Thread
    Public formResumen As ResumenMensual_form

    ''' <summary>
    ''' Cancellation is cooperative: Cancel only flags the token, which running work has to check. A
    ''' source cannot be reset once cancelled, so each new run needs a fresh instance, and the
    ''' source is disposable.
    ''' </summary>
    Private cts As CancellationTokenSource
End Class
