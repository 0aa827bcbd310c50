' Declares the per-instance state of a partial Windows Forms form, along with a constructor that
' builds the designer controls through InitializeComponent. Field initializers run after the base
' constructor and before InitializeComponent, so the lists, hashtables and timer already exist
' when the controls are created.
Imports MySql.Data.MySqlClient
Imports System.ComponentModel.DataAnnotations
Imports System.Net.Mail
Imports System.Linq.Expressions
Imports System.Collections.CollectionBase

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    Public _idsModificar As New List(Of String)
    Dim meses As New Hashtable
    Dim todosEmpleados As New List(Of String)
    Dim todosAsuntos As New List(Of String)
    Dim todosCentros As New List(Of String)
    Dim todosDelegaciones As New List(Of String)
    Dim tool As New Tools
    Dim multiple As Boolean = False
    Dim seleccionadas As New List(Of String)
    Dim permisos As New Hashtable
    Dim alertaActiva As Boolean = False
    Dim seleccionadoCero As Boolean = False
    Dim camposHoras As New Hashtable
    Dim fecha As String = ""
    Public cod_empleado As Long = 0
    Public id_asunto As Long = 0
    Dim empleado_picaje As String = ""
    Dim id_historico_contrato_old As String = ""
    Dim empleado_old As String = ""
    Dim revision As String = ""
    Dim id_subasunto_old As String = ""
    Dim f_picaje_old As String = ""
    Dim observaciones_old As String = ""
    Dim is_pdte_revisar_old As String = ""
    Dim id_empleado_creacion_old As String = ""
    Dim fh_creacion_picaje_old As String = ""
    Dim id_empleado_mod_old As String = ""
    Dim fh_mod_old As String = ""
    Dim fecha_old As String = ""

    Dim horas_old As New Hashtable
    Dim asunto_old As String = ""
    Dim subasunto_old_num As String = ""
    Dim subasunto_old_letra As String = ""
    Dim subasunto_old_letra_post As String = ""

    Dim cuenta_cot_old As String = ""
    Dim retri_old As String = ""
    Dim d_i_old As String = ""
    Dim cod_RRHH_old As String = ""
    Dim jornada_old As String = ""
    ''' <summary>
    ''' This starts as an empty array rather than Nothing, so reading its Length before any
    ''' assignment gives 0 instead of failing.
    ''' </summary>
    Dim tipos_horas_asunto As String() = {}
    Dim is_festivo As Integer = 0
    Dim mensajeAlerta As Boolean = True
    Dim AsuntoSel As String = ""
    Dim frml = New ventanaLoad()
    Dim indiceAyuda As Integer = 1
    Dim emplPick As String = "-1"
    Dim err As New ControlErrores
    Dim tempoCallBack As New Threading.TimerCallback(AddressOf estadoArrayError)
    ''' <summary>
    ''' The timer starts once the form is constructed. With a due time of 0 it calls
    ''' estadoArrayError immediately, then every 1000 ms, on a thread-pool thread, so any control
    ''' access in that callback must be marshaled to the UI thread.
    ''' </summary>
    Dim tempo As New Threading.Timer(tempoCallBack, Nothing, 0, 1000)


    Dim cod_parteSelect As Integer = -1
    Dim responsableSelect As String = ""
    Dim responsableOld As String = ""

    Dim parteOld As String = ""
    Dim codResponsableOld As String = ""

    Dim buscarAsuntosCerrados As Boolean = False

    ''' <summary>
    ''' Only InitializeComponent runs here. Every other field gets its value from its initializer
    ''' above.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
