Imports System.Threading.Thread
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports MySqlConnector
Imports iTextSharp
Imports iTextSharp.text


Partial Public Class GenerarInforme

    ''' <summary>
    ''' Builds the hours-control workbook. It asks for a file name, turns the selected id lists into
    ''' SQL filters and runs one aggregated query. It then streams the ordered rows into Excel one
    ''' group at a time, where a group is a cotización centre plus work centre. Each group is handed
    ''' to insertar_centro_control_horas before the file is saved as .xlsx. It returns "0" on
    ''' success, the exception message on failure, and "" when the name dialog was cancelled.
    ''' </summary>
    Public Function Generar_control_horas() As String
        Dim estado As String
        Dim appExcel As Excel.Application = Nothing
        Dim libro As Workbook = Nothing
        Dim conn As BBDD = Nothing
        Dim enCabeceraFecha As Boolean = False
        ' Holds the key of the group being buffered, in the form
        ' "centro_cotizacion#centro_trabajo", or "" when centro_cotizacion is null. The value "0"
        ' is the marker for "no group seen yet", so the first row always counts as a group change.
        Dim centro_trabajo As String = "0"
        ' Reports are always written under the user's Documents folder, which is created on first
        ' use.
        Dim directorio As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Cybenor\Informes"

        If Not System.IO.Directory.Exists(directorio) Then
            System.IO.Directory.CreateDirectory(directorio)
        End If

        ' The loop below asks again while comprobarNombre returns "", with a prompt saying the
        ' file already exists, so it only exits with a usable name or "-1".
        Dim nombre As String = comprobarNombre(directorio, nombreFichero, "Nombre del fichero")

        Do While nombre = ""
            nombre = comprobarNombre(directorio, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        Loop

        If nombre <> "" And nombre <> "-1" Then 'nombre=-1 significa que se ha pulsado cancelar.nombre="" significa que no ha dado al boton de generar
            Try
                ' The loader form shows progress in percent during the row loop, and every exit
                ' path of the Try closes it.
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()

                ' Date-header mode makes fila restart at 3 for every new group sheet instead of
                ' carrying on from the previous group.
                If opciones.Contains("F") Then
                    enCabeceraFecha = True
                End If

                'Obtengo un string con todos los centros de trabajo.
                Dim centros As String = ""
                ' Joins the ids as a comma list for SQL IN(...); for example ids 4, 7 and 9 give
                ' "4,7,9". An empty list leaves "" so the filter is skipped, and the three loops
                ' below work the same way.
                For c As Integer = 0 To centros_id.Count - 1
                    If c = centros_id.Count - 1 Then
                        centros &= centros_id.Item(c)
                    Else
                        centros &= centros_id.Item(c) & ","
                    End If
                Next

                'Obtengo un string con todos las cuentas de cotizacion.
                Dim cc_cotizacion As String = ""
                For c As Integer = 0 To cc_id.Count - 1
                    If c = cc_id.Count - 1 Then
                        cc_cotizacion &= cc_id.Item(c)
                    Else
                        cc_cotizacion &= cc_id.Item(c) & ","
                    End If
                Next

                'Obtengo un string con los empleados.
                Dim empleados As String = ""
                For e As Integer = 0 To empleados_id.Count - 1
                    If e = empleados_id.Count - 1 Then
                        empleados &= empleados_id.Item(e)
                    Else
                        empleados &= empleados_id.Item(e) & ","
                    End If
                Next

                'Obtengo un string con los asuntos.
                Dim asuntos As String = ""
                For a As Integer = 0 To asuntos_id.Count - 1
                    If a = asuntos_id.Count - 1 Then
                        asuntos &= asuntos_id.Item(a)
                    Else
                        asuntos &= asuntos_id.Item(a) & ","
                    End If
                Next

                'Creo el string para los filtros
                Dim condiciones As String = ""
                ' This branch always adds a WHERE, either the chosen centres or every work centre
                ' of the company's delegations, so each later filter is joined with AND.
                If centros <> "" Then
                    condiciones &= " WHERE ct.id_centro_trabajo IN(" & centros & ") "
                Else
                    'Si no hay centros de trabajo seleccionado, cogemos todos los de la empresa 
                    condiciones &= " WHERE ct.id_centro_trabajo IN(SELECT c.id_centro_trabajo FROM centros_trabajo AS c LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = c.id_delegacion WHERE dlg.id_empresa = " & _id_empresa & ") "
                End If

                If cc_cotizacion <> "" Then
                    If condiciones <> "" Then
                        condiciones &= " AND cc.id_cuenta_cotizacion IN(" & cc_cotizacion & ") "
                    Else
                        condiciones &= " WHERE cc.id_cuenta_cotizacion IN(" & cc_cotizacion & ") "
                    End If
                End If

                If empleados <> "" Then
                    If condiciones <> "" Then
                        condiciones &= " AND hc.cod_empleado IN(" & empleados & ") "
                    Else
                        condiciones &= " WHERE hc.cod_empleado IN(" & empleados & ") "
                    End If
                End If

                If asuntos <> "" Then
                    If condiciones <> "" Then
                        condiciones &= " AND hp.id_subasunto IN(" & asuntos & ") "
                    Else
                        condiciones &= " WHERE hp.id_subasunto IN(" & asuntos & ") "
                    End If
                End If

                If condiciones <> "" Then
                    ' Both date bounds are inclusive and compared as text. Company scope keeps
                    ' rows whose asunto delegation belongs to _id_empresa, to one of its child
                    ' companies listed in emp2.ids_empresa (FIND_IN_SET searches that comma list),
                    ' or has no delegation at all.
                    condiciones &= " AND (hp.f_picaje >= '" & fecha_inicio & "' AND  hp.f_picaje <= '" & fecha_fin & "') AND (dlg.id_empresa = " & _id_empresa & " OR FIND_IN_SET(dlg.id_empresa, emp2.ids_empresa) > 0 OR dlg.id_empresa IS NULL) "
                Else
                    condiciones &= " WHERE (hp.f_picaje >= '" & fecha_inicio & "' AND  hp.f_picaje <= '" & fecha_fin & "') AND (dlg.id_empresa = " & _id_empresa & " OR FIND_IN_SET(dlg.id_empresa, emp2.ids_empresa) > 0 OR dlg.id_empresa IS NULL) "
                End If
                ' Mostrar solo las cotizaciones de las delegaciones asociadas al empleado logeado
                condiciones &= " AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & ") OR ccc.id_delegacion IS NULL)"

                ' Excel processes already running are the user's; only new windowless ones are ended.
                Dim excelPrevios As List(Of Integer) = Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToList()
                ' ScreenUpdating is turned off while cells are written. The new workbook's default
                ' sheet "Hoja1" is deleted by name before saving.
                appExcel = New Excel.Application
                appExcel.ScreenUpdating = False
                libro = appExcel.Workbooks.Add
                ' The connection is opened only when BBDD does not already report it open.
                conn = New BBDD
                If Not conn.isOpen() Then
                    conn.abrirConexion()
                End If

                ' The inner select groups by hp.id_hist_picaje, giving one row per picaje. Each
                ' hour type (dp.id_tipo_hora) is pivoted into its own column with SUM(IF(...)) and
                ' rounded to 2 decimals. Name and cod_RRHH come from the contract's employee,
                ' falling back to the picaje's employee. retribucion is 'S' unless hc.h is 'H',
                ' followed by the contract id, so h='H' and contract 12 gives "H12". The work
                ' centre is the contract assignment whose date range covers f_picaje. The outer
                ' ORDER BY keeps each group's rows consecutive, which the grouping loop requires.
                Dim consulta As String = "SELECT * FROM (" &
                                            "Select hp.id_hist_picaje, hp.revision, hp.f_picaje, " &
                                                "IFNULL(e_hist.cod_RRHH, e_empl.cod_RRHH) AS cod_RRHH, " &
                                                "IFNULL(UPPER(CONCAT(e_hist.apellidos, ', ', e_hist.nombre)), UPPER(CONCAT(e_empl.apellidos, ', ', e_empl.nombre))) AS empleado, " &
                                                "hc.d_i AS `D/I`, " &
                                                "CONCAT(IFNULL(IF(hc.h <> 'H','S',hc.h), ''),IFNULL(hc.id_contrato, '')) AS retribucion, " &
                                                "ct.centro_trabajo, " &
                                                "cc.centro_cotizacion, " &
                                                "CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                                CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto, " &
                                                "ROUND(SUM(If(dp.id_tipo_hora = 1, dp.horas, 0)), 2) As h_normales, " &
                                                "ROUND(SUM(if(dp.id_tipo_hora = 2, dp.horas, 0)), 2) AS h_extras, " &
                                                "ROUND(SUM(if(dp.id_tipo_hora = 4, dp.horas, 0)), 2) AS h_extras_mantenimiento, " &
                                                "ROUND(SUM(If(dp.id_tipo_hora = 5, dp.horas, 0)), 2) As h_extras_nocturnas, " &
                                                "ROUND(SUM(If(dp.id_tipo_hora = 17, dp.horas, 0)), 2) As h_extras_noct_mantenimiento, " &
                                                "ROUND(SUM(If(dp.id_tipo_hora = 3, dp.horas, 0)), 2) As h_festivos, " &
                                                "ROUND(SUM(If(dp.id_tipo_hora = 16, dp.horas, 0)), 2) AS h_extras_fest_mantenimiento, " &
                                                "ROUND(SUM(if(dp.id_tipo_hora = 6, dp.horas, 0)), 2) AS h_nocturnas, " &
                                                "ROUND(SUM(If(dp.id_tipo_hora = 7, dp.horas, 0)), 2) As h_incapac_temporal, " &
                                                "ROUND(SUM(if(dp.id_tipo_hora = 8, dp.horas, 0)), 2) AS h_vacaciones, " &
                                                "ROUND(SUM(If(dp.id_tipo_hora = 9, dp.horas, 0)), 2) As h_desc_compensado, " &
                                                "ROUND(SUM(if(dp.id_tipo_hora = 10, dp.horas, 0)), 2) AS h_medico, " &
                                                "ROUND(SUM(If(dp.id_tipo_hora = 11, dp.horas, 0)), 2) As h_alta_prev, " &
                                                "ROUND(SUM(if(dp.id_tipo_hora = 12, dp.horas, 0)), 2) AS h_falta_injustificada, " &
                                                "ROUND(SUM(If(dp.id_tipo_hora = 13, dp.horas, 0)), 2) As h_sindicales, " &
                                                "ROUND(SUM(if(dp.id_tipo_hora = 14, dp.horas, 0)), 2) AS h_permiso_retrib, " &
                                                "ROUND(SUM(If(dp.id_tipo_hora = 15, dp.horas, 0)), 2) AS h_permiso_no_retrib, " &
                                                "ROUND(SUM(If(dp.id_tipo_hora = 18, dp.horas, 0)), 2) AS h_huelga, " &
                                                "ROUND(SUM(If(dp.id_tipo_hora = 19, dp.horas, 0)), 2) AS h_sanciones, " &
                                                "hp.observaciones, " &
                                                "hp.is_pdte_revisar, " &
                                                "ph.id_parte_hora AS cod_parte, " &
                                                "UPPER(CONCAT(eph.apellidos, ', ', eph.nombre)) AS responsable, " &
                                                "UPPER(CONCAT(ec.apellidos, ', ', ec.nombre)) AS empleado_crea, " &
                                                "hp.fh_creacion_picaje, " &
                                                "UPPER(CONCAT(em.apellidos, ', ', em.nombre)) As empleado_mod, " &
                                                "hp.fh_mod " &
                                            "FROM historico_picajes AS hp " &
                                            "LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = hp.id_historico_contrato " &
                                            "LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje " &
                                            "Left JOIN empleados As e_hist On e_hist.cod_empleado = hc.cod_empleado " &
                                            "Left JOIN empleados AS e_empl ON e_empl.cod_empleado = hp.id_empleado " &
                                            "LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion " &
                                            "LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion " &
                                            "LEFT JOIN contratos_centros_trabajo As cct On cct.id_historico_contrato = hc.id_historico_contrato And cct.f_inicio <= hp.f_picaje And (hp.f_picaje <= cct.f_fin Or cct.f_fin Is NULL) " &
                                            "LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo " &
                                            "LEFT JOIN subasuntos As s ON s.id_subasunto = hp.id_subasunto " &
                                            "LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto " &
                                            "LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos " &
                                            "LEFT JOIN empleados As ec On ec.cod_empleado = hp.id_empleado_creacion " &
                                            "LEFT JOIN empleados As em On em.cod_empleado = hp.id_empleado_mod " &
                                            "LEFT JOIN partes_horas As ph On ph.id_parte_hora = hp.id_parte_hora " &
                                            "LEFT JOIN empleados As eph On eph.cod_empleado = ph.id_empleado_parte " &
                                            "LEFT JOIN (
                                                    SELECT 
                                                        e2.id_empresa_padre,
                                                        IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                                    FROM empresas AS e2
                                                    WHERE e2.id_empresa_padre = " & _id_empresa & "
                                                    GROUP BY e2.id_empresa_padre
                                                ) AS emp2 ON emp2.id_empresa_padre = " & _id_empresa & " " &
                                             condiciones & " GROUP BY hp.id_hist_picaje" &
                                             " ) AS s ORDER BY s.centro_cotizacion ASC, s.centro_trabajo ASC, s.empleado ASC, s.f_picaje ASC"

                ' dt.Load reads all rows from the reader, so every later step works on the
                ' in-memory table.
                Dim reader As MySqlDataReader = conn.consulta(consulta)

                Dim dt As New DataTable
                dt.Load(reader)
                Dim filas As Integer = dt.Rows.Count

                Dim progressBarValue As Double = 0
                ' Percent added per row; for example 400 rows give 0.25 and 6 rows give 16.66667.
                ' Rounding up can push the total past 100 (6 × 16.66667 = 100.00002), which is why
                ' the value is clamped below.
                Dim newValue As Double = Math.Round(100 / filas, 5, MidpointRounding.AwayFromZero)

                loader.loader.Text = "Generando..."

                If filas > 0 Then

                    ' Column cursor for the buffer. After each row it equals the column count, and
                    ' that value is passed on to insertar_centro_control_horas.
                    Dim aux As Integer = 0
                    Dim hoja As String = ""
                    Dim hoja_plantilla As String = ""

                    ' Sheet row counter, incremented once per data row and passed to the insert
                    ' routine together with the buffer.
                    Dim fila As Long = 3
                    Dim arrExcel(,) As Object = Nothing
                    Dim filaExcel As Integer = 0
                    Dim filaTotal As Integer = 5

                    ' A single buffer is reused across groups and sized for 500,001 rows of all
                    ' query columns, so one group can hold at most that many rows.
                    ReDim Preserve arrExcel(500000, dt.Columns.Count - 1)

                    For Each row In dt.Rows

                        ' A new key means the previous group is complete and has to be written out
                        ' before this row is buffered.
                        If IIf(IsDBNull(row("centro_cotizacion")), "", row("centro_cotizacion") & "#" & row("centro_trabajo")) <> centro_trabajo Then
                            ' Only when a group was already written: its sheet is reselected with
                            ' focus on A1 before the next call, and fila goes back to 3 in
                            ' date-header mode.
                            If centro_trabajo <> "0" Then
                                'Escribir todas las filas anteriores
                                libro.Worksheets(hoja).Select()
                                libro.Worksheets(hoja).Range("a1").Select()
                                If enCabeceraFecha Then
                                    fila = 3
                                End If
                            End If

                            ' VB bounds are inclusive, so arrExcel2 has filaExcel+1 rows.
                            ' Array.Copy walks the 2D array row by row, so copying filaExcel ×
                            ' columns elements takes exactly the buffered rows; for example 3 rows
                            ' × 30 columns is 90 elements. For the first group filaExcel is 0 and
                            ' nothing is copied. The insert call gets these buffered rows along
                            ' with the first row of the new group and returns the sheet name in
                            ' use.
                            Dim arrExcel2(filaExcel, dt.Columns.Count - 1) As Object
                            Array.Copy(arrExcel, arrExcel2, filaExcel * dt.Columns.Count)
                            hoja = insertar_centro_control_horas(libro, row, enCabeceraFecha, fila, dt, arrExcel, aux, filaTotal, filaExcel, arrExcel2, hoja)
                            ' The sheet returned by the first call is remembered so it is the
                            ' active sheet when the file is saved.
                            If centro_trabajo = "0" Then
                                hoja_plantilla = hoja
                            End If

                            ' The buffer is overwritten from row 0 for the new group rather than
                            ' cleared.
                            filaExcel = 0
                        End If

                        centro_trabajo = IIf(IsDBNull(row("centro_cotizacion")), "", row("centro_cotizacion") & "#" & row("centro_trabajo"))

                        ' Values are stored in dt's column order, so buffer column n matches query
                        ' column n.
                        aux = 0
                        fila += 1
                        For Each col In dt.Columns
                            arrExcel(filaExcel, aux) = row(col.ColumnName)
                            aux = aux + 1
                        Next

                        ' The bar value is capped at 100 while the running total keeps growing.
                        progressBarValue = progressBarValue + newValue
                        If progressBarValue > 100 Then
                            loader.loader.Value = 100
                        Else
                            loader.loader.Value = progressBarValue
                        End If
                        loader.loader.Text = loader.loader.Value & "%"
                        ' filaExcel is advanced after storing, so it always equals the number of
                        ' buffered rows of the current group.
                        filaExcel += 1
                    Next

                    ' The last group never sees a key change inside the loop, so it is written out
                    ' here with Nothing as the row.
                    Dim arrExcel3(filaExcel, dt.Columns.Count - 1) As Object
                    Array.Copy(arrExcel, arrExcel3, filaExcel * dt.Columns.Count)
                    hoja = insertar_centro_control_horas(libro, Nothing, enCabeceraFecha, fila, dt, arrExcel, aux, filaTotal, filaExcel, arrExcel3, hoja)

                    ' Removes the default sheet of the new workbook; the group sheets hold all the
                    ' data.
                    appExcel.Worksheets("Hoja1").Delete()
                    libro.Worksheets(hoja_plantilla).select()
                    libro.Worksheets(hoja_plantilla).Range("a1").Select()
                    ' Saved as .xlsx with the name that comprobarNombre accepted.
                    libro.SaveAs(directorio & "\" & nombre & ".xlsx")

                    abrirCarpeta(directorio)
                    tool.log(_auth_id, "", "Info", "El informe " & nombre & " se ha generado correctamente", "", True)

                    ' DisplayAlerts is turned off so Close does not prompt. The COM references are
                    ' released and set to Nothing before Quit and the process sweep.
                    appExcel.DisplayAlerts = False
                    libro.Close()
                    ReleaseComObject(libro)
                    libro = Nothing
                    appExcel.Quit()
                    ReleaseComObject(appExcel)
                    appExcel = Nothing

                    reader.Close()

                    ' Ends only Excel processes that have no window title and did not exist before
                    ' this run, which covers instances left behind by this report.
                    Dim ExcelProcessList As Process() = Process.GetProcessesByName("EXCEL")
                    For Each proceso As Process In ExcelProcessList
                        If proceso.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(proceso.Id) Then
                            proceso.Kill()
                        End If
                    Next
                Else
                    ' The no-data path releases Excel the same way as the success path, and only
                    ' then tells the user there was nothing to show.
                    appExcel.DisplayAlerts = False
                    libro.Close()
                    ReleaseComObject(libro)
                    libro = Nothing
                    appExcel.Quit()
                    ReleaseComObject(appExcel)
                    appExcel = Nothing

                    reader.Close()

                    Dim ExcelProcessList As Process() = Process.GetProcessesByName("EXCEL")
                    For Each proceso As Process In ExcelProcessList
                        If proceso.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(proceso.Id) Then
                            proceso.Kill()
                        End If
                    Next

                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If

                loader.loader.Text = "Completado."

                ' Reached only on the success and no-data paths; both report "0".
                conn.cerrarConexion()
                loader.Close()
                estado = "0"
            Catch ex As MySqlException
                ' Receives whatever had been created when the error hit; objects not yet created
                ' are still Nothing. The MySQL error number is passed on with the message.
                cerrarRecursosInforme(appExcel, libro, conn)
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Control de horas", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
                estado = ex.Message
            Catch ex As Exception
                ' Same cleanup as the MySQL case, but the error number passed is 0.
                cerrarRecursosInforme(appExcel, libro, conn)
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Control de Horas", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                estado = ex.Message
            End Try
        Else
            Dim resultado = ""
            ' Cancelling the name dialog returns "" so the caller shows no error.
            If nombre = "-1" Then
                resultado = ""
            Else
                resultado = "No se ha generado el informe nombre incorrecto"
            End If
            estado = resultado
        End If
        Return estado
    End Function
    ''' <summary>
    ''' Converts a 1-based column number to Excel letters, up to two letters. Examples: 1 gives "A",
    ''' 26 gives "Z", 27 gives "AA", 52 gives "AZ" and 53 gives "BA"; the largest two-letter result
    ''' is 702, "ZZ".
    ''' </summary>
    Function ExcelColName(ByVal Col As Integer) As String

        Dim First As Int16
        Dim Second As Int16

        If Col < 0 And Col > 256 Then
            MsgBox("Invalid Argument", MsgBoxStyle.Critical)
            Return Nothing

        End If

        ' ASCII 65 is "A", so adding 64 maps 1–26 to "A"–"Z".
        If Col <= 26 Then
            ExcelColName = Chr(Col + 64)
            Exit Function
        End If

        ' Second is the last letter and First the leading letter, both 1-based; for 53, Second = 1
        ' and First = Int(2.04) = 2, giving "BA".
        Second = Col Mod 26
        First = Int(Col / 26)

        ' Exact multiples of 26 end in "Z" and borrow one from the leading letter; for 52, Second
        ' becomes 26 and First 1, giving "AZ".
        If Second = 0 Then
            Second = 26
            First = First - 1
        End If

        ExcelColName = Chr(First + 64) & Chr(Second + 64)

    End Function
End Class
