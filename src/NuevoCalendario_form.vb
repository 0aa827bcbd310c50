Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports MySqlConnector

''' <summary>
''' Builds a work-centre calendar from two parts and saves them together: holiday dates shown bold
''' on new_calendario, and hour rules in grid_horas_convenio. Load and recargarVista set the visible
''' date range, draw the holidays that have no centre, and fill lista_calendarios and cc_ids. A
''' centre chosen by typing, from lista_centros, from lista_calendarios or through clonar then loads
''' that centre's dates and hour rows. Clicking a day toggles it in both BoldedDates and
''' listaFechas, and insertarBBDD later rewrites the centre's rows from listaFechas and the grid
''' inside one transaction. The grid's two date columns are edited through one shared DateTimePicker
''' that is moved over whichever date cell is clicked.
''' </summary>
Public Class NuevoCalendario_form
    ''' <summary>
    ''' Company id that cargarCalendarios concatenates into its SQL and that Centros receives; Load
    ''' reads it, so it has to be set before the form is shown.
    ''' </summary>
    Public _id_empresa As String
    Private todosCentros As New List(Of String)
    ''' <summary>
    ''' Maps a centre's text, exactly as it stands in centro.Text, to the id that insertarBBDD uses
    ''' in its DELETE and INSERT statements.
    ''' </summary>
    Private centros_c_ids As New Hashtable
    ''' <summary>
    ''' Shared lookup filled by both combo loaders: a grouping name maps to itself, and a day
    ''' description maps to its id_tipo_dia. Keys are added only if absent, so if a grouping equals
    ''' a description, the first value stored is kept.
    ''' </summary>
    Private horas As New Hashtable
    Private cent As Centros
    ''' <summary>
    ''' Dates to be saved, as short date strings; mouse clicks add and remove them, and after a
    ''' centre loads this name is pointed at festivosConvenio.
    ''' </summary>
    Private listaFechas As New List(Of String)
    ''' <summary>
    ''' Centre dates collected by cargarFechas as short date strings; rows are appended here and
    ''' never replaced.
    ''' </summary>
    Private festivosConvenio As New List(Of String)
    ''' <summary>
    ''' The single picker reused for every f_ini/f_fin cell; it lives inside the grid's Controls, so
    ''' its Location is in grid coordinates.
    ''' </summary>
    Private dpt As New DateTimePicker
    Dim _rectangle As Rectangle = New Rectangle()
    ''' <summary>
    ''' Key is "Cal_" plus the centre display text from cargarCalendarios; the value is a Hashtable
    ''' with id_centro_trabajo and centro_trabajo.
    ''' </summary>
    Public cc_ids As New Hashtable
    ''' <summary>
    ''' Index that lista_calendarios_SelectedIndexChanged last handled; starting at -1 makes the
    ''' first real selection always load.
    ''' </summary>
    Private listaCalendarios_selectedItem As Integer = -1
    Public t As Threading.Thread
    Public _auth_id As String
    Private err As New ControlErrores
    Private ReadOnly tool As New Tools


#Region "Formulario"
    ''' <summary>
    ''' Loading errors are shown in a message box but do not stop the form; BringToFront and
    ''' cerrarLoad come after the Try, so they run in both cases.
    ''' </summary>
    Private Sub NuevoCalendario_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        cent = New Centros(_id_empresa, _auth_id)

        Dim mindate As DateTime
        Dim maxdate As DateTime

        Dim date_actual = DateTime.Today
        lista_centros.Visible = False

        clonar.Hide()

        ' For a current year Y the range runs from 1 December of Y-1 to 31 January of Y+1. MaxDate
        ' is assigned before MinDate here and in every other range change, so each new bound stays
        ' on the correct side of the other.
        maxdate = New DateTime(date_actual.Year + 1, 1, 31, 0, 0, 0, 0)
        mindate = New DateTime(date_actual.Year - 1, 12, 1, 0, 0, 0, 0)

        new_calendario.MaxDate = maxdate
        new_calendario.MinDate = mindate

        grid_horas_convenio.ColumnHeadersDefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        grid_horas_convenio.ColumnHeadersDefaultCellStyle.Font = New Font(grid_horas_convenio.Font.FontFamily, 7, FontStyle.Bold)

        Try
            todosCentros = cent.getCentros()
            centros_c_ids = cent.getCIds()

            cargarFestivosNacionales()
            cargarCalendarios()


        Catch sql_ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", sql_ex.Message, "Carga Calendarios", Nothing, Nothing, sql_ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Calendarios", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try


        BringToFront()
        tool.cerrarLoad()

    End Sub
    ''' <summary>
    ''' Holidays with a null centre are only made bold; they are not added to listaFechas, so
    ''' insertarBBDD does not write them for the centre.
    ''' </summary>
    Private Sub cargarFestivosNacionales()
        Dim BBDD As New BBDD

        If Not BBDD.isOpen() Then
            BBDD.abrirConexion()
        End If

        Dim reader = BBDD.consulta("SELECT fecha FROM festivos_convenio WHERE id_centro_trabajo IS NULL")

        While reader.Read()
            new_calendario.BoldedDates.Add(DateTime.Parse(reader("fecha")))
        End While

        HighlightDates()
        reader.Close()
        BBDD.cerrarConexion()
    End Sub


    ''' <summary>
    ''' Draws a fixed 24x15 rectangle at (2,2) straight onto the control surface; its position does
    ''' not depend on any date.
    ''' </summary>
    Private Sub HighlightDates()
        Using g As Graphics = new_calendario.CreateGraphics(), p As New Pen(Brushes.Blue, 2)
            g.DrawRectangle(p, 2, 2, 24, 15)
        End Using
    End Sub

    ''' <summary>
    ''' Returns the distinct groupings used as the list for a row's column 1 combo, and records each
    ''' one in horas mapped to itself. RowsAdded calls this for every new row, so each row runs its
    ''' own query.
    ''' </summary>
    Private Function getPosiblesHoras() As DataTable

        Dim BBDD As New BBDD

        Dim consulta = "SELECT DISTINCT " &
        "tipo_agrupacion AS agrupacion " &
        "FROM agrupacion_tipos_horas"

        Dim con = BBDD.conectionString
        Dim da As New MySqlDataAdapter
        Dim bs As New BindingSource

        da = New MySqlDataAdapter(consulta, con)

        Dim cb As New MySqlCommandBuilder(da)
        ' Fill is given an adapter built from the connection string, so it opens and closes its
        ' own connection; closing BBDD first does not affect it.
        BBDD.cerrarConexion()
        Dim dt As New DataTable
        dt.Locale = System.Globalization.CultureInfo.InvariantCulture
        da.Fill(dt)

        For Each r As DataRow In dt.Rows

            If Not horas.ContainsKey(r.Item("agrupacion").ToString) Then
                horas.Add(r.Item("agrupacion").ToString, r.Item("agrupacion").ToString)
            End If

        Next
        Return dt
    End Function

    ''' <summary>
    ''' Returns id/description pairs for the column 0 combo and records description→id in horas,
    ''' which lets insertarBBDD turn a description loaded by cargarHoras back into an id.
    ''' </summary>
    Private Function getPosiblesDias() As DataTable

        Dim BBDD As New BBDD

        Dim consulta = "SELECT id_tipo_dia, descripcion AS tipo_dia FROM tipos_dia"

        Dim con = BBDD.conectionString
        Dim da As New MySqlDataAdapter
        Dim bs As New BindingSource

        da = New MySqlDataAdapter(consulta, con)

        Dim cb As New MySqlCommandBuilder(da)
        BBDD.cerrarConexion()
        Dim dt As New DataTable
        dt.Locale = System.Globalization.CultureInfo.InvariantCulture
        da.Fill(dt)

        For Each r As DataRow In dt.Rows

            If Not horas.ContainsKey(r.Item("tipo_dia").ToString) Then
                horas.Add(r.Item("tipo_dia").ToString, r.Item("id_tipo_dia").ToString)
            End If

        Next
        Return dt
    End Function


    ''' <summary>
    ''' Toggles the clicked day, compared on its short date string so any time part is ignored.
    ''' Clicking a plain day adds it to BoldedDates and listaFechas; clicking it again removes it
    ''' from both. A bold national holiday that is not in listaFechas is only un-bolded.
    ''' </summary>
    Private Sub new_calendario_MouseClick(sender As Object, e As MouseEventArgs) Handles new_calendario.MouseClick
        If (e.Button = MouseButtons.Left) Then
            ' Clear out all previous selections (so only one day is selected at a time).
            ' add selection
            If Not (new_calendario.BoldedDates.Contains(CDate(new_calendario.SelectionStart.ToShortDateString()))) Then
                new_calendario.BoldedDates.Add(DateTime.Parse(new_calendario.SelectionStart.ToShortDateString))
                listaFechas.Add(new_calendario.SelectionStart.ToShortDateString())
            Else
                new_calendario.BoldedDates.Remove(DateTime.Parse(new_calendario.SelectionStart.ToShortDateString))
                listaFechas.Remove(new_calendario.SelectionStart.ToShortDateString())
            End If

            new_calendario.SelectionRanges.Clear()
        End If

    End Sub


    Private Sub centro_TextChanged(sender As Object, e As EventArgs) Handles centro.TextChanged
        If sender.Text.ToString().Count > 0 Then
            Dim buscar As String() = centro.Text.ToLower.Split(" ")
            lista_centros.Items.Clear()
            Dim str = todosCentros.ToArray
            For Each cb As String In buscar
                If cb <> "" Then str = str.Where(Function(s) s.ToLower.Contains(cb)).Select(Function(s) s).ToArray
            Next

            ' One match is selected and loaded at once. Zero matches removes the last typed
            ' character, which raises this handler again with the shorter text, until something
            ' matches or the box is empty. More than one match shows the list.
            If str.Count = 1 Then
                lista_centros.Items.AddRange(str)
                lista_centros.SetSelected(0, True)
                lista_centros_Click(sender, e)
                lista_centros.Hide()
            ElseIf str.Count = 0 Then
                centro.Text = centro.Text.Remove(centro.Text.Length - 1)
                centro.Select(centro.Text.Length, 0)
            Else
                lista_centros.Items.AddRange(str)
                lista_centros.Show()
                lista_centros.BringToFront()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Takes the text after the first space of the list entry: "12 Centro Norte" gives startIndex 3
    ''' and length 15-3=12, which is "Centro Norte". An entry with no space gives IndexOf -1, so
    ''' startIndex 0 and the whole entry is used.
    ''' </summary>
    Private Sub lista_centros_Click(sender As Object, e As EventArgs) Handles lista_centros.Click
        If lista_centros.SelectedIndex >= 0 Then
            Dim startIndex As Integer = lista_centros.SelectedItem.ToString.IndexOf(" ") + 1
            Dim endIndex As Integer = lista_centros.SelectedItem.ToString.Length - startIndex
            Dim centro_separado As String = lista_centros.SelectedItem.ToString.Substring(startIndex, endIndex)
            centro.Text = centro_separado
            lista_centros.Items.Clear()
            lista_centros.Hide()
        Else
            Exit Sub
        End If

        grid_horas_convenio.DataSource = Nothing
        grid_horas_convenio.Rows.Clear()

        listaFechas.Clear()
        new_calendario.BoldedDates.Clear()

        Dim date_actual = DateTime.Today
        ' Narrows the range to 1 January to 31 December of the current year while a centre is
        ' being edited; recargarVista and a list selection restore the wider range.
        Dim newMaxDate = New DateTime(date_actual.Year, 12, 31, 0, 0, 0, 0)
        new_calendario.MaxDate = newMaxDate
        Dim newMinDate = New DateTime(date_actual.Year, 1, 1, 0, 0, 0, 0)
        new_calendario.MinDate = newMinDate

        grid_horas_convenio.ColumnHeadersDefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        grid_horas_convenio.ColumnHeadersDefaultCellStyle.Font = New Font(grid_horas_convenio.Font.FontFamily, 7, FontStyle.Bold)

        cargarFestivosNacionales()
        ' The key "Cal_" & centro.Text has to match a key built in cargarCalendarios, which
        ' includes the company in parentheses.
        cargarFechas(cc_ids("Cal_" & centro.Text())("id_centro_trabajo"))


        ' After this, listaFechas and festivosConvenio are the same list: clicks change both, and
        ' the listaFechas.Clear() at the start of the next load empties festivosConvenio before
        ' cargarFechas refills it.
        listaFechas = festivosConvenio

        ' The handler is detached so that showing the full name does not run the search again. The
        ' new text equals the key suffix, so the lookup on the following line builds the same key.
        RemoveHandler centro.TextChanged, AddressOf centro_TextChanged
        centro.Text = cc_ids("Cal_" & centro.Text())("centro_trabajo")
        AddHandler centro.TextChanged, AddressOf centro_TextChanged

        lista_centros.Hide()

        cargarHoras(cc_ids("Cal_" & centro.Text())("id_centro_trabajo"))

    End Sub

    ''' <summary>
    ''' Enter picks the first entry when none is selected and extracts the name the same way as the
    ''' click handler. Loading is left to centro_TextChanged, which this assignment raises.
    ''' </summary>
    Private Sub lista_centros_KeyUp(sender As Object, e As KeyEventArgs) Handles lista_centros.KeyUp
        If e.KeyCode = Keys.Enter Then
            If lista_centros.SelectedItem = Nothing Then
                lista_centros.SelectedIndex = 0
            End If

            Dim startIndex As Integer = lista_centros.SelectedItem.ToString.IndexOf(" ") + 1
            Dim endIndex As Integer = lista_centros.SelectedItem.ToString.Length - startIndex
            Dim centro_separado As String = lista_centros.SelectedItem.ToString.Substring(startIndex, endIndex)
            centro.Text = centro_separado
            lista_centros.Hide()
        End If
    End Sub


    ''' <summary>
    ''' Detaching the handler and disabling the button prevent a second save from starting while
    ''' this one runs; both are restored at the end on every path.
    ''' </summary>
    Private Sub guardar_calendario_Click(sender As Object, e As EventArgs) Handles guardar_calendario.Click

        RemoveHandler guardar_calendario.Click, AddressOf guardar_calendario_Click
        guardar_calendario.Enabled = False
        If centro.Text <> "" Then

            If grid_horas_convenio.Rows.Count > 0 Then
                Dim todos_completos As Boolean = True
                ' The last row, the new-row placeholder, and the last column are skipped, and
                ' column 4 is exempt. With the six columns that cargarHoras fills, this requires
                ' columns 0 to 3 and leaves both date columns optional.
                For i As Integer = 0 To grid_horas_convenio.Rows.Count - 2
                    For ii As Integer = 0 To grid_horas_convenio.Rows(i).Cells.Count - 2
                        If ii <> 4 Then
                            If grid_horas_convenio.Rows(i).Cells(ii).Value = Nothing Then
                                todos_completos = False
                            End If

                        End If
                    Next
                Next

                If todos_completos Then
                    insertarBBDD()
                    recargarVista()
                Else
                    MsgBox("Falta por rellenar algunas celdas que definen las horas del calendario.", MsgBoxStyle.Exclamation)
                End If


            Else
                MsgBox("Falta por definir las horas del calendario.", MsgBoxStyle.Exclamation)
            End If

        Else
            MsgBox("Falta el centro al que asociar calendario.", MsgBoxStyle.Exclamation)
        End If
        AddHandler guardar_calendario.Click, AddressOf guardar_calendario_Click
        guardar_calendario.Enabled = True
    End Sub
    Private Sub cancel_calendario_Click(sender As Object, e As EventArgs) Handles cancel_calendario.Click
        recargarVista()
    End Sub

    ''' <summary>
    ''' Resets the editor the same way Load does. cc_ids is cleared first because cargarCalendarios
    ''' uses Hashtable.Add, which throws on a key it already holds.
    ''' </summary>
    Private Sub recargarVista()

        grid_horas_convenio.DataSource = Nothing
        grid_horas_convenio.Rows.Clear()
        listaFechas.Clear()
        lista_calendarios.Items.Clear()
        new_calendario.BoldedDates.Clear()
        cc_ids.Clear()

        Dim mindate As DateTime
        Dim maxdate As DateTime

        Dim date_actual = DateTime.Today
        lista_centros.Visible = False


        maxdate = New DateTime(date_actual.Year + 1, 1, 31, 0, 0, 0, 0)
        mindate = New DateTime(date_actual.Year - 1, 12, 1, 0, 0, 0, 0)

        new_calendario.MaxDate = maxdate
        new_calendario.MinDate = mindate

        grid_horas_convenio.ColumnHeadersDefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        grid_horas_convenio.ColumnHeadersDefaultCellStyle.Font = New Font(grid_horas_convenio.Font.FontFamily, 7, FontStyle.Bold)

        cargarFestivosNacionales()
        cargarCalendarios()
    End Sub

    ''' <summary>
    ''' Replaces everything stored for the centre: both DELETEs and all INSERTs share BBDD.myTrans,
    ''' and the Commit comes only after every row has been written. The progress window takes the
    ''' row loop up to 60% and then steps to 100%.
    ''' </summary>
    Private Sub insertarBBDD()

        Dim BBDD As New BBDD

        Dim ventanaCarga As ventanaLoad = Nothing
        Try

            ventanaCarga = New ventanaLoad()

            ventanaCarga.loader.Style = ProgressBarStyle.Blocks
            ventanaCarga.Show()
            ventanaCarga.BringToFront()
            ventanaCarga.loader.Text = "Preparando..."

            Dim progresCounter = 0

            If Not BBDD.isOpen Then
                BBDD.abrirConexion()
            End If

            BBDD.myTrans = BBDD.conexion.BeginTransaction

            Dim sql = "DELETE FROM festivos_convenio WHERE id_centro_trabajo = " & centros_c_ids(centro.Text)
            BBDD.manipuladorDatos(sql)

            sql = "DELETE FROM horas_convenio WHERE id_centro_trabajo = " & centros_c_ids(centro.Text)
            BBDD.manipuladorDatos(sql)

            For Each fecha As String In listaFechas

                ' Reorders a dd/MM/yyyy short date into yyyy-MM-dd for MySQL. This relies on the
                ' current culture's short date using "/" with the day first.
                Dim fecha_convertida = fecha.Split("/")(2) & "-" & fecha.Split("/")(1) & "-" & fecha.Split("/")(0)

                ejecutarComando(BBDD, "INSERT INTO festivos_convenio (fecha, id_centro_trabajo) VALUES (@fecha, @id_centro_trabajo)",
                                New MySqlParameter("@fecha", fecha_convertida),
                                New MySqlParameter("@id_centro_trabajo", centros_c_ids(centro.Text)))
            Next

            Dim hayHoras As Boolean = False

            ' Share of the first 60% for each grid row. progresCounter is an Integer, so each sum
            ' is rounded: 8 rows give frac 7.5, then 8, 16, 24 and so on. The loop skips the
            ' placeholder row, so the counter stays below 60.
            Dim frac = Math.Round(60 / grid_horas_convenio.Rows.Count, 2, MidpointRounding.AwayFromZero)

            For i As Integer = 0 To grid_horas_convenio.Rows.Count - 2

                Dim f_ini As Object = DBNull.Value
                Dim f_fin As Object = DBNull.Value

                ' An empty string compares equal to Nothing in VB, so a cleared date cell becomes
                ' DBNull and is stored as NULL.
                If grid_horas_convenio.Rows(i).Cells(4).Value <> Nothing Then
                    f_ini = CStr(grid_horas_convenio.Rows(i).Cells(4).Value.split("/")(2) & "-" & grid_horas_convenio.Rows(i).Cells(4).Value.split("/")(1) & "-" & grid_horas_convenio.Rows(i).Cells(4).Value.split("/")(0))
                Else
                    f_ini = DBNull.Value
                End If


                If grid_horas_convenio.Rows(i).Cells(5).Value <> Nothing Then
                    f_fin = CStr(grid_horas_convenio.Rows(i).Cells(5).Value.split("/")(2) & "-" & grid_horas_convenio.Rows(i).Cells(5).Value.split("/")(1) & "-" & grid_horas_convenio.Rows(i).Cells(5).Value.split("/")(0))
                Else
                    f_fin = DBNull.Value
                End If

                Dim ttipo_dia = ""
                Dim tipo_dia = ""

                ttipo_dia = horas(grid_horas_convenio.Rows(i).Cells(1).Value)

                ' A day picked in the combo holds its id, because the ValueMember is id_tipo_dia.
                ' A row loaded by cargarHoras holds the description instead, which horas maps back
                ' to the id.
                If IsNumeric(grid_horas_convenio.Rows(i).Cells(0).Value) Then
                    tipo_dia = grid_horas_convenio.Rows(i).Cells(0).Value
                Else
                    tipo_dia = horas(grid_horas_convenio.Rows(i).Cells(0).Value)
                End If

                ' Accepts either a comma or a point as decimal separator: "7,5" becomes "7.5" and
                ' parses to 7.5 whatever the UI culture is.
                Dim hora_max_sql = Double.Parse(grid_horas_convenio.Rows(i).Cells(2).Value.ToString.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)
                Dim hora_min_sql = Double.Parse(grid_horas_convenio.Rows(i).Cells(3).Value.ToString.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)

                ejecutarComando(BBDD, "INSERT INTO horas_convenio (id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_max, hora_min, f_ini, f_fin) VALUES (@id_centro_trabajo, @id_tipo_dia, @tipo_agrupacion, @hora_max, @hora_min, @f_ini, @f_fin)",
                                New MySqlParameter("@id_centro_trabajo", centros_c_ids(centro.Text)),
                                New MySqlParameter("@id_tipo_dia", tipo_dia),
                                New MySqlParameter("@tipo_agrupacion", ttipo_dia),
                                New MySqlParameter("@hora_max", hora_max_sql),
                                New MySqlParameter("@hora_min", hora_min_sql),
                                New MySqlParameter("@f_ini", f_ini),
                                New MySqlParameter("@f_fin", f_fin))
                hayHoras = True

                progresCounter = progresCounter + frac
                If progresCounter > 60 Then
                    ventanaCarga.loader.Value = 60
                Else
                    ventanaCarga.loader.Value = progresCounter
                End If

                ventanaCarga.loader.Text = ventanaCarga.loader.Value & "%"

            Next

            If hayHoras Then

                Dim x As Boolean = True


                ' Steps the bar by 5 until it passes 100, then pins it at 100; from 56 it shows
                ' 61, 66 … 96, then 101 sets 100 and ends the loop.
                While x = True

                    progresCounter = progresCounter + 5
                    If progresCounter > 100 Then
                        ventanaCarga.loader.Value = 100
                        x = False
                    Else
                        ventanaCarga.loader.Value = progresCounter
                    End If

                    ventanaCarga.loader.Text = ventanaCarga.loader.Value & "%"

                End While


            End If

            ventanaCarga.loader.Text = "Completado."
            ventanaCarga.Close()

            BBDD.myTrans.Commit()
            tool.log(_auth_id, "", "info", "Calendario " & centro.Text & " creado correctamente", "", True)

            BBDD.cerrarConexion()
        Catch sql_ex As MySqlException
            If ventanaCarga IsNot Nothing Then ventanaCarga.Close()
            BBDD.cerrarConexion()
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", sql_ex.Message, "Guardar Calendario", Nothing, Nothing, sql_ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            ' In this branch the open transaction is rolled back before the connection closes, so
            ' none of the deletes or inserts are kept.
            BBDD.myTrans.Rollback()
            If ventanaCarga IsNot Nothing Then ventanaCarga.Close()
            BBDD.cerrarConexion()
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Guardar Calendario", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Runs one parameterised statement on BBDD's open connection within BBDD.myTrans, so
    ''' BeginTransaction must already have been called.
    ''' </summary>
    Private Sub ejecutarComando(BBDD As BBDD, sql As String, ParamArray parametros() As MySqlParameter)
        Using cmd As New MySqlCommand(sql, BBDD.conexion, BBDD.myTrans)
            cmd.Parameters.AddRange(parametros)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Each row gets its own DataTables for its two combo cells; column 0 stores id_tipo_dia and
    ''' column 1 stores the grouping text. Because this runs for every row added, the picker's
    ''' TextChanged and KeyPress handlers are subscribed again each time.
    ''' </summary>
    Private Sub grid_horas_convenio_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grid_horas_convenio.RowsAdded

        Dim horas As DataGridViewComboBoxCell = grid_horas_convenio.Rows(e.RowIndex).Cells(1)
        horas.DataSource = getPosiblesHoras()
        horas.DisplayMember = "agrupacion"
        horas.ValueMember = "agrupacion"

        Dim dias As DataGridViewComboBoxCell = grid_horas_convenio.Rows(e.RowIndex).Cells(0)
        dias.DataSource = getPosiblesDias()
        dias.DisplayMember = "tipo_dia"
        dias.ValueMember = "id_tipo_dia"


        grid_horas_convenio.Controls.Add(dpt)
        dpt.Visible = False
        dpt.Format = DateTimePickerFormat.Custom

        AddHandler dpt.TextChanged, AddressOf dpt_TextChanged
        AddHandler dpt.KeyPress, AddressOf dpt_KeyPress
    End Sub

    Private Sub grid_horas_convenio_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles grid_horas_convenio.RowEnter
        ' Mono adds the new row without raising RowsAdded, so its combo cells get their lists here.
        If CType(grid_horas_convenio.Rows(e.RowIndex).Cells(0), DataGridViewComboBoxCell).DataSource Is Nothing Then grid_horas_convenio_RowsAdded(sender, New DataGridViewRowsAddedEventArgs(e.RowIndex, 1))
    End Sub


    ''' <summary>
    ''' Moves the shared picker over the clicked f_ini or f_fin cell, using the cell's display
    ''' rectangle in grid coordinates; clicks on other columns leave it as it is.
    ''' </summary>
    Private Sub grid_horas_convenio_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_horas_convenio.CellClick

        If e.ColumnIndex >= 0 Then
            Dim name As String = grid_horas_convenio.Columns(e.ColumnIndex).Name
            Select Case name
                Case "f_ini"
                    _rectangle = grid_horas_convenio.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
                    dpt.Size = New Size(_rectangle.Width, _rectangle.Height)
                    dpt.Location = New Point(_rectangle.X, _rectangle.Y)
                    dpt.Visible = True
                Case "f_fin"
                    _rectangle = grid_horas_convenio.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
                    dpt.Size = New Size(_rectangle.Width, _rectangle.Height)
                    dpt.Location = New Point(_rectangle.X, _rectangle.Y)
                    dpt.Visible = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Escape (27) and Backspace (8) match the Keys values of their characters. A picker cannot
    ''' show an empty date, so this is how a date cell is cleared; insertarBBDD later stores it as
    ''' NULL.
    ''' </summary>
    Private Sub dpt_KeyPress(sender As Object, e As KeyPressEventArgs)

        If Convert.ToInt32(e.KeyChar) = Keys.Escape Or Convert.ToInt32(e.KeyChar) = Keys.Back Then
            dpt.Hide()
            grid_horas_convenio.CurrentCell.Value = ""
        End If

    End Sub
    ''' <summary>
    ''' Copies the picker text into the current cell on every change; insertarBBDD splits that text
    ''' on "/", so it must have day, month and year in that order.
    ''' </summary>
    Private Sub dpt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        grid_horas_convenio.CurrentCell.Value = dpt.Text.ToString()
    End Sub
    ''' <summary>
    ''' The picker was placed using the old cell rectangle, so it is hidden whenever that rectangle
    ''' may have moved.
    ''' </summary>
    Private Sub grid_horas_convenio_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles grid_horas_convenio.ColumnWidthChanged
        dpt.Visible = False
    End Sub


    Private Sub grid_horas_convenio_Scroll(sender As Object, e As ScrollEventArgs) Handles grid_horas_convenio.Scroll
        dpt.Visible = False
    End Sub

    ''' <summary>
    ''' Lists the company's centres whose delegation is linked to the _auth_id employee. DISTINCT
    ''' with the LEFT JOINs lists each centre once, including centres with no hour rows yet.
    ''' </summary>
    Private Sub cargarCalendarios()
        Dim BBDD As New BBDD
        If Not BBDD.isOpen() Then
            BBDD.abrirConexion()
        End If

        Dim reader = BBDD.consulta("SELECT DISTINCT 
	c.id_centro_trabajo, 
	CONCAT(c.centro_trabajo, ' (', e.empresa, ')') AS centro_trabajo
FROM centros_trabajo AS c 
LEFT JOIN horas_convenio AS h ON h.id_centro_trabajo = c.id_centro_trabajo
LEFT JOIN empresas AS e On e.cod_empresa = c.cod_empresa WHERE e.id_empresa = " & _id_empresa & " AND c.id_delegacion IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & ")")

        While reader.Read()

            Dim calendarioActualName = "Cal_" & reader("centro_trabajo") & ""

            Dim calActual As New Hashtable
            lista_calendarios.Items.Add(calendarioActualName)
            calActual.Add("id_centro_trabajo", reader("id_centro_trabajo"))
            calActual.Add("centro_trabajo", reader("centro_trabajo"))
            cc_ids.Add(calendarioActualName, calActual)

        End While
        reader.Close()
        BBDD.cerrarConexion()

    End Sub

    ''' <summary>
    ''' Loads the selected calendar's dates and hours into the editor. The grid is not cleared
    ''' first, so the loaded rows are added after any rows already there, and setting centro.Text
    ''' with its handler attached runs the centre search.
    ''' </summary>
    Private Sub clonar_Click(sender As Object, e As EventArgs) Handles clonar.Click
        If lista_calendarios.SelectedIndex >= 0 Then

            new_calendario.BoldedDates.Clear()
            cargarFechas(cc_ids(lista_calendarios.SelectedItem)("id_centro_trabajo"))

            centro.Text = cc_ids(lista_calendarios.SelectedItem)("centro_trabajo")
            lista_centros.Hide()
            cargarHoras(cc_ids(lista_calendarios.SelectedItem)("id_centro_trabajo"))

        Else
            MsgBox("Debes seleccionar un calendario de la lista", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Loads the centre's own dates when the calendar list has items and either an item is selected
    ''' or an id is given; otherwise it loads the dates with a null centre. Each date is made bold
    ''' and also appended to festivosConvenio.
    ''' </summary>
    Sub cargarFechas(id_centro As String)
        Dim BBDD As New BBDD
        Try
            If Not BBDD.isOpen Then
                BBDD.abrirConexion()
            End If

            Dim reader As MySqlDataReader
            If lista_calendarios.Items.Count > 0 Then
                If lista_calendarios.SelectedItem <> Nothing OrElse Not String.IsNullOrEmpty(id_centro) Then
                    reader = BBDD.consulta("SELECT f.fecha FROM festivos_convenio AS f WHERE f.id_centro_trabajo = " & id_centro)
                Else
                    reader = BBDD.consulta("SELECT f.fecha FROM festivos_convenio AS f WHERE f.id_centro_trabajo IS NULL")
                End If
            Else
                reader = BBDD.consulta("SELECT f.fecha FROM festivos_convenio AS f WHERE f.id_centro_trabajo IS NULL")
            End If


            While reader.Read()
                new_calendario.BoldedDates.Add(DateTime.Parse(reader("fecha")))
                festivosConvenio.Add(DateTime.Parse(reader("fecha")).ToShortDateString)
            End While
            reader.Close()
            BBDD.cerrarConexion()
        Catch sql_ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", sql_ex.Message, "Carga Fechas Calendario", Nothing, Nothing, sql_ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Fechas Calendario", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Rows are buffered and the reader is closed before Rows.Add, because each Add raises
    ''' RowsAdded, which runs its own combo queries. Concatenating each value with "" turns NULL
    ''' columns into "".
    ''' </summary>
    Private Sub cargarHoras(id_centro As String)
        Dim BBDD As New BBDD
        Try
            Dim reader As MySqlDataReader
            If Not BBDD.isOpen Then
                BBDD.abrirConexion()
            End If

            Dim sql = "SELECT td.descripcion AS tipo_dia, h.tipo_agrupacion AS agrupacion, h.hora_max, h.hora_min, h.f_ini, h.f_fin FROM horas_convenio AS h LEFT JOIN tipos_dia AS td On td.id_tipo_dia = h.id_tipo_dia WHERE h.id_centro_trabajo = " & id_centro

            reader = BBDD.consulta(sql)

            Dim row As String() = New String() {}
            Dim listadoRows As New List(Of String())


            While reader.Read()

                row = New String() {reader("tipo_dia") & "", reader("agrupacion") & "", reader("hora_max") & "", reader("hora_min") & "", reader("f_ini") & "", reader("f_fin") & ""}
                listadoRows.Add(row)
            End While

            reader.Close()

            For Each r As String() In listadoRows
                grid_horas_convenio.Rows.Add(r)

            Next

            grid_horas_convenio.AutoGenerateColumns = False


            BBDD.cerrarConexion()
        Catch sql_ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", sql_ex.Message, "Carga Horas Calendario", Nothing, Nothing, sql_ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Horas Calendario", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' Having a handler here, even an empty one, stops the grid from showing its default error
    ''' dialog. That dialog could otherwise appear when column 0 holds a day description that is not
    ''' one of the combo's id values.
    ''' </summary>
    Private Sub grid_horas_convenio_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles grid_horas_convenio.DataError

    End Sub

    Private Sub lista_calendarios_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lista_calendarios.SelectedIndexChanged
        ' Reloads only when the selected index really changes or the grid is empty, so selecting
        ' the same calendar again keeps any unsaved edits.
        If listaCalendarios_selectedItem <> lista_calendarios.SelectedIndex Or grid_horas_convenio.Rows.Count = 0 Then
            grid_horas_convenio.DataSource = Nothing
            grid_horas_convenio.Rows.Clear()
            listaFechas.Clear()
            new_calendario.BoldedDates.Clear()

            Dim mindate As DateTime
            Dim maxdate As DateTime

            Dim date_actual = DateTime.Today

            maxdate = New DateTime(date_actual.Year + 1, 1, 31, 0, 0, 0, 0)
            mindate = New DateTime(date_actual.Year - 1, 12, 1, 0, 0, 0, 0)

            new_calendario.MaxDate = maxdate
            new_calendario.MinDate = mindate

            grid_horas_convenio.ColumnHeadersDefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            grid_horas_convenio.ColumnHeadersDefaultCellStyle.Font = New Font(grid_horas_convenio.Font.FontFamily, 7, FontStyle.Bold)

            cargarFestivosNacionales()
            cargarFechas(cc_ids(lista_calendarios.SelectedItem)("id_centro_trabajo"))

            ' Makes the dates just loaded for the calendar the ones that a save will write,
            ' sharing one list as in lista_centros_Click.
            listaFechas = festivosConvenio

            RemoveHandler centro.TextChanged, AddressOf centro_TextChanged
            centro.Text = cc_ids(lista_calendarios.SelectedItem)("centro_trabajo")
            AddHandler centro.TextChanged, AddressOf centro_TextChanged

            lista_centros.Hide()
            cargarHoras(cc_ids(lista_calendarios.SelectedItem)("id_centro_trabajo"))
        End If
        listaCalendarios_selectedItem = lista_calendarios.SelectedIndex
    End Sub



    Private Sub ayuda_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ayuda.LinkClicked
        lanzarAyuda()
    End Sub
    ''' <summary>
    ''' Both the help link and F1 come here; it opens the help window without blocking this form.
    ''' </summary>
    Private Sub lanzarAyuda()
        Dim a = New VentanaAyuda

        a.indice = 6
        a.Show()
    End Sub

    Private Sub NuevoCalendario_form_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            lanzarAyuda()
        End If
    End Sub

    Private Sub NuevoCalendario_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        ' Asc of the Enter character is 13, which equals Keys.Enter; marking it handled stops the
        ' keystroke from being processed any further.
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
        End If
    End Sub

#End Region

End Class
