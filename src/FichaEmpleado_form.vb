' Lets the user find one employee of a company by typing part of the name, then shows that
' employee's contract history in a grid. Load fills an in-memory list of display strings and a
' lookup table keyed by those same strings, and every later search filters that copy. Choosing an
' entry by click, Enter or a single match puts the full string in the text box, and rellenarTabla
' uses that exact text to fetch the ids it queries with. The "_verCostesHoras" permission adds
' three cost columns both to the SQL and to the grid setup, so the two checks must stay in step.
Imports MySqlConnector
Imports System.Threading

Public Class FichaEmpleado_form
    ''' <summary>
    ''' Must be set before the form loads, because Load builds the Empleados object from it.
    ''' </summary>
    Public _id_empresa As String
    Dim empl As Empleados
    Dim empleados_list As New List(Of String)
    ''' <summary>
    ''' Keyed by the exact display strings held in empleados_list, and each entry is read by the
    ''' names "cod_RRHH" and "cod_empleado".
    ''' </summary>
    Dim empleados_ids As Hashtable
    Public _loader As CircularProgressBar.CircularProgressBar
    Dim tool As New Tools
    Public t As Thread
    ''' <summary>
    ''' Permission names are the values of this table, which is why it is searched with
    ''' ContainsValue rather than by key.
    ''' </summary>
    Dim permisos As New Hashtable
    ''' <summary>
    ''' Passed to getPermisos and to every error report made by this form.
    ''' </summary>
    Public _auth_id As Long
    Dim err As New ControlErrores

    Private Sub FichaEmpleado_form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            empl = New Empleados(_id_empresa)
            permisos = tool.getPermisos(_auth_id)
            ' Turns off the check that throws when a control is touched from a thread other than
            ' the one that created it.
            CheckForIllegalCrossThreadCalls = False
            Call tool.CenterForm(Me, Me.ParentForm) 'Centramos el formulario

            ' Loaded only here, so searches never see employees added after the form opened.
            empleados_list = empl.getEmpleados(Nothing, 1, False)
            empleados_ids = empl.getIds
            ' Hidden until typing produces candidates. Its items are the same strings that key
            ' empleados_ids.
            lista_empleados.Hide()
            lista_empleados.Items.AddRange(empleados_list.ToArray)

            ' Sending the grid to the back lets the suggestion list, which is brought to the
            ' front, overlay it.
            grid_contratos.SendToBack()

        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Ficha Empleado Load", Nothing, Nothing, ex.Number), vbCritical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Ficha Empleado Load", Nothing, Nothing, Nothing), vbCritical)
        End Try
        ' Runs after the Try block, so the form comes forward and the loading indicator is
        ' dismissed even when loading failed.
        Me.BringToFront()
        tool.cerrarLoad()
    End Sub

    Private Sub empleados_TextChanged(sender As Object, e As EventArgs) Handles empleados.TextChanged
        ' With fewer than two characters the form is cleared instead of searched.
        If sender.Text.ToString.Count > 1 Then
            ' Splits on single spaces, so repeated spaces give empty words, which are skipped. For
            ' example "gar lo" keeps only items that contain both "gar" and "lo" in any order and
            ' any case.
            Dim part() As String = empleados.Text.ToLower.Split(" ")
            lista_empleados.Items.Clear()

            Dim vector() As String = empleados_list.ToArray
            For Each palabra As String In part
                If palabra <> "" Then
                    ' Each word filters the result of the previous one, so all words must match.
                    vector = vector.Where(Function(x) x.ToLower.Contains(palabra)).Select(Function(s) s).ToArray
                End If
            Next

            'Si únicamente hay un empleado lo metemos en el textBox
            If vector.Count = 1 Then
                ' Selecting the only match and calling the click handler fills the text box and
                ' loads the grid. When the item text differs from what was typed, that assignment
                ' raises this handler again with the full text.
                lista_empleados.Items.AddRange(vector)
                lista_empleados.SetSelected(0, True)
                lista_empleados_Click(sender, e)
                lista_empleados.Hide()
                ' Locking the box stops further typing from restarting the search; input_Click
                ' unlocks it.
                empleados.ReadOnly = True
                empleados.BackColor = Color.White
            Else
                'Si no hay solo un empleado rellenamos la lista
                lista_empleados.Items.AddRange(vector)
                ' Shown even when nothing matched, in which case the list is empty.
                lista_empleados.Show()
                lista_empleados.BringToFront()
            End If
        Else
            'Limpiamos los datos de la ficha
            cod_RRHH.Text = ""
            ' Back to the first column before the columns go: Mono's grid keeps the first one shown.
            If grid_contratos.RowCount > 0 Then grid_contratos.CurrentCell = grid_contratos(0, 0)
            ' Unbinding removes both the rows and the columns the grid generated from the last
            ' query.
            grid_contratos.DataSource = Nothing
            grid_contratos.Refresh()
        End If
    End Sub

    Private Sub lista_empleados_Click(sender As Object, e As EventArgs) Handles lista_empleados.Click
        If lista_empleados.SelectedIndex >= 0 Then
            Dim start As Integer = lista_empleados.SelectedItem.ToString.IndexOf(" ") + 1
            Dim tamano As Integer = lista_empleados.SelectedItem.ToString.Length - start
            Dim codigo As String = lista_empleados.SelectedItem.ToString.Substring(start, tamano)
            Dim empleado As String = lista_empleados.SelectedItem.ToString
            ' The full item text is what rellenarTabla uses as the key into empleados_ids, so it
            ' must not be trimmed or altered.
            empleados.Text = empleado
            lista_empleados.Items.Clear()
            lista_empleados.Hide()
            ' Loads the selected employee's contracts into the grid.
            rellenarTabla()
        End If
    End Sub

    ''' <summary>
    ''' Enter in the suggestion list does what a click does, but leaves the items in place instead
    ''' of clearing them.
    ''' </summary>
    Private Sub lista_empleados_KeyUp(sender As Object, e As KeyEventArgs) Handles lista_empleados.KeyUp
        If e.KeyCode = Keys.Return Then
            If Not lista_empleados.SelectedItem = Nothing Then
                Dim start As Integer = lista_empleados.SelectedItem.ToString.IndexOf(" ") + 1
                Dim tamano As Integer = lista_empleados.SelectedItem.ToString.Length - start
                Dim codigo As String = lista_empleados.SelectedItem.ToString.Substring(start, tamano)
                Dim empleado As String = lista_empleados.SelectedItem.ToString
                empleados.Text = empleado
                lista_empleados.Hide()
                rellenarTabla()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Receives a text box as Object and uses late binding, so any control with Text and selection
    ''' properties works. Selecting everything lets the next keystroke replace it.
    ''' </summary>
    Private Sub seleccionarContenido(e As Object)
        If Not String.IsNullOrEmpty(e.Text) Then
            e.SelectionStart = 0
            e.SelectionLength = e.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Undoes the lock applied after an automatic single match and selects the text for retyping.
    ''' </summary>
    Private Sub input_Click(sender As Object, e As EventArgs) Handles empleados.Click
        sender.ReadOnly = False
        seleccionarContenido(sender)
    End Sub

    Private Sub rellenarTabla()
        Try
            ' An exact key lookup. If the text box holds anything other than a list item, the
            ' lookup yields Nothing, the indexing fails, and the generic handler reports it.
            cod_RRHH.Text = empleados_ids(empleados.Text)("cod_RRHH")
            If grid_contratos.RowCount > 0 Then grid_contratos.CurrentCell = grid_contratos(0, 0)
            ' Clears the previous employee's rows and columns before the new result is bound.
            grid_contratos.DataSource = Nothing
            grid_contratos.Refresh()

            Dim conexion As New BBDD
            ' The adapter below builds its own connection from the connection string, so this
            ' connection is only opened here and closed before Fill.
            If Not conexion.isOpen Then
                conexion.abrirConexion()
            End If

            Dim permiso_costes As String = ""

            ' For each cost, the value from the contract's latest condition is used, falling back
            ' to the default period value when there is none.
            If permisos.ContainsValue("_verCostesHoras") Then
                permiso_costes &= ", IFNULL(hcc.coste_hn, pd.coste_hn) AS coste_hn, IFNULL(hcc.coste_hen, pd.coste_hen) AS coste_hen, IFNULL(hcc.coste_hef, pd.coste_hef) AS coste_hef "
            End If


            ' One row per contract history entry. hcc joins only the condition with the highest
            ' num_condicion. Work centre, post and default periods are matched by date ranges that
            ' cover the contract, and defaults are filtered by G_R='R' with d_i 'I' for 'I'
            ' contracts and 'D' for all others. dias counts both ends, so alta on day 1 and baja
            ' on day 10 give 10, and an open contract counts up to now.
            Dim query As String = "SELECT 
                                hc.id_contrato AS cod_contrato,
                                emp.empresa,
                                IF(cc.centro_cotizacion IS NOT NULL, CONCAT(cc.centro_cotizacion, ' (', emp.empresa, ')'),NULL) AS centro_cotizacion,
                                IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS centro_trabajo,
                                hc.f_antiguedad,
                                hc.f_alta_contrato,
		                        hc.f_alta,
                                hc.f_baja,
                                DATEDIFF(IFNULL(hc.f_baja,NOW()), hc.f_alta) + 1 AS dias,
                                cajaAltaBaja(co.tipo_contrato) As tipo_contrato,
                                cajaAltaBaja(co.duracion) AS duracion,
                                cajaAltaBaja(co.jornada) AS jornada,
                                hc.porcentaje_jornada,
                                hc.d_i,
                                cajaAltaBaja(pu.puesto) AS puesto_solvirel,
                                hc.categoria_gestoria,
                                hc.oficio_gestoria,
                                hc.objeto_contrato " & permiso_costes &
                            "FROM empleados AS e 
                            LEFT JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado
                            LEFT JOIN historico_contratos_condiciones AS hcc ON hcc.id_historico_contrato = hc.id_historico_contrato AND hcc.num_condicion = (
                                SELECT
                                    s2.num_condicion
                                FROM historico_contratos_condiciones AS s2
                                WHERE s2.id_historico_contrato = hcc.id_historico_contrato
                                ORDER BY s2.num_condicion DESC LIMIT 1
                            )
                            LEFT JOIN centros_cotizacion AS cc On cc.id_centro_cotizacion = hc.id_centro_cotizacion
                            LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                            LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                            LEFT JOIN empresas As emp ON emp.cod_empresa = cc.cod_empresa
                            LEFT JOIN contratos AS co ON co.cod_contrato = hc.id_contrato
                            LEFT JOIN fr_hist_puestos_empleado As hp On hp.id_empleado = e.cod_empleado AND hp.f_inicio <= hc.f_alta AND (hp.f_fin >= hc.f_baja OR hp.f_fin IS NULL)
                            LEFT JOIN fr_puestos AS pu ON pu.id_puesto = hp.id_puesto
                            LEFT JOIN historico_condicionesPeriodos_defecto AS pd ON pd.f_inicio <= hc.f_alta AND (pd.f_fin >= hc.f_baja OR pd.f_fin IS NULL) AND pd.G_R='R' AND IF(hc.d_i <> 'I', pd.d_i = 'D', pd.d_i = 'I')
                            WHERE e.cod_empleado = @cod_empleado"

            ' Grouping collapses the duplicate rows that several matching joined records would
            ' produce, and the newest contract comes first.
            query &= " GROUP BY hc.id_historico_contrato ORDER BY hc.f_alta DESC"

            Dim aString As String = conexion.conectionString
            Dim sqlDa As New MySqlDataAdapter
            Dim sqlBs As New BindingSource
            sqlDa = New MySqlDataAdapter(query, aString)
            ' The employee code goes in as a bound parameter, taken from the same lookup entry as
            ' cod_RRHH.
            sqlDa.SelectCommand.Parameters.AddWithValue("@cod_empleado", empleados_ids(empleados.Text)("cod_empleado"))
            Dim sqlCb As New MySqlCommandBuilder(sqlDa)
            conexion.cerrarConexion()

            'dt contendrá el resultado de query
            Dim dt As New DataTable
            ' Fixes the table's culture so formatting and comparisons on it do not depend on the
            ' machine's regional settings.
            dt.Locale = System.Globalization.CultureInfo.InvariantCulture
            ' Fill runs the query and loads every result row into dt.
            sqlDa.Fill(dt)
            sqlBs.DataSource = dt
            grid_contratos.DataSource = sqlBs

            ' Column indexes follow the SELECT order. Columns 0 to 17 are always present, and
            ' renaming or reordering a selected field means updating these indexes.
            grid_contratos.Columns(0).HeaderText = "Cod.Contrato"
            grid_contratos.Columns(0).Width = 82
            grid_contratos.Columns(0).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(1).HeaderText = "Empresa"
            grid_contratos.Columns(1).Width = 82
            grid_contratos.Columns(1).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(2).HeaderText = "Centro Cotización"
            grid_contratos.Columns(2).Width = 180
            grid_contratos.Columns(2).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(3).HeaderText = "Centro Trabajo"
            grid_contratos.Columns(3).Width = 150
            grid_contratos.Columns(3).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(4).HeaderText = "F.Antigüedad"
            grid_contratos.Columns(4).Width = 80
            grid_contratos.Columns(4).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(5).HeaderText = "F.Alta Contrato"
            grid_contratos.Columns(5).Width = 80
            grid_contratos.Columns(5).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(6).HeaderText = "F.Alta"
            grid_contratos.Columns(6).Width = 80
            grid_contratos.Columns(6).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(7).HeaderText = "F.Baja"
            grid_contratos.Columns(7).Width = 80
            grid_contratos.Columns(7).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(8).HeaderText = "Duración (D)"
            grid_contratos.Columns(8).Width = 60
            grid_contratos.Columns(8).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(9).HeaderText = "Tipo Contrato"
            grid_contratos.Columns(9).Width = 150
            grid_contratos.Columns(9).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(10).HeaderText = "Duración"
            grid_contratos.Columns(10).Width = 130
            grid_contratos.Columns(10).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(11).HeaderText = "Jornada"
            grid_contratos.Columns(11).Width = 100
            grid_contratos.Columns(11).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(12).HeaderText = "% Jornada"
            grid_contratos.Columns(12).Width = 60
            grid_contratos.Columns(12).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(13).HeaderText = "D/I"
            grid_contratos.Columns(13).Width = 40
            grid_contratos.Columns(13).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(14).HeaderText = "Puesto"
            grid_contratos.Columns(14).Width = 142
            grid_contratos.Columns(14).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(15).HeaderText = "Categoría Gestoría"
            grid_contratos.Columns(15).Width = 142
            grid_contratos.Columns(15).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(16).HeaderText = "Oficio Gestoría"
            grid_contratos.Columns(16).Width = 142
            grid_contratos.Columns(16).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos.Columns(17).HeaderText = "OC"
            grid_contratos.Columns(17).Width = 142
            grid_contratos.Columns(17).SortMode = DataGridViewColumnSortMode.Automatic


            ' Columns 18 to 20 exist only when the cost fields were added to the query. This must
            ' test the same permission as before, or Columns(18) throws.
            If permisos.ContainsValue("_verCostesHoras") Then
                grid_contratos.Columns(18).HeaderText = "Coste Hn"
                grid_contratos.Columns(18).Width = 50
                grid_contratos.Columns(18).SortMode = DataGridViewColumnSortMode.Automatic

                grid_contratos.Columns(19).HeaderText = "Coste Hen"
                grid_contratos.Columns(19).Width = 50
                grid_contratos.Columns(19).SortMode = DataGridViewColumnSortMode.Automatic

                grid_contratos.Columns(20).HeaderText = "Coste Hef"
                grid_contratos.Columns(20).Width = 50
                grid_contratos.Columns(20).SortMode = DataGridViewColumnSortMode.Automatic
            End If

            grid_contratos.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' Header text is drawn at 7 points bold in the grid's own font family.
            grid_contratos.ColumnHeadersDefaultCellStyle.Font() = New Font(grid_contratos.Font.FontFamily, 7, FontStyle.Bold)

        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar Ficha Empleado", Nothing, Nothing, ex.Number), vbCritical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar Ficha Empleado", Nothing, Nothing, Nothing), vbCritical)
        End Try
    End Sub

    Private Sub FichaEmpleado_form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Enter works like Tab when this handler receives it. If the suggestion list is open,
        ' focus first returns to the text box so the Tab leaves from there.
        If e.KeyCode = Keys.Return Then
            If lista_empleados.Visible Then
                empleados.Select()
            End If
            SendKeys.Send("{TAB}")
            e.Handled = False
        ElseIf e.KeyCode = Keys.Back Then
            ' Backspace with the caret at the start of a longer text wipes it and unlocks the box.
            ' The empty text then makes TextChanged clear the contract grid.
            If empleados.Focused AndAlso empleados.Text.Count > 1 And empleados.SelectionStart = 0 Then
                empleados.Text = ""
                empleados.ReadOnly = False

            End If
        ElseIf e.KeyCode = Keys.F1 Then
            ' The help window is not modal, so it does not block this form.
            lanzarAyuda()
        End If
    End Sub

    ''' <summary>
    ''' Opens the same help window as F1.
    ''' </summary>
    Private Sub ayuda_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ayuda.LinkClicked
        lanzarAyuda()
    End Sub

    Private Sub lanzarAyuda()
        Dim newVentanaAyuda As New VentanaAyuda
        ' Each call opens a new help window at this section.
        newVentanaAyuda.indice = 8 'Ficha Empleado
        newVentanaAyuda.Show()
    End Sub

    Private Sub FichaEmpleado_form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Disposes the form while it closes, so a closed instance cannot be shown again.
        Me.Dispose(True)
    End Sub

    Private Sub FichaEmpleado_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' KeyDown has already handled Enter, so marking its character handled here stops it from
        ' going any further.
        If Asc(e.KeyChar) = Keys.Return Then
            e.Handled = True
        End If
    End Sub
End Class
