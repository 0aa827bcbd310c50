Imports ClosedXML.Excel

''' <summary>
''' The reports of Filtros_form (Inicio → Informes → Generar), each written as a real .xlsx under
''' the user's Documents and read back with ClosedXML.
''' </summary>
Public Class InformesTests
    Implements IDisposable

    ''' <summary>
    ''' Every workbook path a test writes, or prepares beforehand, is listed here so Dispose can
    ''' delete it. Each path is added before its report runs, so the file is removed even when the
    ''' test fails.
    ''' </summary>
    Private ReadOnly creados As New List(Of String)

    Public Sub New()
        Ui.Empezar()
        ' The seeded rows use INSERT IGNORE, so values a test changes would otherwise survive into
        ' later runs. The final UPDATE and DELETE statements put back the centre name and contract
        ' 501's d_i and cost. They also drop default periods 500 and 501, which one test adds with
        ' a plain INSERT that would fail on a duplicate key. Rows that individual tests add with
        ' INSERT IGNORE or REPLACE are not removed here.
        Datos.Cargar()
        ' Cuenta/centro 500 with employees 500, 501 and 502 (contracts 500-502; 502's ends on
        ' 2033-03-15) and asunto IN2500; centre 500 has its own agreed hours (8 a weekday).
        ' Entries in March 2033: 500 works 8 normal + 1.5 extra on Monday 7 and 7.5 normal
        ' (pending review) on the 8th; 501 works 6 normal on the 7th; 502 works 4 normal on the 9th.
        Datos.Ejecutar("INSERT IGNORE INTO cuentas_cotizacion (id_cuenta_cotizacion, cuenta_cotizacion, id_empresa, id_delegacion) VALUES (500, '48/5000500/00', 1, 1);
INSERT IGNORE INTO centros_cotizacion (id_centro_cotizacion, centro_cotizacion, cod_empresa, id_cuenta_cotizacion) VALUES (500, 'Cotización Informes', '1', 500);
INSERT IGNORE INTO centros_trabajo (id_centro_trabajo, centro_trabajo, cod_ct_asesoria, cod_empresa, id_delegacion) VALUES (500, 'Centro Informes', 'CI500', '1', 1);
INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, nombre, apellidos, nombre_completo, is_activo_doraemon) VALUES (500, '500', 'Iker', 'Informes Uno', 'INFORMES UNO, IKER', 1), (501, '501', 'Nerea', 'Informes Dos', 'INFORMES DOS, NEREA', 1), (502, '502', 'Unai', 'Informes Tres', 'INFORMES TRES, UNAI', 1);
INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, id_contrato, f_alta, f_baja, porcentaje_jornada, d_i) VALUES (500, 500, 500, '100', '2033-01-01', NULL, 100, 'I'), (501, 501, 500, '100', '2033-01-01', NULL, 100, 'I'), (502, 502, 500, '100', '2033-01-01', '2033-03-15', 100, 'I');
INSERT IGNORE INTO contratos_centros_trabajo (id_contrato_centro_trabajo, id_historico_contrato, id_centro_trabajo, f_inicio, f_fin) VALUES (500, 500, 500, '2033-01-01', NULL), (501, 501, 500, '2033-01-01', NULL), (502, 502, 500, '2033-01-01', NULL);
INSERT IGNORE INTO historico_contratos_condiciones (id_condicion, id_historico_contrato, num_condicion, f_ini_condicion, f_fin_condicion, d_i, coste_hn, coste_hen, coste_hef) VALUES (500, 500, 1, '2033-01-01', NULL, 'I', 20.00, 30.00, 40.00), (501, 501, 1, '2033-01-01', NULL, 'I', 10.00, 15.00, 20.00), (502, 502, 1, '2033-01-01', NULL, 'I', 10.00, 15.00, 20.00);
INSERT IGNORE INTO asuntos (id_asunto, asunto, estado_asunto_libro, id_division, id_delegacion_libro_asuntos, mtto_nobita, is_permitido_picar_horas, cliente) VALUES (500, 'IN2500', 'Abierto', 1, 1, 0, 1, 'Cliente Informes');
INSERT IGNORE INTO subasuntos (id_subasunto, id_asunto, subasunto, siglas_prev, siglas_post, nombre_subasunto, id_delegacion) VALUES (500, 500, 0, '', '', 'Informes', 1);
INSERT IGNORE INTO horas_convenio (id_hora_conv, id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini, f_fin) VALUES (500, 500, 1, 'Convencionales', 8, 8, '2010-01-01', NULL), (501, 500, 2, 'Extras', 0, 8, '2010-01-01', NULL), (502, 500, 3, 'Extras', 0, 8, '2010-01-01', NULL);
INSERT IGNORE INTO horas_convenio_dias (id_hora_convenio_dia, id_hora_conv, id_dia_semana) VALUES (500, 500, 1), (501, 500, 2), (502, 500, 3), (503, 500, 4), (504, 500, 5);
INSERT IGNORE INTO historico_picajes (id_hist_picaje, id_historico_contrato, id_empleado, id_subasunto, f_picaje, observaciones, id_empleado_creacion, fh_creacion_picaje, is_pdte_revisar, origen_picaje) VALUES
 (5000, 500, 500, 500, '2033-03-07', 'Informes lunes', 1, NOW(), 0, 'Nobita'), (5001, 500, 500, 500, '2033-03-08', 'Informes revisar', 1, NOW(), 1, 'Nobita'), (5002, 501, 501, 500, '2033-03-07', NULL, 1, NOW(), 0, 'Nobita'), (5003, 502, 502, 500, '2033-03-09', NULL, 1, NOW(), 0, 'Nobita');
INSERT IGNORE INTO desglose_picaje (id_desglose_picaje, id_historico_picaje, id_tipo_hora, horas) VALUES (5000, 5000, 1, 8.00), (5001, 5000, 2, 1.50), (5002, 5001, 1, 7.50), (5003, 5002, 1, 6.00), (5004, 5003, 1, 4.00);
UPDATE centros_trabajo SET centro_trabajo = 'Centro Informes' WHERE id_centro_trabajo = 500;
UPDATE historico_contratos SET d_i = 'I' WHERE id_historico_contrato = 501;
UPDATE historico_contratos_condiciones SET coste_hn = 10.00 WHERE id_condicion = 501;
DELETE FROM historico_condicionesPeriodos_defecto WHERE id IN (500, 501);")
    End Sub

    ''' <summary>
    ''' Listed files are deleted only if present, so a test that failed before writing its report
    ''' does not fail again during cleanup.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.CerrarTodo()
        For Each f As String In creados
            If IO.File.Exists(f) Then IO.File.Delete(f)
        Next
    End Sub

    ''' <summary>
    ''' Builds carpeta\Informes\nombre.xlsx under the user's Documents folder; for example, carpeta
    ''' X and nombre informe500_1 give Documents\X\Informes\informe500_1.xlsx.
    ''' </summary>
    Private Shared Function Ruta(carpeta As String, nombre As String) As String
        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), carpeta, "Informes", nombre & ".xlsx")
    End Function

    ''' <summary>Inicio → Informes (once the alerts have loaded), then picks the report.</summary>
    Private Function Abrir(informe As String) As Filtros_form
        ' The report is chosen by the exact text of its radio button, and First throws if no
        ' button has that text.
        Dim f As Filtros_form = Ui.Abrir(Of Filtros_form)(Ui.Inicio(1).informes)
        Ui.Hacer(Sub() f.GroupBoxTiposInformes.Controls.OfType(Of RadioButton)().First(Function(r) r.Text = informe).Checked = True)
        Return f
    End Function

    ''' <summary>Waits on this thread, which has no window (the condition does not read the windows).</summary>
    Private Shared Sub Aguardar(condicion As Func(Of Boolean))
        ' Polls the condition every 50 ms for up to 120 seconds and throws TimeoutException after
        ' the deadline. The deadline comes from the wall clock, so a clock change moves it.
        Dim fin As DateTime = DateTime.Now.AddSeconds(120)
        Do Until condicion()
            If DateTime.Now > fin Then Throw New TimeoutException()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>March 2033, then the options (by their code letter).</summary>
    Private Sub Filtrar(f As Filtros_form, ParamArray opciones As String())
        Ui.Hacer(Sub()
                  ' VB date literals are always month first, so these are the first and last days
                  ' of March whatever the culture.
                  f.f_inicio_informe.Value = #3/1/2033#
                  f.f_fin_informe.Value = #3/31/2033#
              End Sub)
        For Each o As String In opciones
            ' Each option is the first control whose text starts with its letter and a hyphen,
            ' such as C-. Casting to Object makes the Checked set late-bound, so it works whether
            ' the control is a radio button or a check box.
            Ui.Hacer(Sub() CType(f.grupo_opciones.Controls.Cast(Of Control)().First(Function(c) c.Text.StartsWith(o & "-")), Object).Checked = True)
        Next
    End Sub

    ''' <summary>Types in a search box; a single match is selected.</summary>
    Private Sub Escribir(f As Filtros_form, caja As TextBox, texto As String)
        ' The form argument is not used; only the box's text changes.
        Ui.Hacer(Sub() caja.Text = texto)
    End Sub

    Private Sub Centro(f As Filtros_form)
        ' The account is typed as a prefix of the seeded 48/5000500/00, then the centre in lower
        ' case to match Centro Informes.
        Escribir(f, f.cuenta_cotizacion, "48/5000500")
        Escribir(f, f.centro, "centro informes")
    End Sub

    ''' <summary>Clicks Generar, gives the file name and reads the saved workbook.</summary>
    Private Function Generar(f As Filtros_form, carpeta As String, nombre As String) As XLWorkbook
        ' The path is recorded before anything else, so Dispose removes the file whatever happens
        ' below.
        Dim fichero As String = Ruta(carpeta, nombre)
        creados.Add(fichero)
        ' Deleting any earlier file with this name means the workbook read at the end can only be
        ' the one this click writes.
        If IO.File.Exists(fichero) Then IO.File.Delete(fichero)
        ' The name is queued as the answer to the file-name question before the click that asks
        ' it.
        Ui.Respuestas.Enqueue(nombre)
        Dim r As IAsyncResult = Ui.Lanzar(Sub() f.generar_informe.PerformClick())
        ' The click is started rather than waited on, and the wait ends as soon as it finishes or
        ' a message appears. A message therefore does not keep the test waiting for the full two
        ' minutes.
        Aguardar(Function() r.IsCompleted OrElse Ui.Mensajes.Count > 0)
        ' Any message at all fails the report here, error or not.
        Assert.Empty(Ui.Mensajes)
        ' Opening the saved file fails if the report did not write it.
        Return New XLWorkbook(fichero)
    End Function

    ''' <summary>The row whose cell in that column holds the value.</summary>
    Private Shared Function Fila(hoja As IXLWorksheet, columna As String, valor As XLCellValue) As IXLRow
        ' Finds the first used cell in the column that equals the value, and First throws if none
        ' does. Strings, numbers and dates convert implicitly to XLCellValue, which lets callers
        ' pass 5000 or a date literal.
        Return hoja.Column(columna).CellsUsed(Function(c) c.Value.Equals(valor)).First().WorksheetRow()
    End Function

    <Fact>
    Public Sub Nominas_y_finiquitos_suma_las_horas_por_tipo_y_lleva_el_finiquito_a_su_pestana()
        Dim f As Filtros_form = Abrir("Nóminas y finiquitos")
        Filtrar(f, "C")
        Centro(f)
        Ui.Hacer(Sub() f.listado_empleados_filtrado.SelectedIndex = 0) ' (Todos)
        Dim libro As XLWorkbook = Generar(f, "Nobita", "informe500_1")
        Dim hoja As IXLWorksheet = libro.Worksheet("Resumen por centro")
        Assert.Equal("Centro Informes", hoja.Cell("B3").GetString())
        Assert.Equal("500 INFORMES UNO, IKER", hoja.Cell("B4").GetString())
        Assert.Equal("Normales", hoja.Cell("C5").GetString())
        ' Employee 500's normal hours are 8 on the 7th plus 7.5 on the 8th, so the entry pending
        ' review is counted too.
        Assert.Equal(15.5, hoja.Cell("D5").GetDouble())
        ' The 1.5 extra hours of the 7th, on the next row.
        Assert.Equal(1.5, hoja.Cell("D6").GetDouble())
        Assert.Equal(23.0, hoja.Cell("G9").GetDouble()) ' working days in March
        Assert.Equal("501 INFORMES DOS, NEREA", hoja.Cell("B25").GetString())
        ' Employee 501's block starts at row 25 with its 6 normal hours.
        Assert.Equal(6.0, hoja.Cell("D26").GetDouble())
        Dim fin As IXLWorksheet = libro.Worksheet("Finiquitos")
        ' Employee 502's contract ends mid-month, so it goes to the Finiquitos tab. Its row is
        ' searched for by column B instead of being fixed.
        Dim r As Integer = Fila(fin, "B", "502 INFORMES TRES, UNAI").RowNumber()
        Assert.Equal("FINIQUITADO NO VALIDADO", fin.Cell(r, "F").GetString())
        ' The row below the employee holds its 4 hours from the 9th, which falls before the
        ' contract's end.
        Assert.Equal(4.0, fin.Cell(r + 1, "D").GetDouble())
        ' Hoja1 is kept in the workbook but set very hidden, which Excel's own unhide menu cannot
        ' undo.
        Assert.Equal(XLWorksheetVisibility.VeryHidden, libro.Worksheet("Hoja1").Visibility)
    End Sub

    <Fact>
    Public Sub Nominas_con_una_pestana_por_centro_de_nombre_largo_lleva_el_finiquito_a_la_del_centro()
        ' The longer centre name forces the tab names to be shortened. The constructor restores
        ' the short name for the next test.
        Datos.Ejecutar("UPDATE centros_trabajo SET centro_trabajo = 'Centro Informes del Polígono Norte' WHERE id_centro_trabajo = 500")
        Dim f As Filtros_form = Abrir("Nóminas y finiquitos")
        ' Option F is added to C here, and the tab found below is named after the centre.
        Filtrar(f, "C", "F")
        Centro(f)
        Ui.Hacer(Sub() f.listado_empleados_filtrado.SelectedIndex = 0) ' (Todos)
        ' Both tabs of the centre are cut to 30 characters, as Excel's sheet names must be.
        Dim fin As IXLWorksheet = Generar(f, "Nobita", "informe500_1f").Worksheet("Fiq Centro Informes del Polígo")
        ' The tab name is 30 characters: Fiq and a space, then the first 26 characters of the
        ' centre name.
        Assert.Equal(4.0, fin.Cell(Fila(fin, "B", "502 INFORMES TRES, UNAI").RowNumber() + 1, "D").GetDouble())
    End Sub

    <Fact>
    Public Sub Total_horas_operarios_por_centro_da_una_fila_por_empleado_y_el_total()
        Dim f As Filtros_form = Abrir("Total horas operarios por centro")
        Filtrar(f, "F")
        Centro(f)
        Escribir(f, f.asunto, "IN2500")
        ' The sheet is named after the cotización centre, not the working centre.
        Dim hoja As IXLWorksheet = Generar(f, "Nobita", "informe500_2").Worksheet("Cotización Informes")
        Assert.Equal("IN2500", hoja.Cell("A3").GetString())
        Assert.Equal("Informes Uno, Iker", hoja.Cell("B7").GetString())
        ' Employee 500's row: 8 + 7.5 normal hours, and 1.5 extra in the next column.
        Assert.Equal(15.5, hoja.Cell("C7").GetDouble())
        Assert.Equal(1.5, hoja.Cell("D7").GetDouble())
        Assert.Equal("Total", hoja.Cell("A11").GetString())
        Assert.Equal("SUM(C7:C9)", hoja.Cell("C11").FormulaA1)
        ' The formula's value is 15.5 + 6 + 4 = 25.5, the normal hours of employees 500, 501 and
        ' 502.
        Assert.Equal(25.5, hoja.Cell("C11").GetDouble())
    End Sub

    <Fact>
    Public Sub Horas_operarios_por_dias_en_tablas_separadas_da_cada_dia_y_el_total()
        Dim f As Filtros_form = Abrir("Horas operarios por días")
        Filtrar(f, "G")
        ' Only employee 500 is chosen; its two entries give the two day rows checked below.
        Escribir(f, f.empleado, "informes uno")
        Dim hoja As IXLWorksheet = Generar(f, "Nobita", "informe500_3").Worksheet("Hoja1")
        Assert.Equal("500 Informes Uno, Iker", hoja.Cell("A3").GetString())
        ' Row 6 is the 7th, with 8 normal hours in E and 1.5 extra in F; row 7 is the 8th, with
        ' 7.5.
        Assert.Equal(#3/7/2033#, hoja.Cell("B6").GetDateTime())
        Assert.Equal(8.0, hoja.Cell("E6").GetDouble())
        Assert.Equal(1.5, hoja.Cell("F6").GetDouble())
        Assert.Equal(7.5, hoja.Cell("E7").GetDouble())
        ' E9 totals the normal hours, 8 + 7.5.
        Assert.Equal(15.5, hoja.Cell("E9").GetDouble())
    End Sub

    <Fact>
    Public Sub Resumen_de_coste_por_asunto_por_tipo_de_hora_aplica_el_coste_del_contrato()
        Dim f As Filtros_form = Abrir("Resumen de coste por asunto")
        Filtrar(f, "H")
        Centro(f)
        Escribir(f, f.asunto, "IN2500")
        Dim hoja As IXLWorksheet = Generar(f, "Nobita", "informe500_4").Worksheet("Resumen costes por centro")
        ' The header joins the cotización centre and the working centre, each preceded by its id,
        ' with a # sign.
        Assert.Equal("500 Cotización Informes#500 Centro Informes", hoja.Cell("A4").GetString())
        Dim conv As IXLRow = Fila(hoja, "C", "Convencionales")
        ' 25.5 is all the normal hours at the centre: 8 + 7.5 + 6 + 4.
        Assert.Equal(25.5, conv.Cell("D").GetDouble())
        Assert.Equal(410.0, conv.Cell("E").GetDouble()) ' 8×20 + 7.5×20 + 6×10 + 4×10
        Assert.Equal(45.0, Fila(hoja, "C", "Extras").Cell("E").GetDouble()) ' 1.5×30
    End Sub

    <Fact>
    Public Sub Resumen_de_coste_por_asunto_cuesta_un_contrato_sin_D_I_como_directo()
        ' 501's contract has no D/I and its condition no cost: its entry takes the default period D (12), not I (99).
        Datos.Ejecutar("INSERT INTO historico_condicionesPeriodos_defecto (id, f_inicio, G_R, d_i, coste_hn) VALUES (500, '2033-01-01', 'R', 'D', 12), (501, '2033-01-01', 'R', 'I', 99);
            UPDATE historico_contratos SET d_i = NULL WHERE id_historico_contrato = 501;
            UPDATE historico_contratos_condiciones SET coste_hn = NULL WHERE id_condicion = 501;")
        ' The constructor ran before this test and deleted periods 500 and 501, so the plain
        ' INSERT above does not hit a duplicate key. The next test's constructor puts contract
        ' 501's d_i and cost back.
        Dim f As Filtros_form = Abrir("Resumen de coste por asunto")
        Filtrar(f, "H")
        Centro(f)
        Escribir(f, f.asunto, "IN2500")
        Dim hoja As IXLWorksheet = Generar(f, "Nobita", "informe500_4d").Worksheet("Resumen costes por centro")
        Assert.Equal(422.0, Fila(hoja, "C", "Convencionales").Cell("E").GetDouble()) ' 8×20 + 7.5×20 + 6×12 + 4×10
    End Sub

    <Fact>
    Public Sub Partes_con_alertas_marca_los_dias_sin_horas_y_los_que_no_llegan_al_minimo()
        Dim f As Filtros_form = Abrir("Partes con alertas")
        ' Only the month's dates are set; no option letter is chosen for this report.
        Filtrar(f)
        Centro(f)
        ' Employee 501 has a single entry, 6 hours on the 7th, against the centre's 8 agreed hours
        ' on weekdays.
        Escribir(f, f.empleado, "informes dos")
        Dim hoja As IXLWorksheet = Generar(f, "Cybenor", "informe500_5").Worksheet("Hoja1")
        Dim r As IXLRow = Fila(hoja, "C", #3/7/2033#)
        Assert.Equal("D", r.Cell("A").GetString())
        Assert.Equal(6.0, r.Cell("M").GetDouble())
        ' The 8th, when 501 has no entry, gets a different letter from the short day.
        Assert.Equal("G", Fila(hoja, "C", #3/8/2033#).Cell("A").GetString())
        Assert.Equal(27, hoja.LastRowUsed().RowNumber()) ' the 23 working days of March, from row 5
    End Sub

    <Fact>
    Public Sub Partes_pendientes_de_revisar_lista_el_parte_marcado()
        Dim f As Filtros_form = Abrir("Partes pendientes de revisar")
        ' Only dates are set, with no centre or employee, and the entry is found by its
        ' observaciones in column E.
        Filtrar(f)
        Dim r As IXLRow = Fila(Generar(f, "Cybenor", "informe500_6").Worksheet("Hoja1"), "E", "Informes revisar")
        Assert.Equal(#3/8/2033#, r.Cell("B").GetDateTime())
        Assert.Equal("Informes Uno, Iker", r.Cell("C").GetString())
        ' 7.5 is the hours of the entry marked as pending review.
        Assert.Equal(7.5, r.Cell("J").GetDouble())
    End Sub

    <Fact>
    Public Sub Ficha_empleado_lista_los_contratos_del_empleado()
        Dim f As Filtros_form = Abrir("Fichas empleados")
        ' No dates are set; the employee alone decides the report's contents.
        Escribir(f, f.empleado, "informes uno")
        Dim hoja As IXLWorksheet = Generar(f, "Nobita", "informe500_7").Worksheet("Hoja1")
        Assert.Equal("Fichas empleados", hoja.Cell("A1").GetString())
        Assert.Equal("Informes Uno, Iker", hoja.Cell("A3").GetString())
        Assert.Equal("100", hoja.Cell("A6").GetString())
        Assert.Equal("Centro Informes", hoja.Cell("C6").GetString())
        ' D6 is the contract's start date, as stored in historico_contratos.
        Assert.Equal(#1/1/2033#, hoja.Cell("D6").GetDateTime())
    End Sub

    <Fact>
    Public Sub Controles_de_horas_por_cuenta_da_cada_parte_con_sus_horas_y_fechas()
        Dim f As Filtros_form = Abrir("Controles de horas")
        Filtrar(f, "F")
        Centro(f)
        Ui.Hacer(Sub() f.listado_empleados_filtrado.SelectedIndex = 0) ' (Todos)
        Escribir(f, f.asunto, "IN2500")
        Dim hoja As IXLWorksheet = Generar(f, "Cybenor", "informe500_8").Worksheet("Cotización Informes")
        ' Row 4 holds raw column names as headers, here the creation timestamp's in AI.
        Assert.Equal("fh_creacion_picaje", hoja.Cell("AI4").GetString())
        ' Entries are found by their id in column A; K and L hold the normal and extra hours.
        Dim r As IXLRow = Fila(hoja, "A", 5000)
        Assert.Equal(8.0, r.Cell("K").GetDouble())
        Assert.Equal(1.5, r.Cell("L").GetDouble())
        ' Entry 5001 is the one pending review, so its AE cell holds 1.
        r = Fila(hoja, "A", 5001)
        Assert.Equal(7.5, r.Cell("K").GetDouble())
        ' is_pdte_revisar stays a number; the creation date gets the date format.
        Assert.Equal(XLDataType.Number, r.Cell("AE").DataType)
        Assert.Equal(1.0, r.Cell("AE").GetDouble())
        Assert.Equal("YYYY-MM-DD", r.Cell("AI").Style.NumberFormat.Format)
    End Sub

    <Fact>
    Public Sub Controles_de_horas_con_una_hoja_por_cotizacion_lleva_los_partes_de_sus_dos_centros()
        ' Cotización 500 gets a second centre, 501, with employee 503 (from April 2033); each centre has an entry in April.
        Datos.Ejecutar("INSERT IGNORE INTO centros_trabajo (id_centro_trabajo, centro_trabajo, cod_ct_asesoria, cod_empresa, id_delegacion) VALUES (501, 'Nave Informes', 'CI501', '1', 1);
INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, nombre, apellidos, nombre_completo, is_activo_doraemon) VALUES (503, '503', 'Ane', 'Informes Cuatro', 'INFORMES CUATRO, ANE', 1);
INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, id_contrato, f_alta, f_baja, porcentaje_jornada, d_i) VALUES (503, 503, 500, '100', '2033-04-01', NULL, 100, 'I');
INSERT IGNORE INTO contratos_centros_trabajo (id_contrato_centro_trabajo, id_historico_contrato, id_centro_trabajo, f_inicio, f_fin) VALUES (503, 503, 501, '2033-04-01', NULL);
INSERT IGNORE INTO historico_picajes (id_hist_picaje, id_historico_contrato, id_empleado, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje, is_pdte_revisar, origen_picaje) VALUES
 (5005, 500, 500, 500, '2033-04-04', 1, NOW(), 0, 'Nobita'), (5006, 503, 503, 500, '2033-04-05', 1, NOW(), 0, 'Nobita');
INSERT IGNORE INTO desglose_picaje (id_desglose_picaje, id_historico_picaje, id_tipo_hora, horas) VALUES (5005, 5005, 1, 8.00), (5006, 5006, 1, 6.00);")
        ' Filtrar is not used because it fixes March, while the entries added above fall in April.
        Dim f As Filtros_form = Abrir("Controles de horas")
        Ui.Hacer(Sub()
                     f.f_inicio_informe.Value = #4/1/2033#
                     f.f_fin_informe.Value = #4/30/2033#
                     CType(f.grupo_opciones.Controls.Cast(Of Control)().First(Function(c) c.Text.StartsWith("F-")), Object).Checked = True
                 End Sub)
        Escribir(f, f.cuenta_cotizacion, "48/5000500")
        ' The partial text matches both centre names, Centro Informes and Nave Informes.
        Escribir(f, f.centro, "informes")
        Ui.Hacer(Sub() f.listado_centros_filtrado.SelectedIndex = 0) ' (Todos): both centres
        Ui.Hacer(Sub() f.listado_empleados_filtrado.SelectedIndex = 0)
        Escribir(f, f.asunto, "IN2500")
        Dim hoja As IXLWorksheet = Generar(f, "Cybenor", "informe500_8f").Worksheet("Cotización Informes")
        ' Both entries land on the single cotización sheet: 500's from centre 500 and 503's from
        ' centre 501.
        Assert.Equal(8.0, Fila(hoja, "A", 5005).Cell("K").GetDouble())
        Assert.Equal(6.0, Fila(hoja, "A", 5006).Cell("K").GetDouble())
    End Sub

    <Fact>
    Public Sub Un_informe_de_un_dia_con_las_fechas_que_da_la_ventana_se_genera()
        ' An entry of today, pending review.
        Datos.Ejecutar("REPLACE INTO historico_picajes (id_hist_picaje, id_historico_contrato, id_empleado, id_subasunto, f_picaje, observaciones, id_empleado_creacion, fh_creacion_picaje, is_pdte_revisar, origen_picaje) VALUES (5007, 500, 500, 500, CURDATE(), 'Informes hoy', 1, NOW(), 1, 'Nobita');
REPLACE INTO desglose_picaje (id_desglose_picaje, id_historico_picaje, id_tipo_hora, horas) VALUES (5007, 5007, 1, 2.00);")
        ' REPLACE rewrites entry 5007 with the current date on every run. No dates are set here,
        ' so the window's starting dates must include today for the entry to appear.
        Dim f As Filtros_form = Abrir("Partes pendientes de revisar")
        Dim r As IXLRow = Fila(Generar(f, "Cybenor", "informe500_dia").Worksheet("Hoja1"), "E", "Informes hoy")
        ' Column B holds the entry's date, written with CURDATE.
        Assert.Equal(Today, r.Cell("B").GetDateTime())
    End Sub

    <Fact>
    Public Sub Control_horas_por_asunto_da_cada_parte_del_asunto()
        Dim f As Filtros_form = Abrir("Control horas por asunto")
        Filtrar(f)
        Escribir(f, f.asunto, "IN2500")
        Dim r As IXLRow = Fila(Generar(f, "Cybenor", "informe500_9").Worksheet("Hoja1"), "A", 5000)
        Assert.Equal("INFORMES UNO, IKER", r.Cell("E").GetString())
        Assert.Equal(8.0, r.Cell("I").GetDouble())
        Assert.Equal(1.5, r.Cell("J").GetDouble())
        ' The last modification date, not the responsable, gets the date format.
        Assert.Equal("YYYY-MM-DD", r.Cell("AI").Style.NumberFormat.Format)
    End Sub

    <Fact>
    Public Sub Un_nombre_que_ya_existe_vuelve_a_preguntar_y_cancelar_no_genera_nada()
        ' A file with known text is placed where the chosen name leads, creating the folders if
        ' needed.
        Dim existente As String = Ruta("Nobita", "informe500_existe")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(existente))
        IO.File.WriteAllText(existente, "anterior")
        ' It is listed for Dispose like a generated report.
        creados.Add(existente)
        Dim f As Filtros_form = Abrir("Fichas empleados")
        Escribir(f, f.empleado, "informes uno")
        ' The first answer is the existing name; the second, Nothing, cancels the question when it
        ' is asked again.
        Ui.Respuestas.Enqueue("informe500_existe")
        Ui.Respuestas.Enqueue(Nothing)
        ' The click is made directly, without Generar, since no workbook is expected.
        Ui.Hacer(Sub() f.generar_informe.PerformClick())
        Assert.Empty(Ui.Respuestas) ' asked a second time, then cancelled
        Assert.Empty(Ui.Mensajes)
        ' The file still has its earlier text, so it was neither overwritten nor replaced.
        Assert.Equal("anterior", IO.File.ReadAllText(existente))
    End Sub
End Class
