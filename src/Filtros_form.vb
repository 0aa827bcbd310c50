Imports MySqlConnector
Imports System.IO.Path
Public Class Filtros_form
    ''' <summary>
    ''' Set by the caller before the form loads; Load builds the data sources from them.
    ''' </summary>
    Public _auth_id As Integer
    Public _miCnf As Hashtable
    ''' <summary>
    ''' Passed to every data source built in Load, and compared with 1 wherever the form decides
    ''' whether the selection chain starts at the cc group or at the centre group.
    ''' </summary>
    Public _id_empresa As String
    ''' <summary>
    ''' Display texts from the latest centre load. The search box filters from this full list, not
    ''' from what the candidate list shows, and an empty search box restores it.
    ''' </summary>
    Dim todosCentros As New List(Of String)
    Dim todosCC As New List(Of String)
    Dim centros_ids As Hashtable
    Dim estadosAntCC As Hashtable
    ''' <summary>
    ''' Same bookkeeping as estadosAntCC for the centre candidates; rebuilt by
    ''' ActivarDesactivarGroupbox and reset by limpiar_centros_Click.
    ''' </summary>
    Dim estadosAntCentros As Hashtable
    ''' <summary>
    ''' Same bookkeeping for the employee candidates; rebuilt by ActivarDesactivarGroupbox and reset
    ''' by limpiar_empleados_Click.
    ''' </summary>
    Dim estadosAntEmpleados As Hashtable
    ''' <summary>
    ''' Same bookkeeping for the matter candidates; rebuilt by ActivarDesactivarGroupbox and reset
    ''' by limpiar_asuntos_Click.
    ''' </summary>
    Dim estadosAntAsuntos As Hashtable
    ''' <summary>
    ''' Refreshed from cc.getIds() right after each getCC call.
    ''' </summary>
    Dim cc_ids As Hashtable
    ''' <summary>
    ''' Created in Load with the company and user ids. getCentros and getIds are called on it as a
    ''' pair, and getI maps a centre key back to the id sent on.
    ''' </summary>
    Dim cent As Centros
    Dim cc As CuentasCotizacion
    Dim meses As New Hashtable
    ''' <summary>
    ''' Report name to a Hashtable of that row's id_tipo_informe and permite_* values, filled by
    ''' rellenarInformes. Handlers index it with informeSeleccionado or a radio's text, so those
    ''' texts must equal a row's nombre exactly.
    ''' </summary>
    Dim infor As New Hashtable
    Dim todosEmpleados As New List(Of String)
    ''' <summary>
    ''' Keyed by full employee display text; generar_informe_Click reads cod_empleado from each
    ''' entry. Replaced on every employee load, through either getEmpleados overload.
    ''' </summary>
    Dim empleados_ids As Hashtable
    Dim todosAsuntos As New List(Of String)
    ''' <summary>
    ''' Keyed by full matter display text; generar_informe_Click reads id_subasunto from each entry.
    ''' </summary>
    Dim asuntos_ids As Hashtable
    Dim empl As Empleados
    Dim asunt As Asuntos
    Public t As Threading.Thread
    ''' <summary>
    ''' Filled in Load by getPermisos; rellenarInformes searches its values for the permission that
    ''' gates the costs-by-matter report.
    ''' </summary>
    Dim permisos As New Hashtable
    Dim todosCentrosSelect As Boolean = False
    Dim todosCCSelect As Boolean = False
    Dim todosEmpleadosSelect As Boolean = False
    Dim todosAsuntosSelect As Boolean = False
    Dim radioInformes As New ArrayList
    ''' <summary>
    ''' Its getError result is the text shown in every error message box on this form.
    ''' </summary>
    Dim err As New ControlErrores
    Dim estadoGrupo As Integer = 1
    ''' <summary>
    ''' Set when the employee group is loaded and cleared on each report change; only
    ''' cargarEmpleados reads it.
    ''' </summary>
    Dim grupo_empleados_activo As Boolean = False
    ''' <summary>
    ''' Name of the checked report and the infor key used by every handler that runs after a report
    ''' is chosen.
    ''' </summary>
    Dim informeSeleccionado As String = ""

    ''' <summary>
    ''' Order matters here: the data sources and permisos must exist before rellenarInformes,
    ''' because checking the first report radio there runs radio_CheckedChanged, which loads lists
    ''' through them. A failed getPermisos is shown in a message box and loading continues with an
    ''' empty permisos table.
    ''' </summary>
    Private Sub Filtros_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        open_generados.Hide()
        ' empl gets only the company id; the other three sources also get the user id as a string.
        empl = New Empleados(_id_empresa)
        asunt = New Asuntos(_id_empresa, CStr(_auth_id))
        cent = New Centros(_id_empresa, CStr(_auth_id))
        cc = New CuentasCotizacion(_id_empresa, CStr(_auth_id))
        Control.CheckForIllegalCrossThreadCalls = False
        Dim herramientas As New Tools
        ' Positions the form relative to ParentForm before anything is loaded.
        herramientas.CenterForm(Me, Me.ParentForm)
        Try
            ' Must run before rellenarInformes, which reads permisos to decide which reports to
            ' list.
            permisos = herramientas.getPermisos(_auth_id)
        Catch ex As MySqlException
            ' The MySqlException branch passes the server error number to getError; the generic
            ' branch below passes 0.
            MsgBox(err.getError(CStr(_auth_id), Nothing, "MySqlException", ex.Message, "Filtros Data Load", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(CStr(_auth_id), Nothing, "Exception", ex.Message, "Filtros Data Load", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try

        ' gestión ToolTips
        ToolTipFolder.SetToolTip(Me.open_generados, "Abrir informes autogenerados")

        ' Day counts per month, used by cancelar_informe_Click for the last day of the current
        ' month. February follows the Gregorian rule on f_fin's year at load time. And binds
        ' tighter than Or. A year divisible by 4 but not by 100 gives 29, one divisible by 100 but
        ' not 400 gives 28, and one divisible by 400 gives 29.
        meses.Add(1, 31)
        If (f_fin_informe.Value.Year Mod 4 = 0) And (f_fin_informe.Value.Year Mod 100 <> 0) Or (f_fin_informe.Value.Year Mod 400 = 0) Then
            meses.Add(2, 29)
        Else
            meses.Add(2, 28)
        End If
        meses.Add(3, 31)
        meses.Add(4, 30)
        meses.Add(5, 31)
        meses.Add(6, 30)
        meses.Add(7, 31)
        meses.Add(8, 31)
        meses.Add(9, 30)
        meses.Add(10, 31)
        meses.Add(11, 30)
        meses.Add(12, 31)

        rellenarInformes()
        Me.BringToFront()
        herramientas.cerrarLoad()
    End Sub

    ''' <summary>
    ''' Reloads employees only while the employee group is active; otherwise the call does nothing.
    ''' It uses a different getEmpleados overload from ActivarDesactivarGroupbox. The date string is
    ''' yyyy-MM-dd with zero padding, so month 3, day 5 ends in "-03-05".
    ''' </summary>
    Public Sub cargarEmpleados()
        If grupo_empleados_activo Then
            Dim fecha_i As String = f_inicio_informe.Value.Year & "-" & CStr(f_inicio_informe.Value.Month).PadLeft(2, "0"c) &
                            "-" & CStr(f_inicio_informe.Value.Day).PadLeft(2, "0"c)

            todosEmpleados = empl.getEmpleados(fecha_i, 1, False)
            empleados_ids = empl.getIds()

            listado_empleados_filtrado.Items.Clear()
            listado_empleados_filtrado.Items.AddRange(todosEmpleados.ToArray())
            listado_empleados_filtrado.Items.Insert(0, "(Todos)")
        End If
    End Sub

    ''' <summary>
    ''' Dispatch is by the group's Name, so a renamed group skips its data step. valor True reloads
    ''' the candidate list from its source, narrowed by seleccionados, which is a comma-separated id
    ''' list or "". valor False empties the list and runs the matching clear handler. avisosDesac
    ''' decides whether a disabled group shows its warning label. False is passed when the group is
    ''' only waiting for an upstream choice.
    ''' </summary>
    Private Sub ActivarDesactivarGroupbox(ByVal grupo As GroupBox, ByVal valor As Boolean, ByVal avisosDesac As Boolean, ByVal seleccionados As String)
        If grupo.Name.ToString = "grupo_cc" Then
            If valor Then
                ' getCC takes no filter, so seleccionados has no effect for the cc group and the
                ' full list comes back every time.
                todosCC = cc.getCC()
                cc_ids = cc.getIds()

                listado_cc_filtrado.Items.Clear()
                listado_cc_filtrado.Items.AddRange(todosCC.ToArray())
                listado_cc_filtrado.Items.Insert(0, "(Todos)")
            Else
                listado_cc_filtrado.Items.Clear()
                ' The clear handler empties the chosen list and the search box and resets the
                ' select-all flags; blanking a non-empty search box also fires its TextChanged
                ' handler.
                limpiar_cc_Click(limpiar_cc, New EventArgs)
            End If

            estadosAntCC = New Hashtable
            For i As Integer = 0 To todosCC.Count - 1
                estadosAntCC.Add(todosCC(i), CheckState.Unchecked)
            Next
        ElseIf grupo.Name.ToString = "grupo_centro" Then
            If valor Then
                Dim fecha_fin As String = f_fin_informe.Value.Year & "-" & CStr(f_fin_informe.Value.Month).PadLeft(2, "0"c) &
                                        "-" & CStr(f_fin_informe.Value.Day).PadLeft(2, "0"c)

                Dim fecha_i As String = f_inicio_informe.Value.Year & "-" & CStr(f_inicio_informe.Value.Month).PadLeft(2, "0"c) &
                    "-" & CStr(f_inicio_informe.Value.Day).PadLeft(2, "0"c)
                todosCentros = cent.getCentros(seleccionados, fecha_i, fecha_fin)

                centros_ids = cent.getIds()

                listado_centros_filtrado.Items.Clear()
                listado_centros_filtrado.Items.AddRange(todosCentros.ToArray())
                listado_centros_filtrado.Items.Insert(0, "(Todos)")
            Else
                listado_centros_filtrado.Items.Clear()
                limpiar_centros_Click(limpiar_centros, New EventArgs)
            End If

            estadosAntCentros = New Hashtable
            For i As Integer = 0 To todosCentros.Count - 1
                estadosAntCentros.Add(todosCentros(i), CheckState.Unchecked)
            Next
        ElseIf grupo.Name.ToString = "grupo_empleados" Then
            If valor Then
                Dim fecha_i_sf As String = f_inicio_informe.Value.Year & "-" & CStr(f_inicio_informe.Value.Month).PadLeft(2, "0"c) &
                                    "-" & CStr(f_inicio_informe.Value.Day).PadLeft(2, "0"c)

                Dim fecha_fin_sf As String = f_fin_informe.Value.Year & "-" & CStr(f_fin_informe.Value.Month).PadLeft(2, "0"c) &
                                    "-" & CStr(f_fin_informe.Value.Day).PadLeft(2, "0"c)

                ' Loaded for the whole picked range and narrowed by the centre ids passed in
                ' seleccionados, or unnarrowed when that is "".
                todosEmpleados = empl.getEmpleados(fecha_i_sf, fecha_fin_sf, seleccionados)
                empleados_ids = empl.getIds()

                listado_empleados_filtrado.Items.Clear()
                listado_empleados_filtrado.Items.AddRange(todosEmpleados.ToArray())
                listado_empleados_filtrado.Items.Insert(0, "(Todos)")

                ' Only the enable path sets the flag; the disable branch leaves it as it was.
                grupo_empleados_activo = True
            Else
                listado_empleados_filtrado.Items.Clear()
                limpiar_empleados_Click(limpiar_empleados, New EventArgs)
            End If

            estadosAntEmpleados = New Hashtable
            For i As Integer = 0 To todosEmpleados.Count - 1
                estadosAntEmpleados.Add(todosEmpleados(i), CheckState.Unchecked)
            Next
        ElseIf grupo.Name.ToString = "grupo_asuntos" Then
            If valor Then
                Dim fecha_i_sf As String = f_inicio_informe.Value.Year & "-" & CStr(f_inicio_informe.Value.Month).PadLeft(2, "0"c) &
                                    "-" & CStr(f_inicio_informe.Value.Day).PadLeft(2, "0"c)

                Dim fecha_fin_sf As String = f_fin_informe.Value.Year & "-" & CStr(f_fin_informe.Value.Month).PadLeft(2, "0"c) &
                                    "-" & CStr(f_fin_informe.Value.Day).PadLeft(2, "0"c)

                ' seleccionados comes first here, as in getCentros, while getEmpleados takes it
                ' last.
                todosAsuntos = asunt.getAsuntos(seleccionados, fecha_i_sf, fecha_fin_sf)
                asuntos_ids = asunt.getIds()

                listado_asuntos_filtrado.Items.Clear()
                listado_asuntos_filtrado.Items.AddRange(todosAsuntos.ToArray())
                listado_asuntos_filtrado.Items.Insert(0, "(Todos)")
            Else
                listado_asuntos_filtrado.Items.Clear()
                limpiar_asuntos_Click(limpiar_asuntos, New EventArgs)
            End If

            estadosAntAsuntos = New Hashtable
            For i As Integer = 0 To todosAsuntos.Count - 1
                estadosAntAsuntos.Add(todosAsuntos(i), CheckState.Unchecked)
            Next
        End If

        ' Option controls are created per report in radio_CheckedChanged, so they are removed on
        ' every call and must be added again afterwards.
        If grupo.Name.ToString.Contains("opciones") Then
            grupo_opciones.Controls.Clear()
            If valor Then
                grupo_opciones.Show()
            Else
                grupo_opciones.Hide()
            End If
        End If

        ' Children are told apart by name. "lista_" matches only the chosen-items boxes and never
        ' "listado_". "filtrado" matches the candidate boxes. The rest are the search box and the
        ' clear button.
        For Each c In grupo.Controls
            ' c is typed Object here, so Name, Items, Enabled, BackColor and SetItemCheckState are
            ' resolved at run time against the actual control type.
            If c.Name.ToString().Contains("aviso") Then
                If Not valor And avisosDesac Then
                    c.Show()
                Else
                    c.Hide()
                End If
            ElseIf c.Name.ToString().Contains("lista_") Then
                ' Chosen lists are emptied on enable as well, so a reloaded group always starts
                ' with nothing chosen.
                c.Items.Clear()
                c.Enabled = valor
                If valor Then
                    c.BackColor = SystemColors.Window
                Else
                    c.BackColor = SystemColors.Control
                End If
            ElseIf c.Name.ToString().Contains("filtrado") Then
                For i As Integer = 1 To c.Items.Count - 1
                    c.SetItemCheckState(i, CheckState.Unchecked)
                Next
                c.Enabled = valor
                If valor Then
                    c.BackColor = SystemColors.Window
                Else
                    c.BackColor = SystemColors.Control
                End If
            Else
                ' The date pickers keep their values; disabling the whole group at the end is
                ' enough for them.
                If Not grupo.Name.ToString.Equals("grupo_fechas") Then
                    ' Emptying a non-empty search box fires its TextChanged handler, which refills
                    ' the candidate list from the full list.
                    c.Text = ""
                    ' Enabled follows valor for both the search box and the clear button, but only
                    ' the search box changes colour.
                    c.Enabled = valor
                    If Not c.Name.ToString.Contains("limpiar_") Then
                        If valor Then
                            c.BackColor = SystemColors.Window
                        Else
                            c.BackColor = SystemColors.Control
                        End If
                    End If
                End If

            End If
        Next
        grupo.Enabled = valor
    End Sub

    ''' <summary>
    ''' Attached to every report radio by rellenarInformes. It reads the checked report's row in
    ''' infor and opens or closes the filter groups in a fixed order: dates, then cc or centre, then
    ''' employees and matters, then options. sender is late-bound, so Checked and Text are resolved
    ''' at run time.
    ''' </summary>
    Private Sub radio_CheckedChanged(sender As Object, e As EventArgs)
        ' CheckedChanged fires both on the radio losing the check and on the one gaining it; only
        ' the latter acts.
        If sender.Checked Then
            ' Must be set before the pickers are touched below. Setting their Value fires
            ' f_inicio_informe_ValueChanged, which looks up infor(informeSeleccionado).
            informeSeleccionado = sender.text
            ' Cleared so cargarEmpleados does nothing until the employee group is loaded again for
            ' this report.
            grupo_empleados_activo = False

            ' The permite_* columns are compared with 1; any other value counts as not allowed.
            If infor(sender.text).Item("permite_filtrar_fechas") = 1 Then
                ActivarDesactivarGroupbox(grupo_fechas, True, True, "")

                ' Both pickers move to today first. Each value that actually changes fires
                ' f_inicio_informe_ValueChanged, which clears and reopens groups for the report
                ' already stored in informeSeleccionado.
                f_inicio_informe.Value = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day)
                f_fin_informe.Value = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day)
                ' For id_tipo_informe "1" the start is the first of the month and only the month
                ' is displayed. CustomFormat is shown only when Format is Custom. f_inicio keeps
                ' Custom once set here, so later reports show it as yyyy-MM-dd.
                If infor(sender.text).Item("id_tipo_informe") = "1" Then
                    f_inicio_informe.Value = New Date(Date.Now.Year, Date.Now.Month, 1)
                    f_inicio_informe.Format = DateTimePickerFormat.Custom
                    f_inicio_informe.CustomFormat = "MM"
                Else
                    f_inicio_informe.CustomFormat = "yyyy-MM-dd"
                End If
                f_fin_informe.CustomFormat = "yyyy-MM-dd"
            Else
                ' The pickers keep their last values when the report has no date filter; only the
                ' group is disabled.
                ActivarDesactivarGroupbox(grupo_fechas, False, True, "")
            End If

            ' True when the report filters by centre; employees and matters then wait for a centre
            ' choice instead of loading at once.
            Dim cc_centro_activo As Boolean = False

            ' When _id_empresa is 1 the selection chain starts at the cc group, otherwise at
            ' grupo_centro. _id_empresa is a String, compared with 1 through implicit conversion.
            If infor(sender.text).Item("permite_filtrar_centros") = 1 Then
                cc_centro_activo = True

                If _id_empresa = 1 Then
                    ' Only the chain's starting group loads here; the groups after it wait until
                    ' the starting group has a choice.
                    ActivarDesactivarGroupbox(grupo_cc, True, True, "")
                Else
                    ActivarDesactivarGroupbox(grupo_centro, True, True, "")
                End If
            Else
                cc_centro_activo = False

                ' Both cc and centre groups close with their warnings shown, whatever _id_empresa
                ' is.
                ActivarDesactivarGroupbox(grupo_cc, False, True, "")
                ActivarDesactivarGroupbox(grupo_centro, False, True, "")
            End If

            If Not cc_centro_activo Then
                If infor(sender.text).Item("permite_filtrar_empleados") = 1 Then
                    ' Without centre filtering, employees load at once for the dates, with no
                    ' centre ids to narrow them.
                    ActivarDesactivarGroupbox(grupo_empleados, True, True, "")

                Else
                    ActivarDesactivarGroupbox(grupo_empleados, False, True, "")
                End If
                If infor(sender.text).Item("permite_filtrar_asuntos") = 1 Then
                    ActivarDesactivarGroupbox(grupo_asuntos, True, True, "")
                Else
                    ActivarDesactivarGroupbox(grupo_asuntos, False, True, "")
                End If
            Else
                ' Centre filtering applies, so the later groups wait for an upstream selection.
                ' Groups the report allows are disabled without the warning; the others show it.
                If _id_empresa = 1 Then
                    ' With _id_empresa 1 the centre group waits for a cc choice; otherwise the cc
                    ' group is outside the chain and is closed without its warning.
                    ActivarDesactivarGroupbox(grupo_centro, False, False, "")
                Else
                    ActivarDesactivarGroupbox(grupo_cc, False, False, "")
                End If

                If infor(sender.text).Item("permite_filtrar_empleados") = 1 Then
                    ActivarDesactivarGroupbox(grupo_empleados, False, False, "")
                Else
                    ActivarDesactivarGroupbox(grupo_empleados, False, True, "")
                End If
                If infor(sender.text).Item("permite_filtrar_asuntos") = 1 Then
                    ActivarDesactivarGroupbox(grupo_asuntos, False, False, "")
                Else
                    ActivarDesactivarGroupbox(grupo_asuntos, False, True, "")
                End If
            End If

            If infor(sender.text).Item("permite_opciones") = 1 Then
                ActivarDesactivarGroupbox(grupo_opciones, True, True, "")

                ' Option sets are chosen by the report's display text, so only these exact names
                ' get option controls; any other report with permite_opciones gets an empty,
                ' visible group.
                If sender.Text.Equals("Nóminas y finiquitos") Then
                    ' The call above emptied grupo_opciones, so the count starts at 0. All five
                    ' radios share one container, so checking one unchecks the others and at most
                    ' one of A, B, C, D or J is sent.
                    For i As Integer = 0 To 4
                        Dim radio As RadioButton = New RadioButton
                        Dim pos As Integer
                        If grupo_opciones.Controls.Count > 0 Then
                            ' Vertical slot for the next option. With no controls the first radio
                            ' goes to 20; a count of 1 gives 40, 2 gives 60, and the fifth radio
                            ' lands at 100.
                            pos = 20 * (grupo_opciones.Controls.Count + 1)
                        Else
                            pos = 20
                        End If
                        radio.Location = New Point(10, pos)
                        radio.Size = New System.Drawing.Size(200, 18)

                        Dim texto As String = ""
                        Select Case i
                            Case 0
                                ' The text before the first "-" is the option code sent to
                                ' GenerarInforme, so these labels must keep their letter prefixes.
                                texto = "A-No incluir finiquitos"
                            Case 1
                                texto = "B-Solo finiquitos"
                            Case 2
                                texto = "C-Incluir finiquitos en otra pestaña"
                            Case 3
                                texto = "D-Incluir finiquitos"
                            Case 4
                                texto = "J-Solo no validados"
                        End Select
                        radio.Text = texto
                        radio.Visible = True
                        grupo_opciones.Controls.Add(radio)
                    Next

                    ' Added right after the five radios, so it is Controls(5); ponerOpcionesDef
                    ' relies on that position.
                    Dim detallado As New CheckBox()
                    ' Check boxes sit in a second column at x 250, beside the radios, and each one
                    ' adds its own code independently of the radio choice.
                    detallado.Location = New Point(250, 20)
                    detallado.Size = New System.Drawing.Size(200, 18)

                    detallado.Text = "E-Detallado"
                    detallado.Visible = True
                    grupo_opciones.Controls.Add(detallado)

                    Dim cc_centro_pestanias As New CheckBox()
                    cc_centro_pestanias.Location = New Point(250, 40)
                    cc_centro_pestanias.Size = New System.Drawing.Size(300, 18)

                    cc_centro_pestanias.Text = "F-Cuentas Cotización - Centros en pestañas"
                    cc_centro_pestanias.Visible = True
                    grupo_opciones.Controls.Add(cc_centro_pestanias)

                ElseIf sender.Text.Equals("Total horas operarios por centro") Then
                    ' Same F option as in "Nóminas y finiquitos", placed at the top because this
                    ' report has no radios.
                    Dim cc_centro_pestanias As New CheckBox()
                    cc_centro_pestanias.Location = New Point(10, 20)
                    cc_centro_pestanias.Size = New System.Drawing.Size(300, 18)

                    cc_centro_pestanias.Text = "F-Cuentas Cotización - Centros en pestañas"
                    cc_centro_pestanias.Visible = True
                    grupo_opciones.Controls.Add(cc_centro_pestanias)
                ElseIf sender.Text.Equals("Horas operarios por días") Then
                    ' Sends code G when checked.
                    Dim tablas_separadas As New CheckBox()
                    tablas_separadas.Location = New Point(10, 20)
                    tablas_separadas.Size = New System.Drawing.Size(200, 18)

                    tablas_separadas.Text = "G-Generar en tablas separadas"
                    tablas_separadas.Visible = True
                    grupo_opciones.Controls.Add(tablas_separadas)
                ElseIf sender.Text.Equals("Resumen de coste por asunto") Then
                    Dim cc_centro_pestanias As New CheckBox()
                    cc_centro_pestanias.Location = New Point(10, 20)
                    cc_centro_pestanias.Size = New System.Drawing.Size(300, 18)

                    cc_centro_pestanias.Text = "F-Cuentas Cotización - Centros en pestañas"
                    cc_centro_pestanias.Visible = True
                    grupo_opciones.Controls.Add(cc_centro_pestanias)

                    Dim agrupar As New CheckBox()
                    agrupar.Location = New Point(10, 40)
                    agrupar.Size = New System.Drawing.Size(200, 18)

                    agrupar.Text = "H-Agrupar por tipo de hora"
                    agrupar.Visible = True
                    grupo_opciones.Controls.Add(agrupar)

                    Dim incluirPSC As New CheckBox()
                    incluirPSC.Location = New Point(10, 60)
                    incluirPSC.Size = New System.Drawing.Size(250, 18)

                    incluirPSC.Text = "I-Incluir Picajes Sin Contrato"
                    incluirPSC.Visible = True
                    ' The only option that starts checked; cancelar_informe_Click unchecks it
                    ' again.
                    incluirPSC.Checked = True
                    grupo_opciones.Controls.Add(incluirPSC)
                ElseIf sender.Text.Equals("Controles de horas") Then
                    Dim cc_centro_pestanias As New CheckBox()
                    cc_centro_pestanias.Location = New Point(10, 20)
                    cc_centro_pestanias.Size = New System.Drawing.Size(300, 18)

                    cc_centro_pestanias.Text = "F-Cuentas Cotización - Centros en pestañas"
                    cc_centro_pestanias.Visible = True
                    grupo_opciones.Controls.Add(cc_centro_pestanias)
                End If
                ' Sets defaults only for "Nóminas y finiquitos"; other reports start with no
                ' option chosen.
                ponerOpcionesDef(sender.Text)
            Else
                ' Clears any option controls left from the previous report and hides the group.
                ActivarDesactivarGroupbox(grupo_opciones, False, True, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads every row of informes_picajes_horas, adds one report radio per row the user may see,
    ''' records the row's filters in infor, then checks the first radio. Database errors and the
    ''' no-rows case go to a message box instead of propagating to Load.
    ''' </summary>
    Private Sub rellenarInformes()
        Try
            Dim bd As New BBDD
            ' Opens the connection only when BBDD reports it closed.
            If Not bd.isOpen() Then
                bd.abrirConexion()
            End If

            ' One radio per row, stacked 20 pixels apart in row order. The row's name is both the
            ' radio text and the key into infor, so names must be unique, or infor.Add throws.
            Dim sqlTR As String = "SELECT * FROM informes_picajes_horas"
            Dim reader As MySqlDataReader = bd.consulta(sqlTR)
            Dim topLocation As Integer = 20
            ' Rows are taken in the order the query returns them, and the first listed one becomes
            ' the default report.
            While reader.Read()
                Dim p As Boolean = False
                ' Only the costs-by-matter report is gated by a permission; every other row is
                ' listed.
                If reader("nombre").Equals("Resumen de coste por asunto") Then
                    ' ContainsValue matches the permission among the values of permisos, not its
                    ' keys. If getPermisos failed in Load, permisos is still empty and this report
                    ' is not listed.
                    If permisos.ContainsValue("_generar_informe_costes_asuntos") Then
                        p = True
                    Else
                        p = False
                    End If
                Else
                    p = True
                End If
                If p Then
                    Dim radio As RadioButton = New RadioButton
                    radio.Location = New Point(10, topLocation)
                    radio.Size = New System.Drawing.Size(200, 18)

                    ' nombre is converted implicitly to String; the same value is used as the
                    ' infor key below.
                    radio.Text = reader("nombre")
                    radio.Visible = True
                    AddHandler radio.CheckedChanged, AddressOf radio_CheckedChanged
                    radioInformes.Add(radio)
                    GroupBoxTiposInformes.Controls.Add(radio)

                    ' Values are stored as read, so the "= 1" and "= "1"" checks elsewhere rely on
                    ' late-bound conversion of whatever type each column returns.
                    Dim filtros As New Hashtable
                    filtros.Add("tipo", reader("nombre"))
                    filtros.Add("id_tipo_informe", reader("id_tipo_informe"))
                    filtros.Add("permite_filtrar_fechas", reader("permite_filtrar_fechas"))
                    filtros.Add("permite_filtrar_centros", reader("permite_filtrar_centros"))
                    filtros.Add("permite_filtrar_empleados", reader("permite_filtrar_empleados"))
                    filtros.Add("permite_filtrar_asuntos", reader("permite_filtrar_asuntos"))
                    filtros.Add("permite_opciones", reader("permite_opciones"))
                    infor.Add(reader("nombre"), filtros)

                    ' Only listed rows advance the position, so a hidden report leaves no gap.
                    topLocation = topLocation + 20
                End If
            End While

            ' Checking the first radio runs radio_CheckedChanged, which configures every group, so
            ' it must come after infor is filled. With no qualifying rows, Controls(0) throws and
            ' the error is reported through the Exception branch.
            DirectCast(GroupBoxTiposInformes.Controls(0), RadioButton).Checked = True

            reader.Close()
            bd.cerrarConexion()
        Catch ex As MySqlException
            MsgBox(err.getError(CStr(_auth_id), Nothing, "MySqlException", ex.Message, "Filtros Informes Load", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(CStr(_auth_id), Nothing, "Exception", ex.Message, "Filtros Informes Load", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a chosen cc removes it, unchecks it among the candidates, recomputes the cc
    ''' id list and reloads the centres for it; employees and matters then wait for a new centre
    ''' choice.
    ''' </summary>
    Private Sub lista_cc_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lista_cc.DoubleClick
        Dim index As Integer = sender.SelectedIndex
        For Each i As Integer In listado_cc_filtrado.CheckedIndices
            If lista_cc.Items(index).ToString = "(Todos)" Then
                listado_cc_filtrado.SetItemCheckState(i, CheckState.Unchecked)
                estadosAntCC.Item(listado_cc_filtrado.Items(i).ToString) = CheckState.Unchecked
            Else
                If listado_cc_filtrado.Items(i).ToString = lista_cc.Items(index).ToString Then
                    listado_cc_filtrado.SetItemCheckState(i, CheckState.Unchecked)
                    estadosAntCC.Item(lista_cc.Items(index).ToString) = CheckState.Unchecked
                End If
            End If
        Next
        ' Remove by text drops the first entry with that text.
        lista_cc.Items.Remove(lista_cc.Items(index).ToString)

        Dim cc_id As String = ""
        For i As Integer = 0 To lista_cc.Items.Count - 1
            If Not lista_cc.Items(i).ToString = "(Todos)" Then
                cc_id += cc.getI(lista_cc.Items(i).ToString)

                If i < lista_cc.Items.Count - 1 Then
                    cc_id += ","
                End If
            Else
                cc_id = ""
                Exit For
            End If
        Next
        ' An empty cc selection disables the centre group without the warning.
        If lista_cc.Items.Count > 0 Then
            ActivarDesactivarGroupbox(grupo_centro, True, True, cc_id)
        Else
            ActivarDesactivarGroupbox(grupo_centro, False, False, "")
        End If
        If infor(informeSeleccionado).Item("permite_filtrar_empleados") = 1 Then
            ActivarDesactivarGroupbox(grupo_empleados, False, False, "")
        End If
        If infor(informeSeleccionado).Item("permite_filtrar_asuntos") = 1 Then
            ActivarDesactivarGroupbox(grupo_asuntos, False, False, "")
        End If
    End Sub

    Private Sub listado_cc_filtrado_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listado_cc_filtrado.SelectedIndexChanged
        Dim curItem As Integer = sender.SelectedIndex
        Dim estadoAct As CheckState = estadosAntCC.Item(listado_cc_filtrado.Items(curItem).ToString)

        If curItem = 0 And estadoAct = CheckState.Unchecked Then
            For i As Integer = 0 To listado_cc_filtrado.Items.Count - 1
                listado_cc_filtrado.SetItemCheckState(i, CheckState.Checked)
                estadosAntCC.Item(listado_cc_filtrado.Items(i).ToString) = CheckState.Checked
            Next
            lista_cc.Items.Clear()
            lista_cc.Items.Add(listado_cc_filtrado.Items(curItem).ToString())

            todosCCSelect = True
        ElseIf curItem = 0 And estadoAct = CheckState.Checked Then
            For i As Integer = 0 To listado_cc_filtrado.Items.Count - 1
                listado_cc_filtrado.SetItemCheckState(i, CheckState.Unchecked)
                estadosAntCC.Item(listado_cc_filtrado.Items(i).ToString) = CheckState.Unchecked
            Next
            lista_cc.Items.Clear()

            todosCCSelect = False
        Else
            If curItem > 0 And estadoAct = CheckState.Unchecked Then
                If buscaListBox(lista_cc, listado_cc_filtrado.Items(curItem).ToString) = False Then
                    lista_cc.Items.Add(listado_cc_filtrado.Items(curItem).ToString())
                    listado_cc_filtrado.SetItemCheckState(curItem, CheckState.Checked)
                    estadosAntCC.Item(listado_cc_filtrado.Items(curItem).ToString) = CheckState.Checked
                End If
            ElseIf curItem > 0 And estadoAct = CheckState.Checked Then
                If buscaListBox(lista_cc, listado_cc_filtrado.Items(curItem).ToString) = True Then
                    lista_cc.Items.Remove(listado_cc_filtrado.Items(curItem).ToString())
                    listado_cc_filtrado.SetItemCheckState(curItem, CheckState.Unchecked)
                    estadosAntCC.Item(listado_cc_filtrado.Items(curItem).ToString) = CheckState.Unchecked
                End If
            End If
        End If

        ' Same id list as in lista_cc_DoubleClick, rebuilt after every toggle.
        Dim cc_id As String = ""
        For i As Integer = 0 To lista_cc.Items.Count - 1
            If Not lista_cc.Items(i).ToString = "(Todos)" Then
                cc_id += cc.getI(lista_cc.Items(i).ToString)

                If i < lista_cc.Items.Count - 1 Then
                    cc_id += ","
                End If
            Else
                cc_id = ""
                Exit For
            End If
        Next
        ' A cc choice reloads the centres for those accounts. Employees and matters go back to
        ' disabled, without the warning, until a centre is chosen.
        If lista_cc.Items.Count > 0 Then
            ActivarDesactivarGroupbox(grupo_centro, True, True, cc_id)
        Else
            ActivarDesactivarGroupbox(grupo_centro, False, False, "")
        End If
        If infor(informeSeleccionado).Item("permite_filtrar_empleados") = 1 Then
            ActivarDesactivarGroupbox(grupo_empleados, False, False, "")
        End If
        If infor(informeSeleccionado).Item("permite_filtrar_asuntos") = 1 Then
            ActivarDesactivarGroupbox(grupo_asuntos, False, False, "")
        End If
    End Sub

    Private Sub lista_centros_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lista_centros.DoubleClick
        Dim index As Integer = sender.SelectedIndex

        For Each i As Integer In listado_centros_filtrado.CheckedIndices

            If lista_centros.Items(index).ToString = "(Todos)" Then
                listado_centros_filtrado.SetItemCheckState(i, CheckState.Unchecked)
                estadosAntCentros.Item(listado_centros_filtrado.Items(i).ToString) = CheckState.Unchecked
            Else
                If listado_centros_filtrado.Items(i).ToString = lista_centros.Items(index).ToString Then
                    listado_centros_filtrado.SetItemCheckState(i, CheckState.Unchecked)
                    estadosAntCentros.Item(lista_centros.Items(index).ToString) = CheckState.Unchecked
                End If
            End If
        Next
        lista_centros.Items.Remove(lista_centros.Items(index).ToString)

        Dim centros_id As String = ""
        For i As Integer = 0 To lista_centros.Items.Count - 1
            If Not lista_centros.Items(i).ToString = "(Todos)" Then
                ' The centre key is the text after the first ")" and the character after it. For
                ' "(12) Norte", IndexOf(")") is 3, pos1 is 5 and the key is "Norte". Text without
                ' ")" gives pos1 = 1, so only the first character is dropped.
                Dim pos1 As Integer = lista_centros.Items(i).ToString.IndexOf(")") + 2
                Dim centruniq As String = lista_centros.Items(i).ToString.Substring(pos1, Len(lista_centros.Items(i).ToString) - pos1)
                centros_id += cent.getI(centruniq)

                If i < lista_centros.Items.Count - 1 Then
                    centros_id += ","
                End If
            Else
                For cent_i As Integer = 1 To listado_centros_filtrado.Items.Count - 1
                    Dim pos1 As Integer = listado_centros_filtrado.Items(cent_i).ToString.IndexOf(")") + 2
                    Dim centruniq As String = listado_centros_filtrado.Items(cent_i).ToString.Substring(pos1, Len(listado_centros_filtrado.Items(cent_i).ToString) - pos1)
                    centros_id += cent.getI(centruniq)

                    If cent_i < listado_centros_filtrado.Items.Count - 1 Then
                        centros_id += ","
                    End If
                Next
            End If
        Next

        ' Employees and matters are reloaded for the chosen centres only when the report allows
        ' that filter. Emptying the centre selection disables them again without the warning.
        If lista_centros.Items.Count > 0 Then
            If infor(informeSeleccionado).Item("permite_filtrar_empleados") = 1 Then
                ActivarDesactivarGroupbox(grupo_empleados, True, True, centros_id)
            End If
            If infor(informeSeleccionado).Item("permite_filtrar_asuntos") = 1 Then
                ActivarDesactivarGroupbox(grupo_asuntos, True, True, centros_id)
            End If
        Else
            If infor(informeSeleccionado).Item("permite_filtrar_empleados") = 1 Then
                ActivarDesactivarGroupbox(grupo_empleados, False, False, "")
            End If
            If infor(informeSeleccionado).Item("permite_filtrar_asuntos") = 1 Then
                ActivarDesactivarGroupbox(grupo_asuntos, False, False, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same toggle logic as the cc candidate handler, applied to centres. The centre id list, built
    ''' as in lista_centros_DoubleClick, reloads employees and matters when the report allows them,
    ''' or closes them without warnings once no centre is chosen.
    ''' </summary>
    Private Sub listado_centros_filtrado_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listado_centros_filtrado.SelectedIndexChanged
        Dim curItem As Integer = sender.SelectedIndex
        Dim estadoAct As CheckState = estadosAntCentros.Item(listado_centros_filtrado.Items(curItem).ToString)

        If curItem = 0 And estadoAct = CheckState.Unchecked Then
            For i As Integer = 0 To listado_centros_filtrado.Items.Count - 1
                listado_centros_filtrado.SetItemCheckState(i, CheckState.Checked)
                estadosAntCentros.Item(listado_centros_filtrado.Items(i).ToString) = CheckState.Checked
            Next
            lista_centros.Items.Clear()
            lista_centros.Items.Add(listado_centros_filtrado.Items(curItem).ToString())

            todosCentrosSelect = True
        ElseIf curItem = 0 And estadoAct = CheckState.Checked Then
            For i As Integer = 0 To listado_centros_filtrado.Items.Count - 1
                listado_centros_filtrado.SetItemCheckState(i, CheckState.Unchecked)
                estadosAntCentros.Item(listado_centros_filtrado.Items(i).ToString) = CheckState.Unchecked
            Next
            lista_centros.Items.Clear()

            todosCentrosSelect = False
        Else
            If curItem > 0 And estadoAct = CheckState.Unchecked Then
                If buscaListBox(lista_centros, listado_centros_filtrado.Items(curItem).ToString) = False Then
                    lista_centros.Items.Add(listado_centros_filtrado.Items(curItem).ToString())
                    listado_centros_filtrado.SetItemCheckState(curItem, CheckState.Checked)
                    estadosAntCentros.Item(listado_centros_filtrado.Items(curItem).ToString) = CheckState.Checked
                End If
            ElseIf curItem > 0 And estadoAct = CheckState.Checked Then
                If buscaListBox(lista_centros, listado_centros_filtrado.Items(curItem).ToString) = True Then
                    lista_centros.Items.Remove(listado_centros_filtrado.Items(curItem).ToString())
                    listado_centros_filtrado.SetItemCheckState(curItem, CheckState.Unchecked)
                    estadosAntCentros.Item(listado_centros_filtrado.Items(curItem).ToString) = CheckState.Unchecked
                End If
            End If
        End If

        Dim centros_id As String = ""
        For i As Integer = 0 To lista_centros.Items.Count - 1
            If Not lista_centros.Items(i).ToString = "(Todos)" Then
                Dim pos1 As Integer = lista_centros.Items(i).ToString.IndexOf(")") + 2
                Dim centruniq As String = lista_centros.Items(i).ToString.Substring(pos1, Len(lista_centros.Items(i).ToString) - pos1)
                centros_id += cent.getI(centruniq)

                If i < lista_centros.Items.Count - 1 Then
                    centros_id += ","
                End If
            Else
                For cent_i As Integer = 1 To listado_centros_filtrado.Items.Count - 1
                    Dim pos1 As Integer = listado_centros_filtrado.Items(cent_i).ToString.IndexOf(")") + 2
                    Dim centruniq As String = listado_centros_filtrado.Items(cent_i).ToString.Substring(pos1, Len(listado_centros_filtrado.Items(cent_i).ToString) - pos1)
                    centros_id += cent.getI(centruniq)

                    If cent_i < listado_centros_filtrado.Items.Count - 1 Then
                        centros_id += ","
                    End If
                Next
            End If
        Next

        If lista_centros.Items.Count > 0 Then
            If infor(informeSeleccionado).Item("permite_filtrar_empleados") = 1 Then
                ActivarDesactivarGroupbox(grupo_empleados, True, True, centros_id)
            End If
            If infor(informeSeleccionado).Item("permite_filtrar_asuntos") = 1 Then
                ActivarDesactivarGroupbox(grupo_asuntos, True, True, centros_id)
            End If
        Else
            If infor(informeSeleccionado).Item("permite_filtrar_empleados") = 1 Then
                ActivarDesactivarGroupbox(grupo_empleados, False, False, "")
            End If
            If infor(informeSeleccionado).Item("permite_filtrar_asuntos") = 1 Then
                ActivarDesactivarGroupbox(grupo_asuntos, False, False, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Employees feed no other group, so removing one touches only its own two lists.
    ''' </summary>
    Private Sub lista_empleados_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lista_empleados.DoubleClick
        Dim index As Integer = sender.SelectedIndex

        For Each i As Integer In listado_empleados_filtrado.CheckedIndices

            If lista_empleados.Items(index).ToString = "(Todos)" Then
                listado_empleados_filtrado.SetItemCheckState(i, CheckState.Unchecked)
                estadosAntEmpleados.Item(listado_empleados_filtrado.Items(i).ToString) = CheckState.Unchecked
            Else
                If listado_empleados_filtrado.Items(i).ToString = lista_empleados.Items(index).ToString Then
                    listado_empleados_filtrado.SetItemCheckState(i, CheckState.Unchecked)
                    estadosAntEmpleados.Item(lista_empleados.Items(index).ToString) = CheckState.Unchecked
                End If
            End If
        Next
        lista_empleados.Items.Remove(lista_empleados.Items(index).ToString)

    End Sub

    ''' <summary>
    ''' Same toggle logic as the cc candidate handler. Employees drive no other group, so nothing is
    ''' reloaded afterwards.
    ''' </summary>
    Private Sub listado_empleados_filtrado_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listado_empleados_filtrado.SelectedIndexChanged
        Dim curItem As Integer = sender.SelectedIndex
        Dim estadoAct As CheckState = estadosAntEmpleados.Item(listado_empleados_filtrado.Items(curItem).ToString)

        If curItem = 0 And estadoAct = CheckState.Unchecked Then
            For i As Integer = 0 To listado_empleados_filtrado.Items.Count - 1
                listado_empleados_filtrado.SetItemCheckState(i, CheckState.Checked)
                estadosAntEmpleados.Item(listado_empleados_filtrado.Items(i).ToString) = CheckState.Checked
            Next
            lista_empleados.Items.Clear()
            lista_empleados.Items.Add(listado_empleados_filtrado.Items(curItem).ToString())

            todosEmpleadosSelect = True
        ElseIf curItem = 0 And estadoAct = CheckState.Checked Then
            For i As Integer = 0 To listado_empleados_filtrado.Items.Count - 1
                listado_empleados_filtrado.SetItemCheckState(i, CheckState.Unchecked)
                estadosAntEmpleados.Item(listado_empleados_filtrado.Items(i).ToString) = CheckState.Unchecked
            Next
            lista_empleados.Items.Clear()

            todosEmpleadosSelect = False
        Else
            If curItem > 0 And estadoAct = CheckState.Unchecked Then
                If buscaListBox(lista_empleados, listado_empleados_filtrado.Items(curItem).ToString) = False Then
                    lista_empleados.Items.Add(listado_empleados_filtrado.Items(curItem).ToString())
                    listado_empleados_filtrado.SetItemCheckState(curItem, CheckState.Checked)
                    estadosAntEmpleados.Item(listado_empleados_filtrado.Items(curItem).ToString) = CheckState.Checked
                End If
            ElseIf curItem > 0 And estadoAct = CheckState.Checked Then
                If buscaListBox(lista_empleados, listado_empleados_filtrado.Items(curItem).ToString) = True Then
                    lista_empleados.Items.Remove(listado_empleados_filtrado.Items(curItem).ToString())
                    listado_empleados_filtrado.SetItemCheckState(curItem, CheckState.Unchecked)
                    estadosAntEmpleados.Item(listado_empleados_filtrado.Items(curItem).ToString) = CheckState.Unchecked
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same removal as lista_empleados_DoubleClick, for matters; no other group depends on them.
    ''' </summary>
    Private Sub lista_asuntos_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lista_asuntos.DoubleClick
        Dim index As Integer = sender.SelectedIndex
        For Each i As Integer In listado_asuntos_filtrado.CheckedIndices

            If lista_asuntos.Items(index).ToString = "(Todos)" Then
                listado_asuntos_filtrado.SetItemCheckState(i, CheckState.Unchecked)
                estadosAntAsuntos.Item(listado_asuntos_filtrado.Items(i).ToString) = CheckState.Unchecked
            Else
                If listado_asuntos_filtrado.Items(i).ToString = lista_asuntos.Items(index).ToString Then
                    listado_asuntos_filtrado.SetItemCheckState(i, CheckState.Unchecked)
                    estadosAntAsuntos.Item(lista_asuntos.Items(index).ToString) = CheckState.Unchecked
                End If
            End If
        Next

        lista_asuntos.Items.Remove(lista_asuntos.Items(index).ToString)
    End Sub

    Private Sub listado_asuntos_filtrado_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listado_asuntos_filtrado.SelectedIndexChanged
        Dim curItem As Integer = sender.SelectedIndex
        Dim estadoAct As CheckState = estadosAntAsuntos.Item(listado_asuntos_filtrado.Items(curItem).ToString)

        If curItem = 0 Then
            For i As Integer = 0 To listado_asuntos_filtrado.Items.Count - 1
                listado_asuntos_filtrado.SetItemCheckState(i, CheckState.Checked)
                estadosAntAsuntos.Item(listado_asuntos_filtrado.Items(i).ToString) = CheckState.Checked

                If Not asunto.Text = "" Then
                    If i > 0 Then
                        If Not lista_asuntos.Items.Contains(listado_asuntos_filtrado.Items(i).ToString()) Then
                            lista_asuntos.Items.Add(listado_asuntos_filtrado.Items(i).ToString())
                        End If
                    End If
                End If
            Next

            If asunto.Text = "" Then
                lista_asuntos.Items.Clear()
                lista_asuntos.Items.Add(listado_asuntos_filtrado.Items(curItem).ToString())

                todosAsuntosSelect = True
            End If
        Else
            If curItem > 0 And estadoAct = CheckState.Unchecked Then
                If buscaListBox(lista_asuntos, listado_asuntos_filtrado.Items(curItem).ToString) = False Then
                    lista_asuntos.Items.Add(listado_asuntos_filtrado.Items(curItem).ToString())
                    listado_asuntos_filtrado.SetItemCheckState(curItem, CheckState.Checked)
                    estadosAntAsuntos.Item(listado_asuntos_filtrado.Items(curItem).ToString) = CheckState.Checked
                End If
            ElseIf curItem > 0 And estadoAct = CheckState.Checked Then
                If buscaListBox(lista_asuntos, listado_asuntos_filtrado.Items(curItem).ToString) = True Then
                    lista_asuntos.Items.Remove(listado_asuntos_filtrado.Items(curItem).ToString())
                    listado_asuntos_filtrado.SetItemCheckState(curItem, CheckState.Unchecked)
                    estadosAntAsuntos.Item(listado_asuntos_filtrado.Items(curItem).ToString) = CheckState.Unchecked
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exact, case-sensitive comparison against each item's ToString.
    ''' </summary>
    Public Function buscaListBox(ByRef lista As ListBox, ByVal texto As String) As Boolean
        For i As Integer = 0 To lista.Items.Count - 1
            If lista.Items(i).ToString = texto Then
                Return True
            End If
        Next
        ' An empty list or no exact match gives False.
        Return False
    End Function

    Private Sub centro_TextChanged(sender As Object, e As EventArgs) Handles centro.TextChanged
        ' A single typed character leaves the list as it is. Two or more filter it, and an empty
        ' box restores the full list.
        If sender.Text.ToString.Count > 1 Then
            ' Every space-separated word must occur in the item, case-insensitively, and each word
            ' narrows the previous result. "no su" keeps "Norte Sur" and drops "Norte". Empty
            ' words from repeated spaces are skipped.
            Dim strings() As String = centro.Text.ToLower().Split(" "c)
            Dim arr As String() = todosCentros.ToArray
            listado_centros_filtrado.Items.Clear()
            For Each um_texto As String In strings
                If Not um_texto = "" Then
                    Dim coincidencias As New List(Of String)()
                    For Each elemento As String In arr
                        ' A String compared with = Nothing is also true for "", so both null and
                        ' empty items are skipped.
                        If Not elemento = Nothing Then
                            If elemento.ToLower().Contains(um_texto) Then
                                coincidencias.Add(elemento)
                            End If
                        End If
                    Next
                    arr = coincidencias.ToArray()
                End If
            Next

            listado_centros_filtrado.Items.Insert(0, "(Todos)")
            If arr.Count = 1 Then
                listado_centros_filtrado.Items.AddRange(arr)
                listado_centros_filtrado.SetItemCheckState(1, CheckState.Checked)
                estadosAntCentros.Item(listado_centros_filtrado.Items(1).ToString) = CheckState.Checked

                If Not lista_centros.Items.Contains(listado_centros_filtrado.Items(1).ToString) Then
                    lista_centros.Items.Add(listado_centros_filtrado.Items(1).ToString)
                End If

                Dim centros_id As String = ""
                For i As Integer = 0 To lista_centros.Items.Count - 1
                    If Not lista_centros.Items(i).ToString = "(Todos)" Then
                        Dim pos1 As Integer = lista_centros.Items(i).ToString.IndexOf(")") + 2
                        Dim centruniq As String = lista_centros.Items(i).ToString.Substring(pos1, Len(lista_centros.Items(i).ToString) - pos1)
                        centros_id += cent.getI(centruniq)

                        If i < lista_centros.Items.Count - 1 Then
                            centros_id += ","
                        End If
                    Else
                        For cent_i As Integer = 1 To listado_centros_filtrado.Items.Count - 1
                            Dim pos1 As Integer = listado_centros_filtrado.Items(cent_i).ToString.IndexOf(")") + 2
                            Dim centruniq As String = listado_centros_filtrado.Items(cent_i).ToString.Substring(pos1, Len(listado_centros_filtrado.Items(cent_i).ToString) - pos1)
                            centros_id += cent.getI(centruniq)

                            If cent_i < listado_centros_filtrado.Items.Count - 1 Then
                                centros_id += ","
                            End If
                        Next
                    End If
                Next

                If lista_centros.Items.Count > 0 Then
                    If infor(informeSeleccionado).Item("permite_filtrar_empleados") = 1 Then
                        ActivarDesactivarGroupbox(grupo_empleados, True, True, centros_id)
                    End If
                    If infor(informeSeleccionado).Item("permite_filtrar_asuntos") = 1 Then
                        ActivarDesactivarGroupbox(grupo_asuntos, True, True, centros_id)
                    End If
                Else
                    If infor(informeSeleccionado).Item("permite_filtrar_empleados") = 1 Then
                        ActivarDesactivarGroupbox(grupo_empleados, False, False, "")
                    End If
                    If infor(informeSeleccionado).Item("permite_filtrar_asuntos") = 1 Then
                        ActivarDesactivarGroupbox(grupo_asuntos, False, False, "")
                    End If
                End If
            Else
                ' Two or more matches are only listed, and their boxes start unchecked.
                listado_centros_filtrado.Items.AddRange(arr)
            End If
        ElseIf sender.Text.ToString.Count = 0 Then
            listado_centros_filtrado.Items.Clear()
            listado_centros_filtrado.Items.AddRange(todosCentros.ToArray)
            listado_centros_filtrado.Items.Insert(0, "(Todos)")
        End If
    End Sub

    Private Sub cuenta_cotizacion_TextChanged(sender As Object, e As EventArgs) Handles cuenta_cotizacion.TextChanged
        ' Same filtering as centro_TextChanged; a single match also reloads the centres for the
        ' chosen accounts.
        If sender.Text.ToString.Count > 1 Then
            Dim strings() As String = cuenta_cotizacion.Text.ToLower().Split(" "c)
            Dim arr As String() = todosCC.ToArray
            listado_cc_filtrado.Items.Clear()
            For Each um_texto As String In strings
                If Not um_texto = "" Then
                    Dim coincidencias As New List(Of String)()
                    For Each elemento As String In arr
                        If Not elemento = Nothing Then
                            If elemento.ToLower().Contains(um_texto) Then
                                coincidencias.Add(elemento)
                            End If
                        End If
                    Next
                    arr = coincidencias.ToArray()
                End If
            Next

            listado_cc_filtrado.Items.Insert(0, "(Todos)")
            If arr.Count = 1 Then
                listado_cc_filtrado.Items.AddRange(arr)
                listado_cc_filtrado.SetItemCheckState(1, CheckState.Checked)
                estadosAntCC.Item(listado_cc_filtrado.Items(1).ToString) = CheckState.Checked

                If Not lista_cc.Items.Contains(listado_cc_filtrado.Items(1).ToString) Then
                    lista_cc.Items.Add(listado_cc_filtrado.Items(1).ToString)
                End If

                Dim cc_id As String = ""
                For i As Integer = 0 To lista_cc.Items.Count - 1
                    If Not lista_cc.Items(i).ToString = "(Todos)" Then
                        cc_id += cc.getI(lista_cc.Items(i).ToString)

                        If i < lista_cc.Items.Count - 1 Then
                            cc_id += ","
                        End If
                    Else
                        cc_id = ""
                        Exit For
                    End If
                Next

                If lista_cc.Items.Count > 0 Then
                    ActivarDesactivarGroupbox(grupo_centro, True, True, cc_id)
                Else
                    ActivarDesactivarGroupbox(grupo_centro, False, False, "")
                End If
                If infor(informeSeleccionado).Item("permite_filtrar_empleados") = 1 Then
                    ActivarDesactivarGroupbox(grupo_empleados, False, False, "")
                End If
                If infor(informeSeleccionado).Item("permite_filtrar_asuntos") = 1 Then
                    ActivarDesactivarGroupbox(grupo_asuntos, False, False, "")
                End If
            Else
                listado_cc_filtrado.Items.AddRange(arr)
            End If
        ElseIf sender.Text.ToString.Count = 0 Then
            listado_cc_filtrado.Items.Clear()
            listado_cc_filtrado.Items.AddRange(todosCC.ToArray)
            listado_cc_filtrado.Items.Insert(0, "(Todos)")
        End If
    End Sub

    ''' <summary>
    ''' Same filtering as centro_TextChanged; a single match is only added to the selection.
    ''' </summary>
    Private Sub empleado_TextChanged(sender As Object, e As EventArgs) Handles empleado.TextChanged
        If sender.Text.ToString.Count > 1 Then
            Dim strings() As String = empleado.Text.ToLower().Split(" "c)
            Dim arr As String() = todosEmpleados.ToArray
            listado_empleados_filtrado.Items.Clear()
            For Each um_texto As String In strings
                If Not um_texto = "" Then
                    Dim coincidencias As New List(Of String)()
                    For Each elemento As String In arr
                        If Not elemento = Nothing Then
                            If elemento.ToLower().Contains(um_texto) Then
                                coincidencias.Add(elemento)
                            End If
                        End If
                    Next
                    arr = coincidencias.ToArray()
                End If
            Next

            listado_empleados_filtrado.Items.Insert(0, "(Todos)")
            If arr.Count = 1 Then
                listado_empleados_filtrado.Items.AddRange(arr)
                listado_empleados_filtrado.SetItemCheckState(1, CheckState.Checked)
                estadosAntEmpleados.Item(listado_empleados_filtrado.Items(1).ToString) = CheckState.Checked
                If Not lista_empleados.Items.Contains(listado_empleados_filtrado.Items(1).ToString) Then
                    lista_empleados.Items.Add(listado_empleados_filtrado.Items(1).ToString)
                End If
            Else
                listado_empleados_filtrado.Items.AddRange(arr)
            End If
        ElseIf sender.Text.ToString.Count = 0 Then
            listado_empleados_filtrado.Items.Clear()
            listado_empleados_filtrado.Items.AddRange(todosEmpleados.ToArray)
            listado_empleados_filtrado.Items.Insert(0, "(Todos)")
        End If
    End Sub

    Private Sub asunto_TextChanged(sender As Object, e As EventArgs) Handles asunto.TextChanged
        If sender.Text.ToString.Count > 1 Then
            Dim strings() As String = asunto.Text.ToLower().Split(" "c)
            Dim arr As String() = todosAsuntos.ToArray
            listado_asuntos_filtrado.Items.Clear()
            For Each um_texto As String In strings
                If Not um_texto = "" Then
                    Dim coincidencias As New List(Of String)()
                    For Each elemento As String In arr
                        If Not elemento = Nothing Then
                            If elemento.ToLower().Contains(um_texto) Then
                                coincidencias.Add(elemento)
                            End If
                        End If
                    Next
                    arr = coincidencias.ToArray()
                End If
            Next

            listado_asuntos_filtrado.Items.Insert(0, "(Todos)")
            If arr.Count = 1 Then
                listado_asuntos_filtrado.Items.AddRange(arr)
                listado_asuntos_filtrado.SetItemCheckState(1, CheckState.Checked)
                estadosAntAsuntos.Item(listado_asuntos_filtrado.Items(1).ToString) = CheckState.Checked
                If Not lista_asuntos.Items.Contains(listado_asuntos_filtrado.Items(1).ToString) Then
                    lista_asuntos.Items.Add(listado_asuntos_filtrado.Items(1).ToString)
                End If
            Else
                listado_asuntos_filtrado.Items.AddRange(arr)
            End If
        ElseIf sender.Text.ToString.Count = 0 Then
            listado_asuntos_filtrado.Items.Clear()
            listado_asuntos_filtrado.Items.AddRange(todosAsuntos.ToArray)
            listado_asuntos_filtrado.Items.Insert(0, "(Todos)")
        End If
    End Sub

    Private Sub limpiar_centros_Click(ByVal sender As Object, ByVal e As EventArgs) Handles limpiar_centros.Click
        centro.Text = ""
        lista_centros.Items.Clear()
        For i As Integer = 0 To listado_centros_filtrado.Items.Count - 1
            listado_centros_filtrado.SetItemCheckState(i, CheckState.Unchecked)
            estadosAntCentros.Item(listado_centros_filtrado.Items(i).ToString) = CheckState.Unchecked
        Next

        todosCentrosSelect = False
    End Sub
    Private Sub limpiar_cc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles limpiar_cc.Click
        cuenta_cotizacion.Text = ""
        lista_cc.Items.Clear()
        For i As Integer = 0 To listado_cc_filtrado.Items.Count - 1
            listado_cc_filtrado.SetItemCheckState(i, CheckState.Unchecked)
            estadosAntCC.Item(listado_cc_filtrado.Items(i).ToString) = CheckState.Unchecked
        Next

        todosCentrosSelect = False
        todosCCSelect = False
    End Sub

    ''' <summary>
    ''' Same reset as limpiar_centros_Click, for employees.
    ''' </summary>
    Private Sub limpiar_empleados_Click(ByVal sender As Object, ByVal e As EventArgs) Handles limpiar_empleados.Click
        empleado.Text = ""
        lista_empleados.Items.Clear()
        For i As Integer = 0 To listado_empleados_filtrado.Items.Count - 1
            listado_empleados_filtrado.SetItemCheckState(i, CheckState.Unchecked)
            estadosAntEmpleados.Item(listado_empleados_filtrado.Items(i).ToString) = CheckState.Unchecked
        Next

        todosEmpleadosSelect = False
    End Sub

    ''' <summary>
    ''' Same reset as limpiar_centros_Click, for matters.
    ''' </summary>
    Private Sub limpiar_asuntos_Click(ByVal sender As Object, ByVal e As EventArgs) Handles limpiar_asuntos.Click
        asunto.Text = ""
        lista_asuntos.Items.Clear()
        For i As Integer = 0 To listado_asuntos_filtrado.Items.Count - 1
            listado_asuntos_filtrado.SetItemCheckState(i, CheckState.Unchecked)
            estadosAntAsuntos.Item(listado_asuntos_filtrado.Items(i).ToString) = CheckState.Unchecked
        Next

        todosAsuntosSelect = False
    End Sub

    Private Sub generar_informe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles generar_informe.Click
        ' The handler is detached while the report is generated, so clicks arriving meanwhile do
        ' not start a second run. It is attached again at the end of the method.
        RemoveHandler generar_informe.Click, AddressOf generar_informe_Click
        ' The checked report type; its text is the key into infor.
        Dim radioItem As RadioButton = GroupBoxTiposInformes.Controls.OfType(Of RadioButton)().FirstOrDefault(Function(em) em.Checked)
        Dim resul As Integer = comprobarfiltros(radioItem.Text)

        ' Codes come from comprobarfiltros; 0 means every required filter is filled.
        If resul > 0 Then
            If resul = 1 Then
                MsgBox("No has seleccionado el tipo de informe", MsgBoxStyle.Critical)
            ElseIf resul = 2 Then
                MsgBox("La fecha fin no puede ser menor que la fecha de inicio", MsgBoxStyle.Critical)
            ElseIf resul = 3 Then
                MsgBox("No has seleccionado ningún centro o cuenta cotización", MsgBoxStyle.Critical)
            ElseIf resul = 4 Then
                MsgBox("No has seleccionado ningún empleado", MsgBoxStyle.Critical)
            ElseIf resul = 5 Then
                MsgBox("No has seleccionado ningún asunto", MsgBoxStyle.Critical)
            ElseIf resul = 6 Then
                MsgBox("No has seleccionado todas las opciones", MsgBoxStyle.Critical)
            End If
        Else
            ' Dates go out as zero-padded yyyy-MM-dd strings, the same form used when the lists
            ' were loaded.
            Dim fecha_i As String = f_inicio_informe.Value.Year & "-" & CStr(f_inicio_informe.Value.Month).PadLeft(2, "0"c) &
                                    "-" & CStr(f_inicio_informe.Value.Day).PadLeft(2, "0"c)
            Dim fecha_f As String = f_fin_informe.Value.Year & "-" & CStr(f_fin_informe.Value.Month).PadLeft(2, "0"c) &
                                    "-" & CStr(f_fin_informe.Value.Day).PadLeft(2, "0"c)

            ' Each id list stays empty when its select-all flag is set, and also when its chosen
            ' list is empty because the group was never used.
            Dim centros_id As New ArrayList
            Dim cc_id As New ArrayList
            If Not todosCentrosSelect Then
                For i As Integer = 0 To lista_centros.Items.Count - 1
                    ' Centre ids are looked up by the text after ")", as in the double-click
                    ' handlers.
                    Dim pos1 As Integer = lista_centros.Items(i).ToString.IndexOf(")") + 2
                    Dim centruniq As String = lista_centros.Items(i).ToString.Substring(pos1, Len(lista_centros.Items(i).ToString) - pos1)
                    centros_id.Add(cent.getI(centruniq))
                Next
            End If
            If Not todosCCSelect Then
                For i As Integer = 0 To lista_cc.Items.Count - 1
                    ' cc ids are looked up by the full display text.
                    cc_id.Add(cc.getI(lista_cc.Items(i).ToString))
                Next
            End If

            Dim emp_id As New ArrayList
            If Not todosEmpleadosSelect Then
                For i As Integer = 0 To lista_empleados.Items.Count - 1
                    Dim pos1 As Integer = lista_empleados.Items(i).ToString.IndexOf(" ")
                    Dim name_val As String = lista_empleados.Items(i).ToString.Substring(pos1 + 1, lista_empleados.Items(i).ToString.Count - (pos1 + 1))
                    Dim nombre_emp As String = lista_empleados.Items(i).ToString
                    ' empleados_ids and asuntos_ids are keyed by the full display text from the
                    ' latest load.
                    emp_id.Add(empleados_ids.Item(nombre_emp)("cod_empleado"))
                Next
            End If

            Dim asuntos_cod As New ArrayList
            If Not todosAsuntosSelect Then
                For i As Integer = 0 To lista_asuntos.Items.Count - 1
                    Dim nombre_asunto As String = lista_asuntos.Items(i).ToString
                    asuntos_cod.Add(asuntos_ids.Item(nombre_asunto)("id_subasunto"))
                Next
            End If

            Dim opciones As New ArrayList
            ' Radios are read before check boxes, so with the "Nóminas y finiquitos" defaults the
            ' codes arrive as A and then E.
            For Each r As RadioButton In grupo_opciones.Controls.OfType(Of RadioButton)()
                If r.Checked Then
                    ' Option codes are the text before the first "-", so "E-Detallado" gives "E".
                    opciones.Add(r.Text.Split("-"c)(0))
                End If
            Next

            For Each r As CheckBox In grupo_opciones.Controls.OfType(Of CheckBox)()
                If r.Checked Then
                    opciones.Add(r.Text.Split("-"c)(0))
                End If
            Next

            ' The title is the report name followed by the range, as "name (yyyy-MM-dd -
            ' yyyy-MM-dd)".
            Dim informe As New GenerarInforme(fecha_i, fecha_f, cc_id, centros_id, emp_id,
                                              asuntos_cod, opciones, radioItem.Text & " (" & fecha_i & " - " & fecha_f & ")", CStr(_auth_id), _id_empresa)

            ' id_tipo_informe selects the generator. Values outside 1 to 9 generate nothing, but
            ' the form is still reset.
            Select Case Integer.Parse(infor(radioItem.Text).Item("id_tipo_informe"))
                Case 1
                    informe.Generar_horasCentro()
                Case 2
                    informe.Generar_operariosCentro()
                Case 3
                    informe.Generar_fichaDias()
                Case 4
                    informe.Generar_costeFases()
                Case 5
                    informe.Generar_alertas()
                Case 6
                    informe.Generar_observaciones()
                Case 7
                    informe.Generar_fichaEmpleado()
                Case 8
                    informe.Generar_control_horas()
                Case 9
                    informe.Generar_control_horas_asunto()
            End Select
            ' After a report is generated, the form resets through cancelar_informe_Click.
            cancelar_informe_Click(cancelar_informe, New EventArgs)
        End If
        AddHandler generar_informe.Click, AddressOf generar_informe_Click
    End Sub

    ''' <summary>
    ''' Resets the form to the first report, clears the centre, employee and matter selections, sets
    ''' the range to the current month, unchecks all option controls and then applies the "Nóminas y
    ''' finiquitos" defaults.
    ''' </summary>
    Private Sub cancelar_informe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cancelar_informe.Click
        ' If the first radio is already checked, no CheckedChanged fires and the groups keep their
        ' current setup.
        DirectCast(GroupBoxTiposInformes.Controls(0), RadioButton).Checked = True
        limpiar_centros_Click(limpiar_centros, New EventArgs)
        limpiar_empleados_Click(limpiar_empleados, New EventArgs)
        limpiar_asuntos_Click(limpiar_asuntos, New EventArgs)

        ' The start goes to the first of the month before the end is set to the month's last day.
        f_inicio_informe.Value = New Date(Date.Now.Year, Date.Now.Month, 1)
        ' Resets the range to the whole current month: for month 4, meses(4) is 30, so the end is
        ' the 30th. Each assignment that changes a value fires f_inicio_informe_ValueChanged.
        f_fin_informe.Value = New Date(Date.Now.Year, Date.Now.Month, meses.Item(Date.Now.Month))

        For Each r As RadioButton In grupo_opciones.Controls.OfType(Of RadioButton)()
            r.Checked = False
        Next

        For Each r As CheckBox In grupo_opciones.Controls.OfType(Of CheckBox)()
            r.Checked = False
        Next

        ponerOpcionesDef("Nóminas y finiquitos")
    End Sub

    ''' <summary>
    ''' The checks below return 2 to 6 and the first failing one wins, so only one message shows per
    ''' click.
    ''' </summary>
    Private Function comprobarfiltros(ByVal nombre As String) As Integer
        '1=no tipo informe,2=no fecha,3=no centro/cc,4=no empleado,5=no asunto,6=no opcion
        If infor(nombre).Item("permite_filtrar_fechas") = 1 Then
            ' Compares the full DateTime values, time of day included; equal values pass.
            If f_fin_informe.Value < f_inicio_informe.Value Then
                Return 2
            End If
        End If
        If infor(nombre).Item("permite_filtrar_centros") = 1 Then
            If _id_empresa = 1 Then
                ' With _id_empresa 1, both a cc and a centre must be chosen.
                If lista_centros.Items.Count = 0 Or lista_cc.Items.Count = 0 Then
                    Return 3
                End If
            Else
                ' Without _id_empresa 1, a chosen centre is enough.
                If lista_centros.Items.Count = 0 Then
                    Return 3
                End If
            End If
        End If
        If infor(nombre).Item("permite_filtrar_empleados") = 1 Then
            If lista_empleados.Items.Count = 0 Then
                Return 4
            End If
        End If
        If infor(nombre).Item("permite_filtrar_asuntos") = 1 Then
            If lista_asuntos.Items.Count = 0 Then
                Return 5
            End If
        End If
        If infor(nombre).Item("permite_opciones") = 1 Then
            ' The radio rule applies only when the options group holds more than one radio.
            If grupo_opciones.Controls.OfType(Of RadioButton)().Count > 1 Then
                Dim pasa As Boolean = False
                For Each r As RadioButton In grupo_opciones.Controls.OfType(Of RadioButton)()
                    If r.Checked = False Then
                        pasa = True
                        Exit For
                    End If
                Next
                If Not pasa Then
                    Return 6
                End If
            End If
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Handles both pickers. Every list depends on the range, so any date change clears the
    ''' selections. Later groups then wait for a new centre choice when centre filtering applies;
    ''' otherwise they are reloaded for the new dates.
    ''' </summary>
    Private Sub f_inicio_informe_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles f_inicio_informe.ValueChanged, f_fin_informe.ValueChanged
        If infor(informeSeleccionado).Item("permite_filtrar_centros") = 1 Then
            limpiar_cc_Click(limpiar_cc, New EventArgs)
            limpiar_centros_Click(limpiar_centros, New EventArgs)
            ' With _id_empresa 1 the centre group closes until a cc is chosen again; otherwise it
            ' stays open with its selections cleared.
            If _id_empresa = 1 Then
                ActivarDesactivarGroupbox(grupo_centro, False, False, "")
            End If
        End If
        If infor(informeSeleccionado).Item("permite_filtrar_empleados") = 1 Then
            limpiar_empleados_Click(limpiar_empleados, New EventArgs)
            If infor(informeSeleccionado).Item("permite_filtrar_centros") = 1 Then
                ActivarDesactivarGroupbox(grupo_empleados, False, False, "")
            Else
                ' Without centre filtering, the group reloads at once for the new range with no
                ' centre narrowing.
                ActivarDesactivarGroupbox(grupo_empleados, True, True, "")
            End If
        End If
        If infor(informeSeleccionado).Item("permite_filtrar_asuntos") = 1 Then
            limpiar_asuntos_Click(limpiar_asuntos, New EventArgs)
            If infor(informeSeleccionado).Item("permite_filtrar_centros") = 1 Then
                ActivarDesactivarGroupbox(grupo_asuntos, False, False, "")
            Else
                ActivarDesactivarGroupbox(grupo_asuntos, True, True, "")
            End If
        End If
    End Sub

    Private Sub ayuda_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ayuda.LinkClicked
        ' The help window is not modal, so it does not block this form.
        lanzarAyuda()
    End Sub

    Private Sub Filtros_form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is on, so F1 reaches the form from whichever control has focus.
        If e.KeyCode = Keys.F1 Then
            lanzarAyuda()
        End If
    End Sub

    ''' <summary>
    ''' Each call creates and shows a new VentanaAyuda, with indice set before Show.
    ''' </summary>
    Private Sub lanzarAyuda()
        Dim ay As New VentanaAyuda()
        ay.indice = 7
        ay.Show()
    End Sub

    ''' <summary>
    ''' Works by position, not name. Controls(0) is the "A" radio and Controls(5) the "E-Detallado"
    ''' box, so this holds only while grupo_opciones has the "Nóminas y finiquitos" layout.
    ''' </summary>
    Private Sub ponerOpcionesDef(ByVal nombre As String)
        If nombre.Equals("Nóminas y finiquitos") Then
            DirectCast(grupo_opciones.Controls(0), RadioButton).Checked = True
            DirectCast(grupo_opciones.Controls(5), CheckBox).Checked = True
        End If
    End Sub

    Private Sub Filtros_form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose(True)
    End Sub

    ''' <summary>
    ''' FileManager is shown modally and disposed as soon as it closes.
    ''' </summary>
    Private Sub open_generados_Click(sender As Object, e As EventArgs) Handles open_generados.Click
        Dim mostrar_files As New FileManager
        mostrar_files.ShowDialog()
        mostrar_files.Dispose()
    End Sub

    Private Sub Filtros_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' With KeyPreview on, marking Enter handled keeps it from reaching the focused control.
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
        End If
    End Sub
End Class
