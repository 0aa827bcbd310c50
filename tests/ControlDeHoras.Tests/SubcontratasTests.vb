''' <summary>
''' Subcontratas_form (Inicio → Subcontratas): ETT orders, economic conditions, documentation,
''' employee contracts and the Certificar tab.
''' </summary>
Public Class SubcontratasTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit runs this before each Fact. The deletes and REPLACEs undo what earlier tests wrote, so
    ''' each test's Single() queries find exactly one row.
    ''' </summary>
    Public Sub New()
        Ui.Empezar()
        Datos.Cargar()
        ' Company 1 is ERP company 1001. ETT centre 1000 (account 1000) belongs to supplier P1000, which
        ' has open order 1001-2024-A-1000; centre 1001 (account 24, one the Certificar tab lists)
        ' belongs to P1001. Employee 1000 has open contract 1000; employee 1001 works at centre 1001
        ' on asunto ETT1000 on 15/05/2024.
        Datos.Ejecutar("UPDATE empresas SET cod_empresa_murano = '1001' WHERE id_empresa = 1 AND cod_empresa_murano IS NULL;
INSERT IGNORE INTO cuentas_cotizacion (id_cuenta_cotizacion, cuenta_cotizacion, id_empresa, id_delegacion, tipo_cc) VALUES (1000, '48/1000100/00', 1, 1, 'ETT');
INSERT IGNORE INTO centros_cotizacion (id_centro_cotizacion, centro_cotizacion, cod_empresa, id_cuenta_cotizacion, murano_CodigoEmpresa, murano_CodigoProveedor) VALUES (1000, 'Temporal ett mil', '1', 1000, 1001, '1000'), (1001, 'Certifica ett mil', '1', 24, 1001, '1001');
INSERT IGNORE INTO murano.murano_Proveedores (CodigoEmpresa, CodigoProveedor, IdProveedor, RazonSocial) VALUES (1001, '1000', 'P1000', 'Trabajo Temporal Mil SL'), (1001, '1001', 'P1001', 'Certificaciones Mil SL');
INSERT IGNORE INTO murano.murano_CabeceraPedidoProveedor (IdPedidoPro, CodigoEmpresa, EjercicioPedido, SeriePedido, NumeroPedido, CodigoProveedor, estado) VALUES ('1000', 1001, 2024, 'A', 1000, '1000', 0);
INSERT IGNORE INTO fr_puestos (id_puesto, puesto, puesto_pt) VALUES (1000, 'Carretillero', 'operador de empilhador');
INSERT IGNORE INTO tipos_ficheros (id_tipo_fichero, tipo_fichero, id_submodulo) VALUES (1000, 'Certificado de la ETT', 32);
INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, nombre, apellidos, nombre_completo, is_activo_doraemon) VALUES (1000, '1000', 'Mikel', 'Subcontrata', 'SUBCONTRATA, MIKEL', 1), (1001, '1001', 'Irati', 'Certifica', 'CERTIFICA, IRATI', 1);
DELETE cct, hcc, hc FROM historico_contratos AS hc LEFT JOIN contratos_centros_trabajo AS cct ON cct.id_historico_contrato = hc.id_historico_contrato LEFT JOIN historico_contratos_condiciones AS hcc ON hcc.id_historico_contrato = hc.id_historico_contrato WHERE hc.cod_empleado IN (1000, 1001) AND hc.id_historico_contrato NOT IN (1000, 1001);
REPLACE INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, id_contrato, f_alta, f_baja, porcentaje_jornada, d_i) VALUES (1000, 1000, 1, '100', '2023-01-01', NULL, 100, 'I'), (1001, 1001, 1001, '100', '2024-01-01', '2024-12-31', 100, 'I');
REPLACE INTO contratos_centros_trabajo (id_contrato_centro_trabajo, id_historico_contrato, id_centro_trabajo, f_inicio, f_fin) VALUES (1000, 1000, 1, '2023-01-01', NULL);
REPLACE INTO historico_contratos_condiciones (id_condicion, id_historico_contrato, num_condicion, f_ini_condicion, f_fin_condicion, d_i, coste_hn, coste_hen, coste_hef) VALUES (1000, 1000, 1, '2023-01-01', NULL, 'I', 20.00, 25.00, 30.00);
INSERT IGNORE INTO asuntos (id_asunto, asunto, estado_asunto_libro, id_division, id_delegacion_libro_asuntos, mtto_nobita, is_permitido_picar_horas, cliente) VALUES (1000, 'ETT1000', 'Abierto', 1, 1, 0, 1, 'Cliente ETT');
INSERT IGNORE INTO subasuntos (id_subasunto, id_asunto, subasunto, siglas_prev, siglas_post, nombre_subasunto, id_delegacion) VALUES (1000, 1000, 0, '', '', 'Obra ETT', 1);
INSERT IGNORE INTO historico_picajes (id_hist_picaje, id_historico_contrato, id_empleado, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje, origen_picaje) VALUES (1000, 1001, 1001, 1000, '2024-05-15', 1, NOW(), 'Nobita');
DELETE FROM etts_contrato_pedido WHERE id_centro_cotizacion = 1000;
DELETE FROM etts_historico_condiciones_ett_comision_ett WHERE id_centro_cotizacion = 1000;
DELETE FROM etts_historico_condiciones_ett_por_categoria WHERE id_centro_cotizacion = 1000;
DELETE FROM historico_documentacion_etts WHERE tipo_fichero = 1000;")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.CerrarTodo()
    End Sub

    ''' <summary>Runs the action on the next window of that type once it is shown, from inside the
    ''' modal loop that ShowDialog runs for it (call it on the UI thread).</summary>
    Private Sub AlAbrirse(Of T As Form)(accion As Action(Of T))
        ' This is a Windows Forms Timer, whose Tick runs on the UI thread's message loop,
        ' including the modal loop of a ShowDialog. It polls every 100 ms and stops before running
        ' the action, so the action runs once. If no such window appears, it keeps ticking.
        Dim reloj As New Timer With {.Interval = 100}
        AddHandler reloj.Tick, Sub()
                                   Dim v As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                   If v Is Nothing Then Return
                                   reloj.Stop()
                                   accion(v)
                               End Sub
        reloj.Start()
    End Sub

    ''' <summary>Inicio → Subcontratas; runs the steps in the window once its lists have loaded, then closes it and
    ''' passes on any failure.</summary>
    Private Sub Abrir(pasos As Action(Of Subcontratas_form))
        ' The whole session runs inside one call, so a failing step still closes the window before
        ' the exception is passed on.
        Dim inicio As Inicio_form = Ui.Inicio(1)
        Ui.Lanzar(Sub() inicio.Subcontratas.PerformClick())
        Dim f As Subcontratas_form = Ui.Esperar(Of Subcontratas_form)()
        Dim fallo As Exception = Nothing
        ' The exception is kept, not let out, so f.Close() always runs after the steps.
        Ui.En(Sub()
                  Try
                      pasos(f)
                  Catch ex As Exception
                      fallo = ex
                  End Try
                  f.Close()
              End Sub)
        ' Inicio is re-enabled once Subcontratas has closed. Waiting for that keeps the next Abrir
        ' or test from starting while the window is still shutting down.
        Ui.EsperarA(Function() inicio.Enabled)
        ' ExceptionDispatchInfo rethrows the kept exception with its original stack trace, so a
        ' failed assertion reports where it failed inside the steps.
        If fallo IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(fallo).Throw()
    End Sub

    ''' <summary>Tab Subcontratas: company 1, then types the ETT centre until it is chosen.</summary>
    Private Sub ElegirCentro(f As Subcontratas_form)
        ' "ett mil" matches both fixture centres, 'Temporal ett mil' and 'Certifica ett mil'. The
        ' first test checks the choice lands on centre 1000.
        f.TabControl1.SelectedTab = f.TabPage_subcontratas
        f.cb_Solvirel.SelectedValue = 1
        f.centro_cotizacion.Text = "ett mil"
    End Sub

    <Fact>
    Public Sub Guardar_contrato_registra_el_pedido_de_la_ETT_y_lo_lista()
        Abrir(Sub(f)
                  ElegirCentro(f)
                  ' The account and supplier boxes are filled from centre 1000: account 1000's
                  ' number, and supplier P1000's name through its ERP code '1000'.
                  Assert.Equal("Temporal ett mil", f.centro_cotizacion.Text)
                  Assert.Equal("48/1000100/00", f.ccc.Text)
                  Assert.Equal("Trabajo Temporal Mil SL", f.subcontrata.Text)
                  f.pedido.Text = "-1000"
                  f.dtp_F_pedido_ett.Value = #2024-03-01#
                  f.DateTimePicker6.Value = #2024-06-30#
                  f.tb_HorasPrevistas.Text = "300"
                  f.Guardar_contrato.PerformClick()
                  ' The "Pedidos Abiertos" grid lists the new contract with its ERP order.
                  Assert.Equal("1001-2024-A-1000", f.dtg_pedidos_cybenor.Rows(0).Cells("pedido_sage").Value)
              End Sub)
        ' Single() holds because the constructor deleted every earlier contract-order row for
        ' centre 1000.
        Dim fila As DataRow = Datos.Tabla("SELECT * FROM etts_contrato_pedido WHERE id_centro_cotizacion = 1000").Rows.Cast(Of DataRow).Single()
        ' "1000" is the IdPedidoPro of the open fixture order 1001-2024-A-1000.
        Assert.Equal("1000", fila("id_codigoPedidoMurano"))
        Assert.Equal({1, 1}, {CInt(fila("id_empresaMatriz")), CInt(fila("id_usuario_creacion"))})
        Assert.Equal({#2024-03-01#, #2024-06-30#}, {CDate(fila("fecha_contrato")), CDate(fila("fecha_fin_contrato_prevista"))})
        Assert.Equal(300D, CDec(fila("horas_previstas")))
        Assert.Empty(Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Condiciones_por_comision_y_por_categoria_se_guardan_y_se_muestran_al_volver_al_centro()
        Abrir(Sub(f)
                  ElegirCentro(f)
                  f.dtp_inicio_condiciones_ett.Value = #2024-01-01#
                  ' The amounts are typed with a comma as decimal separator; "12,5" is stored as
                  ' 12.5.
                  f.tb_hora_hasta14.Text = "12,5"
                  f.tb_hora_mas14.Text = "15,75"
                  f.tb_porc_desplazamiento.Text = "3"
                  f.tb_porc_dieta.Text = "4,5"
                  f.tb_porc_incidencia.Text = "" ' an empty box is stored as 0
                  f.Condiciones_etts_comision_ett.PerformClick()
                  ' "empilhador" matches the puesto_pt of fr_puestos row 1000, so that puesto's id
                  ' is stored with the category conditions.
                  f.tb_categorias.Text = "empilhador"
                  f.tb_coste_h_normal.Text = "11,2"
                  f.tb_incr_Nocturna.Text = "25"
                  f.tb_incr_Festivo.Text = "50"
                  f.Condiciones_etts_por_categoria.PerformClick()
              End Sub)
        Dim comision As DataRow = Datos.Tabla("SELECT * FROM etts_historico_condiciones_ett_comision_ett WHERE id_centro_cotizacion = 1000").Rows.Cast(Of DataRow).Single()
        Assert.Equal({12.5D, 15.75D, 3D, 4.5D, 0D}, {"Coste_Hora_Facturada_hasta14", "Coste_Hora_Facturada_mas14", "Porc_Ett_Desplazamiento", "Porc_Ett_Dieta", "Porc_Ett_Incidencia"}.Select(Function(c) CDec(comision(c))))
        Assert.Equal(#2024-01-01#, CDate(comision("F_inicio")))
        ' No end date was entered, so the comission conditions stay open-ended.
        Assert.True(IsDBNull(comision("F_fin")))
        Dim categoria As DataRow = Datos.Tabla("SELECT * FROM etts_historico_condiciones_ett_por_categoria WHERE id_centro_cotizacion = 1000").Rows.Cast(Of DataRow).Single()
        Assert.Equal(1000, CInt(categoria("id_puesto")))
        Assert.Equal({11.2D, 25D, 50D}, {"Precio_H_Normal", "Porc_H_Nocturna", "Porc_H_Festiva"}.Select(Function(c) CDec(categoria(c))))
        Assert.Equal(#2024-01-01#, CDate(categoria("F_inicio")))
        ' In a new window, an order dated after the start picks up both sets of conditions again.
        Abrir(Sub(f)
                  ' The order date is set before the centre is chosen, so it is already in place
                  ' when the centre's conditions are shown. It falls after the 2024-01-01 start.
                  f.dtp_F_pedido_ett.Value = #2024-02-01#
                  ElegirCentro(f)
                  ' The stored values come back formatted with two decimals and a comma, e.g. 12.5
                  ' → "12,50" and 0 → "0,00".
                  Assert.Equal({"12,50", "15,75", "3,00", "4,50", "0,00"}, {f.tb_hora_hasta14.Text, f.tb_hora_mas14.Text, f.tb_porc_desplazamiento.Text, f.tb_porc_dieta.Text, f.tb_porc_incidencia.Text})
                  f.tb_categorias.Text = "empilhador"
                  Assert.Equal({"11,20", "25,00", "50,00"}, {f.tb_coste_h_normal.Text, f.tb_incr_Nocturna.Text, f.tb_incr_Festivo.Text})
              End Sub)
        Assert.Empty(Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Documentacion_guarda_el_documento_de_la_ETT_y_el_panel_lo_muestra()
        ' Another ETT has a later document of the same type; it must not hide this ETT's one.
        Datos.Ejecutar("INSERT INTO historico_documentacion_etts (CodigoProveedor, tipo_fichero, numero_documento, fecha_inicio, fecha_fin) VALUES ('P1001', 1000, 'OTRA', '2024-01-01', '2031-12-31')")
        Dim fila = Function(f As Subcontratas_form, rol As String) f.Panel_Documentos_Ett.Controls("1000_" & rol & "_")
        Abrir(Sub(f)
                  ElegirCentro(f)
                  fila(f, "numero-documento").Text = "CERT-77"
                  CType(fila(f, "DTP-inicio"), DateTimePicker).Value = #2024-01-01#
                  CType(fila(f, "DTP-fin"), DateTimePicker).Value = #2030-12-31#
                  CType(fila(f, "guardar"), Button).PerformClick()
              End Sub)
        ' CodigoProveedor 'P1000' is the IdProveedor of centre 1000's supplier. Another supplier's
        ' later row of the same type must not be touched.
        Dim doc As DataRow = Datos.Tabla("SELECT * FROM historico_documentacion_etts WHERE tipo_fichero = 1000 AND CodigoProveedor = 'P1000'").Rows.Cast(Of DataRow).Single()
        Assert.Equal("CERT-77", doc("numero_documento"))
        Assert.Equal({#2024-01-01#, #2030-12-31#}, {CDate(doc("fecha_inicio")), CDate(doc("fecha_fin"))})
        ' In a new window, choosing the ETT fills the panel from what is stored.
        Abrir(Sub(f)
                  ElegirCentro(f)
                  Assert.Equal("CERT-77", fila(f, "numero-documento").Text)
                  ' The checkbox shows that a stored document of that type was found for this ETT.
                  Assert.True(CType(fila(f, "documento"), CheckBox).Checked)
                  ' Only the date part is compared, since a DateTimePicker's Value can also carry
                  ' a time of day.
                  Assert.Equal(#2024-01-01#, CType(fila(f, "DTP-inicio"), DateTimePicker).Value.Date)
                  Assert.Equal(#2030-12-31#, CType(fila(f, "DTP-fin"), DateTimePicker).Value.Date)
              End Sub)
        Assert.Empty(Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Nuevo_contrato_con_ETT_finaliza_antes_el_contrato_activo()
        Dim fecha_baja As Date
        Abrir(Sub(f)
                  f.cb_empresa.SelectedValue = 1 ' already chosen on Load when it is the user's only company
                  f.Etts.Text = "ett mil"
                  ' The employee is given by code in brackets, here employee 1000, who has open
                  ' contract 1000.
                  f.Empleado.Text = "(1000)"
                  f.f_alta.Value = #2024-03-01#
                  ' With CheckBox6 ticked, no end date is taken and the new contract's f_baja is
                  ' stored as DBNull. The overlap test unticks it and fills f_baja instead.
                  f.CheckBox6.Checked = True
                  f.Coste_hora_empleado.Text = "14.5"
                  ' The handler is set up before the click because PerformClick only returns once
                  ' the finalize dialog it opens has closed.
                  AlAbrirse(Of Ventana_FinalizarContrato)(Sub(v)
                                                              fecha_baja = v.DateTimePicker1.Value.Date
                                                              v.Button1.PerformClick()
                                                          End Sub)
                  f.bt_nuevo_contrato.PerformClick()
              End Sub)
        ' 2024 is a leap year, so the day before 2024-03-01 is 2024-02-29.
        Assert.Equal(#2024-02-29#, fecha_baja) ' the day before the new start
        ' The old contract, its work-centre period and its conditions all end on that same day.
        Assert.Equal(#2024-02-29#, CDate(Datos.Valor("SELECT f_baja FROM historico_contratos WHERE id_historico_contrato = 1000")))
        Assert.Equal(#2024-02-29#, CDate(Datos.Valor("SELECT f_fin FROM contratos_centros_trabajo WHERE id_historico_contrato = 1000")))
        Assert.Equal(#2024-02-29#, CDate(Datos.Valor("SELECT f_fin_condicion FROM historico_contratos_condiciones WHERE id_historico_contrato = 1000")))
        ' Exactly one other contract must now exist for employee 1000. The constructor removes any
        ' extra contracts left by earlier runs.
        Dim nuevo As DataRow = Datos.Tabla("SELECT h.id_centro_cotizacion, h.f_alta, h.f_baja, h.porcentaje_jornada, c.coste_hn, t.f_inicio FROM historico_contratos AS h JOIN historico_contratos_condiciones AS c USING (id_historico_contrato) JOIN contratos_centros_trabajo AS t USING (id_historico_contrato) WHERE h.cod_empleado = 1000 AND h.id_historico_contrato <> 1000").Rows.Cast(Of DataRow).Single()
        ' The new contract carries centre 1000, the chosen start, no end, full-time 100, cost 14.5
        ' per normal hour, and a work-centre period from the same start.
        Assert.Equal({1000, #2024-03-01#, DBNull.Value, 100D, 14.5D, #2024-03-01#}, nuevo.ItemArray)
        Assert.Empty(Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Nuevo_contrato_que_abarca_otro_no_se_crea()
        ' Employee 1001's contract runs from 2024-01-01 to 2024-12-31; the new one starts before it and ends after it.
        Abrir(Sub(f)
                  f.Etts.Text = "ett mil"
                  f.Empleado.Text = "(1001)"
                  ' Start 2023-06-01 and end 2025-06-30 enclose the whole 2024 contract of
                  ' employee 1001.
                  f.f_alta.Value = #2023-06-01#
                  f.CheckBox6.Checked = False
                  f.f_baja.Value = #2025-06-30#
                  f.Coste_hora_empleado.Text = "14.5"
                  f.bt_nuevo_contrato.PerformClick()
              End Sub)
        Assert.Equal({"Las fechas introducidas coinciden con otro contrato"}, Ui.Mensajes)
        ' Setup leaves employee 1001 with exactly one contract, so a count of 1 means nothing was
        ' created.
        Assert.Equal(1L, CLng(Datos.Valor("SELECT COUNT(*) FROM historico_contratos WHERE cod_empleado = 1001")))
    End Sub

    <Fact>
    Public Sub Certificar_lista_las_ETT_y_asuntos_con_horas_en_el_periodo()
        Abrir(Sub(f)
                  ' Gives the texts of the buttons inside the first child container of the named
                  ' group.
                  Dim textos = Function(grupo As String) f.tlp_certificar.Controls(grupo).Controls(0).Controls.Cast(Of Control).Select(Function(b) b.Text).ToList()
                  f.TabControl1.SelectedTab = f.TabPage_certificar
                  ' The period starts as the current month, with no time for these rows.
                  Assert.DoesNotContain("Certificaciones Mil SL", textos("gb_ett"))
                  ' Moving the start to 2024-05-01 brings the 15/05/2024 picaje into the period.
                  ' That picaje is on centre 1001, account 24, so its supplier and asunto ETT1000
                  ' are listed.
                  CType(f.tlp_certificar.Controls("dtp_inicio"), DateTimePicker).Value = #2024-05-01#
                  Assert.Contains("Certificaciones Mil SL", textos("gb_ett"))
                  Assert.Contains("ETT1000", textos("gb_asuntos"))
                  ' Centre 1000's supplier has no hours in the period and is on account 1000, so
                  ' it stays off the list.
                  Assert.DoesNotContain("Trabajo Temporal Mil SL", textos("gb_ett"))
                  ' Clicking the ETT's button selects it alone (Mono raises Click with a plain EventArgs, as PerformClick does).
                  Dim ett As Button = f.tlp_certificar.Controls("gb_ett").Controls(0).Controls.OfType(Of Button)().First(Function(b) b.Text = "Certificaciones Mil SL")
                  ett.PerformClick()
                  ' A Tag of 1 after the click is how the test reads the button as selected.
                  Assert.Equal(1, CInt(ett.Tag))
              End Sub)
        Assert.Empty(Ui.Mensajes)
    End Sub
End Class
