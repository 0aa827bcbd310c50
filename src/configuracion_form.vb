Imports System.Threading
Imports MySqlConnector

''' <summary>
''' Window for alert settings and matter maintenance flags. Load fills an alert grid and a company
''' combo from _miCnf and lets users with permission pick a new state per alert. A background worker
''' loads matters whose maintenance check box is written to the asuntos table on each click. The
''' chosen company is pushed into the parent form.
''' </summary>
Public Class configuracion_form
    Dim cnfAlertas As New Inicio_form
    Dim permisos As New Hashtable
    Public _auth_id As Integer
    ''' <summary>
    ''' Hashtable of hashtables that must be set before Load. Keys containing "empresa" hold a
    ''' company (id_empresa, empresa, is_predeterminada); every other key holds an alert (id,
    ''' cod_alerta, alerta, estado_picaje, id_estado_alerta).
    ''' </summary>
    Public _miCnf As Hashtable
    ''' <summary>
    ''' Must be set before use: the company combo writes empresa_sel on it, and saving asks it to
    ''' reload alerts.
    ''' </summary>
    Public _parent As Inicio_form
    Public _loader As CircularProgressBar.CircularProgressBar
    Public t As Thread
    Dim tool As New Tools()
    Dim err As New ControlErrores()
    Public _id_empresa As String
    ''' <summary>
    ''' Filled by DoWork on the worker thread and read only in RunWorkerCompleted, which runs after
    ''' DoWork has finished, so the two never use it at the same time.
    ''' </summary>
    Dim table As New DataTable

    Private Sub configuracion_form_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The matters query starts before the rest of Load runs; its rows reach the asuntos_mtto
        ' grid only in RunWorkerCompleted.
        BackgroundWorker1.RunWorkerAsync()
        Call tool.CenterForm(Me, Me.ParentForm)

        CheckForIllegalCrossThreadCalls = False

        Dim dt As New DataTable
        dt.Columns.Add("id")
        dt.Columns.Add("cod_alerta")
        dt.Columns.Add("alerta")
        dt.Columns.Add("cnf_actual")
        dt.Columns.Add("id_cnf_actual")

        Dim dt_empresas As New DataTable
        dt_empresas.Columns.Add("id")
        dt_empresas.Columns.Add("empresa")
        dt_empresas.Columns.Add("is_predeterminada")

        ' Entries are split by key text alone. Hashtable enumeration order is not defined, so row
        ' order in both tables follows whatever order _miCnf yields.
        For Each element_dic As DictionaryEntry In _miCnf
            If Not element_dic.Key.ToString().Contains("empresa") Then
                Dim nr_alertas As DataRow = dt.NewRow()

                nr_alertas("id") = _miCnf(element_dic.Key)("id")
                nr_alertas("cod_alerta") = _miCnf(element_dic.Key)("cod_alerta")
                nr_alertas("alerta") = _miCnf(element_dic.Key)("alerta")
                ' The row keeps both the name and the id of the current state, so the state cell
                ' can show a name while the save step compares ids.
                nr_alertas("cnf_actual") = _miCnf(element_dic.Key)("estado_picaje")
                nr_alertas("id_cnf_actual") = _miCnf(element_dic.Key)("id_estado_alerta")
                dt.Rows.Add(nr_alertas)
            Else
                Dim nr_empresas As DataRow = dt_empresas.NewRow()

                nr_empresas("id") = _miCnf(element_dic.Key)("id_empresa")
                nr_empresas("empresa") = _miCnf(element_dic.Key)("empresa")
                nr_empresas("is_predeterminada") = _miCnf(element_dic.Key)("is_predeterminada")
                dt_empresas.Rows.Add(nr_empresas)
            End If

        Next
        empresa_combo.DataSource = dt_empresas
        empresa_combo.DisplayMember = "empresa"
        empresa_combo.ValueMember = "id"

        ' Setting SelectedIndex raises empresa_combo_SelectedIndexChanged, which pushes the
        ' default company into the parent. If several rows are flagged "1", the last one wins; if
        ' none is flagged, the combo keeps the index that binding gave it.
        For i_emp = 0 To dt_empresas.Rows.Count - 1
            If dt_empresas.Rows(i_emp)("is_predeterminada") = "1" Then
                empresa_combo.SelectedIndex = i_emp
            End If
            ' With a single company there is nothing to choose, so the combo is locked. The check
            ' gives the same answer on every pass.
            If dt_empresas.Rows.Count = 1 Then
                empresa_combo.Enabled = False
            End If
        Next

        ' Only the columns already defined on the grid are shown. Cell 3 of each row must be a
        ' combo cell, because the casts here and in guardarcambios rely on it.
        grid_alertas.AutoGenerateColumns = False
        grid_alertas.DataSource = dt

        'permisos
        Try
            ' If the lookup fails, an error box is shown and permisos keeps its previous contents.
            ' For the first load that is the empty field table, which sends every state cell to
            ' the read-only branch.
            permisos = tool.getPermisos(_auth_id)
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Configuración Alertas Load", Nothing, Nothing, ex.Number), vbCritical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Configuración Alertas Load", Nothing, Nothing, 0), vbCritical)
        End Try

        ' Only holders of this permission get state lists to choose from; without it, every state
        ' cell is made read-only instead.
        If permisos.ContainsValue("_modificar_estado_alertas") Then
            For i_cnfAlertas = 0 To dt.Rows.Count - 1
                Dim t_est_alertas As New DataTable
                Dim cA_estados_alert As DataGridViewComboBoxCell

                Dim ar_items As New ArrayList

                cA_estados_alert = grid_alertas.Rows(i_cnfAlertas).Cells(3)

                For Each elem_allowed As DictionaryEntry In permisos
                    ' A permission value is offered when it starts with the row's alert code in
                    ' lowercase. For example, with cod_alerta "R", a value "r5" matches, and
                    ' getPosiblesEstados strips the first character to get state id 5.
                    If elem_allowed.Value.ToString.StartsWith(dt.Rows(i_cnfAlertas).ItemArray(1).ToString.ToLower) Then
                        ar_items.Add(elem_allowed.Value)
                    End If
                Next

                ' When no permission matches, the cell gets an empty table and no display or value
                ' member.
                cA_estados_alert.DataSource = getPosiblesEstados(ar_items)

                If ar_items.Count > 0 Then
                    cA_estados_alert.DisplayMember = "estado_picaje"
                    cA_estados_alert.ValueMember = "id_estado_picaje"
                End If
            Next
        Else
            For i_cnfAlertas = 0 To dt.Rows.Count - 1
                Dim cA_estados_alert As DataGridViewComboBoxCell

                cA_estados_alert = grid_alertas.Rows(i_cnfAlertas).Cells(3)
                cA_estados_alert.ReadOnly = True
            Next
        End If

        Me.BringToFront()
        Call tool.cerrarLoad()

    End Sub
    ''' <summary>
    ''' Builds an IN list by dropping the first character of each permission value, so ["r5","r7"]
    ''' becomes "5,7". It then loads those states with the highest id first. It returns an empty
    ''' table when the list is empty or the query fails, and a failure also shows an error box.
    ''' </summary>
    Private Function getPosiblesEstados(ids As ArrayList) As DataTable
        Dim t_est_alertas As New DataTable
        Dim sqlComm = ""

        Try
            Dim lista_ids = ""
            For i_list = 0 To ids.Count - 1
                If i_list < ids.Count - 1 Then
                    lista_ids += ids(i_list).ToString.Substring(1) + ","
                Else
                    lista_ids += ids(i_list).ToString.Substring(1)
                End If
            Next

            Dim miBbdd As New BBDD()
            If Not miBbdd.isOpen = True Then
                miBbdd.abrirConexion()
            End If

            If lista_ids <> "" Then
                sqlComm = "SELECT id_estado_picaje, estado_picaje FROM estados_picajes WHERE id_estado_picaje IN ( " + lista_ids + " ) ORDER BY id_estado_picaje DESC;"

                Dim strConnString As String = miBbdd.conectionString
                Dim da As MySqlDataAdapter = New MySqlDataAdapter()
                Dim bSource As BindingSource = New BindingSource()
                ' The adapter gets only the connection string, so Fill opens and closes its own
                ' connection; the BBDD connection closed just before is not the one used.
                da = New MySqlDataAdapter(sqlComm, strConnString)
                Dim cmdb As MySqlCommandBuilder = New MySqlCommandBuilder(da)

                miBbdd.cerrarConexion()

                t_est_alertas.Locale = System.Globalization.CultureInfo.InvariantCulture
                ' The locale is set before Fill so the loaded table formats and compares values
                ' the same way on every machine.
                da.Fill(t_est_alertas)
            End If

        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga Estados Alertas", Nothing, Nothing, ex.Number), vbCritical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Estados Alertas", Nothing, Nothing, 0), vbCritical)
        End Try

        Return t_est_alertas
    End Function

    Private Sub configuracion_form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F12 Then
            Call guardarcambios()
        ElseIf e.KeyCode = Keys.F1 Then
            lanzarAyuda()
        End If
    End Sub

    Private Sub guardar_conf_Click(sender As Object, e As EventArgs) Handles guardar_conf.Click
        Call guardarcambios()
    End Sub
    ''' <summary>
    ''' For each alert row whose state cell holds a non-empty value that differs from cell 5, writes
    ''' the new state with the user and time of change. It then refreshes the parent's alerts and
    ''' closes. An exception shows an error box and leaves the form open, and rows already updated
    ''' stay written.
    ''' </summary>
    Private Sub guardarcambios()
        Try
            Dim hubo_cambios = False

            Dim miBbdd As New BBDD()
            If Not miBbdd.isOpen = True Then
                miBbdd.abrirConexion()
            End If

            For i_cA_grid = 0 To grid_alertas.Rows.Count - 1
                ' Mono keeps the shown name ("Bloquear") as the combo cell's value; it is turned back into its id.
                For Each estado As DataRow In If(TryCast(CType(grid_alertas.Rows(i_cA_grid).Cells(3), DataGridViewComboBoxCell).DataSource, DataTable), New DataTable).Rows
                    ' Cells without a DataTable source, such as the read-only ones, loop over an
                    ' empty table and keep their value.
                    If estado("estado_picaje").Equals(grid_alertas.Rows(i_cA_grid).Cells(3).Value) Then grid_alertas.Rows(i_cA_grid).Cells(3).Value = estado("id_estado_picaje")
                Next
                ' The comparison is made as text, so the row is written only when the chosen id's
                ' text differs from cell 5.
                If grid_alertas.Rows(i_cA_grid).Cells(3).Value <> Nothing AndAlso (grid_alertas.Rows(i_cA_grid).Cells(3).Value.ToString() <> "" And grid_alertas.Rows(i_cA_grid).Cells(5).Value.ToString() <> grid_alertas.Rows(i_cA_grid).Cells(3).Value.ToString()) Then
                    hubo_cambios = True
                    miBbdd.manipuladorDatos("UPDATE empleados_estados_alertas_picajes Set id_estado_alerta = " & grid_alertas.Rows(i_cA_grid).Cells(3).Value & ", id_empleado_mod = " & _auth_id & ", fh_mod = Now() WHERE id = " & grid_alertas.Rows(i_cA_grid).Cells(0).Value)
                End If
            Next

            miBbdd.cerrarConexion()

            ' The parent reloads only when at least one row was written.
            If hubo_cambios Then
                _parent.getAlertas()
                ' getAlertas sets the default company again; the one chosen here is kept.
                empresa_combo_SelectedIndexChanged(empresa_combo, Nothing)
            End If

            ' Closing raises FormClosing, which disposes the form; nothing on it should be used
            ' afterwards.
            Me.Close()
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cambiar Estado Alertas", Nothing, Nothing, ex.Number), vbCritical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cambiar Estado Alertas", Nothing, Nothing, 0), vbCritical)
        End Try
    End Sub

    ''' <summary>
    ''' Having a handler at all stops the grid from showing its default dialog for binding errors;
    ''' they are silently ignored.
    ''' </summary>
    Private Sub grid_alertas_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles grid_alertas.DataError

    End Sub

    Private Sub ayuda_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ayuda.LinkClicked
        lanzarAyuda()
    End Sub
    Private Sub lanzarAyuda()
        Dim myAyuda As New VentanaAyuda
        myAyuda.indice = 9
        myAyuda.Show()
    End Sub

    Private Sub empresa_combo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles empresa_combo.SelectedIndexChanged
        ' Also called directly from guardarcambios with the combo as sender, so sender must always
        ' be a combo holding DataRowView items. A DBNull id falls back to "1".
        Dim drv As DataRowView = sender.SelectedItem
        _parent.empresa_sel = IIf(IsDBNull(drv.Row.Item("id")), "1", drv.Row.Item("id"))
    End Sub

    Private Sub configuracion_form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose(True)
    End Sub

