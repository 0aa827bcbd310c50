Imports System.ComponentModel
Imports System.Text
Imports MySqlConnector
Imports System.Deployment.Application
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports ControlDeHoras.Tools

Partial Public Class NuevoParte_form
    Inherits Form

    ''' <summary>
    ''' Pressing Enter in the drop-down list confirms the choice. If nothing is selected, the first
    ''' item is taken. The chosen text is copied into the subasunto box. AsuntoSel is rebuilt as
    ''' "asunto-subasunto", which is the key later used to look up ids in asuntos_ids.
    ''' </summary>
    Private Sub lista_subasuntos_KeyUp(sender As Object, e As KeyEventArgs) Handles lista_subasuntos.KeyUp
        If e.KeyCode = Keys.Enter Then
            lista_subasuntos.Hide()
            If lista_subasuntos.SelectedItem = Nothing Then lista_subasuntos.SelectedIndex = 0
            subasunto.Text = lista_subasuntos.SelectedItem.ToString
            AsuntoSel = asunto.Text & "-" & lista_subasuntos.SelectedItem.ToString
        End If
    End Sub

    ''' <summary>
    ''' Arrow keys step through lista_subasuntos using the current text's position, with the list
    ''' kept hidden. Up moves to the following index and Down to the preceding one. If the text is
    ''' not in the list, IndexOf gives -1: Up then lands on index 0 (-1 + 1), while Down does
    ''' nothing (-1 - 1 &lt; 0). With one item or none, neither key changes anything.
    ''' </summary>
    Private Sub subasunto_KeyUp(sender As Object, e As KeyEventArgs) Handles subasunto.KeyUp
        lista_subasuntos.Hide()
        If e.KeyCode = Keys.Up Then
            Dim act As Integer = 0
            If lista_subasuntos.Items.Count > 1 Then
                act = lista_subasuntos.Items.IndexOf(subasunto.Text)
                If (act + 1) < lista_subasuntos.Items.Count Then
                    lista_subasuntos.SelectedIndex = act + 1
                    subasunto.Text = lista_subasuntos.SelectedItem.ToString
                    AsuntoSel = asunto.Text & "-" & lista_subasuntos.SelectedItem.ToString
                End If
            End If

        ElseIf e.KeyCode = Keys.Down Then
            Dim act As Integer = 0
            If lista_subasuntos.Items.Count > 1 Then
                act = lista_subasuntos.Items.IndexOf(subasunto.Text)
                If (act - 1) >= 0 Then
                    lista_subasuntos.SelectedIndex = act - 1
                    subasunto.Text = lista_subasuntos.SelectedItem.ToString
                    AsuntoSel = asunto.Text & "-" & lista_subasuntos.SelectedItem.ToString
                End If
            End If
        End If
        ' The list is sized to one row more than its items, for example 4 items at ItemHeight 13
        ' gives 65 pixels.
        lista_subasuntos.Height = lista_subasuntos.ItemHeight * (lista_subasuntos.Items.Count + 1)
    End Sub
    ''' <summary>
    ''' Leaving the box forces the text to a known subasunto. Unknown text falls back to the first
    ''' list item, with a warning only when the box was not empty. Known text rebuilds AsuntoSel
    ''' only when AsuntoSel does not already contain "-" followed by that text.
    ''' </summary>
    Private Sub subasunto_Leave(sender As Object, e As EventArgs) Handles subasunto.Leave
        If lista_subasuntos.Items.Contains(subasunto.Text) = False Then
            If subasunto.Text <> "" Then
                MsgBox("Este subasunto no existe debe crearlo")
            End If
            ' This assumes the list has at least one item. Setting index 0 is what gives
            ' SelectedItem a value for the next two lines.
            lista_subasuntos.SelectedIndex = 0
            subasunto.Text = lista_subasuntos.SelectedItem.ToString
            AsuntoSel = asunto.Text & "-" & lista_subasuntos.SelectedItem.ToString
        Else
            If AsuntoSel.Contains("-" & subasunto.Text) = False Then
                AsuntoSel = asunto.Text & "-" & subasunto.Text
            End If
        End If
    End Sub
    Private Sub desbloquear_horas_Click(sender As Object, e As EventArgs) Handles desbloquear_horas.Click

        ' Each entry's value in camposHoras is indexed by "campo" to reach a control, and every
        ' one of those controls is enabled again.
        For Each Item As DictionaryEntry In camposHoras
            Item.Value("campo").Enabled = True
        Next

    End Sub
    Private Sub ayuda_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ayuda.LinkClicked
        ' The help index depends on the active tab: 2 for the first tab, 3 for any other.
        If TabPicaje.SelectedIndex = 0 Then
            indiceAyuda = 2
        Else
            indiceAyuda = 3
        End If
        lanzarAyuda()
    End Sub

    Private Sub lanzarAyuda()
        ' The help window is shown modeless, so this form stays usable while it is open.
        Dim va As New VentanaAyuda() With {.indice = indiceAyuda}
        va.Show()
    End Sub
    Private Sub NuevoParte_form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dispose(True)
    End Sub

    Private Sub nuevo_asunto_Click(sender As Object, e As EventArgs) Handles nuevo_asunto.Click
        ' The child dialog gets the same user and company ids as this form.
        Dim f As New NuevoAsunto_form With {._auth_id = _auth_id, ._id_empresa = _id_empresa}
        ' ChildFormClosedAsunto runs when the dialog closes, before ShowDialog returns and before
        ' Dispose is called.
        AddHandler f.FormClosed, AddressOf ChildFormClosedAsunto
        f.ShowDialog()
        f.Dispose()
    End Sub

    Private Sub cargar_emple_subasunto_Click(sender As Object, e As EventArgs) Handles cargar_emple_subasunto.Click
        Dim lista_fechas_posteriores As New ArrayList
        Dim fecha_aux As String
        ' With no dates in listado_fechas, the single date comes from the ano, mes and dia boxes,
        ' joined as year-month-day.
        If listado_fechas.Items.Count = 0 Then
            fecha_aux = ano.Text & "-" & mes.Text & "-" & dia.Text
            lista_fechas_posteriores.Add(fecha_aux)
        Else
            For Each fecha As String In listado_fechas.Items
                ' List entries are day/month/year. Reversing the three parts gives the
                ' year-month-day form the SQL below compares against, so "dd/mm/yyyy" becomes
                ' "yyyy-mm-dd".
                Dim fecha_mysql = fecha.Split("/")(2) & "-" & fecha.Split("/")(1) & "-" & fecha.Split("/")(0)
                lista_fechas_posteriores.Add(fecha_mysql)
            Next
        End If
        ' Mode 1 restricts the search to the selected subasunto. Both ids come from asuntos_ids
        ' using the AsuntoSel key.
        cargarEmpleadosPorAsunto(1, lista_fechas_posteriores, asuntos_ids(AsuntoSel)("id_asunto_padre"), asuntos_ids(AsuntoSel)("id_subasunto"))
    End Sub

    Private Sub cargar_emple_todos_subasuntos_Click(sender As Object, e As EventArgs) Handles cargar_emple_todos_subasuntos.Click
        Dim lista_fechas_posteriores As New ArrayList
        Dim fecha_aux As String
        If listado_fechas.Items.Count = 0 Then
            fecha_aux = ano.Text & "-" & mes.Text & "-" & dia.Text
            lista_fechas_posteriores.Add(fecha_aux)
        Else
            For Each fecha As String In listado_fechas.Items
                Dim fecha_mysql = fecha.Split("/")(2) & "-" & fecha.Split("/")(1) & "-" & fecha.Split("/")(0)
                lista_fechas_posteriores.Add(fecha_mysql)
            Next
        End If
        ' Mode 2 searches every subasunto of the selected subasunto's parent asunto.
        cargarEmpleadosPorAsunto(2, lista_fechas_posteriores, asuntos_ids(AsuntoSel)("id_asunto_padre"), asuntos_ids(AsuntoSel)("id_subasunto"))
    End Sub

    ''' <summary>
    ''' Adds to emple_select every employee who clocked on the target subasunto(s) in the five days
    ''' up to the earliest given date. The employee must also be classed 'Alta' at that date.
    ''' Existing entries in emple_select are kept; only names not already listed are appended.
    ''' </summary>
    Private Sub cargarEmpleadosPorAsunto(modo As Integer, lista_fechas As ArrayList, id_asunto_padre As String, id_subasunto As String)

        Dim cbd As BBDD = New BBDD
        Dim condiciones As String = ""
        Dim subasuntosDeAsunto As String = ""
        ' Both ids must be non-empty; otherwise nothing is queried and the user is told no asunto
        ' is selected.
        If id_asunto_padre <> "" And id_subasunto <> "" Then
            Try
                If cbd.isOpen = False Then cbd.abrirConexion()
                If modo = 1 Then
                    If lista_fechas.Count > 0 Then
                        ' Sorting puts the earliest date first when the parts are zero-padded,
                        ' because year-month-day text sorts in date order. For example, 2-digit
                        ' months such as 03 sort before 11. That earliest date, lista_fechas(0),
                        ' is the window end and the reference date for the status.
                        lista_fechas.Sort()
                        condiciones = " BETWEEN DATE_ADD('" & lista_fechas(0) & "', INTERVAL -5 DAY) AND '" & lista_fechas(0) & "' "
                    Else
                        ' With no dates, the window is instead the five days ending at that
                        ' subasunto's latest picaje date.
                        condiciones = " BETWEEN DATE_ADD((SELECT max(f_picaje) AS fecha FROM historico_picajes WHERE id_subasunto = " & id_subasunto & "), INTERVAL -5 DAY) AND (SELECT max(f_picaje) AS fecha FROM historico_picajes WHERE id_subasunto = " & id_subasunto & ") "
                    End If
                    subasuntosDeAsunto = id_subasunto
                    ' For each contract, estado_empleado is worked out against the reference date.
                    ' No end date and a start before the reference date gives 'Alta'. A start
                    ' after it gives 'Prevision de entrada'. A start on the same day gives 'Sin
                    ' Histórico'. An end date gives 'En Cartera' or 'Alta (con Baja planificada)'.
                    ' HAVING keeps only the plain 'Alta' rows.
                    Dim consultaEmpleados As String = "SELECT DISTINCT
                                        e.cod_RRHH,
	                                UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS empleado,
                                    If(hc.f_baja IS NULL, if(hc.f_alta > '" & lista_fechas(0) & "', 'Prevision de entrada', if(hc.f_alta < '" & lista_fechas(0) & "','Alta', 'Sin Histórico')),if(hc.f_baja < '" & lista_fechas(0) & "','En Cartera', 'Alta (con Baja planificada)')) as estado_empleado
                                FROM historico_picajes As h
                                LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = h.id_historico_contrato
                                LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado
                                LEFT JOIN historico_contratos AS hc2 ON hc2.cod_empleado=e.cod_empleado AND ('" & lista_fechas(0) & "' >= hc.f_alta AND ('" & lista_fechas(0) & "' <= hc.f_baja OR hc.f_baja IS NULL))
                                WHERE h.id_subasunto IN (" & subasuntosDeAsunto & ") AND h.f_picaje " & condiciones & " HAVING estado_empleado = 'Alta'"

                    Dim empl As MySqlDataReader = cbd.consulta(consultaEmpleados)
                    While empl.Read
                        ' Entries have the form "(cod_RRHH) APELLIDOS, NOMBRE". FindString does a
                        ' case-insensitive prefix search, so it is used to avoid adding the same
                        ' employee twice.
                        If emple_select.FindString("(" & empl("cod_RRHH") & ") " & empl("empleado")) = -1 Then
                            emple_select.Items.Add("(" & empl("cod_RRHH") & ") " & empl("empleado"))
                        End If

                    End While
                    ' The reader has to be closed before the connection can run another command.
                    empl.Close()
                Else
                    'Seleccionar todos los subasuntos del asunto padre seleccionado
                    Dim cSubasuntos As String = "SELECT id_subasunto FROM subasuntos WHERE id_asunto = " & id_asunto_padre
                    ' All subasunto ids are read into memory and the reader closed first. The
                    ' per-subasunto queries below need the connection free while they run.
                    Dim dr As MySqlDataReader = cbd.consulta(cSubasuntos)
                    ' This local list shadows the form's lista_subasuntos control inside this
                    ' branch.
                    Dim lista_subasuntos As New ArrayList
                    While dr.Read
                        lista_subasuntos.Add(dr("id_subasunto"))
                    End While
                    dr.Close()
                    ' One query per subasunto. The date window is rebuilt for each one, because
                    ' the no-dates form depends on that subasunto's latest picaje.
                    For Each item In lista_subasuntos
                        If lista_fechas.Count > 0 Then
                            lista_fechas.Sort()
                            condiciones = " BETWEEN DATE_ADD('" & lista_fechas(0) & "', INTERVAL -5 DAY) AND '" & lista_fechas(0) & "' "
                        Else
                            condiciones = " BETWEEN DATE_ADD((SELECT max(f_picaje) AS fecha FROM historico_picajes WHERE id_subasunto = " & item & "), INTERVAL -5 DAY) AND (SELECT max(f_picaje) AS fecha FROM historico_picajes WHERE id_subasunto = " & item & ") "
                        End If
                        Dim cEmpleados As String = "SELECT DISTINCT
                                               e.cod_RRHH,
	                                UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS empleado,
                                    If(hc.f_baja IS NULL, if(hc.f_alta > '" & lista_fechas(0) & "', 'Prevision de entrada', if(hc.f_alta < '" & lista_fechas(0) & "','Alta', 'Sin Histórico')),if(hc.f_baja < '" & lista_fechas(0) & "','En Cartera', 'Alta (con Baja planificada)')) as estado_empleado
                                FROM historico_picajes As h
                                LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = h.id_historico_contrato
                                LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado
                                LEFT JOIN historico_contratos AS hc2 ON hc2.cod_empleado=e.cod_empleado AND ('" & lista_fechas(0) & "' >= hc.f_alta AND ('" & lista_fechas(0) & "' <= hc.f_baja OR hc.f_baja IS NULL))
                                WHERE h.id_subasunto IN (" & item & ") AND h.f_picaje " & condiciones & " HAVING estado_empleado = 'Alta'"
                        Dim res As MySqlDataReader = cbd.consulta(cEmpleados)
                        While res.Read
                            If emple_select.FindString("(" & res("cod_RRHH") & ") " & res("empleado")) = -1 Then
                                emple_select.Items.Add("(" & res("cod_RRHH") & ") " & res("empleado"))
                            End If

                        End While
                        res.Close()
                    Next
                End If
                If emple_select.Items.Count = 0 Then
                    MsgBox("No se han encontrado resultados.", MsgBoxStyle.Exclamation)
                End If
                ' The label shows the total number of entries in emple_select, including any that
                ' were there before this call.
                total_empleados.Text = Integer.Parse(emple_select.Items.Count)
            Catch ex As MySqlException
                ' Database errors are passed on with their MySQL error number; any other exception
                ' is passed on with 0.
                err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar Empleados Asuntos", Nothing, Nothing, ex.Number)
            Catch ex As Exception
                err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar Empleados Asuntos", Nothing, Nothing, 0)
            Finally
                ' The connection is closed whether the queries succeed or fail.
                cbd.cerrarConexion()
            End Try
        Else
            MsgBox("No se ha seleccionado ningun asunto")
        End If

    End Sub

    Private Sub NuevoParte_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Enter typed on the form is marked as handled so it goes no further.
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
        End If
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' RunWorkerAsync cannot start a worker that is still busy. So a running check is asked to
        ' cancel, and the UI thread pumps messages until it ends before starting a new one.
        If BackgroundWorkerCola.IsBusy Then
            BackgroundWorkerCola.CancelAsync()
            While BackgroundWorkerCola.IsBusy
                System.Windows.Forms.Application.DoEvents()
            End While

            BackgroundWorkerCola.RunWorkerAsync()
            Exit Sub
        End If
        BackgroundWorkerCola.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorkerCola_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerCola.DoWork
        ' This runs off the UI thread. Its Boolean result is handed to RunWorkerCompleted, which
        ' runs on the UI thread and can update the status bar safely.
        e.Result = tool.hayInternet
    End Sub

    Private Sub BackgroundWorkerCola_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerCola.RunWorkerCompleted
        ' True shows a green "Conectado" and anything else a red "Sin Conexión".
        If e.Result = True Then
            ToolStripStatusLabel3.ForeColor = System.Drawing.Color.Green
        Else
            ToolStripStatusLabel3.ForeColor = System.Drawing.Color.Red
        End If
        ToolStripStatusLabel3.Text = IIf(e.Result = True, "Conectado", "Sin Conexión") & ";"
        ' The queue counters are read from tool again on each completed check, so the status bar
        ' refreshes at the timer's rate.
        ToolStripStatusLabel1.Text = " Total Encolados: " & tool.getTotalCola & "; Pendientes: " & tool.getElementosArrayErrores & "; Correctos: " & tool.getCorrectosCola & "; Con error: " & tool.getErroresCola & ";"
    End Sub

    Private Sub buscarCerrados_CheckedChanged(sender As Object, e As EventArgs) Handles buscarCerrados.CheckedChanged
        If buscarCerrados.Checked Then
            buscarCerrados.BackColor = Color.OrangeRed
            buscarAsuntosCerrados = True
            todosAsuntos = asunt.getAsuntos(buscarAsuntosCerrados)
            asuntos_ids = asunt.getIds()
        Else
            buscarCerrados.BackColor = Control.DefaultBackColor
            buscarAsuntosCerrados = False
            todosAsuntos = asunt.getAsuntos(buscarAsuntosCerrados)
            asuntos_ids = asunt.getIds()
        End If

    End Sub
    ''' <summary>
    ''' FormD decomposition splits accented letters into a base letter plus combining marks.
    ''' Dropping the NonSpacingMark characters removes the accents, so "Histórico" becomes
    ''' "Historico". The result is left decomposed apart from those marks.
    ''' </summary>
    Public Shared Function RemoveDiacritics(ByVal s As String) As String
        Dim normalizedString As String = s.Normalize(NormalizationForm.FormD)
        Dim stringBuilder As New StringBuilder()
        For i As Integer = 0 To normalizedString.Length - 1
            Dim c As Char = normalizedString(i)
            If CharUnicodeInfo.GetUnicodeCategory(c) <> UnicodeCategory.NonSpacingMark Then
                stringBuilder.Append(c)
            End If
        Next
        Return stringBuilder.ToString()
    End Function

    Private Sub renombrar_subasunto_Click(sender As Object, e As EventArgs) Handles bt_renombrar_subasunto.Click
        Dim cbd As New BBDD
        ' Nothing happens when no subasunto is filled in. The id lookup below uses the current
        ' AsuntoSel.
        If IsNothing(subasunto.Text) Or subasunto.Text.Trim = "" Then Exit Sub
        Dim subasunto_id = asuntos_ids(AsuntoSel)("id_subasunto")
        Dim nuevo_nombre As String = InputBox("Introduzca el nuevo nombre del subasunto", "RENOMBRAR SUBASUNTO")
        ' Cancelling the InputBox returns an empty string, so cancel is reported the same way as a
        ' blank name.
        If nuevo_nombre.Trim = "" Then
            MsgBox("Nombre incorrecto. Proceso cancelado")
            Exit Sub
        End If
        ' EscapeString escapes quote and backslash characters so the name can sit inside the
        ' quoted SQL literal.
        Dim nombre_seguro As String = MySqlHelper.EscapeString(nuevo_nombre)
        Try
            If cbd.isOpen = False Then cbd.abrirConexion()
            ' The new name is written to both nombre_subasunto and descripcion. Any exception is
            ' swallowed after the connection is closed.
            cbd.manipuladorDatos("UPDATE subasuntos Set nombre_subasunto = '" & nombre_seguro & "', descripcion = '" & nombre_seguro & "' 
WHERE id_subasunto = " & subasunto_id)
            cbd.cerrarConexion()
        Catch ex As Exception
            cbd.cerrarConexion()
        End Try
    End Sub

    Private Sub asignar_delegacion_a_subasunto_Click(sender As Object, e As EventArgs) Handles bt_asignar_delegacion.Click
        Dim cbd As New BBDD
        If IsNothing(subasunto.Text) Or subasunto.Text.Trim = "" Then Exit Sub
        Dim subasunto_id = asuntos_ids(AsuntoSel)("id_subasunto")
        Dim id_delegacion As Integer
        ' The delegation lists are rebuilt from deleg on each click, so the dialog reflects
        ' current data.
        If todosDelegaciones.Count > 0 Then
            todosDelegaciones.Clear()
            delegaciones_ids.Clear()
        End If
        todosDelegaciones = deleg.getDelegaciones()
        delegaciones_ids = deleg.getDIds()

        Dim datos = New DataTable
        datos.Columns.Add("id_delegacion", GetType(Integer)) ' Tipo de dato debe ser del que corresponda
        datos.Columns.Add("delegacion", GetType(String))  ' Aquí se debe pasar el miembro (Name) que se visualiza
        '
        ' Recorrido de contenido actual del Hastable para crear las filas del DataTable
        '
        For Each delg As DictionaryEntry In delegaciones_ids
            ' Each hashtable key (the delegation name) becomes the visible text. Its value becomes
            ' the hidden id that FrmInputCombo returns for the selected row.
            datos.Rows.Add(
                delg.Value, ' Valor oculto Id que se obtiene en función del elemento seleccionado
                delg.Key.ToString)  ' Valor que va directamente desde la key del Hastable
        Next
        ' Using disposes the dialog on both paths, including the early Exit Sub on cancel.
        Using combo_delegaciones As New FrmInputCombo
            ' Se carga el Control con los datos del DataTable
            combo_delegaciones.CargarValores(datos)

            ' Se muestra el formulario tipo diálogo para selección del Id
            If combo_delegaciones.ShowDialog(Me) = DialogResult.OK Then
                ' Se obtiene el Id en función de lo que se ha seleccionado en el combo
                id_delegacion = combo_delegaciones.IdSeleccionado
            Else
                ' Any result other than OK ends the method without touching the database.
                Exit Sub
            End If
        End Using
        Try
            If cbd.isOpen = False Then cbd.abrirConexion()
            ' The chosen delegation id is stored on the subasunto. As with renaming, errors are
            ' swallowed after the connection is closed.
            cbd.manipuladorDatos("UPDATE subasuntos Set id_delegacion = " & id_delegacion & " WHERE id_subasunto = " & subasunto_id)
            cbd.cerrarConexion()
        Catch ex As Exception
            cbd.cerrarConexion()
        End Try
    End Sub
End Class
