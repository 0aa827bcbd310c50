Imports System.IO
Imports MySqlConnector
Imports System.Runtime.InteropServices
Imports System.Threading.Thread
Imports System.ComponentModel
Imports WinFormAnimation
Imports System.Drawing.Design
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form


#Region "Métodos Opcionales"

    ''' <summary>
    ''' OK starts True and any failed check clears it, but the loops keep going so every bad cell in
    ''' the sheet is coloured in one pass before deciding whether to import or save the marked copy.
    ''' </summary>
    Private Sub Importar_Click(sender As Object, e As EventArgs) Handles Importar.Click

        Dim oExcel As Excel.Application = Nothing
        Dim oBooks As Excel.Workbook = Nothing
        Dim oSheet As Excel.Worksheet = Nothing

        Dim OK As Boolean = True

        Dim eliminar_excel As Boolean = False

        ' Marked copies go here, and the folder is created on first use; the chosen file itself is
        ' never overwritten.
        Dim carpeta_lotes_erroneos As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Nobita\Importaciones Erroneas"

        Dim excel_route As String = ""
        Dim dic_masivo As New Hashtable
        Dim fecha_inicio As String = ""


        OpenFileDialog1.Filter = "Excel files (*.xlsx)|*.xlsx|All files (*.*)|*.*" ' filter.
        OpenFileDialog1.Multiselect = False

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

            excel_route = OpenFileDialog1.FileName

            Try

                oExcel = New Excel.Application
                oExcel.Visible = True 'Para ver trabajar
                oBooks = oExcel.Workbooks.Open(excel_route)
                oSheet = oBooks.Sheets(1)

                ' AA1 must show a date as day/month/year text; the split reorders the three parts
                ' into year-month-day, the order used for the f_picaje literal in
                ' importarDatosExcel.
                If IsDate(oSheet.Range("AA1").Text) Then
                    fecha_inicio = oSheet.Range("AA1").Text
                    fecha_inicio = fecha_inicio.Split("/")(2) & "-" & fecha_inicio.Split("/")(1) & "-" & fecha_inicio.Split("/")(0)
                Else
                    oSheet.Cells(1, "AA").Interior.Color = Color.LightCoral
                    OK = False
                End If


                ' The last header column is found by jumping left from the sheet's final column in
                ' row 5, and the last data row by jumping up column B, so blank cells inside the
                ' range are still visited.
                Dim columnas As Long = oSheet.Cells(5, oSheet.Cells.Columns.Count).End(Excel.XlDirection.xlToLeft).Column
                Dim filas = oSheet.Cells(oSheet.Cells.Rows.Count, "B").End(Excel.XlDirection.xlUp).Row

                ' Employee rows start at row 7 and subject headers at column 6 (F); rows above
                ' hold headings and the AA1 date.
                For i As Long = 7 To filas

                    Dim model_empleado As New Hashtable

                    model_empleado.Add("fecha", fecha_inicio)

                    Dim model_asuntos As New Hashtable
                    ' The header row is checked again for every employee row, so each row gets its
                    ' own subject Hashtable with one key per matched header and a Nothing value.
                    For j As Long = 6 To columnas
                        If Not IsNothing(oSheet.Cells(5, j)) Then

                            Dim texto_mirar = oSheet.Cells(5, j).Text.ToString.ToLower

                            ' Matching is exact after lowercasing the cell, so a list entry with
                            ' capitals never matches; since every match is the same string,
                            ' Distinct and Sort leave it as element 0.
                            Dim lista_filtrada_asuntos = From t In todosAsuntos Where t.Equals(texto_mirar)

                            Dim lista_asuntos() As String = lista_filtrada_asuntos.Select(Function(s) s).Distinct.ToArray
                            Array.Sort(lista_asuntos) ' if you want it ordered

                            If lista_asuntos.Count > 0 Then

                                ' A header repeated in row 5 makes Add throw, which ends the read
                                ' in the outer Catch with no import and no saved copy.
                                model_asuntos.Add(lista_asuntos(0), Nothing)
                            Else
                                oSheet.Cells(5, j).Interior.Color = Color.LightCoral
                                OK = False
                            End If

                        End If

                    Next

                    model_empleado.Add("subasunto", model_asuntos)

                    Dim empleado As String = oSheet.Cells(i, 2).Text.ToString.ToLower

                    Dim lista_filtrada_empleados = From t2 In todosEmpleados Where t2.Equals(empleado)

                    Dim lista_empleados() As String = lista_filtrada_empleados.Select(Function(s) s).Distinct.ToArray
                    Array.Sort(lista_empleados) ' if you want it ordered

                    If lista_empleados.Count > 0 Then

                        ' An employee named in two rows makes this Add throw, with the same
                        ' outcome as a duplicate header.
                        dic_masivo.Add(lista_empleados(0), model_empleado)
                    Else
                        oSheet.Cells(i, 2).Interior.Color = Color.LightCoral
                        OK = False
                    End If


                Next


                ' Only a sheet with no coloured cells reaches the database; a failure there shows
                ' its own message and leaves the file where it is.
                If OK Then
                    Try
                        importarDatosExcel(dic_masivo)
                    Catch ex As Exception
                        MsgBox("Error al importar fichero " & excel_route, MsgBoxStyle.Exclamation)
                    End Try


                Else
                    ' The collected data is discarded and the workbook, now carrying the coloured
                    ' cells, is saved under the name with "_Erroneo" appended.
                    dic_masivo.Clear()


                    If Not System.IO.Directory.Exists(carpeta_lotes_erroneos) Then
                        System.IO.Directory.CreateDirectory(carpeta_lotes_erroneos)
                    End If
                    oBooks.SaveAs(carpeta_lotes_erroneos & "\" & System.IO.Path.GetFileNameWithoutExtension(excel_route) & "_Erroneo.xlsx")
                End If


            Catch ex As Exception
                MsgBox("Fichero no importable. Accede a " & carpeta_lotes_erroneos & " para solucionar los errores marcados e importalo de nuevo.", MsgBoxStyle.Exclamation)
            Finally


                ' Cleanup runs on success and on any exception, closing the workbook before
                ' quitting Excel so no Excel instance is left open.
                If oBooks IsNot Nothing Then
                    oBooks.Close()
                End If
                oBooks = Nothing
                If oExcel IsNot Nothing Then
                    oExcel.Quit()
                End If
                oExcel = Nothing


                If eliminar_excel Then
                    Try
                        eliminarExcel(excel_route)
                    Catch ex As Exception
                        MsgBox("Error al eliminar fichero " & excel_route, MsgBoxStyle.Exclamation)
                    End Try

                End If

            End Try

        End If


    End Sub

    ''' <summary>
    ''' A missing path is ignored rather than raising.
    ''' </summary>
    Private Sub eliminarExcel(ruta As String)
        If System.IO.File.Exists(ruta) Then
            My.Computer.FileSystem.DeleteFile(ruta)
        End If
    End Sub

    ''' <summary>
    ''' For each employee, one historico_picajes row is inserted, its new id is read back, and the
    ''' breakdown rows for that id are sent as one batch; all use the single connection opened here.
    ''' </summary>
    Private Sub importarDatosExcel(datos As Hashtable)

        Dim bbdd As New BBDD

        If Not bbdd.isOpen Then
            bbdd.abrirConexion()
        End If

        For Each empleado As DictionaryEntry In datos

            Dim historico_contrato As String = ""
            Dim cod_empleado As String = ""

            ' Employees whose estado_empleado is not "Alta" are stored by employee code with a
            ' null contract; those in "Alta" are stored by contract history id with a null
            ' employee.
            If empleados_ids(empleado.Key)("estado_empleado") <> "Alta" Then
                historico_contrato = "null"
                cod_empleado = empleados_ids(empleado.Key)("cod_empleado")
            Else
                historico_contrato = empleados_ids(empleado.Key)("id_historico_contrato")
                cod_empleado = "null"
            End If

            Dim asunto As String = asuntos_ids(empleado.Value("subasunto"))("id_subasunto")
            Dim fecha As String = MySqlHelper.EscapeString(CStr(empleado.Value("fecha")))
            ' Values are concatenated into the statement; only the date is escaped, and an empty
            ' subject id becomes NULL.
            Dim scriptSQL As String = "INSERT INTO historico_picajes " _
                & "(id_historico_contrato, id_empleado, revision, id_subasunto, f_picaje, observaciones, " _
                & "id_empleado_creacion, fh_creacion_picaje, is_pdte_revisar) " _
                & "VALUES (" & historico_contrato & ", " & cod_empleado & ", 1, " _
                & IIf(asunto = "", "NULL", asunto) & ", '" & fecha & "', Null, " _
                & _auth_id & ", NOW(), 0);"

            bbdd.manipuladorDatos(scriptSQL)

            Dim picaje As Long = 0

            ' The id is read straight after the insert so it belongs to the row just written.
            picaje = bbdd.ultimo_id("historico_picajes")

            scriptSQL = ""

            For Each hora As DictionaryEntry In empleado.Value("horas")
                ' Hours are parsed with the current culture and any decimal comma is turned into a
                ' point for SQL, so 7,5 is written as 7.5.
                scriptSQL &= " INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (" & CStr(picaje) & ", " & hora.Key & ", " & Double.Parse(hora.Value).ToString.Replace(",", ".") & "); "
            Next


            bbdd.manipuladorDatos(scriptSQL)
        Next
        bbdd.cerrarConexion()

    End Sub


    ''' <summary>
    ''' Bolds every Saturday and Sunday in the calendar's whole range, then the holidays with no
    ''' work centre, then the holidays of one work centre when one can be chosen.
    ''' </summary>
    Private Sub cargarCalendarioFechasNacionales()

        Dim bbdd As New BBDD

        Try


            ' Clearing first keeps repeated calls from piling up dates from an earlier employee or
            ' centre.
            calendario.BoldedDates.Clear()

            Dim weekend As System.DateTime = calendario.MinDate

            While weekend <= calendario.MaxDate ' Loops through the daterange.

                If Weekday(weekend, FirstDayOfWeek.Monday) > 5 Then ' Adds dates that is 6 (Saturday) and 7 (Sunday)
                    calendario.BoldedDates.Add(weekend)
                End If

                weekend = weekend.AddDays(1)

            End While


            If Not bbdd.isOpen Then
                bbdd.abrirConexion()
            End If

            Dim scriptSQL As String = "SELECT fecha FROM festivos_convenio WHERE id_centro_trabajo IS NULL"

            Dim lecturaDatos As MySqlDataReader

            lecturaDatos = bbdd.consulta(scriptSQL)

            While lecturaDatos.Read

                calendario.BoldedDates.Add(DateTime.Parse(lecturaDatos("fecha")))

            End While

            lecturaDatos.Close()

            ' "-1" means no centre could be chosen, and the second query is skipped.
            Dim filtro_bd As String = "-1"

            If empleados.Text = "" Then
                If centro.Text <> "" Then

                    ' The centre text is the name followed by a parenthesised part, and the name
                    ' is taken up to the character before "("; text without "(" makes Substring
                    ' throw, which is logged by the general Catch.
                    Dim pos_1 As Integer = centro.Text.IndexOf("(") - 1
                    Dim centro_trabajo As String = MySqlHelper.EscapeString(centro.Text.Substring(0, pos_1))

                    filtro_bd = IIf(centro.Text = "", "-1", "c.centro_trabajo = '" & centro_trabajo & "'")

                End If
            Else
                ' A selected employee takes precedence, using the centre id stored for that
                ' employee.
                filtro_bd = "c.id_centro_trabajo = " & empleados_ids.Item(empleados.Text)("id_centro_trabajo")
            End If

            If filtro_bd <> "-1" Then

                scriptSQL = "SELECT f.fecha " _
                    & "FROM festivos_convenio AS f " _
                    & "LEFT JOIN centros_trabajo AS c ON c.id_centro_trabajo = f.id_centro_trabajo " _
                    & "WHERE " & filtro_bd

                lecturaDatos = bbdd.consulta(scriptSQL)

                While lecturaDatos.Read

                    calendario.BoldedDates.Add(DateTime.Parse(lecturaDatos("fecha")))

                End While

                lecturaDatos.Close()

            End If

        Catch myex As MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Carga Fechas Nacionales", Nothing, Nothing, myex.Number)
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Carga Fechas Nacionales", Nothing, Nothing, Nothing)
        Finally
            ' The connection is closed whether or not a query failed.
            bbdd.cerrarConexion()
        End Try

    End Sub

#End Region

#Region "Otros métodos"


    ''' <summary>
    ''' When either save button receives focus, focus moves back to the first enabled input: day,
    ''' then employee, then subject on the first tab, or the centre box on the other tab, so tabbing
    ''' past the buttons returns to the form's start.
    ''' </summary>
    Private Sub resetIndex_Enter(sender As Object, e As EventArgs) Handles guardar.Enter, guardar_mult.Enter

        If Me.TabPicaje.SelectedIndex = 0 Then
            If dia.Enabled = False Then

                If empleados.Enabled = False Then

                    asunto.Select()

                Else
                    empleados.Select()
                End If
            Else
                dia.Select()
            End If
        Else
            centro.Select()
        End If

    End Sub

    Private Sub dia_Leave(sender As Object, e As EventArgs) Handles dia.Leave, mes.Leave, ano.Leave
        ' Mono's box can leave a typed number unread (one digit typed where the box had shown the same
        ' text it got): leaving the box takes it, as Windows does, so that ValueChanged runs.
        If IsNumeric(sender.Text) AndAlso sender.Value <> CDec(sender.Text) Then sender.Value = CDec(sender.Text)
    End Sub
#End Region

#Region "Tabs"


    ''' <summary>
    ''' Ctrl+Up adds 0.25 to any hours box; Ctrl+Down subtracts 0.25 only when the value is at least
    ''' 0.25, so 0.1 stays 0.1 and the value never goes negative.
    ''' </summary>
    Private Sub h_noct_KeyUp(sender As Object, e As KeyEventArgs) Handles h_normales.KeyUp, h_extras.KeyUp, h_permNoRet.KeyUp, h_permRet.KeyUp, h_sindicales.KeyUp, h_faltaInjust.KeyUp, h_altaPrev.KeyUp, h_medico.KeyUp, h_compensado.KeyUp, h_vacaciones.KeyUp, h_incapac.KeyUp, h_noct.KeyUp, h_festivos.KeyUp, h_extras_nocturnas.KeyUp, h_extras_mantenimiento.KeyUp, h_extra_fest_mant.KeyUp, h_extra_noct_mant.KeyUp, h_huelga.KeyUp, h_sanciones.KeyUp

        If e.Modifiers = Keys.Control AndAlso e.KeyCode = Keys.Up Then
            'Incrementar

            sender.value = sender.value + 0.25

        ElseIf e.Modifiers = Keys.Control AndAlso e.KeyCode = Keys.Down Then
            'Decrementar
            If sender.value >= 0.25 Then
                sender.value = sender.value - 0.25
            End If
        End If

    End Sub

#End Region

#Region "Administrar Subasuntos"

    ''' <summary>
    ''' The handler is detached and the button disabled while this runs, so repeated clicks cannot
    ''' start a second delete; both are restored at the end.
    ''' </summary>
    Private Sub btn_borrar_subasunto_Click(sender As Object, e As EventArgs) Handles btn_borrar_subasunto.Click

        RemoveHandler btn_borrar_subasunto.Click, AddressOf btn_borrar_subasunto_Click
        btn_borrar_subasunto.Enabled = False

        Dim bbdd As New BBDD

        Dim total As String = ""

        ' AsuntoSel holds the "subject-subsubject" key set by lista_subasuntos_Click.
        Dim id_subasunto = asuntos_ids(AsuntoSel)("id_subasunto")

        Try

            If Not bbdd.isOpen Then
                bbdd.abrirConexion()
            End If

            ' Uses are counted in historico_picajes and historico_tareas and summed; if no rows
            ' exist, SUM gives NULL, which the & "" turns into an empty string. If both counts are
            ' equal, UNION keeps only one row, but the sum is still above zero, so the in-use test
            ' holds.
            Dim scriptSQL As String = "SELECT
	                                    SUM(s.total) AS total
                                    FROM(
                                    Select 
		                                    COUNT(h.id_hist_picaje) As total
                                    FROM historico_picajes AS h
                                    WHERE h.id_subasunto = " & id_subasunto & "
                                    GROUP BY h.id_subasunto
                                    UNION 
                                    Select 
		                                    COUNT(h.id_historico_tarea) As total
                                    FROM historico_tareas AS h
                                    WHERE h.id_subasunto = " & id_subasunto & "
                                    GROUP BY h.id_subasunto) AS s"

            Dim lector As MySqlDataReader
            lector = bbdd.consulta(scriptSQL)
            While lector.Read()
                total = lector("total") & ""
            End While

            lector.Close()

        Catch myex As MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Borrar Subasunto Total", Nothing, Nothing, myex.Number)
            total = "-1"
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Borrar Subasunto Total", Nothing, Nothing, Nothing)
            total = "-1"
        End Try

        ' An empty total, which covers no rows, counts as zero uses. A failed query leaves -1, so
        ' nothing is deleted.
        If total = "" Then total = "0"

        If Integer.Parse(total) = 0 Then

            ' Subsubject "0" is the base entry and is never deleted.
            If subasunto.Text <> "0" Then
                Dim scriptSQL As String = "DELETE FROM subasuntos WHERE id_subasunto = " & id_subasunto

                Try

                    bbdd.manipuladorDatos(scriptSQL)

                    todosAsuntos.RemoveAt(todosAsuntos.IndexOf(asuntos_ids((asunto.Text & "-" & subasunto.Text))("subasunto")))
                    asuntos_ids.Remove(asunto.Text & "-" & subasunto.Text)

                    lista_asuntos.Items.Clear()
                    lista_asuntos.Items.AddRange(todosAsuntos.ToArray)

                    cargarInformacionExtra(asuntos_ids(asunto.Text)("id_subasunto"), asunto.Text)

                    subasunto.Text = "0"

                    MsgBox("Subasunto eliminado correctamente.")
                    tool.log(_auth_id, "", "Info", "Subasunto" & id_subasunto & " eliminado correctamente", "", True)

                Catch myex As MySqlException
                    err.getError(_auth_id, Nothing, "MySqlException", myex.Message, "Borrar Subasunto", Nothing, Nothing, myex.Number)
                Catch ex As Exception
                    err.getError(_auth_id, Nothing, "Exception", ex.Message, "Borrar Subasunto", Nothing, Nothing, Nothing)
                End Try
            Else
                MsgBox("No se puede eliminar este subasunto porque es el base.", vbCritical)
            End If

        Else
            MsgBox("No se puede eliminar este subasunto porque esta en uso.", vbCritical)
        End If


        ' The same connection serves the count and the delete, and is closed only here.
        bbdd.cerrarConexion()
        btn_borrar_subasunto.Enabled = True
        AddHandler btn_borrar_subasunto.Click, AddressOf btn_borrar_subasunto_Click
    End Sub

    ''' <summary>
    ''' Clicking the box makes it editable and opens the list of subsubjects to pick from.
    ''' </summary>
    Private Sub subasunto_Click(sender As Object, e As EventArgs) Handles subasunto.Click
        subasunto.ReadOnly = False
        lista_subasuntos.Show()
    End Sub

    Private Sub lista_subasuntos_Click(sender As Object, e As EventArgs) Handles lista_subasuntos.Click

        lista_subasuntos.Hide()
        ' With nothing selected, the first item is used.
        If lista_subasuntos.SelectedItem = Nothing Then
            lista_subasuntos.SelectedIndex = 0
        End If

        subasunto.Text = lista_subasuntos.SelectedItem.ToString()

        ' The composed key is what btn_borrar_subasunto_Click uses to find the subsubject's id.
        AsuntoSel = asunto.Text & "-" & lista_subasuntos.SelectedItem.ToString()

    End Sub

#End Region

End Class
