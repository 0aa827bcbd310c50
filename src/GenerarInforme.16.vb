Imports Microsoft.Office.Interop
Imports MySqlConnector
Imports System.IO
Imports System.Reflection
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class GenerarInforme
    ''' <summary>
    ''' Exports one summary row per clock-in record to a new Excel workbook saved under My
    ''' Documents\Cybenor\Informes, after asking for a file name through comprobarNombre. A grouped
    ''' MySQL query is run through BBDD and loaded into a DataTable. Its rows are copied into a 2D
    ''' array and written to the sheet in a single Range assignment below a header row, while the
    ''' loader form shows progress. The workbook is then saved, the folder is opened and the event
    ''' is logged. Excel is closed, and any windowless Excel processes that were not running before
    ''' the call are killed. Returns "0" on success (with or without data), the exception message on
    ''' failure, and a message string when no usable name was obtained.
    ''' </summary>
    Public Function exportarTablaResumen(ByVal filtros1 As String, filtros2 As String) As String
        'Creamos la carpeta si no existe'
        Dim ruta As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Cybenor\Informes"
        ' The folder must exist before comprobarNombre checks names in it and before SaveAs writes
        ' into it.
        If Not Directory.Exists(ruta) Then
            Directory.CreateDirectory(ruta)
        End If
        Dim r As String = Me.comprobarNombre(ruta, nombreFichero, "Nombre del fichero")

        ' An empty result repeats the prompt with the "already exists" text, so only a non-empty
        ' value (a name or "-1") ends the loop.
        While r = "" 'Mientras el nombre no sea bueno'
            r = Me.comprobarNombre(ruta, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While

        ' "-1" is handled as the cancelled case and is sent to the Else branch, which returns an
        ' empty message.
        If r <> "" And r <> "-1" Then
            ' These three are declared outside the Try so both Catch blocks can hand them to
            ' cerrarRecursosInforme even if they are still Nothing.
            Dim xlapp As Excel.Application = Nothing
            Dim xLibro As Excel.Workbook = Nothing
            Dim baseDatos As BBDD = Nothing
            Try
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()
                '1. Creamos el libro de Excel'
                Dim excelPrevios As List(Of Integer) = Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToList()
                xlapp = New Excel.Application
                xlapp.ScreenUpdating = False

                xLibro = xlapp.Workbooks.Add

                baseDatos = New BBDD

                ' The connection is opened only when BBDD reports it closed, so an already open
                ' connection is reused.
                If baseDatos.isOpen = False Then baseDatos.abrirConexion()

                ' Every later write addresses the sheet by the name Hoja1, so the new workbook
                ' must contain a sheet with that name.
                xLibro.Worksheets("Hoja1").Select()

                'Insertamos el titulo'
                xLibro.Worksheets("Hoja1").Range("a1:g1").Merge
                xLibro.Worksheets("Hoja1").Range("a1").Value = "Resumen horas"
                xLibro.Worksheets("Hoja1").Range("a1").font.bold = True
                xLibro.Worksheets("Hoja1").Range("a1").font.name = "Arial"
                xLibro.Worksheets("Hoja1").Range("a1").font.size = 14

                'Filtros'
                xLibro.Worksheets("Hoja1").Range("a2:d2").Merge
                ' Row 2 shows the period from the class fields fecha_inicio and fecha_fin; data
                ' headers start at row 4.
                xLibro.Worksheets("Hoja1").Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin

                'Traemos todas las columnas de las tablas que hay que bajar'
                Dim sql As String
                ' The company id is escaped before being concatenated into the SQL, and Nothing
                ' becomes an empty string.
                Dim idEmpresa As String = MySqlHelper.EscapeString(If(_id_empresa, ""))

                ' The inner query groups by hp.id_hist_picaje. Each hour type becomes its own
                ' column by summing dp.horas only where id_tipo_hora matches and 0 otherwise. For
                ' example, breakdown rows of type 1 with 4 and 3.5 hours plus type 2 with 1 hour
                ' give Normales 7.5 and Extras 1. filtros2 applies inside, before grouping, and
                ' only when fecha_inicio is not "0". filtros1 applies outside, so it can use
                ' aliases such as Empleado or Fecha. Rows pass the company check when the
                ' delegation's company is idEmpresa, is one of its child companies from emp2, or
                ' is NULL.
                sql = "Select * FROM (Select hp.id_hist_picaje, hp.revision As Rev, " &
                    "hp.f_picaje As Fecha, " &
                    "IFNULL(UPPER(CONCAT(e_hist.apellidos, ', ', e_hist.nombre)), UPPER(CONCAT(e_empl.apellidos, ', ', e_empl.nombre))) AS Empleado, " &
                    "IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS Centro, " &
                    "CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                           CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS Asunto, " &
                    "ROUND(SUM(If(dp.id_tipo_hora = 1, dp.horas, 0)), 2) As Normales, " &
                    "ROUND(SUM(if(dp.id_tipo_hora = 2, dp.horas, 0)), 2) AS Extras, " &
                    "ROUND(SUM(if(dp.id_tipo_hora = 4, dp.horas, 0)), 2) AS `Extras Mant`, " &
                    "ROUND(SUM(If(dp.id_tipo_hora = 5, dp.horas, 0)), 2) As `Extras Nocturnas`, " &
                    "ROUND(SUM(If(dp.id_tipo_hora = 17, dp.horas, 0)), 2) As `Extras Nocturnas Mant`, " &
                    "ROUND(SUM(If(dp.id_tipo_hora = 3, dp.horas, 0)), 2) As `Festivos`, " &
                    "ROUND(SUM(If(dp.id_tipo_hora = 16, dp.horas, 0)), 2) AS `Extras Festivas Mant`, " &
                    "ROUND(SUM(if(dp.id_tipo_hora = 6, dp.horas, 0)), 2) AS `Nocturnas`, " &
                    "ROUND(SUM(If(dp.id_tipo_hora = 7, dp.horas, 0)), 2) As `Incapacidad Temporal`, " &
                    "ROUND(SUM(if(dp.id_tipo_hora = 8, dp.horas, 0)), 2) AS `Vacaciones`, " &
                    "ROUND(SUM(If(dp.id_tipo_hora = 9, dp.horas, 0)), 2) As `Desc Compensado`, " &
                    "ROUND(SUM(if(dp.id_tipo_hora = 10, dp.horas, 0)), 2) AS `Médico`, " &
                    "ROUND(SUM(If(dp.id_tipo_hora = 11, dp.horas, 0)), 2) As `Alta Previa`, " &
                    "ROUND(SUM(if(dp.id_tipo_hora = 12, dp.horas, 0)), 2) AS `Falta Injustificada`, " &
                    "ROUND(SUM(If(dp.id_tipo_hora = 13, dp.horas, 0)), 2) As `Sindicales`, " &
                    "ROUND(SUM(if(dp.id_tipo_hora = 14, dp.horas, 0)), 2) AS `Permiso Retribuido`, " &
                    "ROUND(SUM(If(dp.id_tipo_hora = 15, dp.horas, 0)), 2) AS `Permiso No Retribuido`, " &
                    "ROUND(SUM(If(dp.id_tipo_hora = 18, dp.horas, 0)), 2) AS `Huelga`, " &
                    "ROUND(SUM(If(dp.id_tipo_hora = 19, dp.horas, 0)), 2) AS `Sanciones`, " &
                    "hp.observaciones AS Observaciones, " &
                    "hp.is_pdte_revisar AS `Pdte.Rev`, " &
                    "ph.id_parte_hora AS `Cod.Parte`, " &
                    "UPPER(CONCAT(eph.apellidos, ', ', eph.nombre)) AS `Responsable`, " &
                    "UPPER(CONCAT(ec.apellidos, ', ', ec.nombre)) AS `Empleado Creación`, " &
                    "hp.fh_creacion_picaje AS `Fh Creación`, " &
                    "UPPER(CONCAT(em.apellidos, ', ', em.nombre)) As `Empleado Modifica`, " &
                    "hp.fh_mod AS `Fh Modificación` " &
                    "FROM historico_picajes AS hp " &
                    "LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = hp.id_historico_contrato " &
                    "LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje " &
                    "Left JOIN empleados As e_hist On e_hist.cod_empleado = hc.cod_empleado " &
                    "Left JOIN empleados AS e_empl ON e_empl.cod_empleado = hp.id_empleado " &
                    "Left JOIN contratos_centros_trabajo As cct On cct.id_historico_contrato = hc.id_historico_contrato And cct.f_inicio <= hc.f_alta And (hc.f_baja <= cct.f_fin Or cct.f_fin Is NULL) " &
                    "Left JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo " &
                    "LEFT JOIN subasuntos As s ON s.id_subasunto = hp.id_subasunto " &
                    "LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto " &
                    "LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos " &
                    "LEFT JOIN empresas AS emp ON emp.id_empresa = dlg.id_empresa " &
                    "Left JOIN empleados As ec On ec.cod_empleado = hp.id_empleado_creacion " &
                    "Left JOIN empleados As em On em.cod_empleado = hp.id_empleado_mod " &
                    "Left JOIN partes_horas As ph On ph.id_parte_hora = hp.id_parte_hora " &
                    "Left JOIN empleados As eph On eph.cod_empleado = ph.id_empleado_parte " &
                    "LEFT JOIN (
                                                    SELECT 
                                                        e2.id_empresa_padre,
                                                        IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                                    FROM empresas AS e2
                                                    WHERE e2.id_empresa_padre = '" & idEmpresa & "'
                                                    GROUP BY e2.id_empresa_padre
                                                ) AS emp2 ON emp2.id_empresa_padre = '" & idEmpresa & "'  " &
                    "WHERE " & IIf(Me.fecha_inicio <> "0", filtros2 & " AND ", "") &
                    " (dlg.id_empresa = '" & idEmpresa &
                    "' OR FIND_IN_SET(dlg.id_empresa, emp2.ids_empresa) > 0 OR dlg.id_empresa IS NULL) " &
                    " GROUP BY hp.id_hist_picaje ) AS s " &
                    " WHERE " & filtros1 & " ORDER BY s.Empleado ASC, s.Fecha ASC"

                ' dt.Load reads the whole result set; the reader is closed later only on the
                ' success paths.
                Dim dr As MySqlDataReader = baseDatos.consulta(sql)
                Dim dt As New DataTable
                dt.Load(dr)

                'Con los limites'
                Dim l As Integer = dt.Rows.Count

                Dim valorBarra As Double = 0.0

                ' lim is the progress step per row. With 3 rows it is 33.33333, so the bar reaches
                ' 99.99999 and rounds to 100. With 0 rows the Double division gives infinity
                ' instead of throwing, and lim is not used.
                Dim lim As Double = Math.Round(100 / l, 5, MidpointRounding.AwayFromZero)

                loader.loader.Text = "Generando..."

                If l > 0 Then
                    'Montamos la cabecera'
                    Dim c As Integer = 0
                    Dim r2 As Integer = 3

                    Dim y As Integer = 0
                    Dim arr(,) As Object = Nothing
                    ' The array is zero-based with one row per record and one column per field,
                    ' matching the shape of the target range.
                    ReDim Preserve arr(l - 1, dt.Columns.Count - 1)

                    For Each column In dt.Columns
                        c += 1
                        ' Header names go to row 4 starting at column 1, so c ends equal to the
                        ' column count.
                        xLibro.Worksheets("Hoja1").Cells(4, c) = column.ColumnName
                        xLibro.Worksheets("Hoja1").Cells(4, c).font.bold = True
                    Next

                    'ahora el contenido'
                    For Each row In dt.Rows
                        r2 += 1
                        c = 0
                        For Each column In dt.Columns
                            ' Values, including DBNull, are copied by column name into row y,
                            ' column c of the array.
                            arr(y, c) = row(column.ColumnName)
                            c += 1
                        Next
                        valorBarra += lim
                        ' Rounding can push the sum past 100. With 6 rows, 16.66667 × 6 =
                        ' 100.00002, so the value is clamped to the bar's maximum.
                        If valorBarra > 100 Then
                            loader.loader.Value = 100
                        Else
                            loader.loader.Value = Math.Round(valorBarra)
                        End If
                        loader.loader.Text = CStr(loader.loader.Value) + "%"
                        y += 1
                    Next
                    Dim n As String = String.Empty
                    n = ExcelColName(c)
                    ' Data starts at row 5, so with y = 10 records the range ends at row 14 in the
                    ' last column.
                    Dim rango As String = String.Format("A5:{0}{1}", n, y + 4)
                    ' Assigning the whole array to Value2 writes every cell in one COM call
                    ' instead of one call per cell.
                    xLibro.Worksheets("Hoja1").Range(rango, Type.Missing).Value2 = arr

                    'Formateamos las columnas de fechas'
                    xLibro.Worksheets("Hoja1").Range("C:C", Type.Missing).NumberFormat = "YYYY-MM-DD"
                    ' Columns C, AE and AG are the 3rd, 31st and 33rd query columns: Fecha, Fh
                    ' Creación and Fh Modificación.
                    xLibro.Worksheets("Hoja1").Range("AE:AE", Type.Missing).NumberFormat = "YYYY-MM-DD"
                    xLibro.Worksheets("Hoja1").Range("AG:AG", Type.Missing).NumberFormat = "YYYY-MM-DD"

                    'Autodimensionamos las columnas'
                    xLibro.Worksheets("Hoja1").Range(rango, Type.Missing).EntireColumn.AutoFit

                    'Selecciono el campo A1'
                    xLibro.Worksheets("Hoja1").select()
                    xLibro.Worksheets("Hoja1").Range("a1").Select()

                    ' The name returned by comprobarNombre is used as given, with .xlsx appended.
                    xLibro.SaveAs(ruta & "\" & r & ".xlsx")

                    abrirCarpeta(ruta)

                    tool.log(_auth_id, "", "Info", "El informe " & r & " se ha generado correctamente", "", True)

                    ' Alerts are turned off so closing the workbook cannot raise a prompt that
                    ' would block this non-interactive run.
                    xlapp.DisplayAlerts = False
                    xLibro.Close()
                    ReleaseComObject(xLibro)
                    xLibro = Nothing

                    ' The workbook is closed and released before the application quits.
                    xlapp.Quit()
                    ReleaseComObject(xlapp)
                    xlapp = Nothing
                    dr.Close()
                    'Comprobar si hay excel abiertos y cerrar'

                    Dim AProcess() As Process
                    Dim Ifor As Integer

                    AProcess = Process.GetProcessesByName("EXCEL")

                    For Ifor = 0 To AProcess.Length - 1

                        Dim appProcess As Process
                        appProcess = AProcess(Ifor)

                        ' An Excel process is killed only if it has no window title and was not in
                        ' the list taken at the start. This leaves the user's visible or
                        ' pre-existing instances running.
                        If appProcess.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(appProcess.Id) Then
                            appProcess.Kill()
                        End If

                    Next
                Else
                    'Cerramos Excel y el Libro'
                    xlapp.DisplayAlerts = False
                    xLibro.Close()
                    ReleaseComObject(xLibro)
                    xLibro = Nothing

                    xlapp.Quit()
                    ReleaseComObject(xlapp)
                    xlapp = Nothing

                    ' With no rows, nothing is saved: Excel is closed, the same cleanup runs and
                    ' the user is told there is no data.
                    dr.Close()
                    'Comprobar si hay excel abiertos y cerrar'

                    Dim AProcess() As Process
                    Dim Ifor As Integer

                    AProcess = Process.GetProcessesByName("EXCEL")

                    For Ifor = 0 To AProcess.Length - 1

                        Dim appProcess As Process
                        appProcess = AProcess(Ifor)

                        If appProcess.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(appProcess.Id) Then
                            appProcess.Kill()
                        End If

                    Next
                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)

                End If
                loader.loader.Text = "Completado."
                ' The connection is closed here on both normal paths; the Catch blocks use
                ' cerrarRecursosInforme for the same purpose.
                baseDatos.cerrarConexion()

                loader.Close()

                ' "0" signals success to the caller even when the no-data message was shown.
                Return "0"

            Catch ex As MySqlException
                ' Cleanup runs before the message box, so Excel and the connection are released
                ' even if the user leaves the dialog open.
                cerrarRecursosInforme(xlapp, xLibro, baseDatos)
                loader.Close()
                ' Database errors pass ex.Number to err.getError, while the general handler below
                ' passes 0.
                MsgBox(Me.err.getError(Me._auth_id, Nothing, "MySqlException", ex.Message, "Informe Tabla Resumen", Nothing, Nothing, ex.Number), vbCritical)
                Return ex.Message
            Catch ex As Exception
                cerrarRecursosInforme(xlapp, xLibro, baseDatos)
                loader.Close()
                MsgBox(Me.err.getError(Me._auth_id, Nothing, "Exception", ex.Message, "Informe Tabla Resumen", Nothing, Nothing, 0), vbCritical)
                Return ex.Message
            End Try
        Else
            Dim msg As String = ""
            ' A cancelled prompt returns an empty string, so the caller has no message to show.
            If r = "-1" Then
                msg = ""
            Else
                msg = "No se ha generado el informe nombre incorrecto"
            End If
            Return msg
        End If
    End Function
End Class
