Imports System.ComponentModel
Imports MySqlConnector

Partial Public Class NuevoParte_form
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Filters the person-in-charge list on every edit once the box holds more than one character.
	''' Each space-separated word narrows the previous result, in any order: typing "gar lo" keeps
	''' only names containing both "gar" and "lo".
	''' </summary>
	Private Sub responsable_TextChanged(sender As Object, e As EventArgs) Handles responsable.TextChanged
		If sender.Text.ToString.Count > 1 Then
			'Se toma la cadena de texto y se pasa a minusculas
			Dim no_tildes0 As String = responsable.Text.ToLower
			' Several spaces in a row produce empty words; the check below skips them so they do
			' not match everything.
			Dim nt() As String = no_tildes0.Split(" ")

			lista_responsables.Items.Clear()

			Dim nuevosEmpleados() As String
			' The filter always restarts from the full list, so deleting characters widens the
			' matches again.
			nuevosEmpleados = todosEmpleados.ToArray

			For Each c As String In nt
				If c <> "" Then
					' Matching is case-insensitive by lowering both sides; StrConv with None
					' leaves the name unchanged, so accented letters must be typed as stored.
					' Distinct keeps one entry per repeated name.
					nuevosEmpleados = (From s In nuevosEmpleados Where StrConv(s, VbStrConv.None).ToLower.Contains(c) Select s).Distinct.ToArray
				End If
			Next

			' A single match is committed at once, without a click on the list.
			If nuevosEmpleados.Count = 1 Then
				lista_responsables.Items.AddRange(nuevosEmpleados)
				lista_responsables.SetSelected(0, True)
				elegirResponsable()
				lista_responsables.Hide()
			ElseIf nuevosEmpleados.Count = 0 Then
				' No match drops the last typed character. The handler stays attached, so this
				' assignment re-enters the method with the shorter text until something matches or
				' one character remains.
				responsable.Text = responsable.Text.Remove(responsable.Text.Length - 1)
				responsable.Select(responsable.Text.Length, 0)
			Else
				lista_responsables.Items.AddRange(nuevosEmpleados)
				lista_responsables.Show()
				lista_responsables.BringToFront()
			End If

			' One spare row of height: 3 items at 13 px give 52 px. An empty list keeps one row:
			' Mono's ListBox fails to select its item once it was shrunk to none.
			lista_responsables.Height = lista_responsables.ItemHeight * (Math.Max(lista_responsables.Items.Count, 1) + 1)
		End If
	End Sub

	''' <summary>
	''' Commits the selected list entry as the person in charge. It does nothing when no entry is
	''' selected.
	''' </summary>
	Private Sub elegirResponsable()
		If lista_responsables.SelectedIndex >= 0 Then

			' Takes the text after the first space. For "12 PEREZ", b = 3 and c = 5, which gives
			' "PEREZ"; with no space, b = 0 and the whole entry is kept.
			Dim b As Integer = lista_responsables.SelectedItem.ToString.IndexOf(" ") + 1
			Dim c As Integer = lista_responsables.SelectedItem.ToString.Length - b
			Dim empleadoElegido As String = lista_responsables.SelectedItem.ToString().Substring(b, c)
			Dim cadena As String

			cadena = lista_responsables.SelectedItem.ToString()

			' The handler is detached while the box is written, so the assignment does not start
			' another filter pass that would reopen the list.
			RemoveHandler Me.responsable.TextChanged, AddressOf Me.responsable_TextChanged
			Me.responsable.Text = cadena
			Me.responsable.ReadOnly = True
			Me.responsable.BackColor = Color.White
			AddHandler Me.responsable.TextChanged, AddressOf Me.responsable_TextChanged

			lista_responsables.Items.Clear()
			lista_responsables.Hide()
			' The lookup key is the full entry text, the same string shown in the list. The -1
			' tells the completion handler to rebuild the cod_parte combo for this person.
			responsableSelect = empleados_ids(cadena)("cod_empleado")
			cod_parteSelect = -1

			' CancelAsync only raises a flag, and RunWorkerAsync on a busy worker throws. Pumping
			' messages lets the old run finish and post its completion, which clears IsBusy,
			' before the new run starts.
			If partes_worker.IsBusy Then
				partes_worker.CancelAsync()
				While partes_worker.IsBusy
					Application.DoEvents()
				End While
				partes_worker.RunWorkerAsync()
			Else
				partes_worker.RunWorkerAsync()
			End If
		End If
	End Sub

	Private Sub lista_responsables_Click(sender As Object, e As EventArgs) Handles lista_responsables.Click
		elegirResponsable()
	End Sub

	''' <summary>
	''' Index 0 is the "Nuevo" row that the completion handler inserts. It maps to 0, which makes
	''' the worker query by person and date. Other indices hold a part id read from the combo's
	''' value column.
	''' </summary>
	Private Sub cod_parte_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cod_parte.SelectedIndexChanged
		If cod_parte.SelectedIndex = 0 Then
			cod_parteSelect = 0
		Else
			cod_parteSelect = cod_parte.SelectedValue
		End If

		If partes_worker.IsBusy Then
			partes_worker.CancelAsync()
			While partes_worker.IsBusy
				Application.DoEvents()
			End While
			partes_worker.RunWorkerAsync()
		Else
			partes_worker.RunWorkerAsync()
		End If
	End Sub

	''' <summary>
	''' Runs off the UI thread. A cod_parteSelect of 0 or -1 loads every part of responsableSelect
	''' on fechaSelect; a positive value loads that one part only. With no person chosen, Result
	''' stays Nothing and the completion handler just clears the grid.
	''' </summary>
	Private Sub partes_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles partes_worker.DoWork
		Try
			Call abrirAsincrona()

			If Me.responsableSelect <> "" Then
				Dim bd As BBDD = New BBDD
				If Not bd.isOpen Then
					bd.abrirConexion()
				End If

				Dim timesheets As String = ""
				Dim parteSeleccionada As Object = Nothing
				' Both queries return one row per part and employee. The employee is taken from
				' the punch itself or, failing that, from its contract. Hours are summed
				' separately for the 'Convencionales' and 'Extras' groupings. The WHERE on ph
				' columns drops punches that have no part.
				If Me.cod_parteSelect <= 0 Then
					timesheets = "SELECT 
		                                ph.id_parte_hora,
		                                ph.fh_parte_hora,
		                                UPPER(CONCAT(IFNULL(e.apellidos, e2.apellidos), ', ', IFNULL(e.nombre, e2.nombre))) AS empleado,
		                                SUM(if(ag.tipo_agrupacion = 'Convencionales', d.horas, 0)) As total_normales,
	                                    SUM(if(ag.tipo_agrupacion = 'Extras', d.horas, 0)) As total_festivas
                                    FROM historico_picajes AS h
                                    LEFT JOIN historico_contratos As hc On hc.id_historico_contrato = h.id_historico_contrato
                                    LEFT JOIN empleados AS e ON e.cod_empleado = h.id_empleado
                                    LEFT JOIN empleados AS e2 ON e2.cod_empleado = hc.cod_empleado
                                    LEFT JOIN partes_horas AS ph ON ph.id_parte_hora = h.id_parte_hora
                                    LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = h.id_hist_picaje
                                    LEFT JOIN tipos_horas AS th On th.id_tipo_hora = d.id_tipo_hora
                                    LEFT JOIN agrupacion_tipos_horas AS ag ON ag.id_agrupacion_horas = th.id_agrupacion_tipo_hora
                                    WHERE ph.id_empleado_parte = @responsable AND ph.fh_parte_hora = @fecha GROUP BY h.id_parte_hora, IFNULL(e.cod_empleado, e2.cod_empleado)
                                    ORDER BY h.fh_creacion_picaje, h.id_parte_hora"
				Else
					parteSeleccionada = Me.cod_parteSelect
					timesheets = "SELECT 
		                        ph.id_parte_hora,
		                        ph.fh_parte_hora,
		                        UPPER(CONCAT(IFNULL(e.apellidos, e2.apellidos), ', ', IFNULL(e.nombre, e2.nombre))) AS empleado,
		                        SUM(if(ag.tipo_agrupacion = 'Convencionales', d.horas, 0)) As total_normales,
	                            SUM(if(ag.tipo_agrupacion = 'Extras', d.horas, 0)) As total_festivas
                            FROM historico_picajes AS h
                            LEFT JOIN historico_contratos As hc On hc.id_historico_contrato = h.id_historico_contrato
                            LEFT JOIN empleados AS e ON e.cod_empleado = h.id_empleado
                            LEFT JOIN empleados AS e2 ON e2.cod_empleado = hc.cod_empleado
                            LEFT JOIN partes_horas AS ph ON ph.id_parte_hora = h.id_parte_hora
                            LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = h.id_hist_picaje
                            LEFT JOIN tipos_horas AS th On th.id_tipo_hora = d.id_tipo_hora
                            LEFT JOIN agrupacion_tipos_horas AS ag ON ag.id_agrupacion_horas = th.id_agrupacion_tipo_hora
                            WHERE h.id_parte_hora = @parte GROUP BY h.id_parte_hora, IFNULL(e.cod_empleado, e2.cod_empleado)
                            ORDER BY h.fh_creacion_picaje, h.id_parte_hora"
				End If

				Dim connstring As String = bd.conectionString
				Dim da As New MySqlDataAdapter
				Dim bs As New BindingSource

				' An adapter built from a connection string opens and closes its own connection
				' inside Fill, so closing bd's connection first does not affect the fill.
				da = New MySqlDataAdapter(timesheets, connstring)
				' All three parameters are bound in both cases; each query uses only the ones it
				' names.
				da.SelectCommand.Parameters.AddWithValue("@responsable", responsableSelect)
				da.SelectCommand.Parameters.AddWithValue("@fecha", fechaSelect)
				da.SelectCommand.Parameters.AddWithValue("@parte", parteSeleccionada)
				Dim builder = New MySqlCommandBuilder(da)
				bd.cerrarConexion()
				Dim dt As New DataTable
				dt.Locale = System.Globalization.CultureInfo.InvariantCulture
				da.Fill(dt)
				bs.DataSource = dt
				e.Result = bs
			End If
		Catch msqlex As MySqlException
			' Exceptions are swallowed after logging, so e.Error stays Nothing and only the
			' missing Result tells the completion handler that nothing loaded.
			err.getError(Me._auth_id, Nothing, "MySqlException", msqlex.Message(), "Partes Responsable", Nothing, Nothing, msqlex.Number)
		Catch ex As Exception
			err.getError(Me._auth_id, Nothing, "Exception", ex.Message(), "Partes Responsable", Nothing, Nothing, 0)
		End Try
	End Sub

	''' <summary>
	''' The grid is unbound and its columns cleared first, so headers and widths from a previous
	''' result never carry over.
	''' </summary>
	Private Sub partes_worker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles partes_worker.RunWorkerCompleted
		grid_partes.DataSource = Nothing
		grid_partes.Refresh()
		grid_partes.Columns.Clear()

		If e.Error Is Nothing AndAlso e.Result IsNot Nothing Then
			grid_partes.DataSource = e.Result
			' Columns are set by position and must follow the SELECT order: part id, part date,
			' employee, normal hours, extra hours.
			grid_partes.Columns(0).HeaderText = "Cod.Parte"
			grid_partes.Columns(0).Width = 70
			grid_partes.Columns(0).SortMode = DataGridViewColumnSortMode.Automatic

			grid_partes.Columns(1).HeaderText = "F.Parte"
			grid_partes.Columns(1).Width = 120
			grid_partes.Columns(1).SortMode = DataGridViewColumnSortMode.Automatic

			grid_partes.Columns(2).HeaderText = "Empleado"
			grid_partes.Columns(2).Width = 230
			grid_partes.Columns(2).SortMode = DataGridViewColumnSortMode.Automatic

			grid_partes.Columns(3).HeaderText = "T.Normales"
			grid_partes.Columns(3).Width = 70
			grid_partes.Columns(3).SortMode = DataGridViewColumnSortMode.Automatic

			grid_partes.Columns(4).HeaderText = "T.Extras"
			grid_partes.Columns(4).Width = 70
			grid_partes.Columns(4).SortMode = DataGridViewColumnSortMode.Automatic

			grid_partes.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
			grid_partes.ColumnHeadersDefaultCellStyle.Font = New Font(grid_partes.Font.FontFamily, 7, FontStyle.Bold)

			' Runs only after a fresh person-in-charge pick (-1). Other reloads keep the combo as
			' it is.
			If cod_parteSelect = -1 Then
				Try
					If ano.Text <> "" And mes.Text <> "" And dia.Text <> "" Then
						Dim entorno As Integer = Entorno_form.entorno
						Dim conn As String
						If entorno = Entorno_form.E_Entorno.Produccion Then
							conn = New BBDD().db_prod
						Else
							conn = New BBDD().db_dev
						End If
						Using connection = New MySqlConnection(conn)

						connection.Open()
						' CONCAT turns the id into text, so the column can also hold the "Nuevo"
						' label inserted below.
						Dim query As String = "SELECT DISTINCT CONCAT(ph.id_parte_hora) AS id_parte_hora FROM partes_horas AS ph  WHERE ph.id_empleado_parte = @responsable AND ph.fh_parte_hora = @fecha"
						Dim command As MySqlCommand = New MySqlCommand

						command.CommandText = query
						command.CommandType = CommandType.Text
						command.Connection = connection
						command.Parameters.AddWithValue("@responsable", responsableSelect)
						command.Parameters.AddWithValue("@fecha", fechaSelect)
						Dim adapter As MySqlDataAdapter = New MySqlDataAdapter(command)

						Dim ds As DataSet = New DataSet
						adapter.Fill(ds)

						' "Nuevo" goes in at index 0, which cod_parte_SelectedIndexChanged treats
						' as "all parts of the day".
						Dim newRow As DataRow = ds.Tables(0).NewRow

						newRow("id_parte_hora") = "Nuevo"
						ds.Tables(0).Rows.InsertAt(newRow, 0)

						' The combo is usable only when at least one real part exists besides
						' "Nuevo".
						If ds.Tables(0).Rows.Count > 1 Then
							cod_parte.Enabled = True
						Else
							cod_parte.Enabled = False
						End If

						' Binding a new DataSource changes the selection, so the handler is
						' detached to avoid reloading the grid mid-rebuild.
						RemoveHandler cod_parte.SelectedIndexChanged, AddressOf cod_parte_SelectedIndexChanged
						cod_parte.DataSource = ds.Tables(0)
						cod_parte.DisplayMember = "id_parte_hora"
						cod_parte.ValueMember = "id_parte_hora"
						AddHandler cod_parte.SelectedIndexChanged, AddressOf cod_parte_SelectedIndexChanged

						' Selects the last row returned. With "Nuevo" plus two parts, Rows.Count
						' is 3 and index 2 is chosen. The handler is attached again by then, so
						' this selection restarts partes_worker filtered to that part. With no
						' parts, 0 keeps later reloads on the day's list.
						If ds.Tables(0).Rows.Count > 1 Then
							cod_parte.SelectedIndex = ds.Tables(0).Rows.Count - 1
							cod_parteSelect = cod_parte.SelectedValue
						Else
							cod_parteSelect = 0
						End If

						End Using
					End If
				Catch msqlex As MySqlException
					err.getError(Me._auth_id, Nothing, "MySqlException", msqlex.Message(), "Cods Partes Responsable", Nothing, Nothing, msqlex.Number)
				Catch ex As Exception
					err.getError(Me._auth_id, Nothing, "Exception", ex.Message(), "Cods Partes Responsable", Nothing, Nothing, 0)
				End Try

			End If

		End If
	End Sub

	''' <summary>
	''' Toggles whether the person-in-charge box can be edited and shows the matching padlock image.
	''' </summary>
	Private Sub lock_responsable_Click(sender As Object, e As EventArgs) Handles block_responsable.Click
		If responsable.Enabled = True Then
			responsable.Enabled = False
			block_responsable.Image = My.Resources.candadoCerrado
		Else
			responsable.Enabled = True
			block_responsable.Image = My.Resources.candadoAbierto
		End If
	End Sub

	Private Sub lock_empleado_Click(sender As Object, e As EventArgs) Handles lock_empleado.Click
		If empleados.Enabled = True Then
			empleados.Enabled = False
			lock_empleado.Image = My.Resources.candadoCerrado
		Else
			empleados.Enabled = True
			lock_empleado.Image = My.Resources.candadoAbierto
		End If
	End Sub

	''' <summary>
	''' Same word filter as responsable_TextChanged, feeding lista_autocomplete. An emptied box also
	''' clears the dependent employee fields; a single character leaves them as they are.
	''' </summary>
	Private Sub empleados_TextChanged(sender As Object, e As EventArgs) Handles empleados.TextChanged
		If sender.Text.ToString.Count > 1 Then
			'Se toma la cadena de texto y se pasa a minusculas
			Dim no_tildes0 As String = empleados.Text.ToLower
			Dim nt() As String = no_tildes0.Split(" ")

			lista_autocomplete.Items.Clear()

			Dim nuevosEmpleados() As String
			nuevosEmpleados = todosEmpleados.ToArray

			For Each c As String In nt
				If c <> "" Then
					nuevosEmpleados = (From s In nuevosEmpleados Where StrConv(s, VbStrConv.None).ToLower.Contains(c) Select s).Distinct.ToArray
				End If
			Next

			If nuevosEmpleados.Count = 1 Then
				lista_autocomplete.Items.AddRange(nuevosEmpleados)
				lista_autocomplete.SetSelected(0, True)

				elegirEmpleado()
				lista_autocomplete.Hide()
			ElseIf nuevosEmpleados.Count = 0 Then
				empleados.Text = empleados.Text.Remove(empleados.Text.Length - 1)
				empleados.Select(empleados.Text.Length, 0)
			Else
				lista_autocomplete.Items.AddRange(nuevosEmpleados)
				lista_autocomplete.Show()
				lista_autocomplete.BringToFront()
			End If

			lista_autocomplete.Height = lista_autocomplete.ItemHeight * (Math.Max(lista_autocomplete.Items.Count, 1) + 1)
		Else
			If sender.Text.ToString.Count = 0 Then
				limpiarCamposAnidados()
			End If
		End If
	End Sub

	''' <summary>
	''' Resets every field that rellenarCampos fills, using "" or "-", and re-enables the employee
	''' list that elegirEmpleado disables.
	''' </summary>
	Private Sub limpiarCamposAnidados()
		cod_RRHH.Text = ""
		porcentaje_jornada.Text = ""
		cc.Text = ""
		d_i.Text = ""
		retribucion.Text = ""
		baja.Text = ""

		fecha_contrato.Text = "-"
		' The current cell is moved to column 1 of row 0 before unbinding, so this needs at least
		' two columns whenever rows exist.
		If grid_picaje_dia.RowCount > 0 Then grid_picaje_dia.CurrentCell = grid_picaje_dia(1, 0)
		grid_picaje_dia.DataSource = Nothing
		grid_picaje_dia.Refresh()
		total_convencionales.Text = "-"
		total_otras.Text = "-"
		tlf_empleado.Text = "-"
		email_empleado.Text = "-"

		listado_empleados.Enabled = True
	End Sub

	''' <summary>
	''' Commits the selected autocomplete entry as the employee. cerrarAsincronas runs first, even
	''' when nothing is selected.
	''' </summary>
	Private Sub elegirEmpleado()
		Call cerrarAsincronas()
		If lista_autocomplete.SelectedIndex >= 0 Then
			Dim b As Integer = lista_autocomplete.SelectedItem.ToString.IndexOf(" ") + 1
			Dim d As Integer = lista_autocomplete.SelectedItem.ToString.Length - b
			Dim empleadoElegido As String = lista_autocomplete.SelectedItem.ToString().Substring(b, d)
			Dim cadena As String

			cadena = lista_autocomplete.SelectedItem.ToString()

			RemoveHandler Me.empleados.TextChanged, AddressOf Me.empleados_TextChanged
			Me.empleados.Text = cadena
			Me.empleados.ReadOnly = True
			Me.empleados.BackColor = Color.White
			AddHandler Me.empleados.TextChanged, AddressOf Me.empleados_TextChanged

			' The employee list stays disabled until the box is emptied and limpiarCamposAnidados
			' runs.
			listado_empleados.Enabled = False
			lista_autocomplete.Items.Clear()
			lista_autocomplete.Hide()
			alertaActiva = False
			Call rellenarCampos()
		End If

	End Sub

	Private Sub lista_autocomplete_Click(sender As Object, e As EventArgs) Handles lista_autocomplete.Click
		Call elegirEmpleado()
	End Sub

	''' <summary>
	''' Fills the detail fields from the empleados_ids entry keyed by the box text. Appending ""
	''' turns a Nothing value into an empty string for display.
	''' </summary>
	Private Sub rellenarCampos()
		If empleados_ids.ContainsKey(empleados.Text) Then
			cc.Text = empleados_ids(empleados.Text)("centro_trabajo") & ""
			retribucion.Text = empleados_ids(empleados.Text)("retribucion") & ""
			d_i.Text = empleados_ids(empleados.Text)("d_i") & ""
			cod_RRHH.Text = empleados_ids(empleados.Text)("cod_RRHH") & ""
			porcentaje_jornada.Text = empleados_ids(empleados.Text)("porcentaje_jornada") & ""
			emplPick = IIf(empleados.Text = "", "-1", empleados_ids(empleados.Text)("cod_empleado"))
			' The hours worker needs a chosen date, so without one only the static fields are
			' filled.
			If fechaSelect <> "" Then
				If eleccion_empleado_worker.IsBusy Then
					eleccion_empleado_worker.CancelAsync()
					While eleccion_empleado_worker.IsBusy
						Application.DoEvents()
					End While
					eleccion_empleado_worker.RunWorkerAsync(empleados_ids(empleados.Text)("cod_empleado"))
				Else
					eleccion_empleado_worker.RunWorkerAsync(empleados_ids(empleados.Text)("cod_empleado"))
				End If
			End If
			tlf_empleado.Text = empleados_ids(empleados.Text)("tlf_empleado") & ""
			email_empleado.Text = empleados_ids(empleados.Text)("email") & ""

			' Builds "alta - baja", using "NA " for either missing date; an entry with a start
			' date X and no end date shows "X - NA ".
			If empleados_ids(empleados.Text)("f_alta") <> "" Then
				fecha_contrato.Text = empleados_ids(empleados.Text)("f_alta")
			Else
				fecha_contrato.Text = "NA "
			End If
			If empleados_ids(empleados.Text)("f_baja") <> "" Then
				fecha_contrato.Text += " - " & empleados_ids(empleados.Text)("f_baja")
			Else
				fecha_contrato.Text += " - " + "NA "
			End If

			' An empty contract id marks the employee as having no active contract.
			If empleados_ids(empleados.Text)("id_historico_contrato") = Nothing Then
				baja.Text = "Sin contrato activo"
			Else
				baja.Text = ""
			End If

			' The same cancel-and-wait restart as partes_worker, applied to festivo_worker.
			If festivo_worker.IsBusy Then
				festivo_worker.CancelAsync()
				While festivo_worker.IsBusy
					Application.DoEvents()
				End While
				festivo_worker.RunWorkerAsync()
			Else
				festivo_worker.RunWorkerAsync()
			End If
		Else
			' Clearing the box fires empleados_TextChanged with empty text, which clears the
			' dependent fields.
			MsgBox("Empleado no encontrado.", MsgBoxStyle.Exclamation)
			empleados.Text = ""
		End If
	End Sub

	''' <summary>
	''' Cancellation is checked only once, before the work starts. The argument is the employee's
	''' cod_empleado; calcularHorasDia receives e so it can set Result itself, and an empty argument
	''' yields an empty BindingSource.
	''' </summary>
	Private Sub eleccion_empleado_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles eleccion_empleado_worker.DoWork
		Try
			Call abrirAsincrona()
			If eleccion_empleado_worker.CancellationPending Then
				e.Cancel = True
			Else
				If e.Argument <> Nothing Then
					Call calcularHorasDia(e.Argument, e)
				Else
					Dim bs As New BindingSource
					e.Result = bs
				End If
			End If
		Catch msqlex As MySqlException
			err.getError(Me._auth_id, Nothing, "MySqlException", msqlex.Message(), "Elegir Empleado", Nothing, Nothing, msqlex.Number)
		Catch ex As Exception
			err.getError(Me._auth_id, Nothing, "Exception", ex.Message(), "Elegir Empleado", Nothing, Nothing, 0)
		End Try
	End Sub
End Class
