''' <summary>
''' Drives the employee-history, configuration and help windows against rows seeded in the database,
''' and checks what they show and store. The constructor loads the shared data and adds its own
''' rows: employee 900 with two contracts and cost conditions; user 901 with a few permissions,
''' companies 1 and 900 and delegation 900; and employee 902 in company 900. xUnit builds a new
''' instance for each test, so that setup runs before every test and Dispose runs after it. Each
''' test starts a main window for user 1 or 901, opens a child window from one of its controls and
''' asserts on grid cells, a database value or shared configuration. Ayuda and ElegirNivel wrap the
''' two multi-step interactions: reading a help topic and picking an alert level in a grid
''' drop-down.
''' </summary>
Public Class ConfiguracionTests
    Implements IDisposable

    Public Sub New()
        Ui.Empezar()
        ' Datos.Cargar reads datos.sql only on its first call in the process. The rows below rely
        ' on rows they do not insert themselves, such as company 1, contract '100' and centres 1
        ' and 2. Because they are added with INSERT IGNORE, a row kept from an earlier run keeps
        ' its stored values. Only the trailing UPDATE and DELETE reset state that tests change:
        ' asunto 900's maintenance flag goes back to 1, and user 901's saved alert levels are
        ' removed.
        Datos.Cargar()
        ' 900: employee whose contracts are listed; 901: user with only some permissions, companies 1 and 900;
        ' 902: employee of company 900.
        Datos.Ejecutar("INSERT IGNORE INTO empresas (id_empresa, empresa, cod_empresa) VALUES (900, 'Cfg Empresa 900', '900');
            INSERT IGNORE INTO delegaciones (id_delegacion, delegacion, id_empresa) VALUES (900, 'Cfg Deleg 900', 1);
            INSERT IGNORE INTO centros_cotizacion (id_centro_cotizacion, centro_cotizacion, cod_empresa) VALUES (900, 'Cfg Cotiz 900', '900');
            INSERT IGNORE INTO contratos (cod_contrato, tipo_contrato, duracion, jornada) VALUES ('900', 'CONTRATO TEMPORAL', 'OBRA O SERVICIO', 'PARCIAL');
            INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, nombre, apellidos, nombre_completo, is_activo_doraemon) VALUES
                (900, '900', 'Zuriñe', 'Cfgtest Historico', 'CFGTEST HISTORICO, ZURIÑE', 1), (901, '901', 'Iker', 'Cfgtest Usuario', 'CFGTEST USUARIO, IKER', 1),
                (902, '902', 'Nerea', 'Cfgtest Otra', 'CFGTEST OTRA, NEREA', 1);
            INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, id_contrato, f_alta, f_baja, porcentaje_jornada, d_i, categoria_gestoria) VALUES
                (900, 900, 1, '900', '2018-01-01', '2018-01-10', 50, 'D', 'Peón'), (901, 900, 1, '100', '2019-01-01', NULL, 100, 'I', 'Oficial 1ª'),
                (902, 902, 900, '100', '2019-01-01', NULL, 100, 'I', 'Peón');
            INSERT IGNORE INTO contratos_centros_trabajo (id_contrato_centro_trabajo, id_historico_contrato, id_centro_trabajo, f_inicio, f_fin) VALUES
                (900, 900, 1, '2018-01-01', '2018-01-10'), (901, 901, 2, '2019-01-01', NULL);
            INSERT IGNORE INTO historico_contratos_condiciones (id_condicion, id_historico_contrato, num_condicion, f_ini_condicion, d_i, coste_hn, coste_hen, coste_hef) VALUES
                (900, 901, 1, '2019-01-01', 'I', 10, 11, 12), (901, 901, 2, '2020-01-01', 'I', 20, 21, 22);
            INSERT IGNORE INTO permission_user (permission_id, user_id) SELECT id, 901 FROM permissions WHERE slug IN ('_acceso_nobita', '_modificar_estado_alertas', 'a2', 'a4');
            INSERT IGNORE INTO empleados_empresas_picajes (id, id_empleado, id_empresa, is_predeterminada) VALUES (900, 901, 1, 1), (901, 901, 900, 0);
            INSERT IGNORE INTO relacion_empleado_delegacion (cod_empleado, id_delegacion) VALUES (901, 900);
            INSERT IGNORE INTO asuntos (id_asunto, asunto, estado_asunto_libro, id_delegacion_libro_asuntos) VALUES (900, 'CF9000', 'Abierto', 900);
            INSERT IGNORE INTO subasuntos (id_subasunto, id_asunto, subasunto, nombre_subasunto, id_delegacion) VALUES (900, 900, 0, 'Cfg mantenimiento', 900);
            UPDATE asuntos SET mtto_nobita = 1 WHERE id_asunto = 900;
            DELETE FROM empleados_estados_alertas_picajes WHERE id_empleado = 901;")
    End Sub

    ''' <summary>
    ''' xUnit disposes the instance after every test, so this teardown runs once per test, pairing
    ''' with the setup in the constructor.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.CerrarTodo()
    End Sub

    ''' <summary>Opens the help from a window (a key or link handler) and returns the topic it shows.</summary>
    Private Function Ayuda(c As Control, metodo As String, e As EventArgs) As String
        Ui.Hacer(Sub() Ui.Llamar(c, metodo, e))
        ' The condition accepts a help window only once its text box is read-only.
        Dim v As VentanaAyuda = Ui.Esperar(Of VentanaAyuda)(Function(f) f.texto_informativo.ReadOnly)
        ' The result joins the selected tree node and the first line of the help text with a bar.
        ' Splitting on LF and trimming each piece also drops a CR left by CR-LF line ends. For the
        ' main window this gives "B-Ventana inicio|Ventana inicio".
        Dim tema As String = Ui.En(Function() v.ventanas.SelectedNode.Text & "|" & v.texto_informativo.Text.Trim().Split(vbLf)(0).Trim())
        ' The help window is closed before returning, so that a later call in the same test finds
        ' the next help window and not this one.
        Ui.En(Sub() v.Close())
        Return tema
    End Function

    ''' <summary>Chooses the level in the alert's "Cnf. Nueva" drop-down, as the user does, and leaves the cell.</summary>
    Private Sub ElegirNivel(cfg As configuracion_form, alerta As String, nivel As String)
        Ui.Hacer(Sub()
                     Dim g As DataGridView = cfg.grid_alertas
                     ' The row is the one whose column 4 equals the alert code, compared
                     ' late-bound since Value is Object; column 3 of that row holds the drop-down.
                     ' First throws if no row has that code.
                     g.CurrentCell = g.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells(4).Value = alerta).Cells(3)
                     ' EditingControl is only set while a cell is in edit mode, so BeginEdit must
                     ' come first; for a combo-box cell the control is a ComboBox.
                     g.BeginEdit(True)
                     Dim lista As ComboBox = g.EditingControl
                     ' FindStringExact returns -1 for a level that is not in the cell's list,
                     ' which leaves the combo with no selection instead of failing.
                     lista.SelectedIndex = lista.FindStringExact(nivel)
                     ' EndEdit commits the chosen item to the cell, as leaving the cell would, so
                     ' the form has the new level before saving.
                     g.EndEdit()
                 End Sub)
    End Sub

    <Fact>
    Public Sub Historico_contratos_busca_al_empleado_y_lista_sus_contratos_con_costes()
        Dim ini As Inicio_form = Ui.Inicio(1)
        Dim ficha As FichaEmpleado_form = Ui.Abrir(Of FichaEmpleado_form)(ini.ficha_empleado)
        ' The words are typed in the opposite order from the stored name, yet the search must
        ' still find employee 900.
        Ui.Hacer(Sub() ficha.empleados.Text = "historico cfgtest")
        Ui.EsperarA(Function() ficha.grid_contratos.Rows.Count = 2)
        Assert.Equal("(900) CFGTEST HISTORICO, ZURIÑE", ficha.empleados.Text)
        Assert.Equal("900", ficha.cod_RRHH.Text)
        Dim g As DataGridView = ficha.grid_contratos
        ' User 1 gets 21 columns; the next test expects 18 for user 901, who lacks the cost
        ' permission.
        Assert.Equal(21, g.Columns.Count)
        ' Row 0 is the open contract '100', which started later than contract '900', so rows come
        ' newest first. Its cost of 20 comes from the later of its two conditions, not the earlier
        ' one at 10.
        Assert.Equal({"100", "Centro Vitoria (Solvirel-e)", "Contrato indefinido", "20"}, {g(0, 0).Value, g(3, 0).Value, g(9, 0).Value, CDec(g(18, 0).Value).ToString("0")})
        ' Row 1 is the closed contract '900'. Its type and duration, stored in capitals, are shown
        ' in sentence case.
        Assert.Equal({"900", "Centro Bilbao (Solvirel-e)", "10", "Contrato temporal", "Obra o servicio"}, {g(0, 1).Value, g(3, 1).Value, g(8, 1).Value.ToString(), g(9, 1).Value, g(10, 1).Value})
        ' Scrolled to the costs on the right, the next employee is listed.
        Ui.Arrastrar(g, 30, g.Height - 8, g.Width - 5, g.Height - 8)
        Ui.Hacer(Sub() ficha.empleados.Text = "")
        Ui.Hacer(Sub() ficha.empleados.Text = "etxeberria")
        ' Employee with RRHH code 3 comes from the shared data and has one contract. The wait ends
        ' only when both the grid and the code have switched to that employee.
        Ui.EsperarA(Function() ficha.grid_contratos.Rows.Count = 1 AndAlso ficha.cod_RRHH.Text = "3")
        ' Ui.Mensajes must still be empty after the drag and the second search.
        Assert.Empty(Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Historico_contratos_sin_verCostesHoras_no_muestra_costes()
        ' User 901 has only the permissions granted in the constructor.
        Dim ini As Inicio_form = Ui.Inicio(901)
        Dim ficha As FichaEmpleado_form = Ui.Abrir(Of FichaEmpleado_form)(ini.ficha_empleado)
        Ui.Hacer(Sub() ficha.empleados.Text = "cfgtest zuri")
        Ui.EsperarA(Function() ficha.grid_contratos.Rows.Count = 2)
        ' Three fewer than user 1's 21, so the grid ends at index 17 with no cost columns after
        ' it.
        Assert.Equal(18, ficha.grid_contratos.Columns.Count)
        Assert.Equal("OC", ficha.grid_contratos.Columns(17).HeaderText)
    End Sub

    <Fact>
    Public Sub Configuracion_cambia_mi_nivel_de_alerta_solo_entre_los_permitidos()
        Dim ini As Inicio_form = Ui.Inicio(901)
        Dim cfg As configuracion_form = Ui.Abrir(Of configuracion_form)(ini.configuracion)
        Dim fila = Function(cod As String) cfg.grid_alertas.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells(4).Value = cod)
        ' The levels offered are the column-1 texts of the DataTable bound as the combo cell's
        ' DataSource, read from the grid rather than from an open editor.
        Dim niveles = Function(cod As String) CType(CType(fila(cod).Cells(3), DataGridViewComboBoxCell).DataSource, DataTable).Rows.Cast(Of DataRow)().Select(Function(r) r(1).ToString())
        Assert.Equal({"Bloquear", "Resaltar"}, niveles("A"))
        ' Alert B offers this user no level at all.
        Assert.Empty(niveles("B"))
        ElegirNivel(cfg, "A", "Bloquear")
        Ui.Hacer(Sub() cfg.guardar_conf.PerformClick())
        ' The saved row records 901 both as the employee and as the modifier, and Bloquear is
        ' stored as id_estado_alerta 4. The constructor deletes these rows, so the value can only
        ' come from this save.
        Assert.Equal(4, Datos.Valor("SELECT id_estado_alerta FROM empleados_estados_alertas_picajes WHERE id_empleado = 901 AND id_alerta_picaje = 1 AND id_empleado_mod = 901"))
        ' The shared miCnf on Inicio_form is refreshed by the save without reopening the main
        ' window.
        Assert.Equal("Bloquear", Inicio_form.miCnf("A")("estado_picaje"))
        ' Saving also takes the configuration window off screen.
        Assert.False(cfg.Visible)
    End Sub

    <Fact>
    Public Sub Configuracion_la_empresa_elegida_es_la_de_las_ventanas_que_se_abren_despues()
        Dim ini As Inicio_form = Ui.Inicio(901)
        Dim cfg As configuracion_form = Ui.Abrir(Of configuracion_form)(ini.configuracion)
        ' Company 1 is user 901's default in empleados_empresas_picajes, so it is the one selected
        ' on opening.
        Assert.Equal("Solvirel-e", cfg.empresa_combo.Text)
        Ui.Hacer(Sub() cfg.empresa_combo.SelectedIndex = cfg.empresa_combo.FindStringExact("Cfg Empresa 900"))
        ' Saving a new alert level as well reloads the configuration, which must keep the chosen company.
        ElegirNivel(cfg, "A", "Resaltar")
        Ui.Hacer(Sub() cfg.guardar_conf.PerformClick())
        ' The main window is read only after it is enabled again once configuration closes.
        Ui.EsperarA(Function() ini.Enabled)
        ' Company 900 has both id and code 900, so this check does not tell which of the two
        ' empresa_sel holds.
        Assert.Equal("900", ini.empresa_sel)
        Dim ficha As FichaEmpleado_form = Ui.Abrir(Of FichaEmpleado_form)(ini.ficha_empleado)
        Ui.Hacer(Sub() ficha.empleados.Text = "cfgtest")
        Ui.EsperarA(Function() ficha.cod_RRHH.Text <> "")
        ' The search "cfgtest" matches employees 900, 901 and 902. Only 902 has a contract under
        ' cotización centre 900, whose cod_empresa is '900'. Employee 900's contracts are under
        ' centre 1 and 901 has none, so 902 is the one found.
        Assert.Equal("(902) CFGTEST OTRA, NEREA", ficha.empleados.Text)
    End Sub

    <Fact>
    Public Sub Configuracion_marca_y_desmarca_un_asunto_de_mantenimiento()
        Dim ini As Inicio_form = Ui.Inicio(901)
        Dim cfg As configuracion_form = Ui.Abrir(Of configuracion_form)(ini.configuracion)
        ' The maintenance asuntos are on the second tab, and the wait covers their loading.
        Ui.Hacer(Sub() cfg.TabControl1.SelectedIndex = 1)
        Ui.EsperarA(Function() cfg.asuntos_mtto.Rows.Count > 0)
        ' Column 4 holds the asunto id. Asunto 900 belongs to delegation 900, the one linked to
        ' user 901 in the constructor.
        Dim fila As DataGridViewRow = cfg.asuntos_mtto.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells(4).Value = 900)
        Assert.Equal({"CF9000", "Abierto", "Cfg mantenimiento"}, {fila.Cells(1).Value, fila.Cells(2).Value, fila.Cells(3).Value})
        ' Shown ticked, as stored; each click on the box turns it over, on screen and in the database.
        Assert.Equal(True, fila.Cells(0).Value)
        Ui.Hacer(Sub() Ui.RatonCelda(cfg.asuntos_mtto, 0, fila.Index))
        ' EditedFormattedValue is read instead of Value, because a check-box cell still being
        ' edited holds its new state there until it is committed.
        Assert.Equal({"False", "0"}, {fila.Cells(0).EditedFormattedValue.ToString(), Datos.Valor("SELECT mtto_nobita FROM asuntos WHERE id_asunto = 900").ToString()})
        Ui.Hacer(Sub() Ui.RatonCelda(cfg.asuntos_mtto, 0, fila.Index))
        Assert.Equal({"True", "1"}, {fila.Cells(0).EditedFormattedValue.ToString(), Datos.Valor("SELECT mtto_nobita FROM asuntos WHERE id_asunto = 900").ToString()})
        ' A click in the cell beside the box changes neither.
        Ui.Hacer(Sub()
                     ' GetCellDisplayRectangle gives the cell's bounds in grid coordinates. A
                     ' point 3 pixels in from the left edge, at mid height, is inside the cell but
                     ' clear of the check box, which the default cell style centres.
                     Dim r As Rectangle = cfg.asuntos_mtto.GetCellDisplayRectangle(0, fila.Index, False)
                     Ui.Raton(cfg.asuntos_mtto, r.X + 3, r.Y + r.Height \ 2)
                 End Sub)
        Assert.Equal({"True", "1"}, {fila.Cells(0).EditedFormattedValue.ToString(), Datos.Valor("SELECT mtto_nobita FROM asuntos WHERE id_asunto = 900").ToString()})
    End Sub

    <Fact>
    Public Sub Ayuda_se_abre_en_el_tema_de_la_ventana_que_la_llama()
        Dim ini As Inicio_form = Ui.Inicio(1)
        ' F1 reaches the main window through OnKeyDown, called by name with the key arguments.
        Assert.Equal("B-Ventana inicio|Ventana inicio", Ayuda(ini, "OnKeyDown", New KeyEventArgs(Keys.F1)))
        Dim ficha As FichaEmpleado_form = Ui.Abrir(Of FichaEmpleado_form)(ini.ficha_empleado)
        Assert.Equal("I-Ventana histórico empleado|Ventana histórico empleado", Ayuda(ficha, "OnKeyDown", New KeyEventArgs(Keys.F1)))
        ' The history window is closed, and the main window is awaited, before configuration is
        ' opened from it.
        Ui.En(Sub() ficha.Close())
        Ui.EsperarA(Function() ini.Enabled)
        Dim cfg As configuracion_form = Ui.Abrir(Of configuracion_form)(ini.configuracion)
        ' Configuration's help comes from its link label, through OnLinkClicked with the label's
        ' first link.
        Assert.Equal("J-Ventana configuración de alertas|Ventana configuración de alertas", Ayuda(cfg.ayuda, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(cfg.ayuda.Links(0))))
    End Sub
End Class
