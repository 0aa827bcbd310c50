Partial Public Class Subcontratas_form
    Inherits System.Windows.Forms.Form

#Region "Categorias"
    ''' <summary>
    ''' Turns the highlighted category into CategoriasSelect and id_puestoSelect, then fills the
    ''' rate boxes if a centre has already been chosen.
    ''' </summary>
    Private Sub elegirCategorias()
        ' A negative index means nothing is highlighted, and then nothing changes.
        If Lista_categorias.SelectedIndex >= 0 Then
            Dim s As String = Lista_categorias.SelectedItem.ToString
            ' The list text is the key into categorias_ids, so the display string must match a key
            ' exactly.
            CategoriasSelect = categorias_ids(s)("categoria")
            id_puestoSelect = categorias_ids(s)("id_puesto")

            ' The handler is detached while the text is set from code, so the filter does not run
            ' again and reopen the list.
            RemoveHandler tb_categorias.TextChanged, AddressOf Categoria_TextChanged
            tb_categorias.Text = s
            tb_categorias.BackColor = Color.White
            AddHandler tb_categorias.TextChanged, AddressOf Categoria_TextChanged

            ' The list is emptied, not just hidden, so a stale match cannot be clicked again.
            Lista_categorias.Items.Clear()
            Lista_categorias.Hide()

            ' The category list and its id table are reloaded from Subcontratas on every pick.
            Dim _subcontrata As Subcontratas = New Subcontratas(_id_empresa, _auth_id)
            todosCategorias = _subcontrata.getCategoriasPortugal()
            categorias_ids = _subcontrata.getIdsCategoriasPortugal()

            Dim ett_por_categoria As Hashtable = New Hashtable

            ' Both ids are needed to look up rates, so a category picked before a centre leaves
            ' the rate boxes untouched.
            If (centroscotizacionSelect <> "" And id_puestoSelect <> "") Then

                Dim id_centro_c As String = centroscotizacionSelect
                Dim id_puesto As String = id_puestoSelect

                ett_por_categoria = recuperar_datos_ett_por_categoria(id_centro_c, id_puesto)
                For Each item As DictionaryEntry In ett_por_categoria
                    ' Only the three known keys are copied into the boxes, and database nulls
                    ' become empty text. Any other key in the table is ignored.
                    If (item.Key = "Precio_H_Normal") Then
                        tb_coste_h_normal.Text = IIf(IsDBNull(item.Value), "", item.Value)
                    ElseIf (item.Key = "Porc_H_Nocturna") Then
                        tb_incr_Nocturna.Text = IIf(IsDBNull(item.Value), "", item.Value)
                    ElseIf (item.Key = "Porc_H_Festiva") Then
                        tb_incr_Festivo.Text = IIf(IsDBNull(item.Value), "", item.Value)
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' A mouse click on a match confirms it.
    ''' </summary>
    Private Sub lista_categorias_Click(sender As Object, e As EventArgs) Handles Lista_categorias.Click
        elegirCategorias()
    End Sub
    ''' <summary>
    ''' Enter confirms the highlighted match, or the first one when none is highlighted.
    ''' </summary>
    Private Sub lista_categorias_KeyUp(sender As Object, e As KeyEventArgs) Handles Lista_categorias.KeyUp
        If e.KeyCode = Keys.Enter Then
            If Lista_categorias.SelectedItem = Nothing Then
                Lista_categorias.SelectedIndex = 0
            End If
            'Seleccionar de la lista
            RemoveHandler tb_categorias.TextChanged, AddressOf Categoria_TextChanged
            ' The text is written here and again inside elegirCategorias, with the handler
            ' detached both times.
            tb_categorias.Text = Lista_categorias.SelectedItem.ToString
            AddHandler tb_categorias.TextChanged, AddressOf Categoria_TextChanged
            Lista_categorias.Hide()
            elegirCategorias()
        End If

    End Sub

