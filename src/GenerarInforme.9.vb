' Builds an Excel cost report of clocked hours ("picajes") for a date range, with one worksheet
' per contribution account and work centre pair and one row per matter. The report name comes from
' a repeated prompt, and a single MySQL query produces every row. The rows are loaded into a
' DataTable and walked in query order. Each time the account and centre key changes, a new sheet
' is started through insertar_centro_costes, and insertar_asuntoCentro writes each row onto the
' current sheet. The option letters in opciones, the id lists and the date range are read from the
' class's shared state. The workbook is saved to the user's Documents folder, and any headless
' Excel processes started during the run are ended.
Imports MySqlConnector
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Partial Public Class GenerarInforme

    ''' <summary>
    ''' Returns "0" on success, an empty string when the name prompt is cancelled with "-1", a fixed
    ''' message for any other rejected name, or the exception message after the error has been shown
    ''' and the resources released.
    ''' </summary>
    Public Function Generar_costeFases() As String
        Dim ruta As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Nobita\Informes"
        Dim existeCarpeta As Boolean = Directory.Exists(ruta)
        ' The folder is created on first use, so SaveAs later always has an existing target
        ' directory.
        If Not existeCarpeta Then Directory.CreateDirectory(ruta)
        Dim test As String = comprobarNombre(ruta, nombreFichero, "Nombre del fichero")
        ' The prompt is shown again for as long as comprobarNombre returns an empty string, this
        ' time with the message that the file already exists.
        While test = ""
            test = comprobarNombre(ruta, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While
        If test <> "" And test <> "-1" Then
            ' These start as Nothing so that the Catch blocks can hand them to
            ' cerrarRecursosInforme even when the failure happens before they are created.
            Dim app As Excel.Application = Nothing
            Dim oLibro As Excel.Workbook = Nothing
            Dim dbcon As BBDD = Nothing
            Try
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()
                ' Records the ids of Excel processes that already exist, so the cleanup at the end
                ' only kills processes that appeared after this point.
                Dim excelPrevios As List(Of Integer) = Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToList()
                app = New Excel.Application
                app.ScreenUpdating = False
                Dim select_tipo_hora As String = ""
                Dim group_by_tipo_hora As String = ""
                Dim is_fra As Boolean = False
                Dim is_imputaciones As Boolean = False
                ' "H" adds a tipo_hora column to the SELECT and the grouping id to the GROUP BY.
                ' The two variable names are the reverse of where their text is inserted.
                If opciones.Contains("H") Then
                    select_tipo_hora = " s.id_agrupacion_tipo_hora, "
                    group_by_tipo_hora = " s.agrupacion_precio AS tipo_hora, "
                End If
                ' "F" makes the loop reselect the previous sheet before each new one is created.
                ' "I" also admits clockings that have no contract.
                If opciones.Contains("F") Then
                    is_fra = True
                End If
                If opciones.Contains("I") Then
                    is_imputaciones = True
                End If
                oLibro = app.Workbooks.Add
                dbcon = New BBDD
                If Not dbcon.isOpen Then dbcon.abrirConexion()

                ' The same pattern is used for the centre, account and matter filters: each id is
                ' passed through literalSql and the results are joined with commas and no trailing
                ' comma. For example, ids 3 and 7 become the two literals with one comma between
                ' them. An empty list gives an empty string, and in that case the filter is left
                ' out.
                Dim centros_where As String = ""
                For c = 0 To centros_id.Count - 1
                    If c = centros_id.Count - 1 Then
                        centros_where &= literalSql(centros_id.Item(c))
                    Else
                        centros_where &= literalSql(centros_id.Item(c)) & ","
                    End If
                Next
                Dim cc_where As String = ""
                For i = 0 To cc_id.Count - 1
                    If i = cc_id.Count - 1 Then
                        cc_where &= literalSql(cc_id.Item(i))
                    Else
                        cc_where &= literalSql(cc_id.Item(i)) & ","
                    End If
                Next
                Dim asuntos_where As String = ""
                For a = 0 To asuntos_id.Count - 1
                    If a = asuntos_id.Count - 1 Then
                        asuntos_where &= literalSql(asuntos_id.Item(a))
                    Else
                        asuntos_where &= literalSql(asuntos_id.Item(a)) & ","
                    End If
                Next
                Dim sub_where As String = ""
                Dim sub_and As String = ""
                ' When the account filter is present it is joined to the centre condition with
                ' AND, so the two always appear together inside the parentheses of the WHERE
                ' clause.
                If cc_where <> "" Then
                    sub_where = "cc.id_cuenta_cotizacion IN(" & cc_where & ") AND "
                End If
                If (centros_where <> "") Then
                    sub_where &= "ct.id_centro_trabajo IN (" & centros_where & ")"
                Else
                    sub_where &= "ct.id_centro_trabajo IN (SELECT c.id_centro_trabajo FROM centros_trabajo AS c LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = c.id_delegacion WHERE dlg.id_empresa = " & literalSql(_id_empresa) & ")"
                End If

                ' Because AND binds tighter than OR, this alternative escapes the account and
                ' centre filters. It admits uncontracted clockings whose matter's delegation
                ' belongs to the company.
                If is_imputaciones Then
                    sub_where = sub_where & " OR (hc.id_historico_contrato IS NULL AND d.id_empresa = " & literalSql(_id_empresa) & ")"
                End If
                ' sub_and is appended after the parenthesised sub_where, so the matter filter
                ' restricts both the contract and the no-contract alternatives.
                If asuntos_where <> "" Then
                    sub_and &= "AND (hp.id_subasunto IN (" & asuntos_where & "))"
                End If

                ' The inner query produces one row per hour breakdown line. For each of the three
                ' price groups, the hourly cost comes from the contract condition valid on the
                ' clocking date when it is not null or zero. Otherwise it comes from hccAnt, then
                ' from the default period cost pd that matches direct or indirect, and finally 0.
                ' Any other group costs 0. coste_picaje is hours times that cost, rounded to 2
                ' decimals; for example, 7.5 hours at a fallback cost of 12.40 gives 93.00.
                ' origen_coste labels which source was used. The hccAnt subquery takes clockings
                ' in range whose own condition lacks the needed cost, then for each employee and
                ' date finds the latest condition start on or before that date across the
                ' employee's contracts. The outer query sums hours and cost per account, centre,
                ' optional hour group and full matter name. Its ORDER BY keeps all rows of one
                ' account and centre together, which the sheet-per-centre loop depends on.
                Dim sql As String = "SELECT s.id_centro_trabajo, s.id_centro_cotizacion, s.id_subasunto, " &
                    "CONCAT(s.id_centro_cotizacion, ' ', s.centro_cotizacion) AS cuenta_cotizacion, " &
                    "CONCAT(s.id_centro_trabajo, ' ', s.centro_trabajo) AS centro_trabajo, " &
                    "s.asunto_completo AS asunto, " &
                    group_by_tipo_hora &
                    "SUM(s.horas) AS total_horas, " &
                    "SUM(s.coste_picaje) As coste_total " &
                    "FROM ( " &
                     "SELECT acc.cuenta_cotizacion, ct.id_centro_trabajo, ct.centro_trabajo, cc.id_centro_cotizacion, cc.centro_cotizacion, d.delegacion, a.asunto, CONCAT(s.siglas_prev, LPAD(s.subasunto, 3, '0'),s.siglas_post) AS subasunto, " &
                        "CONCAT(a.asunto, IF(s.siglas_prev <>'' OR s.subasunto > 0 OR s.siglas_post <> '',CONCAT('-', s.siglas_prev, IF(s.subasunto > 0,LPAD(s.subasunto, 3, '0'),''),s.siglas_post),'')) AS asunto_completo, " &
                        "s.nombre_subasunto, IF(hc.d_i <> 'I' OR hc.d_i IS NULL,'D','I') AS d_i, e_p.cod_RRHH, " &
                        "UPPER(CONCAT(e_p.apellidos, ', ', e_p.nombre)) AS nombre_completo, hp.f_picaje, dp.horas, ah.agrupacion_precio, IF(ah.agrupacion_precio = 'Convencionales', IF(hcc.coste_hn IS NULL OR hcc.coste_hn = 0, IF(hccAnt.coste_hn IS NULL OR hccAnt.coste_hn = 0, IFNULL(pd.coste_hn, 0), hccAnt.coste_hn), hcc.coste_hn), IF(ah.agrupacion_precio = 'Extras', IF(hcc.coste_hen IS NULL OR hcc.coste_hen = 0, IF(hccAnt.coste_hen IS NULL OR hccAnt.coste_hen = 0, IFNULL(pd.coste_hen, 0), hccAnt.coste_hen), hcc.coste_hen), IF(ah.agrupacion_precio = 'Festivas', IF(hcc.coste_hef IS NULL OR hcc.coste_hef = 0, IF(hccAnt.coste_hef IS NULL OR hccAnt.coste_hef = 0, IFNULL(pd.coste_hef, 0), hccAnt.coste_hef), hcc.coste_hef), 0))) AS coste_hora, ROUND(dp.horas * (IF(ah.agrupacion_precio = 'Convencionales', IF(hcc.coste_hn IS NULL OR hcc.coste_hn = 0, IF(hccAnt.coste_hn IS NULL OR hccAnt.coste_hn = 0, IFNULL(pd.coste_hn, 0), hccAnt.coste_hn), hcc.coste_hn), IF(ah.agrupacion_precio = 'Extras', IF(hcc.coste_hen IS NULL OR hcc.coste_hen = 0, IF(hccAnt.coste_hen IS NULL OR hccAnt.coste_hen = 0, IFNULL(pd.coste_hen, 0), hccAnt.coste_hen), hcc.coste_hen), IF(ah.agrupacion_precio = 'Festivas', IF(hcc.coste_hef IS NULL OR hcc.coste_hef = 0, IF(hccAnt.coste_hef IS NULL OR hccAnt.coste_hef = 0, IFNULL(pd.coste_hef, 0), hccAnt.coste_hef), hcc.coste_hef), 0)))), 2) AS coste_picaje, " &
                        "tp.descripcion AS tipo_hora, hp.observaciones, hp.is_pdte_revisar, IF (hp.id_historico_contrato IS NULL, 'Sin Contrato Vinculado', 'Ninguna') AS alertas_picaje, tp.id_agrupacion_tipo_hora, ah.agrupacion AS grupo_tipo_hora, c.cod_contrato, " &
                        "c.nc_xlsx AS contrato, hc.f_alta, hc.f_baja, hp.revision AS revision_picaje, UPPER(CONCAT(e_c.apellidos, ', ', e_c.nombre)) AS creado_por, " &
                        "hp.fh_creacion_picaje, UPPER(CONCAT(e_m.apellidos, ', ', e_m.nombre)) AS modificado_por, hp.fh_mod, c.jornada, c.duracion, s.siglas_prev AS subAsunto_sprev, " &
                        "s.subasunto AS subAsunto_num, s.siglas_post AS subAsunto_spost, tp.orden, hc.id_subcontrato, hp.id_hist_picaje, hp.id_subasunto, " &
                        "dp.id_desglose_picaje, dp.id_tipo_hora, hp.id_empleado_creacion, hp.id_empleado_mod, " &
                            "IF(ah.agrupacion_precio = 'Convencionales', " &
                             "IF(hcc.coste_hn IS NULL OR hcc.coste_hn = 0, " &
                              "IF(hccAnt.coste_hn IS NULL OR hccAnt.coste_hn = 0, 'Genericos', 'Cond.Anterior'), " &
                               "'Gestoría'), " &
                            "IF(ah.agrupacion_precio = 'Extras', " &
                             "IF(hcc.coste_hen IS NULL OR hcc.coste_hen = 0, " &
                              "IF(hccAnt.coste_hen IS NULL OR hccAnt.coste_hen = 0, 'Genericos', 'Cond.Anterior'), " &
                               "'Gestoría'), " &
                             "IF(ah.agrupacion_precio = 'Festivas', " &
                              "IF(hcc.coste_hef IS NULL OR hcc.coste_hef = 0, " &
                               "IF(hccAnt.coste_hef IS NULL OR hccAnt.coste_hef = 0,  'Genericos', 'Cond.Anterior'), " &
                                "'Gestoría'), " &
                              "0))) AS origen_coste, hc.id_historico_contrato " &
                        "FROM historico_picajes AS hp " &
                         "LEFT JOIN historico_contratos AS hc ON hp.id_historico_contrato = hc.id_historico_contrato " &
                         "LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje " &
                         "LEFT JOIN historico_contratos_condiciones AS hcc ON hcc.id_historico_contrato = hp.id_historico_contrato AND hp.f_picaje >= hcc.f_ini_condicion AND (hp.f_picaje <= hcc.f_fin_condicion OR hcc.f_fin_condicion IS NULL) " &
                         "LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion " &
                         "LEFT JOIN subasuntos AS s ON s.id_subasunto = hp.id_subasunto " &
                         "LEFT JOIN asuntos AS a ON a.id_asunto = s.id_asunto " &
                         "LEFT JOIN delegaciones AS d ON d.id_delegacion = a.id_delegacion_libro_asuntos " &
                         "LEFT JOIN empleados AS e_c ON hp.id_empleado_creacion = e_c.cod_empleado " &
                         "LEFT JOIN empleados AS e_m ON hp.id_empleado_mod = e_m.cod_empleado " &
                         "LEFT JOIN empleados AS e_p ON IFNULL(hc.cod_empleado, hp.id_empleado) = e_p.cod_empleado " &
                         "LEFT JOIN tipos_horas AS tp ON dp.id_tipo_hora = tp.id_tipo_hora " &
                         "LEFT JOIN agrupacion_tipos_horas AS ah ON tp.id_agrupacion_tipo_hora = ah.id_agrupacion_horas " &
                         "LEFT JOIN contratos AS c ON c.cod_contrato = hc.id_contrato " &
                         "LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hp.f_picaje AND (hp.f_picaje <= cct.f_fin OR cct.f_fin IS NULL)" &
                             "LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo " &
                         "LEFT JOIN cuentas_cotizacion AS acc ON cc.id_cuenta_cotizacion = acc.id_cuenta_cotizacion " &
                         "LEFT JOIN delegaciones AS d_cc ON d_cc.id_delegacion = acc.id_delegacion " &
                         "LEFT JOIN ( " &
                         "SELECT hcu.cod_empleado, s.f_picaje, hccu.* FROM historico_contratos AS hcu " &
                         "INNER JOIN historico_contratos_condiciones AS hccu ON hccu.id_historico_contrato = hcu.id_historico_contrato " &
                         "INNER JOIN ( " &
                         "SELECT hcs.cod_empleado, hcs.id_historico_contrato, psc.f_picaje, max(hccs.f_ini_condicion) AS max_f_ini_condicion FROM " &
                            "(SELECT IFNULL(hc.cod_empleado, hp.id_empleado) AS cod_empleado, hp.f_picaje, dp.id_tipo_hora, ah.agrupacion_precio " &
                             "FROM historico_picajes AS hp " &
                             "LEFT JOIN historico_contratos AS hc ON hp.id_historico_contrato = hc.id_historico_contrato " &
                             "LEFT JOIN historico_contratos_condiciones AS hcc ON hcc.id_historico_contrato = hp.id_historico_contrato AND hp.f_picaje >= hcc.f_ini_condicion AND (hp.f_picaje <= hcc.f_fin_condicion OR hcc.f_fin_condicion IS NULL) " &
                             "LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje " &
                             "LEFT JOIN tipos_horas AS tp ON dp.id_tipo_hora = tp.id_tipo_hora " &
                             "LEFT JOIN agrupacion_tipos_horas AS ah ON tp.id_agrupacion_tipo_hora = ah.id_agrupacion_horas " &
                             "WHERE hp.f_picaje >= " & literalSql(fecha_inicio) & " AND hp.f_picaje <= " & literalSql(fecha_fin) & " AND (" &
                             "(ah.agrupacion_precio = 'Convencionales' AND hcc.coste_hn IS NULL) " &
                             "OR (ah.agrupacion_precio = 'Extras' AND hcc.coste_hen IS NULL) " &
                             "OR (ah.agrupacion_precio = 'Festivas' AND hcc.coste_hef IS NULL))" &
                             ") AS psc " &
                         "INNER JOIN historico_contratos AS hcs ON hcs.cod_empleado = psc.cod_empleado AND hcs.f_alta <= psc.f_picaje " &
                         "INNER JOIN historico_contratos_condiciones AS hccs ON hccs.id_historico_contrato = hcs.id_historico_contrato AND hccs.f_ini_condicion <= psc.f_picaje " &
                         "GROUP BY cod_empleado, psc.f_picaje " &
                         ") AS s ON s.id_historico_contrato = hcu.id_historico_contrato AND hccu.f_ini_condicion = s.max_f_ini_condicion " &
                         ") AS hccAnt ON hccAnt.cod_empleado = e_p.cod_empleado AND hccAnt.f_picaje = hp.f_picaje " &
                         "LEFT JOIN historico_condicionesPeriodos_defecto As pd ON pd.f_inicio <= hp.f_picaje AND (pd.f_fin IS NULL OR hp.f_picaje <= pd.f_fin) AND pd.G_R = 'R' AND IF(hc.d_i <> 'I' OR hc.d_i IS NULL, pd.d_i = 'D', pd.d_i = 'I') " &
                         "WHERE hp.f_picaje >= " & literalSql(fecha_inicio) & " AND hp.f_picaje <= " & literalSql(fecha_fin) & " AND (" & sub_where & ") " & sub_and & " " &
                         ") AS s " &
                         "GROUP BY s.id_centro_cotizacion, s.id_centro_trabajo, " & select_tipo_hora & "s.asunto_completo " &
                         "ORDER BY s.centro_cotizacion asc, s.centro_trabajo asc, s.delegacion asc, s.asunto_completo ASC, s.nombre_completo ASC, s.f_picaje ASC"
                'componer query con el agrupamiento
                Dim lect As MySqlDataReader = dbcon.consulta(sql)
                ' The reader is copied completely into the DataTable, so the row count is known
                ' before any sheet is written.
                Dim dt = New DataTable
                dt.Load(lect)
                Dim rowCount As Integer = dt.Rows.Count
                Dim k As Long = 0
                Dim antCentro As String = "0"
                Dim nombrehoja As String = ""
                Dim nombreHojaIncial As String = ""
                Dim total As Double = 0
                ' This is the progress step per row; for example, 8 rows give 12.5 each. With zero
                ' rows the division yields infinity, but the value is only used inside the
                ' rowCount > 0 branch.
                Dim incremente As Double = Math.Round(100 / rowCount, 5, MidpointRounding.AwayFromZero)
                loader.loader.Text = "Generando..."
                If rowCount > 0 Then
                    Dim fila As DataRow
                    ' k is the running row counter passed to both helpers, and antCentro starts at
                    ' "0" so the first row always opens a new sheet.
                    For Each fila In dt.Rows
                        Dim nombreCentro As String = ""
                        If Not IsDBNull(fila.Item("centro_trabajo")) Then
                            nombreCentro = fila.Item("centro_trabajo")
                        End If
                        ' The key is "account#centre" when the account is present, otherwise only
                        ' the centre. A null centre with a non-null account gives "account#".
                        If Not IsDBNull(fila.Item("cuenta_cotizacion")) Then
                            nombreCentro = fila.Item("cuenta_cotizacion") & "#" & nombreCentro
                        End If
                        ' A sheet change relies on the query order. If rows of the same key were
                        ' not adjacent, the same account and centre would be started again.
                        If nombreCentro <> antCentro Then
                            If is_fra AndAlso antCentro <> "0" Then
                                oLibro.Worksheets(nombrehoja).select
                                oLibro.Worksheets(nombrehoja).Range("a1").Select
                            End If
                            nombrehoja = insertar_centro_costes(oLibro, dt, nombreCentro, k, is_fra)
                            ' The first sheet created is remembered so it can be made active
                            ' before saving.
                            If antCentro = "0" Then nombreHojaIncial = nombrehoja
                        End If
                        insertar_asuntoCentro(oLibro, fila, k, nombrehoja)
                        k += 1
                        antCentro = nombreCentro
                        total += incremente
                        ' Accumulated rounding can push the total slightly past 100, so the bar
                        ' value is capped.
                        If total > 100 Then
                            loader.loader.Value = 100
                        Else
                            loader.loader.Value = total
                        End If
                        loader.loader.Text = loader.loader.Value & "%"
                    Next
                    ' Removes the workbook's default sheet, which is expected to be named "Hoja1",
                    ' leaving only the generated sheets.
                    oLibro.Worksheets("Hoja1").Delete()
                    oLibro.Worksheets(nombreHojaIncial).select()
                    oLibro.Worksheets(nombreHojaIncial).Range("a1").Select()
                    ' The name returned by the prompt becomes the file name, and ".xlsx" is
                    ' appended.
                    oLibro.SaveAs(ruta & "\" & test & ".xlsx")
                    abrirCarpeta(ruta)
                    tool.log(_auth_id, "", "Info", "El informe " & test & " se ha generado correctamente", "", True)
                    ' Alerts are turned off before closing so that Excel raises no prompt while
                    ' the automation closes the book. The workbook is released before the
                    ' application.
                    app.DisplayAlerts = False
                    oLibro.Close()
                    ReleaseComObject(oLibro)
                    oLibro = Nothing
                    app.Quit()
                    ReleaseComObject(app)
                    app = Nothing
                    ' The reader is closed only here, after its rows have already been copied into
                    ' dt.
                    lect.Close()

                    ' Borrado de procesos sepultados "Microsoft Excel EXCEL"
                    For Each p In Process.GetProcessesByName("EXCEL")
                        ' Ends the EXCEL processes started since this report began whose main
                        ' window title is blank.
                        If p.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(p.Id) Then
                            p.Kill()
                        End If
                    Next
                Else
                    ' With no rows, the empty workbook is discarded unsaved. DisplayAlerts = False
                    ' keeps Close from asking whether to save it.
                    app.DisplayAlerts = False
                    oLibro.Close()
                    ReleaseComObject(oLibro)
                    oLibro = Nothing
                    app.Quit()
                    ReleaseComObject(app)
                    app = Nothing
                    lect.Close()

                    ' Borrado de procesos sepultados "Microsoft Excel EXCEL"
                    For Each p In Process.GetProcessesByName("EXCEL")
                        ' Same rule as above.
                        If p.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(p.Id) Then
                            p.Kill()
                        End If
                    Next
                    ' The user is told there was nothing to show only after Excel has been shut
                    ' down. The method still returns "0".
                    MsgBox("No hay datos que mostrar", vbInformation)
                End If
                loader.loader.Text = "Completado."
                ' The connection is closed here only on the normal path. On the exception paths it
                ' is closed through cerrarRecursosInforme instead.
                dbcon.cerrarConexion()
                loader.Close()
                Return "0"
            Catch ex As MySqlException
                ' cerrarRecursosInforme receives whatever was created before the failure, and any
                ' of the three may still be Nothing. ex.Number carries the MySQL error code into
                ' the logged message.
                cerrarRecursosInforme(app, oLibro, dbcon)
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Coste Fases", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
                Return ex.Message
            Catch ex As Exception
                cerrarRecursosInforme(app, oLibro, dbcon)
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Coste Fases", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                Return ex.Message
            End Try
        Else
            Dim msg As String = ""
            ' A "-1" result is a cancelled prompt, so an empty string is returned and no error
            ' message is produced.
            If test = "-1" Then
                msg = ""
            Else
                msg = "No se ha generado el informe nombre incorrecto"
            End If
            Return msg
        End If
    End Function

    ''' <summary>
    ''' Writes one DataRow onto the sheet at row fila. ItemArray positions 0 to 3 are the three ids
    ''' and cuenta_cotizacion, which are skipped. Position 4, centro_trabajo, lands in column 1,
    ''' followed by asunto, tipo_hora when "H" is set, total_horas and coste_total.
    ''' </summary>
    Public Sub insertar_asuntoCentro(oLibro As Excel.Workbook, lect As DataRow, fila As Long, nombreHoja As String)
        For c = 4 To lect.ItemArray.Length - 1
            oLibro.Worksheets(nombreHoja).Cells(fila, c - 3).Value = lect.ItemArray(c)
            ' Each written cell sets its row to height 18 and refits the whole column. The final
            ' width therefore fits the widest value written so far in that column.
            oLibro.Worksheets(nombreHoja).Cells(fila, c - 3).RowHeight = 18
            oLibro.Worksheets(nombreHoja).Cells(fila, c - 3).EntireColumn.AutoFit
            oLibro.Worksheets(nombreHoja).Cells(fila, c - 3).VerticalAlignment = Excel.Constants.xlCenter
        Next
    End Sub

End Class
