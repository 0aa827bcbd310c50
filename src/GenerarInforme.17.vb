Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports MySqlConnector
Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Partial Public Class GenerarInforme
    'Función que genera el informe de horas por asunto

    ' ------------------- Informe control horas por asunto libro de asuntos ------------------
    Public Function Generar_control_horas_asunto() As String
        Dim resultado As String
        ' Reports are saved in a Cybenor\Informes folder under My Documents, which is created on
        ' first use so that SaveAs further down has a place to write.
        Dim carpeta As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Cybenor\Informes"
        If Not IO.Directory.Exists(carpeta) Then
            IO.Directory.CreateDirectory(carpeta)
        End If
        ' The name is re-asked for as long as comprobarNombre returns an empty string. The loop
        ' ends on any other result, and "-1" goes to the Else branch below, which returns without
        ' a message.
        Dim nombreCorrecto As String = comprobarNombre(carpeta, nombreFichero, "Nombre del fichero")
        While nombreCorrecto = ""
            nombreCorrecto = comprobarNombre(carpeta, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While
        If nombreCorrecto <> "" And nombreCorrecto <> "-1" Then
            ' These three are declared outside the Try so both Catch blocks can pass them to
            ' cerrarRecursosInforme, even when the failure came before they were assigned.
            Dim appExcel As Excel.Application = Nothing
            Dim libro As Excel.Workbook = Nothing
            Dim conexion As BBDD = Nothing
            Try
                ' The progress form starts in block style with a preparing caption. The row loop
                ' below moves it from 0 to 100 percent.
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()

                'Obtenemos los asuntos seleccionados en una cadena separados por coma
                Dim asuntos_string As String = ""
                ' The selected subasunto ids become a comma list for the SQL IN clause: ids 4, 7
                ' and 9 give "4,7,9". If no ids are selected the string stays empty and no
                ' subasunto filter is added.
                For i As Integer = 0 To asuntos_id.Count - 1
                    If i = asuntos_id.Count - 1 Then
                        asuntos_string &= asuntos_id(i)
                    Else

                        asuntos_string &= asuntos_id(i) & ","
                    End If
                Next

                Dim sql_asuntos As String = ""

                If asuntos_string <> "" Then

                    If sql_asuntos <> "" Then
                        sql_asuntos += " And hp.id_subasunto In(" & asuntos_string & ") "
                    Else

                        ' The WHERE clause opens with the subasunto filter whenever ids were
                        ' selected. The date, company and delegation conditions are then appended
                        ' with And.
                        sql_asuntos += " WHERE hp.id_subasunto In(" & asuntos_string & ") "
                    End If
                End If

                'Where asuntos
                If sql_asuntos <> "" Then
                    ' Rows must fall inside the fecha_inicio to fecha_fin range, both ends
                    ' included. Their work centre must belong to a delegation of company
                    ' _id_empresa. The asunto must be visible to the user _auth_id through its
                    ' book delegation or its next delegation. The three listed asunto states are
                    ' also accepted when the contribution account's delegation is one of the
                    ' user's delegations or is null.
                    sql_asuntos += " And (hp.f_picaje >= '" & fecha_inicio & "' AND  hp.f_picaje <= '" & fecha_fin & "') AND (ct.id_centro_trabajo IN(SELECT c.id_centro_trabajo FROM centros_trabajo AS c LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = c.id_delegacion WHERE dlg.id_empresa = " & _id_empresa & "))  AND (a.id_delegacion_libro_asuntos IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " ) OR a.id_delegacion_proxima IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " ) OR (a.estado_asunto_libro IN ('Picaje de Horas', 'Gastos Delegación', 'Gastos generales') AND (ccc.id_delegacion IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " ) OR ccc.id_delegacion IS NULL))) "

                Else
                    ' This is the same condition set as the branch above, but it opens the WHERE
                    ' clause itself because no subasunto filter precedes it.
                    sql_asuntos += " WHERE (hp.f_picaje >= '" & fecha_inicio & "' AND  hp.f_picaje <= '" & fecha_fin & "') AND (ct.id_centro_trabajo IN(SELECT c.id_centro_trabajo FROM centros_trabajo AS c LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = c.id_delegacion WHERE dlg.id_empresa = " & _id_empresa & "))  AND (a.id_delegacion_libro_asuntos IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " ) OR a.id_delegacion_proxima IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " ) OR (a.estado_asunto_libro IN ('Picaje de Horas', 'Gastos Delegación', 'Gastos generales') AND (ccc.id_delegacion IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " ) OR ccc.id_delegacion IS NULL))) "

                End If

                ' The ids of Excel processes that already exist are captured before starting a new
                ' instance. The cleanup loops then kill only windowless processes that appeared
                ' during this call.
                Dim excelPrevios As List(Of Integer) = Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToList()
                appExcel = New Excel.Application
                ' Screen updating is turned off so the sheet writes below are not redrawn one by
                ' one.
                appExcel.ScreenUpdating = False

                libro = appExcel.Workbooks.Add
                conexion = New BBDD()

                ' The connection is opened only when isOpen reports it closed.
                If Not conexion.isOpen Then
                    conexion.abrirConexion()
                End If

                'Creamos el excel
                libro.Worksheets("Hoja1").Select
                ' Cells A1 to G1 are merged to hold the report title. Row 2 holds the date range,
                ' and row 4 holds the headers.
                libro.Worksheets("Hoja1").Range("a1:g1").Merge
                'Establecemos el titulo del informe
                libro.Worksheets("Hoja1").Range("a1").Value = "Resumen horas por asunto"
                libro.Worksheets("Hoja1").Range("a1").font.bold = True
                libro.Worksheets("Hoja1").Range("a1").font.name = "Arial"
                libro.Worksheets("Hoja1").Range("a1").font.size = 14

                ' Cells A2 to D2 are merged for the "Desde ... hasta ..." line, which shows the
                ' same dates used in the filter.
                libro.Worksheets("Hoja1").Range("a2:d2").Merge
                'Establecemos el titulo del informe
                libro.Worksheets("Hoja1").Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin

                'Obtenemos los datos
                Dim sql As String = "SELECT * FROM (Select hp.id_hist_picaje, " &
                                    "hp.revision, " &
                                    "hp.f_picaje, " &
                                    "IFNULL(e_hist.cod_RRHH, e_empl.cod_RRHH) AS cod_RRHH, " &
                                    "IFNULL(UPPER(CONCAT(e_hist.apellidos, ', ', e_hist.nombre)), UPPER(CONCAT(e_empl.apellidos, ', ', e_empl.nombre))) AS empleado, " &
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
                                    "Left JOIN contratos_centros_trabajo As cct On cct.id_historico_contrato = hc.id_historico_contrato And cct.f_inicio <= hp.f_picaje And (hp.f_picaje <= cct.f_fin Or cct.f_fin Is NULL) " &
                                    "Left JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo " &
                                    "LEFT JOIN subasuntos As s ON s.id_subasunto = hp.id_subasunto " &
                                    "LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto " &
                                    "LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos " &
                                    "Left JOIN empleados As ec On ec.cod_empleado = hp.id_empleado_creacion " &
                                    "Left JOIN empleados As em On em.cod_empleado = hp.id_empleado_mod " &
                                    "Left JOIN partes_horas As ph On ph.id_parte_hora = hp.id_parte_hora " &
                                    "Left JOIN empleados As eph On eph.cod_empleado = ph.id_empleado_parte " &
                                    "LEFT JOIN (
                                        Select
                                            e2.id_empresa_padre,
                                            IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                        From empresas As e2
                                        Where e2.id_empresa_padre = " & _id_empresa & "
                                        Group By e2.id_empresa_padre
                                    ) AS emp ON emp.id_empresa_padre = " & _id_empresa & " " &
                                    sql_asuntos &
                                    " GROUP BY hp.id_hist_picaje ) AS s ORDER BY s.asunto ASC, s.empleado ASC, s.f_picaje ASC"

                ' The query returns one row per picaje, grouped by id_hist_picaje. Each h_ column
                ' sums the desglose hours of one id_tipo_hora. For example, a picaje with 8 hours
                ' of type 1 and 1.5 of type 2 gives h_normales 8 and h_extras 1.5. The outer
                ' SELECT sorts by asunto, then empleado, then date.
                Dim lector = conexion.consulta(sql)

                Dim dt As New DataTable
                ' The whole result is loaded into dt, so the row count is known before any cell is
                ' written.
                dt.Load(lector)

                Dim numFilas As Integer = dt.Rows.Count
                Dim porcentaje As Double = 0.00
                ' This is the progress step per row. With 8 rows each row adds 12.5 percent. It is
                ' only used when numFilas is above zero.
                Dim incremento As Double = Math.Round(((100 / numFilas)), 5, MidpointRounding.AwayFromZero)

                loader.loader.Text = "Generando..."

                If numFilas > 0 Then
                    Dim j As Integer = 0
                    Dim i As Integer = 3
                    Dim x As Integer = 0
                    Dim contenidoExcel(,) As Object = Nothing
                    ' The buffer is numFilas rows by column-count columns and is zero-based. ReDim
                    ' on Nothing simply allocates it, so there is nothing to preserve.
                    ReDim Preserve contenidoExcel(numFilas - 1, dt.Columns.Count - 1)

                    ' Headers go in row 4 from column 1 upward, so the data block must start at
                    ' row 5.
                    For Each column As DataColumn In dt.Columns
                        j += 1
                        libro.Worksheets("Hoja1").Cells(4, j) = column.ColumnName
                        libro.Worksheets("Hoja1").Cells(4, j).font.bold = True
                    Next
                    For Each row As DataRow In dt.Rows
                        i += 1
                        j = 0
                        'Y por cada columna obtenemos la celda y añadimos el nombre de la columna
                        For Each column As DataColumn In dt.Columns
                            ' Values are copied by column name in dt column order, so each buffer
                            ' column lines up with the header written above it.
                            contenidoExcel(x, j) = row(column.ColumnName)
                            j += 1
                        Next
                        porcentaje = porcentaje + incremento
                        ' Rounding each step to five decimals can push the running sum slightly
                        ' past 100. The bar value is capped there because a ProgressBar rejects
                        ' values above its maximum.
                        If porcentaje > 100 Then
                            loader.loader.Value = 100
                        Else
                            loader.loader.Value = CInt(porcentaje)
                        End If

                        loader.loader.Text = loader.loader.Value & "%"
                        'Añadimos una fila mas
                        x += 1
                    Next
                    Dim letraColumna As String = String.Empty
                    ' When the row loop ends, j equals the column count, 35 with the current
                    ' SELECT. ExcelColName turns it into the letter of the last data column.
                    letraColumna = ExcelColName(j)
                    ' The target range runs from A5 to row x+4. With 10 rows, x is 10 and the
                    ' range ends on row 14, so its size matches the buffer exactly.
                    Dim rango As String = String.Format("A5:{0}{1}", letraColumna, (x + 4))
                    ' The whole buffer is written in one Value2 assignment instead of one COM call
                    ' per cell.
                    libro.Worksheets("Hoja1").Range(rango).Value2 = contenidoExcel

                    'Se pone el formato del rango del excel.
                    libro.Worksheets("Hoja1").Range("C:C").NumberFormat = "YYYY-MM-DD"
                    ' Columns C, AG and AI are the 3rd, 33rd and 35th SELECT columns: f_picaje,
                    ' fh_creacion_picaje and fh_mod. Adding or reordering SELECT columns shifts
                    ' which sheet columns get the date format.
                    libro.Worksheets("Hoja1").Range("AI:AI").NumberFormat = "YYYY-MM-DD"
                    libro.Worksheets("Hoja1").Range("AG:AG").NumberFormat = "YYYY-MM-DD"


                    'Redimensionamos las columnas
                    libro.Worksheets("Hoja1").Range(rango).EntireColumn.AutoFit()

                    'Solo queda añadir el formato a las celdas
                    libro.Worksheets("Hoja1").select
                    ' A1 is selected so the saved file opens at the top of the sheet.
                    libro.Worksheets("Hoja1").Range("a1").Select

                    ' The file is saved as .xlsx in the reports folder under the name checked at
                    ' the start, and the folder is then opened for the user.
                    libro.SaveAs(carpeta & "\" & nombreCorrecto & ".xlsx")
                    abrirCarpeta(carpeta)
                    tool.log(_auth_id, "", "Info", "El informe " & nombreCorrecto & " se ha generado correctamente", "", True)
                    'Cerramos todo, obligatoriamente se debe cerrar el excel, sino en segundo plano se queda el proceso corriendo 
                    'esto consume memoria y si generamos muchos informes podemos petar el sistema
                    appExcel.DisplayAlerts = False
                    libro.Close
                    ' The workbook is released before the application. The local variables are set
                    ' to Nothing here because ReleaseComObject clears only its own ByVal copy.
                    ReleaseComObject(libro)
                    libro = Nothing
                    appExcel.Quit
                    ReleaseComObject(appExcel)
                    appExcel = Nothing
                    'Cerramos el lector porque sino falla si se genera en un futuro otro informe en el mismo proceso
                    lector.Close()

                    Dim ObjetoProceso As Process() = Process.GetProcessesByName("EXCEL")
                    For Each Cadauno As Process In ObjetoProceso
                        ' Any Excel process with no window title that was not in excelPrevios is
                        ' taken to be the hidden instance started here, and it is killed in case
                        ' Quit left it running.
                        If Cadauno.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(Cadauno.Id) Then
                            Cadauno.Kill()
                        End If
                    Next
                Else
                    'Cerramos todo, obligatoriamente se debe cerrar el excel, sino en segundo plano se queda el proceso corriendo 
                    'esto consume memoria y si generamos muchos informes podemos petar el sistema
                    appExcel.DisplayAlerts = False
                    ' With no rows, the workbook was never saved. It is closed with alerts off, so
                    ' no save prompt appears, and it is released in the same order as in the
                    ' branch above.
                    libro.Close
                    ReleaseComObject(libro)
                    libro = Nothing
                    appExcel.Quit
                    ReleaseComObject(appExcel)
                    appExcel = Nothing
                    'Cerramos el lector porque sino falla si se genera en un futuro otro informe en el mismo proceso
                    lector.Close()

                    Dim ObjetoProceso As Process() = Process.GetProcessesByName("EXCEL")
                    For Each Cadauno As Process In ObjetoProceso
                        If Cadauno.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(Cadauno.Id) Then
                            Cadauno.Kill()
                        End If
                    Next
                    ' The no-data message is shown only after Excel has been closed and its
                    ' process cleaned up.
                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If
                loader.loader.Text = "Completado."
                ' The connection is closed here only on the normal path. On an exception,
                ' cerrarRecursosInforme receives the connection instead.
                conexion.cerrarConexion()
                loader.Close()
                ' "0" means success. On an exception the caller gets the exception message
                ' instead, and when no file is generated it gets an empty string or a naming
                ' message.
                resultado = "0"
            Catch ex As MySqlException
                loader.Close()
                cerrarRecursosInforme(appExcel, libro, conexion)
                ' For MySQL errors, the server error number is passed to err.getError as well. The
                ' general Exception handler below passes Nothing in that position.
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Control de horas por asunto", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
                resultado = ex.Message
            Catch ex As Exception
                loader.Close()
                cerrarRecursosInforme(appExcel, libro, conexion)
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Control de horas por asunto", Nothing, Nothing, Nothing), MsgBoxStyle.Critical)
                resultado = ex.Message
            End Try
        Else
            Dim mensaje As String = ""
            ' "-1" yields an empty message, so the caller can tell it apart from the named failure
            ' case.
            If nombreCorrecto = "-1" Then
                mensaje = ""
            Else
                mensaje = "No se ha generado el informe nombre incorrecto"
            End If
            resultado = mensaje
        End If
        Return resultado
    End Function

    ' ------------------- FIN Informe control horas por asunto libro de asuntos ------------------

    Friend Sub ReleaseComObject(ByVal obj As Object)
        If Not obj Is Nothing Then
            Try
                ' The runtime callable wrapper's reference count is decremented until it reaches
                ' zero, so no reference is left holding the Excel object. Any exception during
                ' release is swallowed.
                Do While (Marshal.ReleaseComObject(obj) > 0)
                Loop
            Catch
            Finally
                ' obj is passed ByVal, so this clears only the local copy. GC.Collect then lets
                ' finalizers of unreachable COM wrappers run.
                obj = Nothing
                GC.Collect()
            End Try
        End If
    End Sub

End Class