#End Region

#Region "CategoriaPortugal"
    ''' <summary>
    ''' Filters the Portugal category list as the user types, but only once there are at least two
    ''' characters.
    ''' </summary>
    Private Sub CategoriaPortugal_TextChanged(sender As Object, e As EventArgs) Handles tb_categorias_portugal.TextChanged
        If (sender.Text.ToString.Count > 1) Then

            'Preparar entrada de datos
            Dim tb_categoriaPortugal As String = tb_categorias_portugal.Text.ToLower()
            ' Splitting on spaces makes each word a separate filter. For example, "obra norte"
            ' keeps only the entries that contain both "obra" and "norte".
            Dim cat() As String = tb_categoriaPortugal.Split(" ")
            Lista_categorias_portugal.Items.Clear()

            Dim copiaCategoriasPortugal() As String = todosCategoriasPortugal.ToArray()

            For Each c In cat
                If c <> "" Then
                    ' Only the input is lowered, so each word is matched case-sensitively against
                    ' the stored text.
                    copiaCategoriasPortugal = copiaCategoriasPortugal.Where(Function(s) s.Contains(c)).Select(Function(s) s).Distinct.ToArray
                End If
            Next

            ' One match is chosen at once, none trims the last character, and several open the
            ' list. The list height that follows is ItemHeight times (count, at least 1, plus 1).
            ' For example, three matches with ItemHeight 13 give 52.
            If copiaCategoriasPortugal.Count = 1 Then
                'Cargar coincidencias
                Lista_categorias_portugal.Items.AddRange(copiaCategoriasPortugal)
                'Seleccionar el unico resultado
                Lista_categorias_portugal.SetSelected(0, True)
                elegirCategoriasPortugal()
                Lista_categorias_portugal.Hide()
            ElseIf copiaCategoriasPortugal.Count = 0 Then
                ' Setting Text here fires this handler again with the shorter input, which is
                ' re-filtered. Once it drops below two characters the filter stops.
                Me.tb_categorias_portugal.Text = Me.tb_categorias_portugal.Text.Remove(Me.tb_categorias_portugal.Text.Length - 1) ' quita la letra errónea
                ' The caret is moved to the end so typing continues after the remaining text.
                Me.tb_categorias_portugal.Select(Me.tb_categorias_portugal.Text.Length, 0)
            Else
                'Cargar coincidencias
                Lista_categorias_portugal.Items.AddRange(copiaCategoriasPortugal)
                'Mostrar lista
                Lista_categorias_portugal.Show()
                Lista_categorias_portugal.BringToFront()
            End If
            'Ajustar tamaño lista
            Lista_categorias_portugal.Height = (Lista_categorias_portugal.ItemHeight * (Math.Max(Lista_categorias_portugal.Items.Count, 1) + 1))
        Else
            sender.Text.ToString.Count()
        End If
    End Sub
    ''' <summary>
    ''' Commits a Portugal category and locks the picker so it cannot be changed again.
    ''' </summary>
    Private Sub elegirCategoriasPortugal()
        If Lista_categorias_portugal.SelectedIndex >= 0 Then
            Dim s As String = Lista_categorias_portugal.SelectedItem.ToString
            ' The ids are read from categorias_ids, the same table the Categorias region uses.
            CategoriasSelect = categorias_ids(s)("categoria")
            id_puestoSelect = categorias_ids(s)("id_puesto")

            RemoveHandler tb_categorias_portugal.TextChanged, AddressOf CategoriaPortugal_TextChanged
            tb_categorias_portugal.Text = s
            ' ReadOnly and the disabled list together stop any further typing or clicking in this
            ' picker after the first pick.
            tb_categorias_portugal.ReadOnly = True
            tb_categorias_portugal.BackColor = Color.White
            AddHandler tb_categorias_portugal.TextChanged, AddressOf CategoriaPortugal_TextChanged

            Lista_categorias_portugal.Enabled = False
            Lista_categorias_portugal.Items.Clear()
            Lista_categorias_portugal.Hide()

            ' The Portugal list and categoriasPortugal_ids are reloaded after each pick.
            Dim _subcontrata As Subcontratas = New Subcontratas(_id_empresa, _auth_id)
            todosCategoriasPortugal = _subcontrata.getCategoriasPortugal()
            categoriasPortugal_ids = _subcontrata.getIdsCategoriasPortugal()
        End If
    End Sub

    Private Sub lista_categoriasPortugal_Click(sender As Object, e As EventArgs) Handles Lista_categorias_portugal.Click
        elegirCategoriasPortugal()
    End Sub

    ''' <summary>
    ''' Enter behaves as in the Categorias region: it confirms the highlighted match, or the first
    ''' one when none is highlighted.
    ''' </summary>
    Private Sub lista_categoriasPortugal_KeyUp(sender As Object, e As KeyEventArgs) Handles Lista_categorias_portugal.KeyUp
        If e.KeyCode = Keys.Enter Then
            If Lista_categorias_portugal.SelectedItem = Nothing Then
                Lista_categorias_portugal.SelectedIndex = 0
            End If
            'Seleccionar de la lista
            RemoveHandler tb_categorias_portugal.TextChanged, AddressOf CategoriaPortugal_TextChanged
            tb_categorias_portugal.Text = Lista_categorias_portugal.SelectedItem.ToString
            AddHandler tb_categorias_portugal.TextChanged, AddressOf CategoriaPortugal_TextChanged
            Lista_categorias_portugal.Hide()
            elegirCategoriasPortugal()
        End If

    End Sub

#End Region

#Region "Centros de Cotizacion"
    ''' <summary>
    ''' Filters contribution centres as the user types, then refreshes the open-orders grid and the
    ''' ETT commission boxes for the current centre.
    ''' </summary>
    Private Sub centro_cotizacion_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles centro_cotizacion.TextChanged
        If (sender.Text.ToString.Count > 1) Then

            'Preparar entrada de datos
            Dim tbCentroCotizacion As String = centro_cotizacion.Text.ToLower()
            Dim cc() As String = tbCentroCotizacion.Split(" ")
            Lista_centrocotizacion.Items.Clear()

            ' The filter runs over a copy of todasCentrosCotizacion, using the same word-by-word
            ' rule as the other pickers.
            Dim copiaCentroCotizacion() As String = todasCentrosCotizacion.ToArray()

            For Each c In cc
                If c <> "" Then
                    copiaCentroCotizacion = copiaCentroCotizacion.Where(Function(s) s.Contains(c)).Select(Function(s) s).Distinct.ToArray
                End If
            Next

            If copiaCentroCotizacion.Count = 1 Then
                'Cargar coincidencias
                Lista_centrocotizacion.Items.AddRange(copiaCentroCotizacion)
                'Seleccionar el unico resultado
                Lista_centrocotizacion.SetSelected(0, True)
                ' If there is a single match, elegircentrocotizacion runs before the grid reload
                ' below, so the grid already uses the new centroscotizacionSelect.
                elegircentrocotizacion()
                Lista_centrocotizacion.Hide()
            ElseIf copiaCentroCotizacion.Count = 0 Then
                ' Trimming the text fires this handler again, so the whole method, including the
                ' grid reload, runs once more.
                Me.centro_cotizacion.Text = Me.centro_cotizacion.Text.Remove(Me.centro_cotizacion.Text.Length - 1) ' quita la letra errónea
                Me.centro_cotizacion.Select(Me.centro_cotizacion.Text.Length, 0)
            Else
                'Cargar coincidencias
                Lista_centrocotizacion.Items.AddRange(copiaCentroCotizacion)
                'Mostrar lista
                Lista_centrocotizacion.Show()
                Lista_centrocotizacion.BringToFront()
            End If
            'Ajustar tamaño lista
            Lista_centrocotizacion.Height = (Lista_centrocotizacion.ItemHeight * (Math.Max(Lista_centrocotizacion.Items.Count, 1) + 1))
        Else
            sender.Text.ToString.Count()
        End If

        ' This runs on every text change, even under two characters, using whatever centre was
        ' last selected.
        Dim id_centro_cotizacion As String = centroscotizacionSelect
        Dim _subcontrata As Subcontratas = New Subcontratas(_id_empresa, _auth_id)
        todosPedidosAbiertos = _subcontrata.getPedidosAbiertos(id_centro_cotizacion)

        ' The columns are cleared so the grid rebuilds them from the newly bound data.
        dtg_pedidos_cybenor.Columns.Clear()
        Dim bindingSource = New BindingSource
        bindingSource.DataSource = todosPedidosAbiertos
        dtg_pedidos_cybenor.DataSource = bindingSource

        ' Commission values are loaded only when a centre id has been set. Null database values
        ' show as empty text.
        If (centroscotizacionSelect <> "") Then
            Dim cantidad_ett As Hashtable = New Hashtable

            Dim id_centro_cot As String = id_centro_cotizacion

            cantidad_ett = recuperar_datos_comision_ett(id_centro_cot)
            For Each item As DictionaryEntry In cantidad_ett
                If (item.Key = "Coste_Hora_Facturada_hasta14") Then
                    tb_hora_hasta14.Text = IIf(IsDBNull(item.Value), "", item.Value)
                ElseIf (item.Key = "Coste_Hora_Facturada_mas14") Then
                    tb_hora_mas14.Text = IIf(IsDBNull(item.Value), "", item.Value)
                ElseIf (item.Key = "Porc_Ett_Desplazamiento") Then
                    tb_porc_desplazamiento.Text = IIf(IsDBNull(item.Value), "", item.Value)
                ElseIf (item.Key = "Porc_Ett_Dieta") Then
                    tb_porc_dieta.Text = IIf(IsDBNull(item.Value), "", item.Value)
                ElseIf (item.Key = "Porc_Ett_Incidencia") Then
                    tb_porc_incidencia.Text = IIf(IsDBNull(item.Value), "", item.Value)
                End If
            Next
        End If
        ' Any text change in the centre box clears the category and its rates, since those were
        ' loaded for the earlier centre.
        tb_categorias.ResetText()
        tb_coste_h_normal.ResetText()
        tb_incr_Nocturna.ResetText()
        tb_incr_Festivo.ResetText()
    End Sub
    ''' <summary>
    ''' Commits a centre and cascades into the subcontractor, the order list and the documentation
    ''' panel.
    ''' </summary>
    Private Sub elegircentrocotizacion()

        If Lista_centrocotizacion.SelectedIndex >= 0 Then
            Dim s As String = Lista_centrocotizacion.SelectedItem.ToString
            ' Centroscotizacion_ids maps the display string to both the centre id and its
            ' contribution account number, shown in ccc.
            centroscotizacionSelect = Centroscotizacion_ids(s)("id_centro_cotizacion")
            ccc.Text = Centroscotizacion_ids(s)("cuenta_cotizacion")

            RemoveHandler centro_cotizacion.TextChanged, AddressOf centro_cotizacion_TextChanged
            centro_cotizacion.Text = s
            centro_cotizacion.BackColor = Color.White
            AddHandler centro_cotizacion.TextChanged, AddressOf centro_cotizacion_TextChanged

            ' The list is disabled after a pick, so it no longer takes clicks.
            Lista_centrocotizacion.Enabled = False
            Lista_centrocotizacion.Items.Clear()
            Lista_centrocotizacion.Hide()

            ' The subcontractor is resolved from the centre's display text, and subcontrata.Text
            ' then becomes the key into subcontratas_ids.
            Dim id_subcontrata As String = subcontratas.id_proveedor_murano(centro_cotizacion.Text)
            subcontrata.Text = id_subcontrata
            subcontrataSelect = subcontratas_ids(subcontrata.Text)("id_proveedor")

            ' The company picked in cb_Solvirel also filters the orders, so it must be set before
            ' a centre is chosen.
            id_empresa_solvirel = cb_Solvirel.SelectedValue

            todosPedidos = subcontratas.getPedidos(subcontrata.Text, id_empresa_solvirel)
            pedidos_ids = subcontratas.getIdsPedidos()

            ' The documentation panel is repainted and shows what is stored for this ETT.
            pintar_documentos_ett()
            rellenar_documentos_ett()
        End If
    End Sub


    ''' <summary>
    ''' Clicking a centre match confirms it. This picker has no Enter handler.
    ''' </summary>
    Private Sub Lista_centrocotizacion_Click(sender As Object, e As EventArgs) Handles Lista_centrocotizacion.Click
        elegircentrocotizacion()
    End Sub