#Region "Hilo Carga Datos"
    ''' <summary>
    ''' Runs on the worker thread. It keeps matters whose state allows hours, that are not replaced,
    ''' that belong to _id_empresa, and that sit in a delegation linked to the user, with one row
    ''' per subasunto. Any exception reaches RunWorkerCompleted as e.Error.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim miBbdd As New BBDD()
        If Not miBbdd.isOpen = True Then
            miBbdd.abrirConexion()
        End If

        Dim sqlComm As String = "SELECT 
		                                a.mtto_nobita AS mtto,
		                                a.asunto AS asunto,
                                        e_a.estado_asunto_libro AS estado,
		                                s.nombre_subasunto,
                                        a.id_asunto
                                    FROM asuntos AS a
                                    LEFT JOIN subasuntos AS s ON s.id_asunto = a.id_asunto AND s.subasunto = 0
                                    LEFT JOIN estados_asuntos AS e_a On e_a.estado_asunto_libro = a.estado_asunto_libro
                                    LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                                    WHERE e_a.is_permitido_picar_horas = 1 AND a.id_asunto_equiv_borrar_sustituir IS NULL AND dlg.id_empresa = @id_empresa 
                                        AND a.id_delegacion_libro_asuntos IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & ")
                                    GROUP BY s.id_subasunto
                                    ORDER BY a.asunto ASC;"

        Dim strConnString As String = miBbdd.conectionString
        Dim da As MySqlDataAdapter = New MySqlDataAdapter()
        Dim bSource As BindingSource = New BindingSource()
        da = New MySqlDataAdapter(sqlComm, strConnString)
        da.SelectCommand.Parameters.AddWithValue("@id_empresa", _id_empresa)
        Dim cmdb As MySqlCommandBuilder = New MySqlCommandBuilder(da)

        miBbdd.cerrarConexion()
        da.Fill(table)
    End Sub
    ''' <summary>
    ''' Runs back on the UI thread once DoWork ends. On error it shows a box and leaves the grid
    ''' empty. Otherwise it copies each row, keeping id_asunto in cell 4 for the update made on
    ''' click.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            MsgBox(err.getError(_auth_id, Nothing, "Exception", e.Error.Message, "Configuración Alertas Load", Nothing, Nothing, 0), vbCritical)
            Exit Sub
        End If
        For iRows = 0 To table.Rows.Count - 1
            asuntos_mtto.Rows.Add()
            ' As a Boolean: Mono's check box cell draws nothing else as ticked.
            asuntos_mtto.Item(0, iRows).Value = CBool(table.Rows(iRows)("mtto"))
            asuntos_mtto.Item(1, iRows).Value = table.Rows(iRows)("asunto")
            asuntos_mtto.Item(2, iRows).Value = table.Rows(iRows)("estado")
            asuntos_mtto.Item(3, iRows).Value = table.Rows(iRows)("nombre_subasunto")
            asuntos_mtto.Item(4, iRows).Value = table.Rows(iRows)("id_asunto")
        Next
    End Sub
