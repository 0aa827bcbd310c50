Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Partial Public Class GenerarInforme

    ''' <summary>
    ''' Turns clocked hours from the database into Excel workbooks through COM interop. The report
    ''' function asks for a file name and builds SQL filters from the selected centre,
    ''' contribution-account and subject lists plus the date range. It loads one row per
    ''' contribution centre, work centre and employee, with 17 hour-type columns, into a DataTable.
    ''' Rows are walked in order: a change of centre label starts a new sheet, each row goes through
    ''' insertar_empleado_operariosCentro, and insertar_total closes each sheet. insertar_hora
    ''' separately adds one record's hours into column C of the sheet named Hoja1, below the row
    ''' given by its fila value.
    ''' </summary>
    Public Sub insertar_hora(olibro As Workbook, lect As System.Data.DataRow)
        ' Row offset below fila: 1 for the first hour line, 2 for the second.
        Dim c As Integer = 1
        ' When dividir_horas_extras is not "0", hours are split over two rows; otherwise every
        ' type lands on fila+1.
        If lect("dividir_horas_extras") <> "0" Then
            If Not IsDBNull(lect("fila")) Then
                ' Types 1 and 2 go to fila+1 and higher types to fila+2. For example, fila 10 with
                ' type 3 writes C12.
                If Integer.Parse(lect("id_tipo_hora")) <= 2 Then
                    c = 1
                Else
                    c = 2
                End If
                ' Adds to what the cell already holds, so several records for the same fila
                ' accumulate. A null horas writes 0 into the cell instead. Because + binds tighter
                ' than &, the address is "c" followed by fila+c.
                olibro.Worksheets("Hoja1").Range("c" & Int(lect("fila")) + c) = If(IsDBNull(lect("horas")), 0, CDbl(olibro.Worksheets("Hoja1").Cells(Int(lect("fila")) + c, "c").Value) + CDbl(lect("horas")))
                ' Type 2 has already put horas on fila+1 and now also puts horas_2 on fila+2. With
                ' fila 10, that means C11 and C12.
                If lect("id_tipo_hora") = "2" Then
                    c = 2
                    olibro.Worksheets("Hoja1").Range("c" & Int(lect("fila")) + c) = If(IsDBNull(lect("horas_2")), 0, CDbl(olibro.Worksheets("Hoja1").Cells(Int(lect("fila")) + c, "c").Value) + CDbl(lect("horas_2")))
                End If
            End If
        Else
            ' Without splitting, all types add into the single row fila+1.
            If Not IsDBNull(lect("fila")) Then
                olibro.Worksheets("Hoja1").Range("c" & Int(lect("fila")) + 1) = If(IsDBNull(lect("horas")), 0, CDbl(olibro.Worksheets("Hoja1").Cells(Int(lect("fila")) + 1, "c").Value) + CDbl(lect("horas")))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns "0" after a normal run, including when there is no data. It returns "" when the user
    ''' cancels and the exception message when an error occurs.
    ''' </summary>
    Function Generar_operariosCentro() As String
        Dim respuesta As String
        ' Reports always go to Documents\Nobita\Informes, which is created on first use.
        Dim urlInforme As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Nobita\Informes"
        If Not IO.Directory.Exists(urlInforme) Then
            IO.Directory.CreateDirectory(urlInforme)
        End If
        ' comprobarNombre is asked again while it returns an empty result, shown here with the
        ' "already exists" prompt. A result of "-1" means the user cancelled.
        Dim nombre = comprobarNombre(urlInforme, nombreFichero, "Nombre del fichero")
        While nombre = ""
            nombre = comprobarNombre(urlInforme, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While
        If nombre <> "" And nombre <> "-1" Then
            Dim olibro As Excel.Application = Nothing
            Dim libro As Workbook = Nothing
            Dim base_datos As BBDD = Nothing
            Try
                loader.loader.Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()
                ' Records which Excel processes existed before this run, so the final cleanup only
                ' kills instances started afterwards.
                Dim excelPrevios As List(Of Integer) = Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToList()
                olibro = New Excel.Application()
                ' Turning screen updating off stops Excel from repainting while cells are written.
                olibro.ScreenUpdating = False

                Dim mostrar_fila_total As Boolean = False
                ' An "F" among the selected options asks for the total row on each centre sheet.
                If opciones.Contains("F") Then
                    mostrar_fila_total = True
                End If

                libro = olibro.Workbooks.Add

                base_datos = New BBDD
                Dim reader As MySqlConnector.MySqlDataReader
                If base_datos.isOpen = False Then
                    base_datos.abrirConexion()
                End If

                'BUSCAMOS SEGUN LAS OPCIONES MARCADAS

                Dim centros As String = ""
                ' Joins the selected centre IDs with commas, for example 3, 7 and 9 give "3,7,9".
                ' An empty selection leaves the string empty and skips the filter.
                For i As Integer = 0 To centros_id.Count - 1 Step 1
                    If i = centros_id.Count - 1 Then
                        centros &= centros_id(i)
                    Else
                        centros &= centros_id(i) & ","
                    End If
                Next


                Dim cuentas_cot = ""
                For i As Integer = 0 To cc_id.Count - 1 Step 1
                    If i = cc_id.Count - 1 Then
                        cuentas_cot &= cc_id(i)
                    Else
                        cuentas_cot &= cc_id(i) & ","
                    End If

                Next


                Dim asuntos = ""
                For i As Integer = 0 To asuntos_id.Count - 1 Step 1
                    If i = asuntos_id.Count - 1 Then
                        asuntos &= asuntos_id(i)
                    Else
                        asuntos &= asuntos_id(i) & ","
                    End If
                Next


                Dim where_asuntos As String = ""
                Dim where_absentismos As String = ""
                Dim where_cc As String = ""
                ' The parenthesis opened here is closed either by the account clause below or by
                ' the ElseIf. Rows with no contract are kept by the IS NULL alternative.
                If centros <> "" Then
                    where_absentismos += "AND (cct.id_centro_trabajo IN(" + centros + ") OR hc.id_historico_contrato IS NULL"
                End If
                ' With centres "1,2" and account "5" the result is "AND (cct.id_centro_trabajo
                ' IN(1,2) OR hc.id_historico_contrato IS NULL AND cc.id_cuenta_cotizacion IN(5))".
                ' In SQL, AND binds before OR inside that group.
                If cuentas_cot <> "" Then
                    If where_absentismos <> "" Then
                        where_absentismos += " AND cc.id_cuenta_cotizacion IN(" + cuentas_cot + "))"
                    Else
                        where_absentismos += " AND (cc.id_cuenta_cotizacion IN(" + cuentas_cot + ") OR hc.id_historico_contrato IS NULL)"
                    End If
                ElseIf where_absentismos <> "" Then
                    where_absentismos += ")"
                End If
                ' Always appended: only delegations linked to the logged-in user, or rows with no
                ' delegation, are included.
                where_absentismos += " AND (ccc.id_delegacion In (Select id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " + _auth_id + ")  OR ccc.id_delegacion IS NULL) "
                Dim asunto As String = ""
                If asuntos <> "" Then
                    ' where_asuntos restricts the lookup of subject names, while where_cc applies
                    ' the same subject list to the hours query.
                    where_asuntos += "WHERE id_subasunto IN(" + asuntos + ")"
                    where_cc += "AND (hp.id_subasunto IN(" + asuntos + "))"
                    ' Builds each subject label as its asunto, followed by a dash and prefix,
                    ' number and suffix when any of these is set.
                    reader = base_datos.consulta("SELECT 
		                        s.id_subasunto,
		                       CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                    CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS subasunto
                            FROM asuntos AS a
                            LEFT JOIN subasuntos AS s ON s.id_asunto = a.id_asunto " + where_asuntos)
                    While reader.Read()
                        asunto &= reader("subasunto") & ", "
                    End While
                    ' Removes the trailing ", ". If no subject rows come back, asunto is empty and
                    ' Substring throws, which ends in the general Catch.
                    asunto = asunto.Substring(0, asunto.Count - 2)
                    reader.Close()
                Else
                    asunto = "Todos"
                End If
                ' The inner query gives one row per clock-in breakdown line. It takes the employee
                ' from the contract, or from the clock-in when there is none, and the work centre
                ' valid on the clock-in date. The outer query pivots id_tipo_hora 1–17 into
                ' columns with SUM(IF). It also keeps delegations of this company, of its child
                ' companies (found with GROUP_CONCAT and FIND_IN_SET), or with no company.
                Dim consulta_horas = "SELECT
                                    s.centro_cotizacion,
	                                ct.centro_trabajo,
	                                CONCAT(e.apellidos, ', ', e.nombre) AS Empleado,
	                                SUM(IF(s.id_tipo_hora = 1, s.horas, 0)) AS `H.Normales`,
	                                SUM(IF(s.id_tipo_hora = 2, s.horas, 0)) AS `H.Extras`,
	                                SUM(IF(s.id_tipo_hora = 3, s.horas, 0)) AS `H.Festivos`,
	                                SUM(IF(s.id_tipo_hora = 4, s.horas, 0)) AS `H.Extras Mantenimiento`,
	                                SUM(IF(s.id_tipo_hora = 5, s.horas, 0)) AS `H.Extras Nocturnas`,
	                                SUM(IF(s.id_tipo_hora = 6, s.horas, 0)) AS `H.Nocturnas`,
	                                SUM(IF(s.id_tipo_hora = 7, s.horas, 0)) AS `H.Incapacidad Temporal`,
	                                SUM(IF(s.id_tipo_hora = 8, s.horas, 0)) AS `H.Vacaciones`,
	                                SUM(IF(s.id_tipo_hora = 9, s.horas, 0)) AS `H.Descanso Compensado`,
	                                SUM(IF(s.id_tipo_hora = 10, s.horas, 0)) AS `H.Consulta Medica`,
	                                SUM(IF(s.id_tipo_hora = 11, s.horas, 0)) AS `H.Alta Previa`,
	                                SUM(IF(s.id_tipo_hora = 12, s.horas, 0)) AS `H.Falta Injustificada`,
	                                SUM(IF(s.id_tipo_hora = 13, s.horas, 0)) AS `H.Sindicales`,
	                                SUM(IF(s.id_tipo_hora = 14, s.horas, 0)) AS `H.Permiso Retribuido`,
	                                SUM(IF(s.id_tipo_hora = 15, s.horas, 0)) AS `H.Permiso No Retribuido`,
	                                SUM(IF(s.id_tipo_hora = 16, s.horas, 0)) AS `H.Extras Festivos Mantenimiento`,
	                                SUM(IF(s.id_tipo_hora = 17, s.horas, 0)) AS `H.Extras Nocturnas Mantenimiento`
                                FROM(
	                                SELECT
                                        cc.id_centro_cotizacion,
                                        cc.centro_cotizacion,
		                                cct.id_centro_trabajo,
		                                hp.id_hist_picaje,
                                        hp.id_subasunto,
		                                IF(hp.id_historico_contrato IS NULL,hp.id_empleado,hc.cod_empleado) As id_empleado,
		                                hp.f_picaje,
		                                dp.id_tipo_hora,
		                                dp.horas
	                                FROM historico_picajes AS hp
	                                LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje
	                                LEFT JOIN historico_contratos AS hc On hc.id_historico_contrato = hp.id_historico_contrato
                                    LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
                                    LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cc.id_cuenta_cotizacion
                                    LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hp.f_picaje AND (hp.f_picaje <= cct.f_fin OR cct.f_fin IS NULL)        
                                    WHERE hp.f_picaje >= '" + fecha_inicio + "' AND hp.f_picaje <= '" + fecha_fin + "' " + where_absentismos + " " + where_cc + ") AS s
	                                LEFT JOIN empleados As e On e.cod_empleado = s.id_empleado
	                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = s.id_centro_trabajo
                                    LEFT JOIN subasuntos As su ON su.id_subasunto = s.id_subasunto 
                                    LEFT JOIN asuntos As a ON a.id_asunto = su.id_asunto
                                    LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                                    LEFT JOIN (
                                                    SELECT 
                                                        e2.id_empresa_padre,
                                                        IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                                    FROM empresas AS e2
                                                    WHERE e2.id_empresa_padre = " + _id_empresa + "
                                                    GROUP BY e2.id_empresa_padre
                                                ) AS emp ON emp.id_empresa_padre = " + _id_empresa + "
                                    WHERE (dlg.id_empresa = " + _id_empresa + " OR FIND_IN_SET(dlg.id_empresa, emp.ids_empresa) > 0 OR dlg.id_empresa IS NULL) GROUP BY s.id_centro_cotizacion, s.id_centro_trabajo, s.id_empleado"

                reader = base_datos.consulta(consulta_horas)
                Dim tabla As New System.Data.DataTable
                ' Loading into a DataTable gives the row count in advance for the progress bar.
                tabla.Load(reader)
                Dim total As Integer = tabla.Rows.Count
                Dim cont As Long = 0
                Dim centro_anterior = "0"
                Dim nombre_hoja As String = ""
                Dim hoja_dafault = ""
                Dim incrementoPorcentaje As Double = 0
                ' Each row's share of the bar is 100/total, rounded to 5 decimals. With total 6
                ' the share is 16.66667, and six rows add up to 100.00002, hence the cap at 100
                ' further down. With total 0 this is never used.
                Dim porcentaje As Double = Math.Round(100 / total, 5, MidpointRounding.AwayFromZero)
                loader.loader.Text = "Generando..."
                If total > 0 Then
                    For Each lect As System.Data.DataRow In tabla.Rows
                        Dim centroActual As String = ""
                        ' The contribution centre name wins over the work centre name when both
                        ' exist. With both null the label is empty.
                        If Not IsDBNull(lect("centro_trabajo")) Then centroActual = lect("centro_trabajo")
                        If Not IsDBNull(lect("centro_cotizacion")) Then centroActual = lect("centro_cotizacion")

                        ' A new sheet starts each time the label differs from the previous row's,
                        ' so rows for one centre must arrive consecutively. "0" marks that no
                        ' sheet exists yet.
                        If centroActual <> centro_anterior Then
                            If centro_anterior <> "0" Then
                                ' Writes the total for the sheet being left before the next one is
                                ' created. cont is not reset between sheets.
                                insertar_total(libro, tabla.Columns.Count, cont + 1, 1, 7, nombre_hoja)
                                libro.Worksheets(nombre_hoja).select()
                                libro.Worksheets(nombre_hoja).Range("a1").Select()
                            End If
                            nombre_hoja = insertar_centro_operariosCentro(libro, tabla, asunto, centroActual, mostrar_fila_total, cont)
                            ' Remembers the first centre sheet so it can be made active before
                            ' saving.
                            If centro_anterior = "0" Then hoja_dafault = nombre_hoja
                        End If

                        insertar_empleado_operariosCentro(libro, lect, cont, nombre_hoja)

                        'variables para llevar seguimiento de cada fila
                        cont += 1
                        centro_anterior = centroActual

                        'para cada fila las variables de progressbar
                        incrementoPorcentaje = incrementoPorcentaje + porcentaje

                        ' Caps the bar when the rounded shares add up to slightly more than 100.
                        If incrementoPorcentaje > 100 Then
                            loader.loader.Value = 100
                        Else
                            loader.loader.Value = CInt(incrementoPorcentaje)
                        End If
                        loader.loader.Text = loader.loader.Value & "%"
                    Next
                    ' The last sheet gets its total here, since no change of centre follows it.
                    insertar_total(libro, tabla.Columns.Count, cont + 1, 1, 7, nombre_hoja)

                    ' Hoja1 is the workbook's default sheet. It is deleted only after at least one
                    ' centre sheet exists, because a workbook needs one sheet.
                    libro.Worksheets("Hoja1").Delete()'ELIMINA LA PRIMERA HOJA DEFAULT
                    libro.Worksheets(hoja_dafault).select()
                    libro.Worksheets(hoja_dafault).Range("a1").Select()
                    libro.SaveAs(urlInforme + "\" + nombre + ".xlsx")
                    abrirCarpeta(urlInforme)
                    tool.log(_auth_id, "", "Info", "El informe " + nombre + " se ha generado correctamente", "", True)

                    ' Disabling alerts lets Close and Quit run without a save prompt.
                    olibro.DisplayAlerts = False
                    libro.Close()
                    ' Releasing the COM references before Quit lets the Excel process end.
                    ReleaseComObject(libro)
                    libro = Nothing
                    olibro.Quit()
                    ReleaseComObject(olibro)
                    olibro = Nothing

                    'VACIAR ERRORES
                    reader.Close()
                    ' Any Excel process with no window title that was not in the earlier snapshot
                    ' is the hidden instance from this run, and it is killed.
                    For Each proceso As Process In Process.GetProcessesByName("EXCEL")
                        If proceso.MainWindowTitle.Trim() = "" AndAlso Not excelPrevios.Contains(proceso.Id) Then
                            proceso.Kill()
                        End If
                    Next
                Else
                    ' With no rows the workbook is discarded unsaved, using the same release and
                    ' kill sequence.
                    olibro.DisplayAlerts = False
                    libro.Close()
                    ReleaseComObject(libro)
                    libro = Nothing
                    olibro.Quit()
                    ReleaseComObject(olibro)
                    olibro = Nothing

                    'VACIAR ERRORES
                    reader.Close()
                    For Each proceso As Process In Process.GetProcessesByName("EXCEL")
                        If proceso.MainWindowTitle.Trim() = "" AndAlso Not excelPrevios.Contains(proceso.Id) Then
                            proceso.Kill()
                        End If
                    Next
                    MsgBox("No hay datos que mostrar", vbInformation + vbOKOnly)
                End If

                loader.loader.Text = "Completado."
                ' The connection is closed here only on the normal path. The Catch blocks hand the
                ' workbook, Excel and the connection to cerrarRecursosInforme.
                base_datos.cerrarConexion()
                loader.Close()
                respuesta = "0"

            Catch ex As MySqlConnector.MySqlException
                ' MySQL errors pass their error number to err.getError. Other exceptions below
                ' pass 0.
                Me.loader.Close()
                cerrarRecursosInforme(olibro, libro, base_datos)

                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Informe Operarios Centro", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
                respuesta = ex.Message

            Catch ex As Exception
                Me.loader.Close()
                cerrarRecursosInforme(olibro, libro, base_datos)
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Operarios Centro", Nothing, Nothing, 0), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
                respuesta = ex.Message
            End Try
        Else
            ' A cancelled name prompt returns an empty result so the caller shows nothing.
            If nombre = "-1" Then
                respuesta = ""
            Else
                respuesta = "No se ha generado el informe nombre incorrecto"
            End If
        End If
        Return respuesta
    End Function


End Class
