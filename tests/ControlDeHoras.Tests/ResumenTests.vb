Imports System.Globalization
Imports ClosedXML.Excel

''' <summary>Resumen Picajes (ResumenMensual_form), opened from the Partes window's "ver total" button.</summary>
Public Class ResumenTests
    Implements IDisposable

    ''' <summary>
    ''' Each id here is spliced into every DELETE in the constructor, so all tables holding these
    ''' picajes, live, old-version or deleted, are emptied of them before the fixture rows go back
    ''' in. That lets the plain INSERTs below run again on every test without key clashes. 7005 is
    ''' listed because it exists only as a deleted picaje.
    ''' </summary>
    Private Const Ids As String = "7000, 7001, 7002, 7003, 7005"

    ''' <summary>
    ''' xUnit builds a fresh instance for each Fact, so this setup, deletes included, runs before
    ''' every test and each test sees the same picajes whatever an earlier test changed or removed.
    ''' </summary>
    Public Sub New()
        Ui.Empezar()
        Datos.Cargar()
        ' 700 and 701 work at centre 1; asunto RS7000 is company 1's, RS7001 company 700's. Entries on
        ' 07/07/2037: 7000 (rev 2, its rev 1 kept), 7001, and 7003 of company 700; 7002 is on the 8th;
        ' 7005 was deleted before.
        Datos.Ejecutar("INSERT IGNORE INTO empresas (id_empresa, empresa, cod_empresa) VALUES (700, 'Rs Empresa 700', '700');
            INSERT IGNORE INTO delegaciones (id_delegacion, delegacion, id_empresa) VALUES (700, 'Rs Deleg 700', 700);
            INSERT IGNORE INTO empleados (cod_empleado, cod_RRHH, nombre, apellidos, nombre_completo, is_activo_doraemon) VALUES
                (700, 'R700', 'Ane', 'Resumentest Uno', 'RESUMENTEST UNO, ANE', 1), (701, 'R701', 'Unai', 'Resumentest Dos', 'RESUMENTEST DOS, UNAI', 1);
            INSERT IGNORE INTO historico_contratos (id_historico_contrato, cod_empleado, id_centro_cotizacion, id_contrato, f_alta, porcentaje_jornada, d_i) VALUES
                (700, 700, 1, '100', '2020-01-01', 100, 'I'), (701, 701, 1, '100', '2020-01-01', 100, 'I');
            INSERT IGNORE INTO contratos_centros_trabajo (id_contrato_centro_trabajo, id_historico_contrato, id_centro_trabajo, f_inicio) VALUES (700, 700, 1, '2020-01-01'), (701, 701, 1, '2020-01-01');
            INSERT IGNORE INTO asuntos (id_asunto, asunto, estado_asunto_libro, id_delegacion_libro_asuntos) VALUES (700, 'RS7000', 'Abierto', 1), (701, 'RS7001', 'Abierto', 700);
            INSERT IGNORE INTO subasuntos (id_subasunto, id_asunto, subasunto, nombre_subasunto, id_delegacion) VALUES (700, 700, 0, 'Rs obra', 1), (701, 701, 0, 'Rs otra', 700);
            INSERT IGNORE INTO partes_horas (id_parte_hora, fh_parte_hora, id_empleado_parte) VALUES (7000, '2037-07-07', 700);
            DELETE dv FROM desglose_picaje_versiones_old AS dv JOIN historico_picajes_versiones_old AS hv ON hv.id_hist_picaje_versiones_old = dv.id_historico_picaje_versiones_old WHERE hv.id_hist_picaje IN (" & Ids & ");
            DELETE FROM historico_picajes_versiones_old WHERE id_hist_picaje IN (" & Ids & ");
            DELETE FROM desglose_picaje WHERE id_historico_picaje IN (" & Ids & ");
            DELETE FROM historico_picajes WHERE id_hist_picaje IN (" & Ids & ");
            DELETE FROM historico_picajes_borrados WHERE id_hist_picaje IN (" & Ids & ");
            DELETE FROM desglose_picaje_borrado WHERE id_historico_picaje IN (" & Ids & ");
            DELETE FROM historico_picajes_versiones_old_borradas WHERE id_hist_picaje IN (" & Ids & ");
            DELETE FROM desglose_picaje_versiones_old_borradas WHERE id IN (7000, 7001);
            INSERT INTO historico_picajes (id_hist_picaje, id_historico_contrato, revision, id_subasunto, f_picaje, observaciones, id_empleado_creacion, fh_creacion_picaje, origen_picaje, id_parte_hora) VALUES
                (7000, 700, 2, 700, '2037-07-07', 'Rs uno', 1, '2037-07-07 08:00:00', 'Nobita', 7000), (7001, 701, 1, 700, '2037-07-07', NULL, 1, '2037-07-07 08:00:00', 'Nobita', 7000),
                (7002, 700, 1, 700, '2037-07-08', NULL, 1, '2037-07-08 08:00:00', 'Nobita', NULL), (7003, 701, 1, 701, '2037-07-07', NULL, 1, '2037-07-07 08:00:00', 'Nobita', NULL);
            INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (7000, 1, 8), (7000, 2, 1.5), (7001, 1, 4), (7002, 1, 3), (7003, 1, 2);
            INSERT INTO historico_picajes_versiones_old (id_hist_picaje_versiones_old, id_hist_picaje, revision, id_historico_contrato, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje, origen_picaje) VALUES
                (7000, 7000, 1, 700, 700, '2037-07-07', 1, '2037-07-07 08:00:00', 'Nobita');
            INSERT INTO desglose_picaje_versiones_old (id, id_historico_picaje_versiones_old, id_tipo_hora, horas) VALUES (7000, 7000, 1, 6);
            INSERT INTO historico_picajes_borrados (id_hist_picaje, id_historico_contrato, revision, id_subasunto, f_picaje, id_empleado_creacion, fh_creacion_picaje, is_pdte_revisar, id_empleado_borra, fh_borrado) VALUES
                (7005, 701, 1, 700, '2037-07-07', 1, '2037-07-07 08:00:00', 0, 1, '2037-07-09 10:00:00');
            DELETE FROM desglose_picaje_borrado WHERE id_desglose_picaje = 7005;
            INSERT INTO desglose_picaje_borrado (id_desglose_picaje, id_historico_picaje, id_tipo_hora, horas) VALUES (7005, 7005, 1, 2.5);")
    End Sub

    ''' <summary>
    ''' xUnit calls Dispose after each Fact, including one whose assertion threw, so this teardown
    ''' runs whatever the test's outcome.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.CerrarTodo()
    End Sub

    ''' <summary>Inicio → Partes, date 07/07/2037, "ver total" (Resumen Picajes).</summary>
    Private Function Resumen() As ResumenMensual_form
        ' Returns the summary window that a Partes window opened for 07/07/2037. On that date the
        ' fixture gives company 1 picajes 7000 and 7001, while 7002 (on the 8th) and 7003 (on
        ' company 700's asunto) stay out.
        Dim np As NuevoParte_form = Ui.Abrir(Of NuevoParte_form)(Ui.Inicio(1).partes)
        ' The three boxes are filled before the click so the summary is built for the same day the
        ' fixture entries use.
        Ui.Hacer(Sub()
                     np.ano.Text = "2037"
                     np.mes.Text = "7"
                     np.dia.Text = "7"
                 End Sub)
        Ui.Lanzar(Sub() np.ver_total.PerformClick())
        ' Matching on _diaObj picks the summary opened from this Partes window's own day box, not
        ' any other ResumenMensual_form that happens to be open.
        Return Ui.Esperar(Of ResumenMensual_form)(Function(f) f._diaObj Is np.dia)
    End Function

    ''' <summary>
    ''' Gives Nothing when no row holds that id. Rows whose id cell is DBNull, such as the TOTAL
    ''' row, are skipped before the comparison, so the comparison never meets a DBNull.
    ''' </summary>
    Private Function Fila(r As ResumenMensual_form, id As Integer) As DataGridViewRow
        Return r.grid_resumen.Rows.Cast(Of DataGridViewRow)().FirstOrDefault(Function(f) Not IsDBNull(f.Cells("id_hist_picaje").Value) AndAlso f.Cells("id_hist_picaje").Value = id)
    End Function

    ''' <summary>
    ''' Ticks the "sel" cell of each given picaje and hands back the same form, so a test can write
    ''' Marcar(Resumen(), …) in one expression. An id with no row makes Fila return Nothing, and the
    ''' cell access then throws.
    ''' </summary>
    Private Function Marcar(r As ResumenMensual_form, ParamArray idsMarcados As Integer()) As ResumenMensual_form
        Ui.Hacer(Sub()
                  For Each id In idsMarcados
                      Fila(r, id).Cells("sel").Value = True
                  Next
              End Sub)
        Return r
    End Function

    <Fact>
    Public Sub Ver_total_lista_los_picajes_del_dia_y_de_la_empresa_con_sus_horas_y_el_total()
        Dim r As ResumenMensual_form = Resumen()
        Dim g As DataGridView = r.grid_resumen
        ' Only ids 7000–7099 are compared, so other rows that share the date do not break the
        ' check.
        Dim mias = g.Rows.Cast(Of DataGridViewRow)().Where(Function(f) Not IsDBNull(f.Cells("id_hist_picaje").Value) AndAlso f.Cells("id_hist_picaje").Value >= 7000 AndAlso f.Cells("id_hist_picaje").Value < 7100)
        Assert.Equal({7000, 7001}, mias.Select(Function(f) CInt(f.Cells("id_hist_picaje").Value)).OrderBy(Function(i) i))
        Dim f7000 As DataGridViewRow = Fila(r, 7000)
        ' Rev 2 comes from the live picaje, not its kept revision 1. Normales 8 and Extras 1.5 are
        ' its type 1 and type 2 breakdown rows. Cod.Parte and Responsable come from parte 7000,
        ' whose employee is 700. The "0.##" invariant format turns 1.50 into "1.5" whatever the
        ' machine's culture.
        Assert.Equal({"2", "RESUMENTEST UNO, ANE", "Centro Bilbao (Solvirel-e)", "RS7000", "8", "1.5", "Rs uno", "7000", "RESUMENTEST UNO, ANE"},
                     {f7000.Cells("Rev").Value.ToString(), f7000.Cells("Empleado").Value, f7000.Cells("Centro").Value, f7000.Cells("Asunto").Value,
                      CDec(f7000.Cells("Normales").Value).ToString("0.##", CultureInfo.InvariantCulture), CDec(f7000.Cells("Extras").Value).ToString("0.##", CultureInfo.InvariantCulture),
                      f7000.Cells("Observaciones").Value, f7000.Cells("Cod.Parte").Value.ToString(), f7000.Cells("Responsable").Value})
        ' The TOTAL row is expected to be the grid's last row.
        Dim total As DataGridViewRow = g.Rows(g.Rows.Count - 1)
        Assert.Equal("TOTAL", total.Cells("Empleado").Value)
        ' The total's Normales must equal the sum over every other row. The fixture alone adds 8 +
        ' 4 = 12 to it.
        Assert.Equal(g.Rows.Cast(Of DataGridViewRow)().Take(g.Rows.Count - 1).Sum(Function(f) CDec(f.Cells("Normales").Value)), CDec(total.Cells("Normales").Value))
        Assert.Empty(Ui.Mensajes)
    End Sub

    <Fact>
    Public Sub Modificar_dos_marcados_abre_Partes_en_edicion_multiple_y_la_lista_muestra_el_cambio()
        Dim r As ResumenMensual_form = Marcar(Resumen(), 7000, 7001)
        Ui.Lanzar(Sub() r.modificar.PerformClick())
        Dim edicion As NuevoParte_form = Nothing
        ' The edit window is found by its formResumen pointing back at this summary, and the wait
        ' allows up to 60.
        Ui.EsperarA(Function()
                        edicion = Application.OpenForms.OfType(Of NuevoParte_form)().FirstOrDefault(Function(f) f.formResumen Is r)
                        Return edicion IsNot Nothing AndAlso edicion.Visible
                    End Function, 60)
        ' _idsModificar holds the ids as strings, in whatever order the selection gave them, hence
        ' the sort.
        Assert.Equal({"7000", "7001"}, edicion._idsModificar.OrderBy(Function(i) i))
        Ui.Listo()
        Ui.Hacer(Sub() edicion.h_normales.Text = "5")
        Ui.Lanzar(Sub() edicion.guardar.PerformClick())
        Ui.EsperarA(Function() Not edicion.Visible, 60)
        ' Both picajes now carry 5 normal hours, even though they had 8 and 4 before: one value
        ' typed in the multiple edit reaches every marked picaje.
        Assert.Equal(New Object() {5D, 5D}, Datos.Tabla("SELECT horas FROM desglose_picaje WHERE id_historico_picaje IN (7000, 7001) AND id_tipo_hora = 1 ORDER BY id_historico_picaje").Rows.Cast(Of DataRow)().Select(Function(x) x(0)).ToArray())
        ' Each save raises a picaje's revision by one: 7000 goes from 2 to 3 and 7001 from 1 to 2.
        Assert.Equal(New Object() {3, 2}, Datos.Tabla("SELECT revision FROM historico_picajes WHERE id_hist_picaje IN (7000, 7001) ORDER BY id_hist_picaje").Rows.Cast(Of DataRow)().Select(Function(x) x(0)).ToArray())
        ' The list is waited on rather than checked at once, because it only reflects the save
        ' once it has reloaded.
        Ui.EsperarA(Function() {7000, 7001}.All(Function(i) Fila(r, i) IsNot Nothing AndAlso CDec(Fila(r, i).Cells("Normales").Value) = 5))
        ' 7000 had 1.5 extra hours before; after a save in which only normal hours were typed, its
        ' Extras shows 0.
        Assert.Equal(0D, CDec(Fila(r, 7000).Cells("Extras").Value))
    End Sub

    <Fact>
    Public Sub Eliminar_mueve_el_picaje_sus_horas_y_sus_versiones_a_borrados()
        Dim r As ResumenMensual_form = Marcar(Resumen(), 7000)
        ' The queued "Yes" answers the confirmation whose text is checked below; the count in it
        ' is the number of marked rows.
        Ui.Respuestas.Enqueue("Yes")
        Ui.Lanzar(Sub() r.eliminar.PerformClick())
        ' Only the marked row disappears; 7001, which was left unmarked, must still be listed.
        Ui.EsperarA(Function() Fila(r, 7000) Is Nothing AndAlso Fila(r, 7001) IsNot Nothing)
        Assert.Equal("¿Eliminar los 1 picajes seleccionados?", Ui.Mensajes.Single())
        ' The four counts are summed so one assertion covers the picaje, its breakdown, its old
        ' version and that version's breakdown, all gone from the live tables.
        Assert.Equal(0L, Datos.Valor("SELECT COUNT(*) FROM historico_picajes WHERE id_hist_picaje = 7000") + Datos.Valor("SELECT COUNT(*) FROM desglose_picaje WHERE id_historico_picaje = 7000") +
                     Datos.Valor("SELECT COUNT(*) FROM historico_picajes_versiones_old WHERE id_hist_picaje = 7000") + Datos.Valor("SELECT COUNT(*) FROM desglose_picaje_versiones_old WHERE id = 7000"))
        Dim b As DataRow = Datos.Tabla("SELECT revision, observaciones, id_parte_hora, id_empleado_borra, fh_borrado FROM historico_picajes_borrados WHERE id_hist_picaje = 7000").Rows(0)
        ' The deleted copy keeps revision 2, the observation and parte 7000, and records employee
        ' 1 as the one who deleted it.
        Assert.Equal(New Object() {2, "Rs uno", 7000, 1}, {b(0), b(1), b(2), b(3)})
        Assert.False(IsDBNull(b(4)))
        ' 9.5 is 8 normal plus 1.5 extra hours, so both breakdown rows were moved, not just one
        ' type.
        Assert.Equal(9.5D, CDec(Datos.Valor("SELECT SUM(horas) FROM desglose_picaje_borrado WHERE id_historico_picaje = 7000")))
        ' The kept revision 1 and its 6 hours move into the *_borradas tables under their original
        ' ids.
        Assert.Equal(1, Datos.Valor("SELECT revision FROM historico_picajes_versiones_old_borradas WHERE id_hist_picaje_versiones_old = 7000"))
        Assert.Equal(6D, CDec(Datos.Valor("SELECT horas FROM desglose_picaje_versiones_old_borradas WHERE id = 7000")))
        ' The log row is waited for rather than asserted directly. The one-minute window keeps log
        ' rows from earlier runs from counting.
        Ui.EsperarA(Function() Datos.Valor("SELECT COUNT(*) FROM log_picajes WHERE id_empleado = 1 AND mensaje = 'Eliminados picajes 7000' AND fh_log > NOW() - INTERVAL 1 MINUTE") > 0)
    End Sub

    <Fact>
    Public Sub Ver_borrados_abre_el_historico_de_borrados()
        Dim r As ResumenMensual_form = Resumen()
        Ui.Lanzar(Sub() r.ver_borrados.PerformClick())
        Dim hb As HistoricoBorrados_form = Ui.Esperar(Of HistoricoBorrados_form)()
        Ui.EsperarA(Function() hb.grid_borrados.Rows.Count > 0)
        ' The one deleted picaje for employee 701 on 07/07/2037 is 7005, created in the
        ' constructor's borrados insert.
        Dim f As DataGridViewRow = hb.grid_borrados.Rows.Cast(Of DataGridViewRow)().Single(Function(x) x.Cells(2).Value.ToString() = "RESUMENTEST DOS, UNAI" AndAlso x.Cells(1).Value = New Date(2037, 7, 7))
        ' Cell 5 shows its 2.5 deleted hours. Cell 30 shows the name of the employee who deleted
        ' it, id 1 in the fixture.
        Assert.Equal({"2.5", "DEMO, USUARIO"}, {CDec(f.Cells(5).Value).ToString("0.##", CultureInfo.InvariantCulture), f.Cells(30).Value})
    End Sub

    <Fact>
    Public Sub Doble_clic_en_un_picaje_abre_sus_cambios()
        Dim r As ResumenMensual_form = Resumen()
        ' OnCellDoubleClick is a protected DataGridView method, so it is invoked by name with
        ' column 4 and the row of 7000 instead of sending a real double-click.
        Ui.Lanzar(Sub() Ui.Llamar(r.grid_resumen, "OnCellDoubleClick", New DataGridViewCellEventArgs(4, Fila(r, 7000).Index)))
        Dim h As HistoricoCambiosPicaje = Ui.Esperar(Of HistoricoCambiosPicaje)()
        ' Two history rows are expected, the live revision 2 and the kept revision 1.
        Ui.EsperarA(Function() h.grid_hist_cambios.Rows.Count = 2)
        ' Each pair is the revision and its normal hours: revision 2 has 8 and revision 1 had 6,
        ' newest first.
        Assert.Equal({"2-8", "1-6"}, h.grid_hist_cambios.Rows.Cast(Of DataGridViewRow)().Select(Function(x) x.Cells(1).Value & "-" & CDec(x.Cells(6).Value).ToString("0.##")))
    End Sub

    <Fact>
    Public Sub Exportar_a_PDF_escribe_ejemplo_pdf_con_la_lista()
        Dim pdf As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "ejemplo.pdf")
        ' File.Delete does not throw when the file is missing. Removing the file first means the
        ' text read below can only come from this run's export.
        IO.File.Delete(pdf)
        Dim r As ResumenMensual_form = Resumen()
        Ui.Lanzar(Sub() r.exportar.PerformClick())
        Dim v As VentanaExportar = Ui.Esperar(Of VentanaExportar)()
        Ui.Lanzar(Sub() v.pdf_export.PerformClick())
        Ui.EsperarA(Function() Ui.Mensajes.Contains("PDF Creado correctamente !!!"))
        ' pdftotext must be on the PATH. With "-layout" it keeps the column layout, and "-" sends
        ' the text to standard output, which is redirected here so it can be read.
        Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout " & pdf & " -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim texto As String = p.StandardOutput.ReadToEnd()
        ' A single-day summary prints the same date as both ends of the range in its title.
        Assert.Contains("Resumen Picajes (2037-07-07 - 2037-07-07)", texto)
        Assert.Contains("Rs uno", texto)
        Assert.Contains("TOTAL", texto)
    End Sub

    <Fact>
    Public Sub Exportar_a_Excel_genera_el_informe_de_la_lista()
        ' The file name is the queued answer "Resumen 7000" with ".xlsx" added, under the Informes
        ' folder in Documents.
        Dim xlsx As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "Cybenor", "Informes", "Resumen 7000.xlsx")
        IO.File.Delete(xlsx)
        Dim r As ResumenMensual_form = Resumen()
        Ui.Lanzar(Sub() r.exportar.PerformClick())
        Dim v As VentanaExportar = Ui.Esperar(Of VentanaExportar)()
        Ui.Respuestas.Enqueue("Resumen 7000")
        Dim exportado As IAsyncResult = Ui.Lanzar(Sub() v.excel_export.PerformClick())
        ' The export runs inside the click. Waiting for that call to complete, for up to 60,
        ' ensures the workbook is written before it is opened.
        Ui.EsperarA(Function() exportado.IsCompleted, 60)
        Using libro As New ClosedXML.Excel.XLWorkbook(xlsx)
            Dim hoja = libro.Worksheet(1)
            ' The sheet's second row states the period; data ids start at A5.
            Assert.Equal("Desde 2037-07-07 hasta 2037-07-07", hoja.Cell("A2").GetString())
            Dim ids = hoja.Range("A5:A" & hoja.LastRowUsed().RowNumber()).Cells().Select(Function(c) c.GetString())
            ' 7000 appears in the sheet exactly when it appears in the grid.
            Assert.Equal(Fila(r, 7000) IsNot Nothing, ids.Contains("7000"))
            ' One id per grid row except the TOTAL row.
            Assert.Equal(r.grid_resumen.Rows.Count - 1, ids.Count())
            Assert.DoesNotContain("7002", ids)
            ' The creation timestamp reads as a date, the name beside it as text.
            Dim n As Integer = hoja.Column("A").CellsUsed(Function(c) c.GetString() = "7000").First().Address.RowNumber
            Assert.Equal({XLDataType.Text, XLDataType.DateTime}, {hoja.Cell(n, "AD").DataType, hoja.Cell(n, "AE").DataType})
        End Using
        Assert.Empty(Ui.Mensajes)
    End Sub
End Class