#End Region

    Private Sub asuntos_mtto_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles asuntos_mtto.CellContentClick
        ' Only clicks on the check box column of a data row count; header clicks have RowIndex -1.
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            Dim miBbdd As New BBDD()
            If Not miBbdd.isOpen = True Then
                miBbdd.abrirConexion()
            End If

            Dim dgv As DataGridView
            dgv = CType(sender, DataGridView)

            Dim checked As Integer = 0
            ' EditedFormattedValue is read because the clicked check box's new state is not yet
            ' committed to Value when this event fires.
            If CBool(dgv.Rows(e.RowIndex).Cells(0).EditedFormattedValue) Then
                checked = 1
            Else
                checked = 0
            End If

            ' Each click writes at once, so toggling twice issues two updates.
            miBbdd.manipuladorDatos("UPDATE asuntos Set mtto_nobita = " & checked & " WHERE id_asunto = " & dgv.Rows(e.RowIndex).Cells(4).Value)

            miBbdd.cerrarConexion()
        End If
    End Sub

    Private Sub Configuracion_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Keys.Enter and the Enter character both equal 13, so Enter presses are marked handled
        ' here.
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the calendar window modally for the company chosen in the combo, falling back to "1"
    ''' when its id is DBNull, and disposes it once it closes.
    ''' </summary>
    Private Sub ir_calendarios_Click(sender As Object, e As EventArgs) Handles ir_calendarios.Click
        Dim miCalendarios As New ReformaCalendario_form
        miCalendarios._auth_id = _auth_id
        Dim drv As DataRowView = empresa_combo.SelectedItem
        miCalendarios._id_empresa = IIf(IsDBNull(drv.Row.Item("id")), "1", drv.Row.Item("id"))
        miCalendarios.ShowDialog()
        miCalendarios.Dispose()
    End Sub
End Class
