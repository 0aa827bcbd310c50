Imports System.Globalization
Imports System.Threading
Imports System.Data.SqlClient
Imports MySqlConnector
Imports System.ComponentModel
Imports System.DirectoryServices.Protocols
Imports System.Deployment.Application
Imports WinFormAnimation
Imports System.Security.Policy
Imports System.Text.RegularExpressions

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tab index 1 is the multi-entry page; any other index restores the single-entry layout.
    ''' </summary>
    Private Sub TabPicaje_Selected(sender As Object, e As TabControlEventArgs) Handles TabPicaje.Selected
        If e.TabPageIndex = 1 Then
            'se va al formulario de VARIOS PARTE
            'RESETEAMOS CAMPOS GENERALES
            centro.Text = ""
            empleado_mult.Text = ""
            'CARGAR LISTA DE EMPLEADOS
            listado_empleados.Items.Clear()
            listado_empleados.Items.AddRange(todosEmpleados.ToArray)
            listado_empleados.Items.Insert(0, "(Todos)")
            'CARGAR LISTA DE CENTROS
            If todosCentros.Count > 0 Then
                todosCentros.Clear()
                centros_ids.Clear()
            End If
            ' Centre names and their id dictionary are reloaded together so that lookups by centre
            ' name match the list the user filters.
            todosCentros = cent.getCentros()
            centros_ids = cent.getIds()
            'ESTABLECIMIENTO DE CONTROLES EXCLUSIVOS
            label25.Show()
            grid_picaje_dia.Hide()
            label26.Hide()
            grid_ult_picaje.Hide()
            grid_partes.Hide()
            label43.Hide()
            label33.Hide()
            grupo_informacion.Hide()
            listado_fechas.Show()
            total_fechas.Show()
            limpiar_horas.Show()
            calendario.Show()
            new_calendario.Show()
            cargarCalendarioFechasNacionales()
            label39.Hide() : label40.Hide() : total_convencionales.Hide() : total_otras.Hide()
            'SI ESTÁ MULTISELECCIONADO SE DESMARCAN LAS FECHAS y se carga el calendario que pudiera haber seleccionada alguna fecha            
            If multiple = True AndAlso listado_fechas.Items.Count > 0 Then
                Dim fechas As String = ""
                For Each item As String In listado_fechas.Items
                    Dim fechaSplit() As String
                    fechaSplit = item.Split("/")
                    'Reordenamos las fechas para adaptarlo a la BBDD
                    Dim fecha As String = "'" + fechaSplit(2) + "-" + fechaSplit(1) + "-" + fechaSplit(0) + "',"
                    fechas = fechas + fecha
                Next
                fechas = fechas.TrimEnd(",")
                If _miCnf("E")("id_estado_alerta") = 4 Then 'Solo vamos a pillar empleados ACTIVOS, si el estado de las alertas es EN BOLSA Y EXCEDENCIA vamos a pillar SOLO los de excedencia, si no la diferencia es los que no tiene contrato en activo
                    todosEmpleados = empl.getEmpleados(fechas, 0, True)
                Else
                    todosEmpleados = empl.getEmpleados(fechas, 1, True)
                End If

                empleados_ids = empl.getIds
            End If
        Else
            'Vuelve al formulario de picaje simple

            label25.Hide()
            grid_picaje_dia.Show()
            label26.Show()
            grid_ult_picaje.Show()
            label33.Show()
            grid_partes.Show()
            label43.Show()
            grupo_informacion.Show()
            listado_fechas.Hide()
            total_fechas.Hide()
            limpiar_horas.Hide()
            calendario.Hide()
            new_calendario.Hide()
            label39.Show() : label40.Show() : total_convencionales.Show() : total_otras.Show()
        End If
        ' The centre suggestion list is hidden whichever tab was chosen.
        lista_centros.Visible = False
    End Sub
    Private Sub centro_TextChanged(sender As Object, e As EventArgs) Handles centro.TextChanged
        'filtramos por empresa según el texto introducido
        If sender.Text.ToString().Count() > 0 Then
            Dim texto() As String = centro.Text.ToLower.Split(" ")
            lista_centros.Items.Clear()
            Dim aux() As String = todosCentros.ToArray
            For Each palabra In texto
                If palabra <> "" Then
                    aux = aux.Where(Function(cz)
                                        Return cz.ToLower.Contains(palabra)
                                    End Function).Select(Function(s) s).ToArray
                End If
            Next
            ' A single match is selected and passed to the click handler, which rewrites
            ' centro.Text and so re-enters this handler; afterwards the field is locked until
            ' text_Enter unlocks it.
            If aux.Count = 1 Then
                lista_centros.Items.AddRange(aux)
                lista_centros.SetSelected(0, True)
                lista_centros_Click(sender, e)
                lista_centros.Hide()
                centro.ReadOnly = True
                centro.BackColor = Color.White
            Else
                If aux.Count = 0 Then
                    ' With no match, the last typed character is dropped. Setting Text re-runs
                    ' this handler, so the text shrinks back to the longest input that still
                    ' matches something, and the caret is then moved to the end.
                    centro.Text = centro.Text.Remove(centro.Text.Length - 1)
                    centro.Select(centro.Text.Length, 0)
                Else
                    lista_centros.Items.AddRange(aux)
                    lista_centros.Show()
                    lista_centros.BringToFront()
                End If
            End If
        Else
            ' Empty text shows all employees again.
            listado_empleados.Items.Clear()
            listado_empleados.Items.AddRange(todosEmpleados.ToArray)
            listado_empleados.Items.Insert(0, "(Todos)")
        End If
    End Sub
    Private Sub lista_centros_Click(sender As Object, e As EventArgs) Handles lista_centros.Click
        If lista_centros.SelectedIndex >= 0 Then  'sólo si seleccionamos un ítem de la listbox, avanzamos
            ' Items are read as "(code) name": the name starts two characters after ")". For "(12)
            ' Sede", IndexOf(")") is 3, so inicio is 5 and sel is "Sede". An item without ")"
            ' gives inicio 1.
            Dim inicio As Integer = lista_centros.SelectedItem.ToString.IndexOf(")") + 2
            Dim sel As String = lista_centros.SelectedItem.ToString.Substring(inicio, Len(lista_centros.SelectedItem.ToString) - inicio)
            centro.Text = sel
            lista_centros.Items.Clear()
            lista_centros.Hide()
            ' The centre name, not its id, is what filtrarItems compares against each employee's
            ' centro_trabajo.
            filtrarItems(centro.Text)
        End If
    End Sub
    Private Sub lista_centros_KeyUp(sender As Object, e As KeyEventArgs) Handles lista_centros.KeyUp
        If e.KeyCode = Keys.Enter Then      'sólo si pulsamos ENTER sobre un elemento del listbox, avanzamos
            ' Pressing Enter with nothing highlighted takes the first suggestion.
            If lista_centros.SelectedItem = Nothing Then lista_centros.SelectedIndex = 0
            Dim inicio As Integer = lista_centros.SelectedItem.ToString.IndexOf(")") + 2
            Dim sel As String = lista_centros.SelectedItem.ToString.Substring(inicio, Len(lista_centros.SelectedItem.ToString) - inicio)
            centro.Text = sel
            lista_centros.Hide()
            filtrarItems(centro.Text)
        End If
    End Sub
    Private Sub filtrarItems(ByVal c As String)
        Dim aux As New List(Of String)
        cargarCalendarioFechasNacionales()  'al cargar el calendario recargamos el festivo provincial
        For Each i As String In todosEmpleados
            If empleados_ids(i)("centro_trabajo") = c Then
                aux.Add(i)
            End If
        Next
        listado_empleados.Items.Clear()
        listado_empleados.Items.AddRange(aux.ToArray)
        listado_empleados.Items.Insert(0, "(Todos)")
    End Sub
    ''' <summary>
    ''' Returns the id of a contract in historico_contratos whose date range contains fecha: f_alta
    ''' at or before the date, and f_baja at or after it or NULL for an open contract. With no
    ''' matching row it returns 0; if several rows match, the last one read wins.
    ''' </summary>
    Private Function getContrato(fecha As String, cod_empleado As Integer) As Integer
        Dim Bd As New BBDD
        If Bd.isOpen = False Then
            Bd.abrirConexion()
        End If
        Dim consulta As String = "SELECT 
		                        h.id_historico_contrato    
                            FROM historico_contratos AS h
                            WHERE h.cod_empleado = @cod_empleado AND h.f_alta <= @fecha AND (h.f_baja >= @fecha OR h.f_baja IS NULL)"
        Dim id_contrato As Long = 0
        ' A separate connection is opened from Bd.conectionString for the query; Bd's own state is
        ' opened and closed around it.
        Using conexion As New MySqlConnection(Bd.conectionString)
            conexion.Open()
            Using cmd As New MySqlCommand(consulta, conexion)
                cmd.Parameters.AddWithValue("@cod_empleado", cod_empleado)
                cmd.Parameters.AddWithValue("@fecha", fecha)
                Using Reader = cmd.ExecuteReader()
                    While Reader.Read
                        id_contrato = IIf(Reader("id_historico_contrato") & "" = "", 0, Long.Parse(Reader("id_historico_contrato")))
                    End While
                End Using
            End Using
        End Using
        Bd.cerrarConexion()
        Return id_contrato
    End Function
    Private Sub listado_empleados_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles listado_empleados.ItemCheck
        Dim inicio As Integer = listado_empleados.Items(e.Index).ToString.IndexOf(" ") + 1
        Dim codEmpleado As Integer = listado_empleados.Items(e.Index).ToString.Length - inicio
        Dim empleado As String = listado_empleados.Items(e.Index).ToString.Substring(inicio, codEmpleado)
        Dim empleado_completo As String = listado_empleados.Items(e.Index).ToString
        ' ItemCheck fires before the new state is applied, so GetItemCheckState returns the old
        ' state; Unchecked here means the item is being checked.
        Dim estado As System.Windows.Forms.CheckState = listado_empleados.GetItemCheckState(e.Index)

        If e.Index = 0 And estado = CheckState.Unchecked Then       'TODOS seleccionado
            'MARCAR EL RESTO DE CHECKBOX
            For Num As Integer = 1 To listado_empleados.Items.Count - 1
                listado_empleados.SetItemCheckState(Num, CheckState.Checked)
            Next
        ElseIf e.Index = 0 And estado = CheckState.Checked Then    'TODOS desmarcado
            'DESMARCAR EL RESTO DE CHECKBOX
            For Num As Integer = 1 To listado_empleados.Items.Count - 1
                listado_empleados.SetItemCheckState(Num, CheckState.Unchecked)
            Next
        ElseIf e.Index > 0 And estado = CheckState.Unchecked Then       'Empleado(S) individual(es) marcado(s)
            'AÑADIR empleado marcado
            If emple_select.FindString(empleado_completo) = -1 Then
                emple_select.Items.Add(empleado_completo)
            End If
        ElseIf e.Index > 0 And estado = CheckState.Checked Then     'Empleado(S) individual(es) desmarcado(s)
            If emple_select.FindString(empleado_completo) > -1 Then
                emple_select.Items.Remove(empleado_completo)
            End If
        End If
        ' The counter always reflects emple_select after the add or remove above.
        total_empleados.Text = Integer.Parse(emple_select.Items.Count)
    End Sub
    '1 FECHAS
    Private Sub listado_fechas_DoubleClick(sender As Object, e As EventArgs) Handles listado_fechas.DoubleClick
        'DOBLE CLIC PARA BORRAR UN REGISTRO DEL LISTBOX
        calendario.BoldedDates.Remove(Date.Parse(listado_fechas.Items.Item(listado_fechas.SelectedIndex)))
        ' The chosen date is unbolded first, while SelectedIndex still points at it; only then is
        ' the item removed.
        calendario.SelectionRanges.Clear()
        listado_fechas.Items.RemoveAt(listado_fechas.SelectedIndex)
        'Contabilizamos el número de días seleccionados
        total_fechas.Text = IIf(total_fechas.Text = "", 0, Integer.Parse(total_fechas.Text) - 1)
    End Sub
    '2 EMPLEADOS
    Private Sub emple_select_DoubleClick(sender As Object, e As EventArgs) Handles emple_select.DoubleClick
        'Al hacer DOBLE CLIC DESMARCAMOS EL VALOR SELECCIONADO
        Dim index As Integer = sender.SelectedIndex
        'Debemos liberar el empleado clicado del checklistbox principal
        For Each c As Integer In listado_empleados.CheckedIndices()
            If c > 0 Then       'No iniciamos el bucle para (Todos)
                Dim inicio As Integer = listado_empleados.Items(c).ToString.IndexOf(" ") + 1
                Dim codEmpleado As Integer = listado_empleados.Items(c).ToString.Length - inicio
                Dim empleado As String = listado_empleados.Items(c).ToString.Substring(inicio, codEmpleado)
                If listado_empleados.Items(c).ToString = sender.SelectedItem Then
                    ' Unchecking raises listado_empleados_ItemCheck, which removes the same text
                    ' from emple_select; the count below is read after that removal.
                    listado_empleados.SetItemCheckState(c, CheckState.Unchecked)
                    ' The unchecked index leaves CheckedIndices, which Mono's enumerator then refuses.
                    Exit For
                End If
            End If
        Next
        total_empleados.Text = Integer.Parse(emple_select.Items.Count)
    End Sub
    'BOTON CANCELAR MULTIPLE
    Private Sub cancel_mult_Click(sender As Object, e As EventArgs) Handles cancelar.Click, cancel_mult.Click
        ' Both cancel buttons clear the fields and switch to TabPage_datos, which raises
        ' TabPicaje_Selected.
        limpiarCampos()
        TabPicaje.SelectedTab = TabPage_datos
    End Sub
    'BOTON PARA LIMPIAR HORAS HABILITADAS
    Private Sub limpiar_horas_Click(sender As Object, e As EventArgs) Handles limpiar_horas.Click
        listado_fechas.Items.Clear()
        total_fechas.Text = ""
        calendario.BoldedDates.Clear()
        ' cargarCalendarioFechasNacionales runs again after BoldedDates is cleared, so whatever it
        ' marks on the calendar is restored while the user's dates stay cleared.
        cargarCalendarioFechasNacionales()
    End Sub
    ''' <summary>
    ''' Runs as a background-worker job: the totals are written to the UI through Invoke, and the
    ''' grid data is returned in e.Result as a BindingSource. Rows match when either the contract's
    ''' employee or hp.id_empleado equals the given employee, on fechaSelect, with hours above zero.
    ''' </summary>
    Private Sub calcularHorasDia(ByVal empleado As String, ByRef e As ComponentModel.DoWorkEventArgs)
        'SQL MySQL
        Dim Bd As New BBDD()
        If Bd.isOpen = False Then
            Bd.abrirConexion()
        End If
        Dim consulta As String = "SELECT 
                                        hp.id_hist_picaje,
                                        CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                                                CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto,
                                        th.descripcion As tipo_hora,
                                        d.horas,
                                        UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS ult_empleado_mod,
                                        IFNULL(hp.fh_mod, fh_creacion_picaje) AS fh_ult_mod,
                                        th.id_agrupacion_tipo_hora
                                    FROM historico_picajes AS hp 
                                    LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato=hp.id_historico_contrato
                                    LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = hp.id_hist_picaje
                                    LEFT JOIN tipos_horas AS th ON th.id_tipo_hora = d.id_tipo_hora
                                    LEFT JOIN empleados AS e ON e.cod_empleado = IFNULL(hp.id_empleado_mod, hp.id_empleado_creacion)
                                    LEFT JOIN subasuntos As s ON s.id_subasunto = hp.id_subasunto
                                    LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto
                                    WHERE (hc.cod_empleado = @empleado OR hp.id_empleado = @empleado) AND hp.f_picaje = @fechaSelect AND d.horas > 0 ORDER BY  hp.f_picaje ASC"

        ' The adapter takes the connection string rather than an open connection; Fill opens and
        ' closes its own connection, so closing Bd first does not affect it.
        Dim cadenaConexion As String = Bd.conectionString
        Dim dataAdapter As New MySqlDataAdapter()
        Dim bindingSource As New BindingSource
        dataAdapter = New MySqlDataAdapter(consulta, cadenaConexion)
        dataAdapter.SelectCommand.Parameters.AddWithValue("@empleado", empleado)
        dataAdapter.SelectCommand.Parameters.AddWithValue("@fechaSelect", fechaSelect)
        Dim commandBuilder As New MySqlCommandBuilder(dataAdapter)
        Bd.cerrarConexion()
        'VOLCADO DE DATOS A UN DATATABLE PARA MANIPULAR LA INFORMACION
        Dim taulaParte As New DataTable
        ' An invariant locale keeps number and date handling in the DataTable independent of the
        ' user's regional settings.
        taulaParte.Locale = CultureInfo.InvariantCulture
        dataAdapter.Fill(taulaParte)
        Dim sumaConv As Double = 0, sumaOtras As Double = 0
        If taulaParte.Rows.Count > 0 Then
            For v = 0 To taulaParte.Rows.Count - 1
                ' Column 6 is id_agrupacion_tipo_hora and column 3 is horas. For example, rows (4
                ' h, group 1) and (2 h, group 3) give sumaConv 4 and sumaOtras 2.
                If taulaParte.Rows(v)(6) = 1 Then       'agrupacion_tipo_hora=1 (Convencional
                    sumaConv += taulaParte.Rows(v)(3)
                Else
                    sumaOtras += taulaParte.Rows(v)(3)
                End If
            Next
        End If
        ' Controls belong to the UI thread, so the totals are marshalled there instead of being
        ' set from the worker.
        Invoke(Sub()
                   total_convencionales.Text = sumaConv
                   total_otras.Text = sumaOtras
               End Sub)
        bindingSource.DataSource = taulaParte
        e.Result = bindingSource
    End Sub

    ''' <summary>
    ''' Focus unlocks any of these fields, which other handlers lock after a choice, and selects its
    ''' text so typing replaces it; entering asunto also hides the sub-matter suggestions.
    ''' </summary>
    Private Sub text_Enter(sender As Object, e As EventArgs) Handles notas.Enter, empleados.Enter, asunto.Enter, centro.Enter, empleado_mult.Enter, responsable.Enter
        sender.ReadOnly = False
        seleccionarContenido(sender)
        If asunto.Focused = True Then
            lista_subasuntos.Hide()
        End If
    End Sub
    ''' <summary>
    ''' Late-bound, so any control with Text, SelectionStart and SelectionLength works; empty text
    ''' is left untouched.
    ''' </summary>
    Private Sub seleccionarContenido(e As Object)
        If Not String.IsNullOrEmpty(e.Text) Then
            e.SelectionStart = 0
            e.SelectionLength = e.Text.Length
        End If
    End Sub
    Private Sub input_Click(sender As Object, e As EventArgs) Handles empleados.Click, asunto.Click
        sender.ReadOnly = False
        seleccionarContenido(sender)
    End Sub
    ''' <summary>
    ''' Clicking the multi-entry employee box unlocks the single-entry empleados field.
    ''' </summary>
    Private Sub empleado_mult_Click(sender As Object, e As EventArgs) Handles empleado_mult.Click
        empleados.ReadOnly = False
    End Sub
    Private Sub empleado_mult_TextChanged(sender As Object, e As EventArgs) Handles empleado_mult.TextChanged
        'filtramos por empresa según el texto introducido
        If sender.Text.ToString().Count() > 1 Then
            Dim texto() As String = empleado_mult.Text.ToLower.Split(" ")
            Dim aux() As String = todosEmpleados.ToArray
            listado_empleados.Items.Clear()
            For Each palabra In texto
                If palabra <> "" Then
                    Dim temp As New List(Of String)
                    For Each lin As String In aux
                        If lin <> Nothing Then
                            If lin.ToLower().Contains(palabra) Then
                                temp.Add(lin)
                            End If
                        End If
                    Next
                    aux = temp.ToArray()
                End If
            Next
            listado_empleados.Items.Insert(0, "(Todos)")
            If aux.Count = 1 Then
                listado_empleados.Items.AddRange(aux)
                listado_empleados.SetItemCheckState(1, CheckState.Checked)
            Else
                listado_empleados.Items.AddRange(aux)
            End If
        Else
            If sender.Text.ToString.Count = 0 Then
                listado_empleados.Items.Clear()
                listado_empleados.Items.AddRange(todosEmpleados.ToArray)
                listado_empleados.Items.Insert(0, "(Todos)")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resets the matter details to "-", re-enables every hour field registered in camposHoras,
    ''' and, when asunto is empty, hides and disables the sub-matter controls.
    ''' </summary>
    Private Sub limpiarCamposAsuntosRelacionados()
        nombre_asunto.Text = "-"
        responsable_asunto.Text = "-"
        tlf_responsable.Text = "-"
        email_responsable.Text = "-"
        subasunto.Text = ""
        tipo_asunto_label.Text = ""

        'Desbloquear los tipos de horas deshabilitados
        For Each x In camposHoras
            ' Each camposHoras entry is a DictionaryEntry whose Value holds the input control
            ' under the key "campo".
            Dim dix As DictionaryEntry = x
            dix.Value("campo").Enabled = True
        Next

        If asunto.Text.Count = 0 Then
            lista_asuntos.Hide()
            lista_subasuntos.Items.Clear()
            lista_subasuntos.Hide()
            subasunto.Enabled = False
        End If


    End Sub
    '----------CARGA SUBASUNTOS----------------
    'CUANDO SE CARGAN LOS SUBASUNTOS SE CARGA SU INFORMACION RELACIONADA 
    Private Sub cargarInformacionExtra(id_subasunto As String, sel As String)
        Dim Bd As New BBDD
        Try
            If Bd.isOpen = False Then
                Bd.abrirConexion()
            End If
            Dim id_padre As String = ""
            'CARGAR INFORMACION RELACIONADA
            Dim consultaInfoRelacionada As String = "SELECT 
                                    IFNULL(s.nombre_subasunto, 'N/A') As nombre_asunto, 
                                    IFNULL(e.nombre_completo, IFNULL(a.responsable_solvirel,'N/A')) AS responsable_solvirel, 
                                    IFNULL(z.email, 'N/A') AS email_responsable, 
                                    GROUP_CONCAT(IF(l.num_corto IS NOT NULL AND l.num_largo IS NOT NULL, CONCAT(IFNULL(l.num_corto, ''), IF(l.num_corto IS NULL OR l.num_largo IS NULL, '', ' - ') , IFNULL(l.num_largo, '')), 'N/A')) AS tlf_responsable,
                                    IF(a.mtto_cybenor = 1, 'Mantenimiento',d.division) AS division,
                                    s.id_asunto AS id_padre
                                FROM subasuntos AS s 
                                LEFT JOIN asuntos AS a ON a.id_asunto = s.id_asunto 
                                LEFT JOIN empleados AS e On e.cod_empleado = a.cod_responsable_solvirel
                                LEFT JOIN emails_zimbra AS z ON z.id_email = e.id_email
                                LEFT JOIN historico_lineas_empleados AS hl On hl.id_empleado = e.cod_empleado AND hl.f_fin IS NULL
                                LEFT JOIN lineas_telefonicas AS l On l.id_linea = hl.id_linea
                                LEFT JOIN divisiones AS d On d.id_division = a.id_division
                                WHERE s.id_subasunto = @id_subasunto GROUP BY a.responsable_solvirel"
            Using conexionInfo As New MySqlConnection(Bd.conectionString)
                conexionInfo.Open()
                Using cmdInfo As New MySqlCommand(consultaInfoRelacionada, conexionInfo)
                    cmdInfo.Parameters.AddWithValue("@id_subasunto", id_subasunto)
                    Using myReader = cmdInfo.ExecuteReader()
                        While myReader.Read
                            ' If the first query returns several rows, the labels and id_padre
                            ' keep the values of the last one.
                            id_padre = myReader("id_padre") & ""
                            nombre_asunto.Text = myReader("nombre_asunto") & ""
                            responsable_asunto.Text = myReader("responsable_solvirel") & ""
                            tlf_responsable.Text = myReader("tlf_responsable") & ""
                            email_responsable.Text = myReader("email_responsable") & ""
                            tipo_asunto_label.Text = myReader("division") & ""
                        End While
                    End Using
                End Using
            End Using
            'Comprobamos si los empleados seleccionados, tienen ese tipo de hora como habilitado
            Dim tipos_habilitados As String = asuntos_ids(sel)("ids_tipos_horas_permitidos")
            ' ids_tipos_horas_permitidos is a comma-separated list of hour-type ids; the split
            ' array is kept in tipos_horas_asunto.
            tipos_horas_asunto = tipos_habilitados.Split(",")
            ' "0" is passed as the centre when no employee is chosen in empleados.
            Dim id_centro As String = "0"
            If IsNothing(empleados_ids) = False AndAlso empleados.Text <> "" Then
                id_centro = empleados_ids(empleados.Text)("id_centro_trabajo")
            End If
            bloquearTiposHoras(id_centro, tipos_horas_asunto, is_festivo)
            'Coger el estado del asunto Cerrado o bloqueado
            If asuntos_ids(sel)("estado_asunto_libro") = "Cerrado" Then
                estado_asunto.Text = "Cerrado"
            Else
                estado_asunto.Text = ""
            End If
            'BUSCAR LOS ASUNTOS DEPENDIENDO DEL SELECCIONADO
            Dim consulta As String = "SELECT DISTINCT
                                     CONCAT(IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                       CONCAT(s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), IF(s.siglas_prev = '' AND s.subasunto = 0 AND s.siglas_post = '',0,''))) AS subasunto
                                FROM subasuntos AS s 
                                WHERE s.id_asunto = @id_padre ORDER BY s.subasunto ASC"
            Dim subAsuntos_arr As New List(Of String)
            Using conexionSub As New MySqlConnection(Bd.conectionString)
                conexionSub.Open()
                Using cmdSub As New MySqlCommand(consulta, conexionSub)
                    cmdSub.Parameters.AddWithValue("@id_padre", id_padre)
                    Using subasuntos As MySqlDataReader = cmdSub.ExecuteReader()
                        While subasuntos.Read
                            subAsuntos_arr.Add(subasuntos("subasunto") & "")
                        End While
                    End Using
                End Using
            End Using
            'cargar subasuntos encontrados en el cuadro de texto
            Bd.cerrarConexion()
            lista_subasuntos.Items.Clear()
            lista_subasuntos.Items.AddRange(subAsuntos_arr.ToArray)
            'HABILITAR SOLO SI HAY MÁS DE UN ITEM AL CARGAR LOS SUBASUNTOS
            If lista_subasuntos.Items.Count > 1 Then
                subasunto.Enabled = True
            End If
        Catch ex As MySqlException
            ' An empty id_subasunto or a missing id_asunto reports a message asking to pick the
            ' matter again instead of the raw MySQL text.
            If id_subasunto = "" Or IsNothing(id_asunto) = True Then
                err.getError(_auth_id, Nothing, "MySqlException", "No se ha seleccionado bien el asunto, por favor vuelve a intentarlo", "Carga Informacion Extra", Nothing, Nothing, ex.Number)
            Else
                err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga Informacion Extra", Nothing, Nothing, ex.Number)
            End If
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Informacion Extra", Nothing, Nothing, 0)
        End Try
    End Sub

End Class
