' Sets up the subcontractor form. On load it hides the lookup lists and fills two company combo
' boxes with the internal companies of the signed-in employee. It also starts a background worker
' that loads employee, category and contribution-centre lists and passes them to form fields
' through Invoke. Choosing a company in cb_Solvirel reloads the company-dependent lists
' synchronously. The employee and category boxes work as type-ahead searches over the preloaded
' lists, and the selection code detaches TextChanged while writing the chosen text so the search
' does not run again.
Imports MySqlConnector
Partial Public Class Subcontratas_form
    Inherits System.Windows.Forms.Form

    Private Sub Subcontratas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The worker and the combo handler below build their own Subcontratas instead of using
        ' this one.
        subcontratas = New Subcontratas(_id_empresa, CStr(_auth_id))

        ' The lookup lists start hidden and are shown only when a search has several candidates.
        lista_subcontratas.Hide()
        Lista_centrocotizacion.Hide()
        Lista_pedido.Hide()
        Lista_empleados.Hide()
        Lista_etts.Hide()
        Lista_pedidos_empleados.Hide()
        Lista_categorias.Hide()
        Lista_categorias_portugal.Hide()

        TabControl1.SelectedIndex = 1
        tb_DirectoIndirecto.SelectedIndex = 0
        ' The worker runs alongside the rest of this method, and its results reach the form fields
        ' only when its final Invoke runs.
        BackgroundWorker_cargarDatos.RunWorkerAsync()
        ' The handlers are detached while the combos are bound, so binding and the reset to no
        ' selection do not trigger a company reload. They are attached again afterwards.
        RemoveHandler cb_Solvirel.SelectedIndexChanged, AddressOf cb_Solvirel_SelectedIndexChanged
        RemoveHandler cb_empresa.SelectedIndexChanged, AddressOf cb_empresa_SelectedIndexChanged

        cargar_empresas_solvirel(cb_Solvirel, tabla01)
        cargar_empresas_solvirel(cb_empresa, tabla02)
        AddHandler cb_Solvirel.SelectedIndexChanged, AddressOf cb_Solvirel_SelectedIndexChanged
        AddHandler cb_empresa.SelectedIndexChanged, AddressOf cb_empresa_SelectedIndexChanged
        pintar_documentos_ett()

        formato_dtg(1, dtg_pedidos_cybenor)
        ' With exactly one company it is selected automatically, and because the handler is
        ' attached again by now, this fires cb_empresa_SelectedIndexChanged.
        If tabla02.Rows.Count = 1 Then
            cb_empresa.SelectedIndex = 0
        End If
    End Sub
    Private Sub BackgroundWorker_cargarDatos_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker_cargarDatos.DoWork

        Dim subcontrata As New Subcontratas(_id_empresa, _auth_id)
        ' f_alta is a control, so it is read on the UI thread through Invoke rather than from the
        ' worker thread.
        Me.Invoke(New MethodInvoker(Sub() fechaSelect = f_alta.Value.ToString()))
        ' These queries run on the worker thread with a Subcontratas instance local to it.
        Dim empleados = subcontrata.getEmpleados()
        Dim empleadosIds = subcontrata.getIdsEmpleados()
        Dim ettsCentroCotiz = subcontrata.getEtts_centro_cotiz()
        Dim categorias = subcontrata.getCategoriasPortugal()
        Dim categoriasPortugal = subcontrata.getCategoriasPortugal()
        Dim categoriasIds = subcontrata.getIdsCategoriasPortugal()
        Dim categoriasPortugalIds = subcontrata.getIdsCategoriasPortugal()
        Dim ettsCentroCotizIds = subcontrata.getIdsEtts_centro_cotiz()
        ' All results are assigned in one Invoke, so the form fields are written on the UI thread
        ' together.
        Me.Invoke(New MethodInvoker(Sub()
                                        todosEmpleados = empleados
                                        Empleados_ids = empleadosIds
                                        todasEtts_centro_cotiz = ettsCentroCotiz
                                        todosCategorias = categorias
                                        todosCategoriasPortugal = categoriasPortugal
                                        categorias_ids = categoriasIds
                                        categoriasPortugal_ids = categoriasPortugalIds
                                        idsEtts_centro_cotiz = ettsCentroCotizIds
                                    End Sub))
    End Sub

    Public Sub cargar_empresas_solvirel(ByVal sender As ComboBox, ByVal tbl As DataTable)
        Dim consulta As New BBDD
        'comprobacion conexion
        If Not (consulta.isOpen()) Then
            ' Opened only when BBDD reports it closed, and closed again after the fill.
            consulta.abrirConexion()
        End If
        ' Lists the internal companies (is_internal = 1) that the signed-in employee reaches
        ' through any delegation. GROUP BY keeps one row per company when the employee belongs to
        ' several of its delegations.
        Dim sql As String = "SELECT 
                                e.id_empresa as codigo, e.empresa AS nombre 
                            FROM relacion_empleado_delegacion AS r 
                            INNER JOIN delegaciones AS d ON d.id_delegacion = r.id_delegacion 
                            LEFT JOIN empresas AS e ON e.id_empresa = d.id_empresa 
                            WHERE e.is_internal = 1 AND r.cod_empleado = @cod_empleado
                            GROUP BY e.id_empresa"
        Dim adaptador = New MySqlDataAdapter(sql, consulta.conexion)
        ' The employee code is passed as a parameter rather than built into the SQL text.
        adaptador.SelectCommand.Parameters.AddWithValue("@cod_empleado", _auth_id)

        ' Clearing first stops repeat calls from appending duplicate rows to the same table.
        tbl.Clear()
        adaptador.Fill(tbl)

        ' The combo shows the company name and gives id_empresa as SelectedValue.
        sender.DataSource = tbl
        sender.DisplayMember = "nombre"
        sender.ValueMember = "codigo"
        ' No company is chosen after binding, and the text is cleared. Binding selects the first
        ' row, and clearing the text alone leaves it selected under Mono.
        sender.SelectedIndex = -1
        sender.ResetText()

        consulta.cerrarConexion()
    End Sub
    Private Sub cb_Solvirel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_Solvirel.SelectedIndexChanged

        Dim subcontrata As New Subcontratas(_id_empresa, _auth_id)
        ' SelectedValue is the company code bound in cargar_empresas_solvirel.
        id_empresa_solvirel = cb_Solvirel.SelectedValue
        ' Centres are queried for the chosen company, and the other lists are reloaded from the
        ' same instance, all on the UI thread.
        todasCentrosCotizacion = subcontrata.getCentroCotizacion(id_empresa_solvirel)
        Centroscotizacion_ids = subcontrata.getIdsCentroCotizacion()
        todasSubcontratas = subcontrata.getSubcontratas()
        subcontratas_ids = subcontrata.getIds()
        todasCodigoCuentaCotizacion = subcontrata.getCodigoCuentaCotizacion()
        CodigoCuentascotizacion_ids = subcontrata.getIdsCCC()
        todasEtts = subcontrata.getEtts()
        Etts_ids = subcontrata.getIdsEtts()
    End Sub
    Private Sub Empleado_TextChanged(sender As Object, e As EventArgs) Handles Empleado.TextChanged
        Dim length As Integer = sender.Text.ToString().Count()

        ' Searching starts at two characters, and shorter text changes nothing.
        If length > 1 Then
            Dim palabras As String = Me.Empleado.Text.ToLower()
            ' Each space-separated word narrows the set, so an entry stays only if it contains
            ' every word. For "ana gar" an entry must contain both "ana" and "gar". Only the input
            ' is lowercased, and Contains compares case-sensitively.
            Dim numeroDeFiltros As String() = palabras.Split(" ")
            Me.Lista_empleados.Items.Clear()
            Dim empleadosFiltrados As String() = todosEmpleados.ToArray()

            For Each filtro As String In numeroDeFiltros
                If filtro <> "" Then
                    empleadosFiltrados = empleadosFiltrados.Where(Function(s) s.Contains(filtro)).Select(Function(s) s).Distinct.ToArray

                End If
            Next
            ' A single match is taken at once without showing the list.
            If empleadosFiltrados.Count = 1 Then
                Me.Lista_empleados.Items.AddRange(empleadosFiltrados)
                Me.Lista_empleados.SetSelected(0, True)
                elegirEmpleado()

                Me.Lista_empleados.Hide()
            ElseIf empleadosFiltrados.Count = 0 Then
                ' Removing the last character fires this handler again on the shorter text. The
                ' input is trimmed back until something matches or it drops below two characters.
                Empleado.Text = Empleado.Text.Remove(Empleado.Text.Length - 1)
                Empleado.Select(Empleado.Text.Length, 0)
            Else
                Me.Lista_empleados.Items.AddRange(empleadosFiltrados)
                Me.Lista_empleados.Show()
                Me.Lista_empleados.BringToFront()

            End If

            ' The list is one row taller than its item count: 3 matches give 4 item heights, and
            ' an empty list still gets 2.
            Me.Lista_empleados.Height = Me.Lista_empleados.ItemHeight * (Math.Max(Me.Lista_empleados.Items.Count, 1) + 1)
        Else

            Dim n As Integer = sender.Text.ToString().Count()
        End If
    End Sub
    Private Sub elegirEmpleado()

        Dim nombre As String
        ' Does nothing when no item is selected.
        If Lista_empleados.SelectedIndex >= 0 Then

            nombre = Me.Lista_empleados.SelectedItem.ToString()
            ' The code is looked up by the displayed name, so that name must be a key in
            ' Empleados_ids.
            empleadosSelect = Empleados_ids(nombre)("cod_empleado")
            ' Detached so that writing the name does not run the search again.
            RemoveHandler Empleado.TextChanged, AddressOf Empleado_TextChanged
            Empleado.Text = nombre
            Empleado.ReadOnly = True

            ' A read-only box is normally drawn grey, and setting the colour explicitly keeps it
            ' white.
            Empleado.BackColor = Color.White
            AddHandler Empleado.TextChanged, AddressOf Empleado_TextChanged
            Lista_empleados.Enabled = False

            Me.Lista_empleados.Items.Clear()
            Me.Lista_empleados.Hide()


            ' After a choice the employee lists are reloaded synchronously, and then rellenarTabla
            ' runs with empleadosSelect already set.
            Dim subcon As New Subcontratas(_id_empresa, _auth_id)


            todosEmpleados = subcon.getEmpleados()
            Empleados_ids = subcon.getIdsEmpleados()
            rellenarTabla()

        End If

    End Sub
    Private Sub lista_empleados_Click(sender As Object, e As EventArgs) Handles Lista_empleados.Click
        Call elegirEmpleado()
    End Sub

    Private Sub lista_empleados_KeyUp(sender As Object, e As KeyEventArgs) Handles Lista_empleados.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' With nothing selected, Enter takes the first candidate.
            If Me.Lista_empleados.SelectedItem = Nothing Then
                Lista_empleados.SelectedIndex = 0
            End If

            ' The text is written with the handler detached, and elegirEmpleado then writes it
            ' again in the same way.
            RemoveHandler Empleado.TextChanged, AddressOf Empleado_TextChanged
            Me.Empleado.Text = Me.Lista_empleados.SelectedItem.ToString()
            AddHandler Empleado.TextChanged, AddressOf Empleado_TextChanged
            Me.Lista_empleados.Hide()

            elegirEmpleado()
        End If
    End Sub
    Private Sub Categoria_TextChanged(sender As Object, e As EventArgs) Handles tb_categorias.TextChanged
        Dim length As Integer = sender.Text.ToString().Count()

        If length > 1 Then
            Dim palabras As String = Me.tb_categorias.Text.ToLower()
            Dim numeroDeFiltros As String() = palabras.Split(" ")
            Me.Lista_categorias.Items.Clear()
            Dim categoriasFiltradas As String() = todosCategorias.ToArray()

            For Each filtro As String In numeroDeFiltros
                If filtro <> "" Then
                    categoriasFiltradas = categoriasFiltradas.Where(Function(s) s.Contains(filtro)).Select(Function(s) s).Distinct.ToArray

                End If
            Next
            If categoriasFiltradas.Count = 1 Then
                Me.Lista_categorias.Items.AddRange(categoriasFiltradas)
                Me.Lista_categorias.SetSelected(0, True)
                elegirCategorias()
                Me.Lista_categorias.Hide()
            ElseIf categoriasFiltradas.Count = 0 Then
                ' As with employees, this assignment re-enters the handler until something matches
                ' or fewer than two characters remain.
                tb_categorias.Text = tb_categorias.Text.Remove(tb_categorias.Text.Length - 1)
                tb_categorias.Select(tb_categorias.Text.Length, 0)
            Else
                Me.Lista_categorias.Items.AddRange(categoriasFiltradas)
                Me.Lista_categorias.Show()
                Me.Lista_categorias.BringToFront()

            End If

            Me.Lista_categorias.Height = Me.Lista_categorias.ItemHeight * (Math.Max(Me.Lista_categorias.Items.Count, 1) + 1)
        End If
    End Sub

End Class