#End Region

#Region "Pedido Prefactura"
    Private Sub pedido_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pedido.TextChanged
        If (sender.Text.ToString.Count > 1) Then

            'Preparar entrada de datos
            Dim tbPedido As String = pedido.Text.ToLower()
            Dim cc() As String = tbPedido.Split(" ")
            Lista_pedido.Items.Clear()

            Dim copiaPedido() As String = todosPedidos.ToArray()

            For Each c In cc
                If c <> "" Then
                    copiaPedido = copiaPedido.Where(Function(s) s.Contains(c)).Select(Function(s) s).Distinct.ToArray
                End If
            Next

            ' The branches follow the centre picker: one match is committed, none trims the last
            ' character, and several open the list.
            If copiaPedido.Count = 1 Then
                'Cargar coincidencias
                Lista_pedido.Items.AddRange(copiaPedido)
                'Seleccionar el unico resultado
                Lista_pedido.SetSelected(0, True)
                elegirpedido()
                Lista_pedido.Hide()
            ElseIf copiaPedido.Count = 0 Then
                Me.pedido.Text = Me.pedido.Text.Remove(Me.pedido.Text.Length - 1) ' quita la letra errónea
                Me.pedido.Select(Me.pedido.Text.Length, 0)
            Else
                'Cargar coincidencias
                Lista_pedido.Items.AddRange(copiaPedido)
                'Mostrar lista
                Lista_pedido.Show()
                Lista_pedido.BringToFront()
            End If
            'Ajustar tamaño lista
            Lista_pedido.Height = (Lista_pedido.ItemHeight * (Math.Max(Lista_pedido.Items.Count, 1) + 1))
        Else
            sender.Text.ToString.Count()
        End If

        ' The grid is refreshed on every keystroke from centroscotizacionSelect, not from the
        ' order being typed.
        Dim id_centro_cotizacion As String = centroscotizacionSelect
        Dim _subcontrata As Subcontratas = New Subcontratas(_id_empresa, _auth_id)
        todosPedidosAbiertos = _subcontrata.getPedidosAbiertos(id_centro_cotizacion)

        dtg_pedidos_cybenor.Columns.Clear()
        Dim bindingSource = New BindingSource
        bindingSource.DataSource = todosPedidosAbiertos
        dtg_pedidos_cybenor.DataSource = bindingSource
    End Sub
    ''' <summary>
    ''' Commits an invoice order, storing its id in pedidosSelect.
    ''' </summary>
    Private Sub elegirpedido()
        If Lista_pedido.SelectedIndex >= 0 Then
            Dim s As String = Lista_pedido.SelectedItem.ToString
            pedidosSelect = pedidos_ids(s)("id_pedido")

            RemoveHandler pedido.TextChanged, AddressOf pedido_TextChanged
            pedido.Text = s
            pedido.BackColor = Color.White
            AddHandler pedido.TextChanged, AddressOf pedido_TextChanged

            ' The disabled list ignores further clicks after an order is chosen.
            Lista_pedido.Enabled = False
            Lista_pedido.Items.Clear()
            Lista_pedido.Hide()
        End If
    End Sub

    Private Sub Lista_pedido_Click(sender As Object, e As EventArgs) Handles Lista_pedido.Click
        elegirpedido()
    End Sub
#End Region

#Region "Pedido Empleados"
    Private Sub pedido_empleados_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pedido_empleados.TextChanged
        If (sender.Text.ToString.Count > 1) Then

            'Preparar entrada de datos
            Dim tbPedidoEmpleados As String = Pedido_empleados.Text.ToLower()
            Dim ped() As String = tbPedidoEmpleados.Split(" ")
            Lista_pedidos_empleados.Items.Clear()

            Dim copiaPedidoEmpleado() As String = todosPedidos_empleados.ToArray()

            For Each c In ped
                If c <> "" Then
                    copiaPedidoEmpleado = copiaPedidoEmpleado.Where(Function(s) s.Contains(c)).Select(Function(s) s).Distinct.ToArray
                End If
            Next

            ' One match is committed straight away through elegirpedido_empleados.
            If copiaPedidoEmpleado.Count = 1 Then
                'Cargar coincidencias
                Lista_pedidos_empleados.Items.AddRange(copiaPedidoEmpleado)
                'Seleccionar el unico resultado
                Lista_pedidos_empleados.SetSelected(0, True)
                elegirpedido_empleados()
                Lista_pedidos_empleados.Hide()
            ElseIf copiaPedidoEmpleado.Count = 0 Then
                ' Removing the last character fires this handler again to re-filter the shorter
                ' text.
                Me.Pedido_empleados.Text = Me.Pedido_empleados.Text.Remove(Me.Pedido_empleados.Text.Length - 1) ' quita la letra errónea
                Me.Pedido_empleados.Select(Me.Pedido_empleados.Text.Length, 0)
            Else
                'Cargar coincidencias
                Lista_pedidos_empleados.Items.AddRange(copiaPedidoEmpleado)
                'Mostrar lista
                Lista_pedidos_empleados.Show()
                Lista_pedidos_empleados.BringToFront()
            End If
            'Ajustar tamaño lista
            Lista_pedidos_empleados.Height = (Lista_pedidos_empleados.ItemHeight * (Math.Max(Lista_pedidos_empleados.Items.Count, 1) + 1))
        Else
            sender.Text.ToString.Count()
        End If

    End Sub
    ''' <summary>
    ''' Commits an employee order, storing its id in pedidos_empleadosSelect.
    ''' </summary>
    Private Sub elegirpedido_empleados()
        If Lista_pedidos_empleados.SelectedIndex >= 0 Then
            Dim s As String = Lista_pedidos_empleados.SelectedItem.ToString
            ' The display string must be a key in pedidos_empleados_ids.
            pedidos_empleadosSelect = pedidos_empleados_ids(s)("id_pedido")

            RemoveHandler Pedido_empleados.TextChanged, AddressOf pedido_empleados_TextChanged
            Pedido_empleados.Text = s
            Pedido_empleados.BackColor = Color.White
            AddHandler Pedido_empleados.TextChanged, AddressOf pedido_empleados_TextChanged

            ' After a pick the list is disabled and emptied, so only retyping fills it again.
            Lista_pedidos_empleados.Enabled = False
            Lista_pedidos_empleados.Items.Clear()
            Lista_pedidos_empleados.Hide()
        End If
    End Sub
    ''' <summary>
    ''' Clicking a match is the only way, besides a single match while typing, to confirm an
    ''' employee order.
    ''' </summary>
    Private Sub Lista_pedidos_empleados_Click(sender As Object, e As EventArgs) Handles Lista_pedidos_empleados.Click
        elegirpedido_empleados()
    End Sub

#End Region

End Class
