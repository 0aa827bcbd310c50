''' <summary>
''' UI tests for the calendar screens: each test drives the real forms through the Ui helper and
''' checks the result in both the grids and the database through Datos. The constructor reseeds a
''' fixed set of rows before every test, and Dispose closes everything afterwards, so tests can run
''' in any order. Calendarios opens the main calendar window for a year, and Detalles opens one
''' centre's details window from it. Pulsar, Lanzar and Esperar must be paired: a click that opens a
''' modal window goes through Lanzar, and the test then waits for the new form before touching it.
''' </summary>
Public Class CalendariosTests
    Implements IDisposable

    ' Company 1 ("Solvirel-e"); delegation 800 with one centre per test; one year per test.
    Public Sub New()
        ' The UI session is started before the data is loaded and seeded, so each test starts with
        ' both.
        Ui.Empezar()
        Datos.Cargar()
        ' INSERT IGNORE keeps the fixed delegation, centres, company and base calendars across
        ' runs, while the DELETEs clear every holiday, hour rule and validation for centres
        ' 800-899. That cleanup lets the plain INSERTs with fixed ids run again without conflicts.
        ' Day rows are deleted before the hour rules they point to. The 2013 base for company 1 is
        ' removed so the new-base test finds none. The cross join with dias_semana (id 1 to 5)
        ' gives rules 8000, 8010, 8020 and 8030 five day rows each. The validations mark 802 for
        ' 2014 and 806 for 2015, and later tests depend on both.
        Datos.Ejecutar("INSERT IGNORE INTO delegaciones (id_delegacion, delegacion, id_empresa) VALUES (800, 'Cal Deleg 800', 1);
            INSERT IGNORE INTO centros_trabajo (id_centro_trabajo, centro_trabajo, cod_empresa, id_delegacion) VALUES
                (800, 'Cal Completo', '1', 800), (801, 'Cal Vacio', '1', 800), (802, 'Cal Festivos', '1', 800), (803, 'Cal Periodos', '1', 800),
                (804, 'Cal Origen', '1', 800), (805, 'Cal Destino', '1', 800), (806, 'Cal Validar', '1', 800), (807, 'Cal Finalizar', '1', 800);
            DELETE FROM festivos_convenio WHERE id_centro_trabajo BETWEEN 800 AND 899 OR id_calendario_base BETWEEN 800 AND 899
                OR id_calendario_base IN (SELECT id_calendario_base FROM calendarios_base WHERE id_empresa = 1 AND anyo = 2013);
            DELETE FROM calendarios_base WHERE id_empresa = 1 AND anyo = 2013;
            DELETE FROM horas_convenio_dias WHERE id_hora_conv IN (SELECT id_hora_conv FROM horas_convenio WHERE id_centro_trabajo BETWEEN 800 AND 899);
            DELETE FROM horas_convenio WHERE id_centro_trabajo BETWEEN 800 AND 899;
            DELETE FROM calendarios_validaciones WHERE id_centro_trabajo BETWEEN 800 AND 899;
            INSERT IGNORE INTO empresas (id_empresa, empresa, cod_empresa) VALUES (808, 'Cal Empresa 808', '808');
            INSERT IGNORE INTO calendarios_base (id_calendario_base, id_empresa, anyo) VALUES (800, 1, 2012), (801, 1, 2014), (802, 1, 2015), (808, 808, 2012);
            INSERT INTO festivos_convenio (id_festivo, fecha, id_centro_trabajo, id_calendario_base, id_tipo_festivo) VALUES
                (8000, '2012-01-06', NULL, 800, 1), (8001, '2012-12-25', NULL, 800, 1), (8002, '2012-03-19', 800, 800, 2), (8003, '2012-12-24', 800, 800, 3),
                (8004, '2014-01-06', NULL, 801, 1), (8005, '2015-05-15', 804, 802, 2), (8006, '2015-12-24', 804, 802, 3), (8008, '2012-08-15', NULL, 808, 1);
            INSERT INTO horas_convenio (id_hora_conv, id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini, f_fin) VALUES
                (8000, 800, 1, 'Convencionales', 8, 8, '2012-01-01', NULL), (8001, 800, 1, 'Extras', 0, 4, '2012-01-01', NULL),
                (8002, 800, 2, 'Extras', 1, 8, '2012-01-01', NULL), (8003, 800, 3, 'Extras', 0, 8, '2012-01-01', '2012-07-31'), (8004, 800, 3, 'Extras', 0, 8, '2012-09-01', NULL),
                (8010, 807, 1, 'Convencionales', 8, 8, '2014-01-01', NULL),
                (8020, 804, 1, 'Convencionales', 7, 7, '2015-01-01', NULL), (8030, 805, 1, 'Convencionales', 8, 8, '2012-01-01', NULL);
            INSERT INTO horas_convenio_dias (id_hora_conv, id_dia_semana) SELECT h.id_hora_conv, d.id_dia_semana FROM horas_convenio AS h, dias_semana AS d
                WHERE h.id_hora_conv IN (8000, 8010, 8020, 8030) AND d.id_dia_semana <= 5;
            INSERT INTO calendarios_validaciones (id_centro_trabajo, anyo, cod_empleado_valida, fh_validacion) VALUES (802, 2014, 1, NOW()), (806, 2015, 1, NOW());")
    End Sub

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs once per test, after its asserts.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.CerrarTodo()
    End Sub

    ''' <summary>Inicio → Configuración → Calendarios, and chooses the year.</summary>
    Private Function Calendarios(anyo As Integer) As ReformaCalendario_form
        ' Lanzar is used because the click opens another window, and Esperar then returns that
        ' form once it is shown.
        Dim cnf As configuracion_form = Ui.Abrir(Of configuracion_form)(Ui.Inicio(1).configuracion)
        Ui.Lanzar(Sub() cnf.ir_calendarios.PerformClick())
        Dim cal As ReformaCalendario_form = Ui.Esperar(Of ReformaCalendario_form)()
        ' FindStringExact gives -1 when the year is not listed, which would leave no year
        ' selected.
        Ui.Hacer(Sub() cal.ano_sel.SelectedIndex = cal.ano_sel.FindStringExact(anyo.ToString()))
        Return cal
    End Function

    ''' <summary>Waits until the window has closed and its opener has handled the close (reloading its grids).</summary>
    Private Sub Cerrada(f As Form)
        ' Hiding the form is not enough for the asserts that follow. Listo also waits until the
        ' opener has finished its own handling of the close.
        Ui.EsperarA(Function() Not f.Visible)
        Ui.Listo()
    End Sub

    ''' <summary>Clicks a cell's content as the user does; when it opens a modal window, without waiting.</summary>
    Private Sub Pulsar(g As DataGridView, columna As Integer, fila As Integer, Optional abreVentana As Boolean = True)
        ' This raises the grid's CellContentClick handlers directly, with the same arguments a
        ' real click on that cell would produce.
        Dim clic As Action = Sub() Ui.Llamar(g, "OnCellContentClick", New DataGridViewCellEventArgs(columna, fila))
        ' A modal window would block Hacer until it was closed, so clicks that open one go through
        ' Lanzar instead.
        If abreVentana Then Ui.Lanzar(clic) Else Ui.Hacer(clic)
    End Sub

    ''' <summary>The row whose cell in the given column holds the id.</summary>
    Private Function Fila(g As DataGridView, id As Integer, Optional columna As Integer = 0) As DataGridViewRow
        ' DBNull cells are skipped before CInt, and FirstOrDefault returns Nothing when no row
        ' matches. The last test uses that to check a deleted rule is gone.
        Return g.Rows.Cast(Of DataGridViewRow)().FirstOrDefault(Function(r) Not IsDBNull(r.Cells(columna).Value) AndAlso CInt(r.Cells(columna).Value) = id)
    End Function

    ''' <summary>Opens the centre's calendar ("Editar") and waits until it has loaded.</summary>
    Private Function Detalles(cal As ReformaCalendario_form, centro As Integer) As ReformaCalendarioDetalles
        ' Column 10 of the centre grid opens the details window. Fila must find the centre, or
        ' .Index fails on Nothing.
        Pulsar(cal.grid_calendarios_centros, 10, Fila(cal.grid_calendarios_centros, centro).Index)
        Dim det As ReformaCalendarioDetalles = Ui.Esperar(Of ReformaCalendarioDetalles)()
        Return det
    End Function

    <Fact>
    Public Sub Resumen_del_anyo_y_Comprobar_Alertas_cuentan_las_alertas_de_cada_centro()
        Dim cal As ReformaCalendario_form = Calendarios(2012)
        Assert.Equal({"Solvirel-e", "2"}, {cal.grid_calendario_base(1, 0).Value.ToString(), cal.grid_calendario_base(2, 0).Value.ToString()})
        Dim completo As DataGridViewRow = Fila(cal.grid_calendarios_centros, 800)
        ' 261 weekdays in 2012 less 4 holidays on weekdays, at 8 hours, and 105 weekend days at the weekend's 1 hour.
        Assert.Equal({"Cal Deleg 800", "Cal Completo", "Solvirel-e", "1", "1", "2161,00", "..."}, Enumerable.Range(2, 7).Select(Function(i) completo.Cells(i).Value.ToString()))
        Ui.Hacer(Sub() cal.comprobarAlertas.PerformClick())
        ' 2012 starts on a Sunday, which has no weekday hours: centre 800 still has every rule, so no alert. Its holidays
        ' have hours all year but in August, where only another company's base has a holiday.
        Assert.Equal("Sin validar", Fila(cal.grid_calendarios_centros, 800).Cells(8).Value)
        ' No base calendar, no centre or "exceso jornada" holidays, five missing hour rules and uncovered days.
        Assert.Equal("9", Fila(cal.grid_calendarios_centros, 801).Cells(8).Value)
        Assert.Empty(Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Calendario_base_nuevo_guarda_los_festivos_nacionales_pulsados()
        Dim cal As ReformaCalendario_form = Calendarios(2013)
        ' The constructor deleted every 2013 base for company 1, so the holiday-count cell starts
        ' empty.
        Assert.True(IsDBNull(cal.grid_calendario_base(2, 0).Value))
        Pulsar(cal.grid_calendario_base, 4, 0)
        Dim det As ReformaCalendarioDetalles = Ui.Esperar(Of ReformaCalendarioDetalles)()
        Ui.Hacer(Sub()
                det.MonthCalendar1.ClickDate(#1/1/2013#)
                det.MonthCalendar8.ClickDate(#8/15/2013#)
                det.MonthCalendar8.ClickDate(#8/16/2013#)
                ' The second click on the same day unmarks it, so only two national holidays are
                ' saved.
                det.MonthCalendar8.ClickDate(#8/16/2013#)
                det.guardar_calendario.PerformClick()
            End Sub)
        Cerrada(det)
        ' The count cell is reloaded when the details window closes, which is why Cerrada runs
        ' first.
        Assert.Equal("2", cal.grid_calendario_base(2, 0).Value.ToString())
        ' cod_empleado_crea = 1 picks out the base created by this run's user, whose code is 1.
        Dim base As Object = Datos.Valor("SELECT id_calendario_base FROM calendarios_base WHERE id_empresa = 1 AND anyo = 2013 AND cod_empleado_crea = 1")
        Assert.Equal({"2013-01-01", "2013-08-15"}, Datos.Tabla("SELECT DATE_FORMAT(fecha, '%Y-%m-%d') FROM festivos_convenio WHERE id_calendario_base = @p0 AND id_centro_trabajo IS NULL AND id_tipo_festivo = 1 ORDER BY fecha", base).Rows.Cast(Of DataRow)().Select(Function(r) r(0)))
        Assert.Empty(Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Calendario_de_centro_guarda_su_calendario_base_y_festivos_y_lo_desvalida()
        ' Old log rows for this centre are removed, so the later poll counts only messages written
        ' by this run.
        Datos.Ejecutar("DELETE FROM log_picajes WHERE mensaje LIKE '%Cal Festivos'")
        Dim cal As ReformaCalendario_form = Calendarios(2014)
        Dim det As ReformaCalendarioDetalles = Detalles(cal, 802)
        ' A day marked before the base is chosen is kept.
        Ui.Hacer(Sub()
                det.MonthCalendar3.ClickDate(#3/19/2014#)
                ' 801 is the 2014 base for company 1 in the seed. Both holidays below are
                ' therefore expected to carry base id 801.
                det.combo_bases.SelectedIndex = det.combo_bases.FindStringExact("Solvirel-e")
                det.radio_exceso.Checked = True
                det.MonthCalendar12.ClickDate(#12/24/2014#)
                det.guardar_calendario.PerformClick()
            End Sub)
        Cerrada(det)
        Dim centro As DataGridViewRow = Fila(cal.grid_calendarios_centros, 802)
        Assert.Equal({"Solvirel-e", "1", "1"}, {centro.Cells(4).Value.ToString(), centro.Cells(5).Value.ToString(), centro.Cells(6).Value.ToString()})
        Assert.Equal({"2014-03-19 801 2", "2014-12-24 801 3"}, Datos.Tabla("SELECT CONCAT_WS(' ', fecha, id_calendario_base, id_tipo_festivo) FROM festivos_convenio WHERE id_centro_trabajo = 802 ORDER BY fecha").Rows.Cast(Of DataRow)().Select(Function(r) r(0)))
        ' Centre 802 was seeded as validated for 2014, so saving must record employee 1 as the one
        ' who unvalidated it.
        Assert.Equal(1, Datos.Valor("SELECT cod_empleado_desvalida FROM calendarios_validaciones WHERE id_centro_trabajo = 802"))
        ' Each change is logged with its own message.
        Ui.EsperarA(Function() Datos.Valor("SELECT COUNT(DISTINCT mensaje) FROM log_picajes WHERE mensaje IN ('Nuevo tipo festivo Centro (2014-03-19) para Calendario Cal Festivos',
            'Nuevo tipo festivo Extra Jornada (2014-12-24) para Calendario Cal Festivos', '1 desvalida el calendario del centro Calendario Cal Festivos')") = 3)
        ' A stored holiday unmarked and marked again before saving stays stored.
        det = Detalles(cal, 802)
        Ui.Hacer(Sub()
                det.MonthCalendar3.ClickDate(#3/19/2014#)
                ' The day is toggled off and back on before saving, and the stored rows must come
                ' out unchanged.
                det.MonthCalendar3.ClickDate(#3/19/2014#)
                det.guardar_calendario.PerformClick()
            End Sub)
        Cerrada(det)
        Assert.Equal({"2014-03-19 801 2", "2014-12-24 801 3"}, Datos.Tabla("SELECT CONCAT_WS(' ', fecha, id_calendario_base, id_tipo_festivo) FROM festivos_convenio WHERE id_centro_trabajo = 802 ORDER BY fecha").Rows.Cast(Of DataRow)().Select(Function(r) r(0)))
        Assert.Empty(Ui.Mensajes)
    End Sub

    ''' <summary>Fills in a closed period of extra hours for the day type and adds it (call it on the UI thread).</summary>
    Private Sub AnadirExtras(det As ReformaCalendarioDetalles, tipoDia As String, desde As Date, hasta As Date, maximo As Integer)
        det.combo_tipos_dias.SelectedIndex = det.combo_tipos_dias.FindStringExact(tipoDia)
        det.combo_tipos_horas.SelectedIndex = det.combo_tipos_horas.FindStringExact("Extras")
        ' Unchecking the open-period box makes the end date part of the added period.
        det.periodo_abierto.Checked = False
        det.f_ini_periodo.Value = desde
        det.f_fin_periodo.Value = hasta
        det.max.Value = maximo
        det.anadir_periodo.PerformClick()
    End Sub

    <Fact>
    Public Sub Centro_sin_horario_recibe_el_de_por_defecto_y_se_anyaden_y_borran_periodos()
        Dim cal As ReformaCalendario_form = Calendarios(2014)
        Dim det As ReformaCalendarioDetalles = Detalles(cal, 803)
        ' Centre 803 was seeded with no hour rules. Opening its details must copy every rule that
        ' has no centre, so the two counts match.
        Assert.Equal(Datos.Valor("SELECT COUNT(*) FROM horas_convenio WHERE id_centro_trabajo IS NULL"), Datos.Valor("SELECT COUNT(*) FROM horas_convenio WHERE id_centro_trabajo = 803"))
        Assert.Contains(det.grid_horario.Rows.Cast(Of DataGridViewRow)(), Function(r) r.Cells(4).Value = "Convencionales" AndAlso r.Cells(3).Value = "L,M,X,J,V")
        ' A closed period whose start day of month is later than its end's (5 March - 1 December).
        Ui.Hacer(Sub() AnadirExtras(det, "Entre semana", #3/5/2014#, #12/1/2014#, 2))
        Assert.Empty(Ui.Mensajes)
        Dim id As Integer = Datos.Valor("SELECT id_hora_conv FROM horas_convenio WHERE id_centro_trabajo = 803 AND f_ini = '2014-03-05' AND f_fin = '2014-12-01' AND id_tipo_dia = 1 AND tipo_agrupacion = 'Extras' AND hora_max = 2")
        ' Five day rows is one row for each weekday of the Entre semana day type.
        Assert.Equal(5L, Datos.Valor("SELECT COUNT(*) FROM horas_convenio_dias WHERE id_hora_conv = @p0", id))
        ' A period that starts before that one and ends inside it overlaps it; a weekend one, with no weekday ticked, is added.
        Ui.Hacer(Sub()
                ' This period (1 Jan - 30 Jun) overlaps the 5 Mar - 1 Dec one, so it is refused
                ' with the message checked below.
                AnadirExtras(det, "Entre semana", #1/1/2014#, #6/30/2014#, 3)
                For Each dia As CheckBox In det.GroupBox_dias.Controls
                    ' Every weekday box is cleared, so the weekend period is added with no weekday
                    ' ticked.
                    dia.Checked = False
                Next
                AnadirExtras(det, "Fin de semana", #1/1/2014#, #6/30/2014#, 3)
            End Sub)
        Assert.Equal({"El intervalo que intentas insertar se solapa con la fila marcada."}, Ui.Mensajes)
        ' Only the weekend rule (day type 2) was stored with a maximum of 3. The overlapping
        ' weekday rule was not saved.
        Assert.Equal({"2"}, Datos.Tabla("SELECT id_tipo_dia FROM horas_convenio WHERE id_centro_trabajo = 803 AND hora_max = 3").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()))
        ' Column 8 of the timetable grid deletes the row without opening a window, hence
        ' abreVentana False. Column 7 holds the rule id.
        Pulsar(det.grid_horario, 8, Fila(det.grid_horario, id, 7).Index, False)
        Assert.Equal(0L, Datos.Valor("SELECT COUNT(*) FROM horas_convenio WHERE id_hora_conv = @p0", id))
        Assert.Equal(0L, Datos.Valor("SELECT COUNT(*) FROM horas_convenio_dias WHERE id_hora_conv = @p0", id))
        Assert.Null(Fila(det.grid_horario, id, 7))
    End Sub

    <Fact>
    Public Sub Finalizar_cierra_el_periodo_en_la_fecha_elegida()
        Dim cal As ReformaCalendario_form = Calendarios(2014)
        Dim det As ReformaCalendarioDetalles = Detalles(cal, 807)
        ' Column 9 opens the window that finalizes the period of rule 8010.
        Pulsar(det.grid_horario, 9, Fila(det.grid_horario, 8010, 7).Index)
        Dim fin As ventanaFinalizarPeriodo = Ui.Esperar(Of ventanaFinalizarPeriodo)()
        Ui.Hacer(Sub()
                fin.DateTimePicker1.Value = #6/30/2014#
                fin.Button1.PerformClick()
            End Sub)
        Cerrada(fin)
        ' The grid row is refreshed in place, and column 1 shows the new end date.
        Assert.Equal(#6/30/2014#, Fila(det.grid_horario, 8010, 7).Cells(1).Value)
        Assert.Equal(#6/30/2014#, Datos.Valor("SELECT f_fin FROM horas_convenio WHERE id_hora_conv = 8010"))
        Assert.Empty(Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Copiar_calendario_cierra_el_horario_del_destino_y_le_copia_horas_y_festivos()
        Dim cal As ReformaCalendario_form = Calendarios(2015)
        ' Column 11 opens the copy window with 804 as the source.
        Pulsar(cal.grid_calendarios_centros, 11, Fila(cal.grid_calendarios_centros, 804).Index)
        Dim cop As ventanaCopiarcalendario = Ui.Esperar(Of ventanaCopiarcalendario)()
        Ui.Hacer(Sub()
                cop.centros_list.SetItemChecked(cop.centros_list.Items.IndexOf("(805) - Cal Destino"), True)
                cop.aceptar.PerformClick()
            End Sub)
        Ui.EsperarA(Function() Not cop.Visible)
        ' The destination's open rule 8030 is closed on the day before the copied year starts.
        Assert.Equal(#12/31/2014#, Datos.Valor("SELECT f_fin FROM horas_convenio WHERE id_hora_conv = 8030"))
        ' The copy gets a single open rule from 1 Jan 2015 with 804's minimum of 7 hours and five
        ' day rows.
        Assert.Equal("2015-01-01 7.00 5", Datos.Valor("SELECT CONCAT_WS(' ', h.f_ini, h.hora_min, COUNT(d.id_hora_convenio_dia)) FROM horas_convenio AS h JOIN horas_convenio_dias AS d ON d.id_hora_conv = h.id_hora_conv WHERE h.id_centro_trabajo = 805 AND h.f_fin IS NULL GROUP BY h.id_hora_conv"))
        ' The copied holidays keep the source's base 802 and their holiday types.
        Assert.Equal({"2015-05-15 802 2", "2015-12-24 802 3"}, Datos.Tabla("SELECT CONCAT_WS(' ', fecha, id_calendario_base, id_tipo_festivo) FROM festivos_convenio WHERE id_centro_trabajo = 805 ORDER BY fecha").Rows.Cast(Of DataRow)().Select(Function(r) r(0)))
        Assert.Empty(Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Validar_valida_el_anyo_aunque_el_centro_este_validado_en_otro()
        ' Centre 806 is validated for 2015 only. The user picks 2016 from the open year list with the keyboard.
        Dim cal As ReformaCalendario_form = Calendarios(2017)
        ' The point 5 pixels from the right edge at mid-height is the combo's drop-down arrow.
        ' Screen coordinates are read on the UI thread through Ui.En.
        Dim flecha As Point = Ui.En(Function() cal.ano_sel.PointToScreen(New Point(cal.ano_sel.Width - 5, cal.ano_sel.Height \ 2)))
        Ui.Xdotool($"mousemove {flecha.X} {flecha.Y}", "click 1")
        ' Down moves from the selected 2017 to the next list item, 2016, and Return commits it as
        ' a user would.
        Ui.Xdotool("key Down", "key Return")
        ' Column 9 is empty because 806 is validated only for 2015.
        Assert.Equal("", Fila(cal.grid_calendarios_centros, 806).Cells(9).Value)
        Dim validar As Point = Ui.En(Function()
                                         ' The centre of column 12's cell is the validate button,
                                         ' which is clicked with the real mouse.
                                         Dim r As Rectangle = cal.grid_calendarios_centros.GetCellDisplayRectangle(12, Fila(cal.grid_calendarios_centros, 806).Index, False)
                                         Return cal.grid_calendarios_centros.PointToScreen(New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2))
                                     End Function)
        Ui.Xdotool($"mousemove {validar.X} {validar.Y}", "click 1")
        ' Column 9 now shows the name of the validating employee, which is employee 1 in the
        ' database check below.
        Assert.Equal("DEMO, USUARIO", Fila(cal.grid_calendarios_centros, 806).Cells(9).Value)
        Assert.Equal(1, Datos.Valor("SELECT cod_empleado_valida FROM calendarios_validaciones WHERE id_centro_trabajo = 806 AND anyo = 2016 AND cod_empleado_desvalida IS NULL"))
        Assert.Empty(Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub El_numero_de_alertas_abre_la_lista_de_alertas_del_centro()
        Dim cal As ReformaCalendario_form = Calendarios(2012)
        Ui.Hacer(Sub() cal.comprobarAlertas.PerformClick())
        ' A click on the centred count, in the middle of the cell.
        Ui.Lanzar(Sub() Ui.RatonCelda(cal.grid_calendarios_centros, 8, Fila(cal.grid_calendarios_centros, 801).Index))
        Dim ver As ventanaVerAlertasCalendario = Ui.Esperar(Of ventanaVerAlertasCalendario)()
        Assert.Equal("Calendario Cal Vacio", ver.calendario_text.Text)
        Dim alertas As String() = ver.grid_alertas.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value.ToString()).ToArray()
        ' The count shown in the grid must equal the number of alert rows listed.
        Assert.Equal(Fila(cal.grid_calendarios_centros, 801).Cells(8).Value, alertas.Length.ToString())
        Assert.Equal({"No hay asignado un calendario base.", "No hay definidos días festivos para el centro."}, alertas.Take(2))
        ' The uncovered-days alert lists dates, starting with the year's first day, because centre
        ' 801 has no hour rules.
        Assert.StartsWith("Hay días no cubiertos en el horario. (01/01/2012, ", alertas.Last())
        ' Viewing does not give the centre the default timetable.
        Assert.Equal(0L, Datos.Valor("SELECT COUNT(*) FROM horas_convenio WHERE id_centro_trabajo = 801"))
        Assert.Empty(Ui.Mensajes)
    End Sub
End Class
