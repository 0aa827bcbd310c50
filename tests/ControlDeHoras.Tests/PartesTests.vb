''' <summary>
''' Exercises the parte entry window NuevoParte_form, opened from Inicio_form as user 600: single
''' and multi-employee entries, editing with kept earlier versions, the asunto, subasunto,
''' delegation and calendar dialogs, alert levels, and saves queued while the server is unreachable.
''' The constructor seeds fixture rows with ids from 600 and undoes what earlier runs changed, so
''' each test starts from the same data. Tests act on the windows through Ui helpers and check
''' results in the database through Filas and Desglose. The ini and abriendo fields link the
''' helpers: Partes sets ini, which Nivel uses to reload alerts, and ClicCelda or Abrir set
''' abriendo, which Volver waits on after a dialog closes.
''' </summary>
Public Class PartesTests
    Implements IDisposable

    ''' <summary>
    ''' Set only by Partes. Until then it is Nothing, and Nivel then only changes the database.
    ''' </summary>
    Private ini As Inicio_form
    ''' <summary>
    ''' The pending action started by the last ClicCelda or Abrir. Volver waits for it to finish
    ''' after its dialog has closed.
    ''' </summary>
    Private abriendo As IAsyncResult

    ''' <summary>
    ''' INSERT IGNORE keeps fixture rows left by earlier runs, so the UPDATE and DELETE statements
    ''' put back what tests change: alert states set to 1, contract 602 back in centre 601,
    ''' subasunto 603's name and subasunto 601's delegation. They also remove entries, partes and
    ''' old versions created by user 600, asuntos starting with PTE6, holidays and extra hours rows
    ''' of centre 600. Without this, counts such as Picajes(601) would include earlier runs.
    ''' </summary>
    Public Sub New()
        Ui.Empezar()
        Datos.Cargar()
        ' 600: the user (responsable); employees 601 of centre 600 (with a timetable), 602 of centre 601 (without), 603 with a
        ' contract that ended.
        Datos.Ejecutar("INSERT IGNORE INTO delegaciones (id_delegacion, delegacion, id_empresa, is_permitido_crear_asuntos) VALUES (600, 'Pt Deleg Norte', 1, 1), (601, 'Pt Deleg Sur', 1, 1);
            INSERT IGNORE INTO relacion_empleado_delegacion (cod_empleado, id_delegacion) VALUES (600, 600);
            INSERT IGNORE INTO centros_trabajo (id_centro_trabajo, centro_trabajo, cod_ct_asesoria, cod_empresa, id_delegacion) VALUES (600, 'Pt Centro Norte', 'PT600', '1', 600), (601, 'Pt Centro Sur', 'PT601', '1', 600);
            INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, nombre, apellidos, nombre_completo, email, is_activo_doraemon) VALUES
                (600, 'P600', 'Jefe', 'Partestest', 'PARTESTEST, JEFE', 'ptjefe@solvirel-e.com', 1), (601, 'P601', 'Ane', 'Partestest Uno', 'PARTESTEST UNO, ANE', NULL, 1),
                (602, 'P602', 'Mikel', 'Partestest Dos', 'PARTESTEST DOS, MIKEL', NULL, 1), (603, 'P603', 'Olatz', 'Partestest Tres', 'PARTESTEST TRES, OLATZ', NULL, 1);
            INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, id_contrato, f_alta, f_baja, porcentaje_jornada, d_i) VALUES
                (600, 600, 1, '100', '2020-01-01', NULL, 100, 'I'), (601, 601, 1, '100', '2020-01-01', NULL, 100, 'I'), (602, 602, 1, '100', '2020-01-01', NULL, 100, 'I'), (603, 603, 1, '100', '2020-01-01', '2020-12-31', 100, 'I');
            INSERT IGNORE INTO contratos_centros_trabajo (id_contrato_centro_trabajo, id_historico_contrato, id_centro_trabajo, f_inicio, f_fin) VALUES
                (600, 600, 600, '2020-01-01', NULL), (601, 601, 600, '2020-01-01', NULL), (602, 602, 601, '2020-01-01', NULL), (603, 603, 600, '2020-01-01', '2020-12-31');
            INSERT IGNORE INTO asuntos (id_asunto, asunto, estado_asunto_libro, id_delegacion_libro_asuntos) VALUES (600, 'PT6000', 'Abierto', 600), (601, 'PT6001', 'Cerrado', 600);
            INSERT IGNORE INTO subasuntos (id_subasunto, id_asunto, subasunto, nombre_subasunto, id_delegacion) VALUES (600, 600, 0, 'Pt obra', 600), (601, 600, 1, 'Pt fase', 600), (602, 601, 0, 'Pt cerrada', 600), (603, 600, 9, 'Pt sobrante', 600);
            INSERT IGNORE INTO actividades (id_actividad, cod_actividad) VALUES (600, 'PTACT');
            INSERT IGNORE INTO permission_user (permission_id, user_id) SELECT id, 600 FROM permissions WHERE id_modulo = 10;
            INSERT IGNORE INTO empleados_empresas_picajes (id, id_empleado, id_empresa, is_predeterminada) VALUES (600, 600, 1, 1);
            INSERT IGNORE INTO empleados_estados_alertas_picajes (id, id_empleado, id_alerta_picaje, id_estado_alerta) SELECT 600 + id_alerta_picaje, 600, id_alerta_picaje, 1 FROM alertas_picajes;
            UPDATE empleados_estados_alertas_picajes SET id_estado_alerta = 1 WHERE id_empleado = 600;
            UPDATE contratos_centros_trabajo SET id_centro_trabajo = 601 WHERE id_contrato_centro_trabajo = 602;
            DELETE d FROM desglose_picaje d JOIN historico_picajes h ON h.id_hist_picaje = d.id_historico_picaje WHERE h.id_empleado_creacion = 600;
            DELETE FROM historico_picajes WHERE id_empleado_creacion = 600;
            DELETE FROM partes_horas WHERE id_empleado_parte = 600;
            DELETE d FROM desglose_picaje_versiones_old d JOIN historico_picajes_versiones_old v ON v.id_hist_picaje_versiones_old = d.id_historico_picaje_versiones_old WHERE v.id_hist_picaje = 6000;
            DELETE FROM historico_picajes_versiones_old WHERE id_hist_picaje = 6000;
            UPDATE subasuntos SET nombre_subasunto = 'Pt sobrante', descripcion = NULL WHERE id_subasunto = 603;
            UPDATE subasuntos SET id_delegacion = 600 WHERE id_subasunto = 601;
            DELETE FROM subasuntos WHERE id_asunto = 600 AND id_subasunto NOT IN (600, 601, 603) OR id_asunto IN (SELECT id_asunto FROM asuntos WHERE asunto LIKE 'PTE6%');
            DELETE FROM asuntos WHERE asunto LIKE 'PTE6%';
            DELETE FROM festivos_convenio WHERE id_centro_trabajo = 600 OR id_festivo = 600;
            INSERT IGNORE INTO horas_convenio (id_hora_conv, id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini) VALUES
                (600, 600, 1, 'Convencionales', 8, 8, '2020-01-01'), (601, 600, 2, 'Extras', 0, 8, '2020-01-01'), (602, 600, 3, 'Extras', 0, 8, '2020-01-01');
            INSERT IGNORE INTO horas_convenio_dias (id_hora_convenio_dia, id_hora_conv, id_dia_semana) VALUES (600, 600, 1), (601, 600, 2), (602, 600, 3), (603, 600, 4), (604, 600, 5);
            DELETE FROM horas_convenio WHERE id_centro_trabajo = 600 AND id_hora_conv NOT IN (600, 601, 602);")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.CerrarTodo()
    End Sub

    ''' <summary>Inicio_form (user 600) → Partes; returns the window once it has loaded its lists.</summary>
    Private Function Partes() As NuevoParte_form
        ' Keeps the Inicio_form in ini so that Nivel can reload alerts in the running program.
        ini = Ui.Inicio(600)
        Return Ui.Abrir(Of NuevoParte_form)(ini.partes)
    End Function

    ''' <summary>Waits until the condition, which does not read the windows, holds.</summary>
    Private Sub Sin(condicion As Func(Of Boolean))
        ' Polls every 20 ms for up to 60 seconds and then throws TimeoutException. The condition
        ' is called on the test thread, which is why it must not touch the windows.
        Dim fin As DateTime = DateTime.Now.AddSeconds(60)
        Do Until condicion()
            If DateTime.Now > fin Then Throw New TimeoutException("La condición no se cumplió a tiempo")
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>The visible window of that type (and condition) once it has loaded.</summary>
    Private Function Ventana(Of T As Form)(Optional condicion As Func(Of T, Boolean) = Nothing, Optional listo As Func(Of T, Boolean) = Nothing) As T
        ' When listo is given, the window is returned only after listo holds, so tests do not read
        ' lists that are still loading.
        Dim v As T = Ui.Esperar(Of T)(condicion)
        If listo IsNot Nothing Then Ui.EsperarA(Function() listo(v))
        Return v
    End Function

    ''' <summary>Acts on a window on the UI thread, then waits for what that started (the workers' replies).</summary>
    Private Sub Hacer(ventana As Control, accion As Action)
        Ui.Hacer(accion)
    End Sub

    ''' <summary>Fills the single-entry tab: date, employee, responsable, asunto (list entries) and hours ("h_normales", 8, ...), written in their boxes as the user types them (a save empties the boxes and keeps their values).</summary>
    Private Sub Rellenar(np As NuevoParte_form, fecha As Date?, empleado As String, responsable As String, asunto As String, ParamArray horas() As Object)
        ' The year and month boxes can be locked. Their lock buttons are clicked only when a box
        ' is disabled, so the date can be typed.
        Hacer(np, Sub()
                      If Not np.ano.Enabled Then np.lock_year.PerformClick()
                      If Not np.mes.Enabled Then np.lock_month.PerformClick()
                  End Sub)
        ' With no date the array is empty and the loop does nothing, keeping the date already in
        ' the window. Each box is set in its own action, so the window's reaction to one change
        ' finishes before the next.
        For Each c As NumericUpDown In If(fecha.HasValue, {np.ano, np.mes, np.dia}, {})
            Hacer(np, Sub() c.Text = If(c Is np.ano, fecha.Value.Year, If(c Is np.mes, fecha.Value.Month, fecha.Value.Day)))
        Next
        ' Nothing for the employee or responsable leaves that box as it is, but the asunto is
        ' always chosen.
        If empleado IsNot Nothing Then Elegir(np, np.empleados, np.lista_autocomplete, empleado)
        If responsable IsNot Nothing Then Elegir(np, np.responsable, np.lista_responsables, responsable)
        Elegir(np, np.asunto, np.lista_asuntos, asunto)
        Hacer(np, Sub()
                      ' horas holds name/value pairs, so the loop steps by 2. For "h_normales", 6,
                      ' "h_noct", 2, it reads i = 0 and i = 2. Controls.Find(..., True) searches
                      ' nested controls and takes the first match.
                      For i As Integer = 0 To horas.Length - 1 Step 2
                          CType(np.Controls.Find(horas(i), True)(0), NumericUpDown).Text = horas(i + 1)
                      Next
                  End Sub)
    End Sub

    ''' <summary>Types an entry in a type-ahead box ("partestest uno, ane", "pt6000-1"): a lone match is taken by itself, as it is
    ''' again at each Rellenar; otherwise the entry is clicked in the list shown.</summary>
    Private Sub Elegir(np As NuevoParte_form, caja As TextBox, lista As ListBox, entrada As String)
        ' The text typed is whatever follows ") ", trimmed and lower-cased. For "(P601) PARTESTEST
        ' UNO, ANE", IndexOf gives 5, so Substring(6) gives "partestest uno, ane". For "PT6000-1",
        ' IndexOf gives -1, so the whole string is typed as "pt6000-1".
        Hacer(np, Sub() caja.Text = entrada.Substring(entrada.IndexOf(") ") + 1).Trim().ToLower())
        ' A visible list means several matches remain. The exact entry is selected and its click
        ' raised through Clic.
        If Ui.En(Function() lista.Visible) Then
            Hacer(np, Sub()
                          lista.SelectedIndex = lista.Items.IndexOf(entrada)
                          Clic(lista)
                      End Sub)
        End If
    End Sub

    ''' <summary>The rows of a query, each as its values joined by "|" (dates dd/MM/yyyy, as CStr gives them here).</summary>
    Private Function Filas(sql As String, ParamArray valores() As Object) As String()
        ' Concatenating with "" turns DBNull into an empty field. A NULL siglas_post therefore
        ' shows as "600|A|7||Pt montaje".
        Return Datos.Tabla(sql, valores).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) v & ""))).ToArray()
    End Function

    ''' <summary>SQL column with the hours of entry h: "id_tipo_hora:horas,...".</summary>
    Private Const Desglose As String = "(SELECT GROUP_CONCAT(d.id_tipo_hora, ':', d.horas ORDER BY d.id_tipo_hora) FROM desglose_picaje d WHERE d.id_historico_picaje = h.id_hist_picaje)"

    <Fact>
    Public Sub Asuntos_de_todas_las_empresas_hijas_se_listan()
        ' Companies 602 and 603 belong to company 1; each has an office of the user with an asunto.
        Datos.Ejecutar("INSERT IGNORE INTO empresas (id_empresa, empresa, cod_empresa, id_empresa_padre, is_internal) VALUES (602, 'Pt Hija Uno', '602', 1, 1), (603, 'Pt Hija Dos', '603', 1, 1);
            INSERT IGNORE INTO delegaciones (id_delegacion, delegacion, id_empresa, is_permitido_crear_asuntos) VALUES (602, 'Pt Deleg Hija Uno', 602, 0), (603, 'Pt Deleg Hija Dos', 603, 0);
            INSERT IGNORE INTO relacion_empleado_delegacion (cod_empleado, id_delegacion) VALUES (600, 602), (600, 603);
            INSERT IGNORE INTO asuntos (id_asunto, asunto, estado_asunto_libro, id_delegacion_libro_asuntos) VALUES (602, 'PT6020', 'Abierto', 602), (603, 'PT6030', 'Abierto', 603);
            INSERT IGNORE INTO subasuntos (id_subasunto, id_asunto, subasunto, nombre_subasunto, id_delegacion) VALUES (604, 602, 0, 'Pt hija uno', 602), (605, 603, 0, 'Pt hija dos', 603);")
        ' The Finally removes the two child companies even when an assertion fails.
        Try
            Dim np As NuevoParte_form = Partes()
            ' Typing "pt60" fills the type-ahead list, which must include the asuntos of both
            ' child companies' offices.
            Hacer(np, Sub() np.asunto.Text = "pt60")
            Dim lista As String() = Ui.En(Function() np.lista_asuntos.Items.Cast(Of String)().ToArray())
            Assert.Contains("PT6020", lista)
            Assert.Contains("PT6030", lista)
        Finally
            Datos.Ejecutar("DELETE FROM empresas WHERE id_empresa IN (602, 603)")
        End Try
    End Sub

    <Fact>
    Public Sub Guardar_registra_un_parte_con_horas_de_varios_tipos()
        Dim np As NuevoParte_form = Partes()
        Rellenar(np, New Date(2025, 3, 4), "(P601) PARTESTEST UNO, ANE", "(P600) PARTESTEST, JEFE", "PT6000-1", "h_normales", 6, "h_noct", 2, "h_extras", 1.5D)
        Hacer(np, Sub() np.notas.Text = "Montaje")
        ' The save is triggered through OnKeyUp with F12 rather than the button.
        Hacer(np, Sub() Ui.Llamar(np, "OnKeyUp", New KeyEventArgs(Keys.F12)))
        ' The expected desglose shows how the boxes map to hour types: h_normales 6 gives 1:6.00,
        ' h_extras 1.5 gives 2:1.50 and h_noct 2 gives 6:2.00. The parte belongs to responsable
        ' 600, dated 4 March 2025.
        Assert.Equal({"601|Nobita|Montaje|600|04/03/2025|1:6.00,2:1.50,6:2.00"}, Filas("SELECT h.id_subasunto, h.origen_picaje, h.observaciones, p.id_empleado_parte, p.fh_parte_hora, " & Desglose &
                                                                                  " FROM historico_picajes h JOIN partes_horas p ON p.id_parte_hora = h.id_parte_hora WHERE h.id_historico_contrato = 601"))
        ' A successful save empties the employee box.
        Assert.Equal("", np.empleados.Text)
        Assert.Empty(Ui.Mensajes)
        ' The save emptied the Asunto box: saving again without choosing one is refused.
        Elegir(np, np.empleados, np.lista_autocomplete, "(P601) PARTESTEST UNO, ANE")
        Elegir(np, np.responsable, np.lista_responsables, "(P600) PARTESTEST, JEFE")
        Hacer(np, Sub()
                      np.h_normales.Value = 2
                      Ui.Llamar(np, "OnKeyUp", New KeyEventArgs(Keys.F12))
                  End Sub)
        Assert.Equal({"Falta el asunto"}, Ui.Mensajes)
        ' The refused save wrote nothing: the contract still has one entry.
        Assert.Single(Filas("SELECT h.id_hist_picaje FROM historico_picajes h WHERE h.id_historico_contrato = 601"))
        ' Hours typed that are no number and saved with F12 are refused; the window then saves the corrected hours.
        Elegir(np, np.asunto, np.lista_asuntos, "PT6000-1")
        ' A screen point a quarter of the way across and halfway down the hours box, so xdotool
        ' clicks inside its text.
        Dim punto As Point = Ui.En(Function() np.h_normales.PointToScreen(New Point(np.h_normales.Width \ 4, np.h_normales.Height \ 2)))
        ' Real mouse and key events: select all, type "2,5,5", which is not a valid number, and
        ' press F12.
        Ui.Xdotool($"mousemove {punto.X} {punto.Y}", "click 1", "key ctrl+a", "type 2,5,5", "key F12")
        Assert.Equal({"Falta el asunto", "Formato de horas incorrecto"}, Ui.Mensajes)
        Hacer(np, Sub()
                      np.h_normales.Value = 2
                      Ui.Llamar(np, "OnKeyUp", New KeyEventArgs(Keys.F12))
                  End Sub)
        ' Once the hours are corrected with Value, the save goes through and the contract has its
        ' second entry.
        Assert.Equal(2, Filas("SELECT h.id_hist_picaje FROM historico_picajes h WHERE h.id_historico_contrato = 601").Length)
    End Sub

    <Fact>
    Public Sub Insercion_multiple_registra_cada_empleado_en_cada_fecha_en_un_parte_por_dia()
        Dim np As NuevoParte_form = Partes()
        ' Tab 1 holds the multiple insertion controls.
        Hacer(np, Sub() np.TabPicaje.SelectedIndex = 1)
        Hacer(np, Sub() np.empleado_mult.Text = "partestest")
        Hacer(np, Sub()
                      np.listado_empleados.SetItemChecked(np.listado_empleados.Items.IndexOf("(P601) PARTESTEST UNO, ANE"), True)
                      np.listado_empleados.SetItemChecked(np.listado_empleados.Items.IndexOf("(P602) PARTESTEST DOS, MIKEL"), True)
                      ' Two dates picked on the calendar, 3 and 4 February of the current year.
                      np.calendario.ClickDate(New Date(Today.Year, 2, 3))
                      np.calendario.ClickDate(New Date(Today.Year, 2, 4))
                  End Sub)
        ' Two employees checked and two dates picked.
        Assert.Equal({"2", "2"}, {np.total_empleados.Text, np.total_fechas.Text})
        ' A double click takes a chosen employee off, and the count follows; he is then chosen again.
        Hacer(np, Sub()
                      np.emple_select.SelectedIndex = 0
                      ' The double click is raised on the first chosen employee through the
                      ' protected OnDoubleClick.
                      Ui.Llamar(np.emple_select, "OnDoubleClick", EventArgs.Empty)
                  End Sub)
        Assert.Equal({"1", "1"}, {np.total_empleados.Text, np.emple_select.Items.Count.ToString()})
        ' Checking the employee again brings both counts back to 2.
        Hacer(np, Sub() np.listado_empleados.SetItemChecked(np.listado_empleados.Items.IndexOf("(P601) PARTESTEST UNO, ANE"), True))
        Assert.Equal({"2", "2"}, {np.total_empleados.Text, np.emple_select.Items.Count.ToString()})
        ' With the dates taken from the calendar, no parte of the responsable is chosen: each entry goes to the one of its date.
        Hacer(np, Sub() np.TabPicaje.SelectedIndex = 0)
        ' With no date or employee passed, only responsable, asunto and 8 normal hours are filled
        ' on tab 0, to be used by the multiple save.
        Rellenar(np, Nothing, Nothing, "(P600) PARTESTEST, JEFE", "PT6000-1", "h_normales", 8)
        Hacer(np, Sub() np.TabPicaje.SelectedIndex = 1)
        Hacer(np, Sub() np.guardar_mult.PerformClick())
        ' Two employees by two dates give four entries. Each entry's date matches its parte's
        ' date, each parte belongs to 600, and each entry carries 8 normal hours. ORDER BY 1, 2
        ' sorts by contract and then by date.
        Assert.Equal({"601|03/02/" & Today.Year & "|03/02/" & Today.Year & "|600|1:8.00", "601|04/02/" & Today.Year & "|04/02/" & Today.Year & "|600|1:8.00",
                      "602|03/02/" & Today.Year & "|03/02/" & Today.Year & "|600|1:8.00", "602|04/02/" & Today.Year & "|04/02/" & Today.Year & "|600|1:8.00"},
                     Filas("SELECT h.id_historico_contrato, h.f_picaje, p.fh_parte_hora, p.id_empleado_parte, " & Desglose & " FROM historico_picajes h JOIN partes_horas p ON p.id_parte_hora = h.id_parte_hora WHERE h.id_historico_contrato IN (601, 602) ORDER BY 1, 2"))
        Assert.Empty(Ui.Mensajes)
    End Sub
    <Fact>
    Public Sub Sin_parte_elegido_cada_entrada_va_al_parte_del_responsable_en_su_fecha()
        Dim np As NuevoParte_form = Partes()
        For Each empleado As String In {"(P601) PARTESTEST UNO, ANE", "(P602) PARTESTEST DOS, MIKEL"}
            Rellenar(np, New Date(2025, 3, 11), empleado, Nothing, "PT6000-1", "h_normales", 4)
            ' The responsable picked and saved at once: the list of his partes, loaded in the background, has not come back.
            Hacer(np, Sub()
                          ' The responsable is typed, picked and saved in a single UI action, so
                          ' the save runs before the background list of his partes comes back.
                          np.responsable.Text = "partestest"
                          np.lista_responsables.SelectedIndex = np.lista_responsables.Items.IndexOf("(P600) PARTESTEST, JEFE")
                          Clic(np.lista_responsables)
                          np.guardar.PerformClick()
                      End Sub)
        Next
        Assert.Equal({"601|11/03/2025|600", "602|11/03/2025|600"}, Filas("SELECT h.id_historico_contrato, p.fh_parte_hora, p.id_empleado_parte FROM historico_picajes h JOIN partes_horas p ON p.id_parte_hora = h.id_parte_hora WHERE h.id_historico_contrato IN (601, 602) ORDER BY 1"))
        ' Both entries share one parte: the second save reused the parte that the first save
        ' created for that date.
        Assert.Equal(1L, Datos.Valor("SELECT COUNT(DISTINCT id_parte_hora) FROM historico_picajes WHERE id_historico_contrato IN (601, 602)"))
        ' Picking the responsable again lists his partes of the day (read through BBDD.db_prod), the last one chosen.
        Rellenar(np, Nothing, Nothing, "(P600) PARTESTEST, JEFE", "PT6000-1")
        ' The newest parte id among contract 601's entries is the one the window should list and
        ' preselect.
        Dim parte As String = Datos.Valor("SELECT MAX(id_parte_hora) FROM historico_picajes WHERE id_historico_contrato = 601").ToString()
        ' The parte list starts with "Nuevo", followed by the parte of that day.
        Assert.Equal({"Nuevo", parte}, np.cod_parte.Items.Cast(Of DataRowView)().Select(Function(r) r("id_parte_hora").ToString()))
        Assert.Equal(parte, np.cod_parte.Text)
        Assert.Equal(2, np.grid_partes.Rows.Count)
    End Sub

    ''' <summary>Clicks a cell of a grid with the mouse without waiting: it may open a dialog.</summary>
    Private Sub ClicCelda(g As DataGridView, columna As String, fila As Integer)
        ' Ui.Lanzar returns without waiting, because the click can open a dialog. The pending
        ' action is kept in abriendo.
        abriendo = Ui.Lanzar(Sub() Ui.RatonCelda(g, g.Columns(columna).Index, fila))
    End Sub

    ''' <summary>The NuevoParte_form opened to edit entries, once loaded.</summary>
    Private Function Edicion() As NuevoParte_form
        ' The editor has the same type as the main window. Only the editor has ids to modify, so
        ' the condition tells them apart.
        Return Ventana(Of NuevoParte_form)(Function(f) f._idsModificar.Count > 0)
    End Function

    <Fact>
    Public Sub Editar_desde_el_ultimo_picaje_y_desde_el_dia_guarda_la_version_anterior()
        ' Parte 6000 with one entry at revision 1, 8 normal hours and the notes "Antes".
        Datos.Ejecutar("INSERT INTO partes_horas (id_parte_hora, fh_parte_hora, id_empleado_parte) VALUES (6000, '2025-05-06', 600);
            INSERT INTO historico_picajes (id_hist_picaje, id_historico_contrato, revision, id_subasunto, f_picaje, observaciones, id_empleado_creacion, fh_creacion_picaje, origen_picaje, id_parte_hora)
                VALUES (6000, 601, 1, 600, '2025-05-06', 'Antes', 600, '2025-05-06 10:00:00', 'Nobita', 6000);
            INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (6000, 1, 8);")
        Dim np As NuevoParte_form = Partes()
        ' The first cell of the latest-entries grid holds the entry id.
        Assert.Equal("6000", np.grid_ult_picaje(0, 0).Value.ToString())
        ClicCelda(np.grid_ult_picaje, "acciones", 0)
        Dim ed As NuevoParte_form = Edicion()
        ' Opening asks nothing (the entry has no hours in the types that the asunto locks), and empty boxes are blank.
        Assert.Empty(Ui.Mensajes)
        ' Hours show with a comma decimal, "8,00", and an empty type shows as blank.
        Assert.Equal({"(P601) PARTESTEST UNO, ANE", "PT6000", "8,00", "", "Antes"}, {ed.empleados.Text, ed.asunto.Text, ed.h_normales.Text, ed.h_extras.Text, ed.notas.Text})
        ' The hours are shown read-only until the user clicks in their box. The user clicks at the end of the notes and adds to
        ' them, types the hours and saves with F12.
        Assert.True(ed.h_normales.ReadOnly)
        ' A point 10 px in from the bottom right of the notes box, so the click puts the caret
        ' after the existing text.
        Dim fin As Point = Ui.En(Function() ed.notas.PointToScreen(New Point(ed.notas.Width - 10, ed.notas.Height - 10)))
        ' The doubled quotes pass " revisado", leading space included, as one argument to type.
        Ui.Xdotool($"mousemove {fin.X} {fin.Y}", "click 1", "type "" revisado""")
        Ui.Teclear(ed.h_normales, "6")
        Ui.Teclear(ed.h_extras, "2")
        Ui.Xdotool("key F12")
        Assert.False(ed.Visible)
        ' The date check that the save started ends after the editor has closed, and asks nothing.
        Dim preguntas As Integer = Ui.Mensajes.Count
        ' Waits for the holiday check that the save started before comparing the message count.
        Ui.EsperarA(Function() Not ed.festivo_worker.IsBusy)
        Ui.Listo()
        Assert.Equal(preguntas, Ui.Mensajes.Count)
        ' The edit raised the revision from 1 to 2, recorded user 600 as modifier, appended to the
        ' notes and replaced the hours.
        Assert.Equal({"2|600|Antes revisado|1:6.00,2:2.00"}, Filas("SELECT h.revision, h.id_empleado_mod, h.observaciones, " & Desglose & " FROM historico_picajes h WHERE h.id_hist_picaje = 6000"))
        ' The day grid lists the entry's hours for the day the user types (7) and then steps down with the arrow (6); its
        ' Editar opens the same editor.
        Rellenar(np, New Date(2025, 5, 8), "(P601) PARTESTEST UNO, ANE", "(P600) PARTESTEST, JEFE", "PT6000")
        Ui.Teclear(np.dia, "7")
        ' 8 px from the right edge and three quarters down is where a NumericUpDown's down arrow
        ' sits. Pressing it there steps the day from 7 to 6.
        Dim abajo As Point = Ui.En(Function() New Point(np.dia.Width - 8, np.dia.Height * 3 \ 4))
        Ui.Arrastrar(np.dia, abajo.X, abajo.Y, abajo.X, abajo.Y)
        ' The day grid shows two rows for day 6.
        Assert.Equal(2, np.grid_picaje_dia.Rows.Count)
        ' With hours in a locked type, opening the entry asks before they go; Yes empties the box.
        Datos.Ejecutar("INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (6000, 4, 1)")
        ' The type-4 row inserted just above gives the entry hours in a locked type. Row 1 of the
        ' day grid opens the editor.
        ClicCelda(np.grid_picaje_dia, "acciones", 1)
        ed = Edicion()
        ' Skip(preguntas) keeps only the questions asked after the earlier count.
        Assert.Equal({"Tienes horas cargadas en tipos de horas no permitidas. Si continuas se borraran. ¿Quieres continuar?"}, Ui.Mensajes.Skip(preguntas))
        ' After Yes, normal hours stay at 6,00 and the locked-type box is empty.
        Assert.Equal({"6,00", ""}, {ed.h_normales.Text, ed.h_extras_mantenimiento.Text})
        Datos.Ejecutar("DELETE FROM desglose_picaje WHERE id_historico_picaje = 6000 AND id_tipo_hora = 4")
        Hacer(ed, Sub()
                      ed.notas.Text = "Despues"
                      ed.guardar.PerformClick()
                  End Sub)
        ' The third save moves the revision to 3 with the new notes.
        Assert.Equal({"3|Despues|1:6.00,2:2.00"}, Filas("SELECT h.revision, h.observaciones, " & Desglose & " FROM historico_picajes h WHERE h.id_hist_picaje = 6000"))
        ' Each save kept the previous state in the versions table: revision 1 with "Antes" and 8
        ' hours, and revision 2 as edited.
        Assert.Equal({"1|Antes|1:8.00", "2|Antes revisado|1:6.00,2:2.00"}, Filas("SELECT v.revision, v.observaciones, (SELECT GROUP_CONCAT(d.id_tipo_hora, ':', d.horas ORDER BY d.id_tipo_hora) FROM desglose_picaje_versiones_old d WHERE d.id_historico_picaje_versiones_old = v.id_hist_picaje_versiones_old) FROM historico_picajes_versiones_old v WHERE v.id_hist_picaje = 6000 ORDER BY 1"))
        ' No to that question keeps the hours in their box, and nothing more is asked.
        Datos.Ejecutar("INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (6000, 4, 1), (6000, 17, 2)")
        ' Two "No" answers are queued, but only one question is expected for both locked types, 4
        ' and 17.
        Dim antes As Integer = Ui.Mensajes.Count
        Ui.Respuestas.Enqueue("No")
        Ui.Respuestas.Enqueue("No")
        ClicCelda(np.grid_ult_picaje, "acciones", 0)
        ed = Edicion()
        Assert.Single(Ui.Mensajes.Skip(antes))
        ' After No, both locked boxes stay enabled, with 1 hour (type 4) and 2 hours (type 17).
        Assert.Equal({True, True, 1D, 2D}, {ed.h_extras_mantenimiento.Enabled, ed.h_extra_noct_mant.Enabled, CDec(ed.h_extras_mantenimiento.Text), CDec(ed.h_extra_noct_mant.Text)})
        Hacer(ed, Sub() ed.Close())
        ' The user's latest entry, without hours, is listed as the last one.
        Datos.Ejecutar("INSERT INTO historico_picajes (id_hist_picaje, id_historico_contrato, revision, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje, origen_picaje)
                VALUES (6009, 601, 1, 600, '2025-05-09', 600, NOW(), 'Nobita')")
        ' The worker is run again so the grid reloads. Entry 6009, created at NOW(), must come
        ' first even without hours.
        Hacer(np, Sub() np.ultimo_picaje_worker.RunWorkerAsync())
        Assert.Equal("6009", np.grid_ult_picaje(0, 0).Value.ToString())
    End Sub
    ''' <summary>Starts an action that opens a dialog (without waiting for it) and returns the dialog once loaded.</summary>
    Private Function Abrir(Of T As Form)(desde As Control, accion As Action, Optional listo As Func(Of T, Boolean) = Nothing) As T
        ' Started without waiting, because the action blocks while its dialog is open.
        abriendo = Ui.Lanzar(accion)
        Return Ventana(Of T)(Nothing, listo)
    End Function

    ''' <summary>Once the dialog has closed, waits for the action that opened it to end and for what that started.</summary>
    Private Sub Volver(ventana As Control)
        ' The action ends only once its dialog has closed. Ui.Listo then waits for what it started
        ' in the window.
        Ui.EsperarA(Function() abriendo.IsCompleted, 60)
        Ui.Listo()
    End Sub

    Private Sub Clic(c As Control)
        ' Raises the protected OnClick, as a mouse click on the control would.
        Ui.Llamar(c, "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub Nuevo_subasunto_se_crea_y_queda_elegido()
        Dim np As NuevoParte_form = Partes()
        ' A text that several asuntos start with is no asunto: no window opens.
        Hacer(np, Sub() np.asunto.Text = "pt600")
        Hacer(np, Sub() np.new_subasunto.PerformClick())
        Assert.Equal({"No has seleccionado el asunto"}, Ui.Mensajes)
        Elegir(np, np.asunto, np.lista_asuntos, "PT6000")
        ' Closed twice without creating: the asunto list stays as it was.
        For vez As Integer = 1 To 2
            Dim cerrado As NuevoSubasunto_form = Abrir(Of NuevoSubasunto_form)(np, Sub() np.new_subasunto.PerformClick())
            Hacer(cerrado, Sub() cerrado.Close())
            Volver(np)
        Next
        Hacer(np, Sub() np.asunto.Text = "pt600")
        Assert.DoesNotContain("PT6000-", np.lista_asuntos.Items.Cast(Of String)())
        Elegir(np, np.asunto, np.lista_asuntos, "PT6000")
        Dim ns As NuevoSubasunto_form = Abrir(Of NuevoSubasunto_form)(np, Sub() np.new_subasunto.PerformClick())
        Assert.Equal("PT6000", ns.asunto_lb.Text)
        Hacer(ns, Sub()
                      ns.letra_sub.Text = "A"
                      ns.subasunto.Value = 7
                      ns.nombre.Text = "Pt montaje"
                      ns.crear.PerformClick()
                  End Sub)
        Volver(np)
        ' The new subasunto row has prefix "A", number 7, a NULL suffix shown as an empty field,
        ' and the typed name.
        Assert.Equal({"600|A|7||Pt montaje"}, Filas("SELECT id_asunto, siglas_prev, subasunto, siglas_post, nombre_subasunto FROM subasuntos WHERE id_asunto = 600 AND siglas_prev = 'A'"))
        Assert.Equal({"No has seleccionado el asunto", "Creado subasunto A7 correctamente"}, Ui.Mensajes)
        ' The main window picks the new subasunto, shown as letter and number.
        Assert.Equal("A7", np.subasunto.Text)
    End Sub

    <Fact>
    Public Sub Asunto_nuevo_se_crea_se_modifica_y_se_reabre()
        Dim np As NuevoParte_form = Partes()
        ' Waits until the state list has its data and no state is preselected before filling the
        ' form.
        Dim na As NuevoAsunto_form = Abrir(Of NuevoAsunto_form)(np, Sub() np.nuevo_asunto.PerformClick(), Function(f) f.estado.DataSource IsNot Nothing AndAlso f.estado.Text = "")
        Hacer(na, Sub()
                      na.asunto.Text = "PTE61/601"
                      na.nombre_asunto.Text = "Pt asunto nuevo"
                      na.delegacion.Text = "Pt Deleg Norte"
                      na.div.Text = "MT"
                      na.act.Text = "PTACT"
                      na.estado.Text = "Cerrado"
                      na.cliente.Text = "Cliente Pt"
                      na.crearAsunto.PerformClick()
                  End Sub)
        ' The division is the first of its list; no business centre was chosen.
        Assert.Equal({"Cerrado|Cliente Pt|600|600|0|Pt asunto nuevo|1|"}, Filas("SELECT a.estado_asunto_libro, a.cliente, a.id_delegacion_libro_asuntos, a.id_delegacion_proxima, s.subasunto, s.nombre_subasunto, a.id_division, a.cod_cn FROM asuntos a JOIN subasuntos s ON s.id_asunto = a.id_asunto WHERE a.asunto = 'PTE61/601'"))
        ' Typing an existing asunto loads it: saving modifies it, and "Cambiar estado" reopens it.
        Hacer(na, Sub()
                      na.asunto.Text = "PTE61/601"
                      ' Raising OnLeave after typing an existing code loads that asunto into the
                      ' form.
                      Ui.Llamar(na.asunto, "OnLeave", EventArgs.Empty)
                  End Sub)
        ' A loaded asunto shows its client and state, and the state-change button appears.
        Assert.Equal({"Cliente Pt", "Cerrado", "True"}, {na.cliente.Text, na.estado.Text, na.Bt_CambiarEstadoAsunto.Visible.ToString()})
        Hacer(na, Sub()
                      na.nombre_asunto.Text = "Pt asunto nuevo"
                      na.delegacion.Text = "Pt Deleg Norte"
                      na.cliente.Text = "Cliente Pt 2"
                      na.crearAsunto.PerformClick()
                  End Sub)
        Assert.Equal({"Cerrado|Cliente Pt 2"}, Filas("SELECT estado_asunto_libro, cliente FROM asuntos WHERE asunto = 'PTE61/601'"))
        ' Another company's asunto with the same code keeps its state.
        Datos.Ejecutar("INSERT IGNORE INTO empresas (id_empresa, empresa, cod_empresa) VALUES (604, 'Pt Otra', '604');
            INSERT IGNORE INTO delegaciones (id_delegacion, delegacion, id_empresa) VALUES (604, 'Pt Deleg Otra', 604);
            INSERT INTO asuntos (asunto, estado_asunto_libro, id_delegacion_libro_asuntos) VALUES ('PTE61/601', 'Cerrado', 604);")
        ' An asunto with the same code now exists in company 604. Loading the code again and
        ' changing its state must touch only the user's asunto.
        Hacer(na, Sub()
                      na.asunto.Text = "PTE61/601"
                      Ui.Llamar(na.asunto, "OnLeave", EventArgs.Empty)
                      na.estado.Text = "Abierto"
                      na.Bt_CambiarEstadoAsunto.PerformClick()
                  End Sub)
        ' Ordered by id, the user's asunto is reopened and company 604's asunto stays closed, with
        ' a NULL client.
        Assert.Equal({"Abierto|Cliente Pt 2", "Cerrado|"}, Filas("SELECT estado_asunto_libro, cliente FROM asuntos WHERE asunto = 'PTE61/601' ORDER BY id_asunto"))
        ' Closing the window hands the new asunto to the main window, which finds it.
        Hacer(na, Sub() na.Close())
        Volver(np)
        Hacer(np, Sub() np.asunto.Text = "pte61")
        ' After closing, "pte61" typed in the main window completes to the new code.
        Assert.Equal("PTE61/601", np.asunto.Text)
        ' Only create and modify asked a question; the state change asked nothing.
        Assert.Equal({"Vas a crear un asunto nuevo, ¿Quieres continuar?", "Vas a modificar el asunto indicado, ¿Quieres continuar?"}, Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Subasunto_se_renombra_y_se_borra_solo_si_no_esta_en_uso()
        ' An entry on subasunto 601 puts it in use, so it cannot be deleted later.
        Datos.Ejecutar("INSERT INTO historico_picajes (id_hist_picaje, id_historico_contrato, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje, origen_picaje) VALUES (6001, 601, 601, '2025-05-07', 600, NOW(), 'Nobita')")
        Dim np As NuevoParte_form = Partes()
        Elegir(np, np.asunto, np.lista_asuntos, "PT6000-9")
        ' The queued answer is used as the text typed into the rename prompt, and both name and
        ' description take it.
        Ui.Respuestas.Enqueue("Pt renombrado")
        Hacer(np, Sub() np.bt_renombrar_subasunto.PerformClick())
        Assert.Equal({"Pt renombrado|Pt renombrado"}, Filas("SELECT nombre_subasunto, descripcion FROM subasuntos WHERE id_subasunto = 603"))
        Hacer(np, Sub() np.btn_borrar_subasunto.PerformClick())
        Assert.Equal(0L, Datos.Valor("SELECT COUNT(*) FROM subasuntos WHERE id_subasunto = 603"))
        ' After deletion, the subasunto box falls back to "0".
        Assert.Equal("0", np.subasunto.Text)
        Elegir(np, np.asunto, np.lista_asuntos, "PT6000-1")
        Hacer(np, Sub() np.btn_borrar_subasunto.PerformClick())
        ' Subasunto 601 is still there, refused because it is in use.
        Assert.Equal(1L, Datos.Valor("SELECT COUNT(*) FROM subasuntos WHERE id_subasunto = 601"))
        Assert.Equal({"Subasunto eliminado correctamente.", "No se puede eliminar este subasunto porque esta en uso."}, Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Delegacion_autorizada_en_un_subasunto_y_cancelar_no_la_cambia()
        Dim np As NuevoParte_form = Partes()
        Elegir(np, np.asunto, np.lista_asuntos, "PT6000-1")
        Dim ic As FrmInputCombo = Abrir(Of FrmInputCombo)(np, Sub() np.bt_asignar_delegacion.PerformClick())
        Hacer(ic, Sub()
                      ' FindStringExact picks the delegation by its full name.
                      ic.cmbValores.SelectedIndex = ic.cmbValores.FindStringExact("Pt Deleg Sur")
                      ic.btnAceptar.PerformClick()
                  End Sub)
        Volver(np)
        ' Accepting moved subasunto 601 to delegation 601.
        Assert.Equal(601L, CLng(Datos.Valor("SELECT id_delegacion FROM subasuntos WHERE id_subasunto = 601")))
        ic = Abrir(Of FrmInputCombo)(np, Sub() np.bt_asignar_delegacion.PerformClick())
        Hacer(ic, Sub() ic.btnCancelar.PerformClick())
        Volver(np)
        Assert.Equal(601L, CLng(Datos.Valor("SELECT id_delegacion FROM subasuntos WHERE id_subasunto = 601")))
        Assert.Empty(Ui.Mensajes)
    End Sub
    <Fact>
    Public Sub Nuevo_calendario_guarda_los_festivos_y_las_horas_del_centro()
        ' The centre's own holiday stays, and the national one is not copied to it.
        Datos.Ejecutar("INSERT INTO festivos_convenio (id_festivo, fecha, id_centro_trabajo) VALUES (600, @p0, NULL), (601, @p1, 600)", New Date(Today.Year, 5, 1), New Date(Today.Year, 6, 24))
        Dim np As NuevoParte_form = Partes()
        Hacer(np, Sub() np.TabPicaje.SelectedIndex = 1)
        Dim nc As NuevoCalendario_form = Abrir(Of NuevoCalendario_form)(np, Sub() np.new_calendario.PerformClick())
        ' The centre is typed in lower case and the window is expected to find it.
        Hacer(nc, Sub() nc.centro.Text = "pt centro norte")
        Hacer(nc, Sub() nc.new_calendario.ClickDate(New Date(Today.Year, 3, 19)))
        ' A new hours row, its day and hour types chosen from their lists.
        Dim g As DataGridView = nc.grid_horas_convenio
        ' NewRowIndex is the grid's empty row for new entries.
        Dim fila As Integer = Ui.En(Function() g.NewRowIndex)
        ' Pairs of column index and value. Columns 2 and 3 take 8 and 7, which the check below
        ' reads as hora_max 8,00 and hora_min 7,00.
        For Each celda As String() In {New String() {"0", "Entre semana"}, New String() {"1", "Convencionales"}, New String() {"2", "8"}, New String() {"3", "7"}}
            Hacer(nc, Sub()
                          g.CurrentCell = g(CInt(celda(0)), fila)
                          g.BeginEdit(True)
                          ' Combo columns are chosen by exact text; the other columns are typed
                          ' into the editing control.
                          If TypeOf g.EditingControl Is ComboBox Then
                              Dim lista As ComboBox = g.EditingControl
                              lista.SelectedIndex = lista.FindStringExact(celda(1))
                          Else
                              g.EditingControl.Text = celda(1)
                          End If
                          g.EndEdit()
                      End Sub)
        Next
        Hacer(nc, Sub()
                      ' Column 4 holds the start date, 1 January of the current year.
                      g(4, fila).Value = "01/01/" & Today.Year
                      nc.guardar_calendario.PerformClick()
                  End Sub)
        Datos.Ejecutar("DELETE FROM festivos_convenio WHERE id_festivo = 600")
        ' Centre 600 keeps its own holiday and gains the clicked 19 March; no copy of the
        ' centre-less holiday appears.
        Assert.Equal({"19/03/" & Today.Year, "24/06/" & Today.Year}, Filas("SELECT fecha FROM festivos_convenio WHERE id_centro_trabajo = 600 ORDER BY fecha"))
        ' The centre's hours, loaded in the grid, are written again with the row typed in.
        Assert.Equal({"1|Convencionales|8,00|8,00|01/01/2020|", "2|Extras|8,00|0,00|01/01/2020|", "3|Extras|8,00|0,00|01/01/2020|", "1|Convencionales|8,00|7,00|01/01/" & Today.Year & "|"},
                     Filas("SELECT id_tipo_dia, tipo_agrupacion, hora_max, hora_min, f_ini, f_fin FROM horas_convenio WHERE id_centro_trabajo = 600 AND id_hora_conv > 602 ORDER BY id_hora_conv"))
        ' The original rows 600 to 602 were removed, so the save replaced the centre's hours
        ' rather than adding to them.
        Assert.Equal(0L, Datos.Valor("SELECT COUNT(*) FROM horas_convenio WHERE id_hora_conv BETWEEN 600 AND 602"))
        Assert.Empty(Ui.Mensajes)
    End Sub
    ''' <summary>Sets the user's level (1 Nada, 2 Alerta visual, 3 Mensaje, 4 Bloqueo) of the alerts and reloads them as the
    ''' configuration window does.</summary>
    Private Sub Nivel(nivel As Integer, alertas As String)
        ' FIND_IN_SET matches each code in the comma list. "A,B,C" sets the level of alerts A, B
        ' and C for user 600.
        Datos.Ejecutar("UPDATE empleados_estados_alertas_picajes e JOIN alertas_picajes a ON a.id_alerta_picaje = e.id_alerta_picaje SET e.id_estado_alerta = @p0 WHERE e.id_empleado = 600 AND FIND_IN_SET(a.cod_alerta, @p1)", nivel, alertas)
        ' With the window open, getAlertas reloads the levels so the next save uses them.
        If ini IsNot Nothing Then Ui.En(Sub() ini.getAlertas())
    End Sub

    Private Function Picajes(empleado As Integer) As Long
        ' The LEFT JOIN keeps entries without a contract, which are counted by their own
        ' id_empleado. This is how employee 603's entry is counted.
        Return Datos.Valor("SELECT COUNT(*) FROM historico_picajes h LEFT JOIN historico_contratos c ON c.id_historico_contrato = h.id_historico_contrato WHERE IFNULL(c.cod_empleado, h.id_empleado) = @p0", empleado)
    End Function

    <Fact>
    Public Sub Alertas_en_bloqueo_avisan_y_no_dejan_guardar()
        ' Entry 6002 puts 2 hours of type 5 on 15 March, so a festive entry that day is already
        ' taken. Entry 6003 puts 4 normal hours on 10 March.
        Datos.Ejecutar("INSERT INTO historico_picajes (id_hist_picaje, id_historico_contrato, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje, origen_picaje) VALUES
                (6002, 601, 601, '2025-03-15', 600, NOW(), 'Nobita'), (6003, 601, 601, '2025-03-10', 600, NOW(), 'Nobita');
            INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (6002, 5, 2), (6003, 1, 4);")
        Nivel(4, "A,B,C,D,E,F,J")
        Dim np As NuevoParte_form = Partes()
        ' D: picking a day with fewer hours than the minimum.
        Rellenar(np, New Date(2025, 3, 10), "(P601) PARTESTEST UNO, ANE", Nothing, "PT6000-1")
        ' Choosing 10 March, which has only 4 normal hours, changes the colour of the normal-hours
        ' total.
        Assert.Equal(&HFFFF0000, np.total_convencionales.ForeColor.ToArgb())
        ' C: more normal hours than the maximum; A: normal hours on a Saturday (unlocked to be typed); F: festive hours on a
        ' Saturday where the subasunto already has some; B: closed asunto; J: centre without a timetable.
        For Each caso As Object() In {New Object() {New Date(2025, 3, 4), "(P601) PARTESTEST UNO, ANE", "PT6000-1", "h_normales", 9},
                                      New Object() {New Date(2025, 3, 8), "(P601) PARTESTEST UNO, ANE", "PT6000-1", "h_normales", 4},
                                      New Object() {New Date(2025, 3, 15), "(P601) PARTESTEST UNO, ANE", "PT6000-1", "h_festivos", 4},
                                      New Object() {New Date(2025, 3, 5), "(P601) PARTESTEST UNO, ANE", "PT6001", "h_normales", 4},
                                      New Object() {New Date(2025, 3, 7), "(P602) PARTESTEST DOS, MIKEL", "PT6000-1", "h_normales", 4}}
            ' A closed asunto is listed only when buscarCerrados is checked.
            If caso(2) = "PT6001" Then Hacer(np, Sub() np.buscarCerrados.Checked = True)
            Rellenar(np, caso(0), caso(1), "(P600) PARTESTEST, JEFE", caso(2))
            Hacer(np, Sub()
                          ' The hours are unlocked, both boxes zeroed, and then only the case's
                          ' box is set, so each case raises a single alert.
                          np.desbloquear_horas.PerformClick()
                          np.h_normales.Value = 0
                          np.h_festivos.Value = 0
                          CType(np.Controls.Find(caso(3), True)(0), NumericUpDown).Value = caso(4)
                          np.guardar.PerformClick()
                      End Sub)
        Next
        ' F again, for two dates picked in the calendar (this year's): first a Saturday that already has festive hours, then the next one.
        Dim sabado As Date = New Date(Today.Year, 3, 1).AddDays((DayOfWeek.Saturday - New Date(Today.Year, 3, 1).DayOfWeek + 7) Mod 7)
        Datos.Ejecutar("INSERT INTO historico_picajes (id_hist_picaje, id_historico_contrato, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje, origen_picaje) VALUES (6005, 601, 601, @p0, 600, NOW(), 'Nobita');
            INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (6005, 5, 2);", sabado)
        Hacer(np, Sub() np.TabPicaje.SelectedIndex = 1)
        ' Both Saturdays picked on tab 1 are used by the single save on tab 0: the first one
        ' already has festive hours.
        Hacer(np, Sub()
                      np.calendario.ClickDate(sabado)
                      np.calendario.ClickDate(sabado.AddDays(7))
                  End Sub)
        Hacer(np, Sub() np.TabPicaje.SelectedIndex = 0)
        Rellenar(np, Nothing, "(P601) PARTESTEST UNO, ANE", "(P600) PARTESTEST, JEFE", "PT6000-1")
        Hacer(np, Sub()
                      np.desbloquear_horas.PerformClick()
                      np.h_normales.Value = 0
                      np.h_festivos.Value = 4
                      np.guardar.PerformClick()
                  End Sub)
        ' One message per refused attempt, in order; the second Saturday adds no further message.
        Assert.Equal({"Horas convencionales por debajo del mínimo diario", "Horas convencionales por encima del máximo diario", "Horas normales en día no laborable o festivo",
                      "Horas festivas ya imputadas ese día en el subasunto", "Asunto cerrado", "Centro sin horario de convenio para la fecha (Pt Centro Sur)",
                      "Horas festivas ya imputadas ese día en el subasunto"}, Ui.Mensajes)
        ' Employee 601 still has only the three seeded entries and 602 has none: level 4 blocked
        ' every save.
        Assert.Equal({3L, 0L}, {Picajes(601), Picajes(602)})
    End Sub

    <Fact>
    Public Sub Alerta_de_horas_maximas_segun_su_nivel_pregunta_resalta_o_deja_pasar()
        Dim np As NuevoParte_form = Partes()
        ' Queues an answer only when one is given, then saves.
        Dim intento = Sub(respuesta As String)
                          If respuesta IsNot Nothing Then Ui.Respuestas.Enqueue(respuesta)
                          Hacer(np, Sub() np.guardar.PerformClick())
                      End Sub
        Dim llenar = Sub() Rellenar(np, New Date(2025, 3, 4), "(P601) PARTESTEST UNO, ANE", "(P600) PARTESTEST, JEFE", "PT6000-1", "h_normales", 9)
        Nivel(3, "C")
        llenar()
        ' At level 3, No keeps the entry out and Yes saves it.
        intento("No")
        Assert.Equal(0L, Picajes(601))
        intento("Yes")
        Assert.Equal(1L, Picajes(601))
        Nivel(2, "C")
        llenar()
        intento(Nothing)
        ' Highlighted (255, 204, 204) and not saved.
        Assert.Equal({1L, &HFFFFCCCC}, {Picajes(601), CLng(np.h_normales.BackColor.ToArgb())})
        intento(Nothing)
        Assert.Equal(2L, Picajes(601))
        Nivel(1, "C")
        llenar()
        intento(Nothing)
        ' At level 1 the save goes through without any question.
        Assert.Equal(3L, Picajes(601))
        ' Only the two level-3 saves asked.
        Assert.Equal({"Horas convencionales por encima del máximo diario ¿Quieres continuar?", "Horas convencionales por encima del máximo diario ¿Quieres continuar?"}, Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Empleado_sin_contrato_con_aviso_se_guarda_pendiente_de_revisar_si_se_acepta()
        Nivel(3, "E")
        Dim np As NuevoParte_form = Partes()
        ' Employee 603's contract ended in 2020, so the March 2025 date has no active contract.
        Rellenar(np, New Date(2025, 3, 6), "(P603) PARTESTEST TRES, OLATZ", "(P600) PARTESTEST, JEFE", "PT6000-1", "h_normales", 8)
        Ui.Respuestas.Enqueue("No")
        Hacer(np, Sub() np.guardar.PerformClick())
        Assert.Equal(0L, Picajes(603))
        Ui.Respuestas.Enqueue("Yes")
        Hacer(np, Sub() np.guardar.PerformClick())
        ' The accepted entry has no contract, records employee 603 directly and is marked pending
        ' review.
        Assert.Equal({"|603|1|1:8.00"}, Filas("SELECT h.id_historico_contrato, h.id_empleado, h.is_pdte_revisar, " & Desglose & " FROM historico_picajes h WHERE h.id_empleado = 603"))
        ' The first question was answered No and the second Yes; the second is the contract
        ' warning.
        Assert.Equal(2, Ui.Mensajes.Count)
        Assert.StartsWith("Empleado sin contrato activo, conflicto con : (P603) PARTESTEST TRES, OLATZ", Ui.Mensajes(1))
    End Sub
    <Fact>
    Public Sub Guardados_sin_servidor_quedan_en_cola_y_se_repiten_al_volver()
        Datos.Ejecutar("INSERT INTO historico_picajes (id_hist_picaje, id_historico_contrato, revision, id_subasunto, f_picaje, observaciones, id_empleado_creacion, fh_creacion_picaje, origen_picaje)
                VALUES (6004, 601, 1, 601, '2025-03-13', 'Antes', 600, '2025-03-13 10:00:00', 'Nobita');
            INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (6004, 1, 8);")
        ' The settings are changed by name through the default instance, so the program sees the
        ' change. bd keeps the original connection string.
        Dim ajustes As Global.ControlDeHoras.My.MySettings = Global.ControlDeHoras.My.MySettings.Default
        Dim bd As String = ajustes("db_prod")
        ' While the server does not answer its ping and the database cannot be reached, saves go to the queue.
        Dim sinServidor = Sub(guardar As Action)
                              ajustes("host_servidor") = "nohost.invalid"
                              ajustes("db_prod") = bd.Replace("port=23306", "port=1")
                              Try
                                  guardar()
                              Finally
                                  ajustes("db_prod") = bd
                                  ajustes("host_servidor") = "127.0.0.1"
                              End Try
                          End Sub
        Dim np As NuevoParte_form = Partes()
        Rellenar(np, New Date(2025, 3, 12), "(P602) PARTESTEST DOS, MIKEL", "(P600) PARTESTEST, JEFE", "PT6000-1", "h_normales", 7)
        Hacer(np, Sub() np.notas.Text = "Sin red")
        sinServidor(Sub() Hacer(np, Sub() np.guardar.PerformClick()))
        ' The latest entry is still 6004, because the new save never reached the database.
        ClicCelda(np.grid_ult_picaje, "acciones", 0)
        Dim ed As NuevoParte_form = Edicion()
        sinServidor(Sub() Hacer(ed, Sub()
                                        ed.h_normales.Value = 5
                                        ed.guardar.PerformClick()
                                    End Sub))
        ' One insertion and one modification wait under their queue keys.
        Assert.Equal({1, 1}, {Tools.arrayErrores("insertar").Count, Tools.arrayErrores("modificar").Count})
        Assert.Equal(0L, Picajes(602))
        ' The queue's timer (started at login) replays them once the server answers.
        Dim cola As New Tools()
        ' cargarTempo starts the timer that replays the queue.
        Ui.En(Sub() cola.cargarTempo())
        ' Polled with Sin because the condition only reads the database and the queue.
        Sin(Function() cola.getElementosArrayErrores() = 0 AndAlso Picajes(602) = 1)
        Assert.Equal({"602|12/03/2025|Sin red|1:7.00"}, Filas("SELECT h.id_historico_contrato, h.f_picaje, h.observaciones, " & Desglose & " FROM historico_picajes h WHERE h.id_historico_contrato = 602"))
        ' The replayed edit moved entry 6004 to revision 2 with 5 hours.
        Sin(Function() Filas("SELECT h.revision, " & Desglose & " FROM historico_picajes h WHERE h.id_hist_picaje = 6004")(0) = "2|1:5.00")
        ' What is queued while a pass still replays (its windows' thread busy) waits for the next pass.
        Dim encolar = Sub(mensaje As String) Tools.encolar("logs", "INSERT INTO log_picajes (id_empleado, fh_log, tipo_mensaje, mensaje) VALUES (600, NOW(), 'Info', '" & mensaje & "')")
        ' LIKE 'Pt cola _' matches one trailing character, clearing the logs of earlier runs.
        Datos.Ejecutar("DELETE FROM log_picajes WHERE mensaje LIKE 'Pt cola _'")
        ' Keeps the windows' thread busy for 7 seconds; the second log is queued 3 seconds in,
        ' while a pass may be replaying.
        Dim ocupado As IAsyncResult = Ui.Lanzar(Sub() Threading.Thread.Sleep(7000))
        encolar("Pt cola 1")
        Threading.Thread.Sleep(3000)
        encolar("Pt cola 2")
        Sin(Function() ocupado.IsCompleted AndAlso cola.getElementosArrayErrores() = 0 AndAlso Datos.Valor("SELECT COUNT(*) FROM log_picajes WHERE mensaje LIKE 'Pt cola _'") = 2)
        ' A queued line that the database refuses (a type longer than its column) does not keep the next one from being written.
        Tools.encolar("logs", "INSERT INTO log_picajes (id_empleado, fh_log, tipo_mensaje, mensaje) VALUES (600, NOW(), 'Informacion del sistema', 'Pt cola 3')")
        encolar("Pt cola 4")
        ' Three rows are expected, 1, 2 and 4: the refused third line is skipped and the fourth is
        ' still written.
        Sin(Function() cola.getElementosArrayErrores() = 0 AndAlso Datos.Valor("SELECT COUNT(*) FROM log_picajes WHERE mensaje LIKE 'Pt cola _'") = 3)
    End Sub
End Class
