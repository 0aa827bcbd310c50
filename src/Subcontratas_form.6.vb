' Lets the user pick a company, one of its contribution centres and an employee, shows that
' employee's contract history in grid_contratos_ett, and creates new contracts for them. Choosing
' a company in cb_empresa loads the centres into todasEtts and Etts_ids. The Etts and Empleado
' text boxes are then resolved through Etts_ids and Empleados_ids by their displayed text. A
' new-contract click first rejects date overlaps, then either calls crear_contrato directly or,
' when an open contract exists, goes through Ventana_FinalizarContrato and ChildFormClosed.
' crear_contrato writes three rows in one transaction and then calls limpiarVista, which keeps any
' field the user locked with the padlock buttons.
Imports MySqlConnector
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Partial Public Class Subcontratas_form
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView1_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dtg_pedidos_cybenor.CellContentDoubleClick
        Dim Subc As New Subcontratas(_id_empresa, _auth_id)
        Dim cod_empleado As String
        EmpleadosContrato = Subc.getEmpleadosContrato(cod_empleado)

        dtg_pedidos_cybenor.Columns.Clear()
        Dim src As New BindingSource
        src.DataSource = todosPedidosAbiertos

        dtg_pedidos_cybenor.DataSource = src
    End Sub
    Private Sub cb_empresa_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_empresa.SelectedIndexChanged
        Dim Subc As New Subcontratas(_id_empresa, _auth_id)
        ' The selected company id is kept in id_empresa_solvirel, and its centres are loaded into
        ' todasEtts; the ids are then read from the same Subcontratas instance right afterwards.
        id_empresa_solvirel = cb_empresa.SelectedValue
        todasEtts = Subc.getCentroCotizacion(id_empresa_solvirel)
        Etts_ids = Subc.getIdsCentroCotizacion()
    End Sub
    ''' <summary>
    ''' Fills grid_contratos_ett with the contract history of the employee whose name is in
    ''' Empleado; any error is swallowed, leaving the grid unbound after the reset below.
    ''' </summary>
    Private Sub rellenarTabla()
        Try
            grid_contratos_ett.DataSource = Nothing
            grid_contratos_ett.Refresh()
            Dim conn As New BBDD
            If conn.isOpen = False Then
                conn.abrirConexion()
            End If

            ' GROUP BY gives one row per historico_contratos entry, newest f_alta first. An
            ' employee with no contracts still yields one all-NULL row because every join is LEFT.
            ' dias counts both ends: f_alta 2024-01-01 and f_baja 2024-01-10 give 9+1=10, and an
            ' open contract counts up to NOW(). coste_hn comes from the highest num_condicion of
            ' that contract. The SELECT column order must match the column indexes 0 to 8
            ' formatted below.
            Dim consulta As String = "SELECT 
                                -- hc.id_contrato AS cod_contrato,
                                emp.empresa,
                                IF(cc.centro_cotizacion IS NOT NULL, CONCAT(cc.centro_cotizacion, ' (', emp.empresa, ')'),NULL) AS centro_cotizacion,
                                IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS centro_trabajo,
                                -- hc.f_antiguedad,
                                -- hc.f_alta_contrato,
		                        hc.f_alta,
                                hc.f_baja,
                                DATEDIFF(IFNULL(hc.f_baja,NOW()), hc.f_alta) + 1 AS dias,
                                -- cajaAltaBaja(co.tipo_contrato) As tipo_contrato,
                                -- cajaAltaBaja(co.duracion) AS duracion,
                                -- cajaAltaBaja(co.jornada) AS jornada,
                                hc.porcentaje_jornada,
                                hc.d_i,
                                -- cajaAltaBaja(pu.puesto) AS puesto_solvirel,
                                -- hc.categoria_gestoria,
                                -- hc.oficio_gestoria,
                                -- hc.objeto_contrato
                                hcc.coste_hn
                                FROM empleados AS e 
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
                            WHERE e.cod_empleado = @cod_empleado GROUP BY hc.id_historico_contrato ORDER BY hc.f_alta DESC"

            'Tomamos la conexión del dataset y se la pasamos al adaptador como segundo parámetro
            Dim conString As String = conn.conectionString
            Dim adapter As New MySqlDataAdapter
            Dim src As New BindingSource

            ' This adapter builds its own connection from the connection string and opens and
            ' closes it during Fill, so closing the BBDD connection before Fill does not affect
            ' the load.
            adapter = New MySqlDataAdapter(consulta, conString)
            ' The lookup by Empleado.Text throws if the text is not a key of Empleados_ids, which
            ' sends control to the catch blocks below.
            adapter.SelectCommand.Parameters.AddWithValue("@cod_empleado", Empleados_ids(Empleado.Text)("cod_empleado"))
            Dim mcb As MySqlCommandBuilder = New MySqlCommandBuilder(adapter)
            conn.cerrarConexion()

            ' The invariant locale keeps sorting and formatting in the table independent of the
            ' machine culture.
            Dim Contratos As New DataTable With {
                .Locale = System.Globalization.CultureInfo.InvariantCulture
            }
            adapter.Fill(Contratos)

            src.DataSource = Contratos
            grid_contratos_ett.DataSource = src
            ' Index 0 is empresa; indexes 1 to 8 follow the SELECT: centro_cotizacion,
            ' centro_trabajo, f_alta, f_baja, dias, porcentaje_jornada, d_i, coste_hn.
            grid_contratos_ett.Columns(0).HeaderText = "Empresa"
            grid_contratos_ett.Columns(0).Width = 82
            grid_contratos_ett.Columns(0).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos_ett.Columns(1).HeaderText = "Centro Cotización"
            grid_contratos_ett.Columns(1).Width = 180
            grid_contratos_ett.Columns(1).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos_ett.Columns(2).HeaderText = "Centro Trabajo"
            grid_contratos_ett.Columns(2).Width = 150
            grid_contratos_ett.Columns(2).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos_ett.Columns(3).HeaderText = "F.Alta"
            grid_contratos_ett.Columns(3).Width = 80
            grid_contratos_ett.Columns(3).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos_ett.Columns(4).HeaderText = "F.Baja"
            grid_contratos_ett.Columns(4).Width = 80
            grid_contratos_ett.Columns(4).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos_ett.Columns(5).HeaderText = "Duración (D)"
            grid_contratos_ett.Columns(5).Width = 60
            grid_contratos_ett.Columns(5).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos_ett.Columns(6).HeaderText = "% Jornada"
            grid_contratos_ett.Columns(6).Width = 60
            grid_contratos_ett.Columns(6).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos_ett.Columns(7).HeaderText = "D/I"
            grid_contratos_ett.Columns(7).Width = 40
            grid_contratos_ett.Columns(7).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos_ett.Columns(8).HeaderText = "€ HN"
            grid_contratos_ett.Columns(8).Width = 60
            grid_contratos_ett.Columns(8).SortMode = DataGridViewColumnSortMode.Automatic

            grid_contratos_ett.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_contratos_ett.ColumnHeadersDefaultCellStyle.Font = New Font(grid_contratos_ett.Font.FontFamily, 7, FontStyle.Bold)

        Catch err As MySqlException

        Catch ex As Exception

        End Try
    End Sub
    Private Sub Nuevo_contrato_empleado(sender As Object, e As EventArgs) Handles bt_nuevo_contrato.Click
        Dim conn As New BBDD
        If conn.isOpen = False Then
            conn.abrirConexion()
        End If

        'COMPROBAMOS QUE NO EXISTA OTRO CONTRATO CON LAS MISMAS FECHAS
        Dim f_alta As String = Me.f_alta.Value.ToString("yyyy-MM-dd")
        Dim f_baja As String = Me.f_baja.Value.ToString("yyyy-MM-dd")
        ' Finds an overlapping contract in three cases: the new start falls inside an existing
        ' contract, the new end falls inside one, or the new range covers one. For example, an
        ' existing 2024-03-01 to 2024-03-31 against a new 2024-03-15 to 2024-04-15 matches the
        ' first case. Rows with a NULL f_baja never match, because each comparison with NULL is
        ' unknown; open contracts are handled by the second query.
        Dim cons As String = "SELECT
	hc.id_historico_contrato 
FROM
	historico_contratos AS hc 
WHERE
	hc.cod_empleado = " & Empleados_ids(Empleado.Text)("cod_empleado") & " 
	AND (('" & f_alta & "' >= hc.f_alta AND '" & f_alta & "' <= hc.f_baja) OR ('" & f_baja & "' >= hc.f_alta AND '" & f_baja & "' <= hc.f_baja) OR ('" & f_alta & "' <= hc.f_alta AND '" & f_baja & "' >= hc.f_baja))"
        Dim query As MySqlDataReader = conn.consulta(cons)
        ' The value -1 means no row was found; if several rows match, the loop keeps the last id.
        Dim id_historico_contrato As Long = -1
        Do While query.Read
            id_historico_contrato = query.Item("id_historico_contrato")
        Loop
        ' Each branch closes the reader before closing the connection or issuing the next query,
        ' since a connection carries only one open reader at a time.
        If id_historico_contrato <> -1 Then
            query.Close()
            conn.cerrarConexion()
            MsgBox("Las fechas introducidas coinciden con otro contrato")
        Else
            query.Close()
            ' Looks for the employee's open contract, meaning one with no end date.
            Dim cons2 As String = "SELECT 
                                hc.id_historico_contrato
                                FROM historico_contratos AS hc
                            WHERE hc.cod_empleado = " & Empleados_ids(Empleado.Text)("cod_empleado") & " AND hc.f_baja IS NULL"
            query = conn.consulta(cons2)
            Dim id_hist_contrato As Long = -1
            Do While query.Read()
                id_hist_contrato = query.Item("id_historico_contrato")
            Loop
            query.Close()
            conn.cerrarConexion()

            ' With no open contract the new one is created at once. Otherwise the finish dialog is
            ' offered the day before the new start as the end date, e.g. f_alta 2024-05-10 gives
            ' _fecha 2024-05-09.
            If id_hist_contrato = -1 Then
                crear_contrato()
            Else
                Dim v_terminar_contrato As New Ventana_FinalizarContrato()
                v_terminar_contrato._id_hist_contrato = id_hist_contrato
                v_terminar_contrato._fecha = Me.f_alta.Value.AddDays(-1).ToString("yyyy-MM-dd")
                ' FormClosed is raised before ShowDialog returns, so ChildFormClosed (and possibly
                ' crear_contrato) runs before the dialog is disposed.
                AddHandler v_terminar_contrato.FormClosed, AddressOf ChildFormClosed
                v_terminar_contrato.ShowDialog()
                v_terminar_contrato.Dispose()
            End If
        End If
    End Sub
    Private Sub ChildFormClosed(sender As Object, e As EventArgs)
        ' The sender is read late-bound for _finalizado; only a finished previous contract lets
        ' the new one be created.
        If sender._finalizado = True Then
            crear_contrato()
        Else
            MsgBox("Para poder crearle un contrato debes finalizar el anterior.", vbInformation)
        End If
    End Sub
    Private Sub crear_contrato()
        Dim conn As New BBDD()
        If conn.isOpen = False Then conn.abrirConexion()

        ' The two parameterized commands below are enlisted in myTrans, so Commit or Rollback
        ' decides whether they are kept.
        conn.myTrans = conn.conexion.BeginTransaction
        ' Dfecha_baja is a ready-made SQL literal, either unquoted null or a quoted date, for the
        ' string-built insert into contratos_centros_trabajo.
        Dim Dfecha_baja As String = ""

        If CheckBox6.Checked Then
            Dfecha_baja = "null"
        Else
            Dfecha_baja = "'" & f_baja.Value.ToString("yyyy-MM-dd") & "'"
        End If

        Try

            '1 Hacemos INSERT en historico_contratos
            Dim fechaBajaParam As Object = If(CheckBox6.Checked, CObj(DBNull.Value), CObj(f_baja.Value.ToString("yyyy-MM-dd")))
            ' The start date also fills f_antiguedad and f_alta_contrato, and h is always 'H'.
            Dim cont As String = "INSERT INTO historico_contratos (cod_empleado, id_centro_cotizacion, f_alta, f_baja, f_antiguedad, f_alta_contrato, porcentaje_jornada, d_i, h) " &
                "Values (@cod_empleado, @id_centro_cotizacion, @f_alta, @f_baja, @f_alta, @f_alta, @porcentaje_jornada, @d_i, 'H')"
            Using cmd As New MySqlCommand(cont, conn.conexion, conn.myTrans)
                cmd.Parameters.AddWithValue("@cod_empleado", Empleados_ids(Empleado.Text)("cod_empleado"))
                cmd.Parameters.AddWithValue("@id_centro_cotizacion", Etts_ids(Etts.Text)("id_centro_cotizacion"))
                cmd.Parameters.AddWithValue("@f_alta", f_alta.Value.ToString("yyyy-MM-dd"))
                cmd.Parameters.AddWithValue("@f_baja", fechaBajaParam)
                ' Parsing uses the invariant culture, which expects a dot; the KeyPress handler
                ' turns a typed comma into a dot, so typing 87,5 yields 87.5. A parse failure
                ' throws and rolls the transaction back.
                cmd.Parameters.AddWithValue("@porcentaje_jornada", Decimal.Parse(tb_porcentajeJornada.Text, System.Globalization.CultureInfo.InvariantCulture))
                cmd.Parameters.AddWithValue("@d_i", tb_DirectoIndirecto.Text)
                cmd.ExecuteNonQuery()
            End Using
            'Y obtenemos el id del contrato creado
            Dim id_historico_contrato As Long = conn.ultimo_id("historico_contratos")

            'Generar id_gestoria
            Dim id_gestoria As String = generarMD5(id_historico_contrato)

            'Insertamos la id_gestoria sobre el historico_contrato que hemos creado
            cont = "UPDATE historico_contratos SET id_gestoria = '" & id_gestoria & "' WHERE id_historico_contrato = " & id_historico_contrato
            conn.manipuladorDatos(cont)

            '2 Insertamos el mismo contrato en contratos_centros_trabajo
            cont = "INSERT INTO contratos_centros_trabajo(id_historico_contrato, id_centro_trabajo, incremental_centro, f_inicio, f_fin, id_gestoria, fh_insert) " &
                    "Values(" & id_historico_contrato & ", 42, 1, '" & f_alta.Value.ToString("yyyy-MM-dd") & "', " & Dfecha_baja & ", '" & id_gestoria & "', NOW())"
            conn.manipuladorDatos(cont)

            '3 Insertamos la primera condición en el historico_contratos_condiciones
            cont = "INSERT INTO historico_contratos_condiciones(id_historico_contrato, num_condicion, f_ini_condicion, f_fin_condicion, d_i, coste_hn, coste_hen, coste_hef) " &
                    "Values(@id_historico_contrato, 1, @f_alta, @f_baja, @d_i, @coste, @coste, @coste)"
            Using cmd As New MySqlCommand(cont, conn.conexion, conn.myTrans)
                cmd.Parameters.AddWithValue("@id_historico_contrato", id_historico_contrato)
                cmd.Parameters.AddWithValue("@f_alta", f_alta.Value.ToString("yyyy-MM-dd"))
                cmd.Parameters.AddWithValue("@f_baja", fechaBajaParam)
                cmd.Parameters.AddWithValue("@d_i", tb_DirectoIndirecto.Text)
                cmd.Parameters.AddWithValue("@coste", Decimal.Parse(Coste_hora_empleado.Text, System.Globalization.CultureInfo.InvariantCulture))
                cmd.ExecuteNonQuery()
            End Using

            conn.myTrans.Commit()
        Catch err As Exception
            ' Any exception in the steps above rolls back and shows the message.
            conn.myTrans.Rollback()
            MsgBox("Problema al crear contrato: " & err.Message, vbCritical)
        Finally
            ' Runs on success and on failure alike, so the inputs not locked by the padlocks are
            ' cleared and the grid is unbound even after a failed insert.
            conn.cerrarConexion()
            limpiarVista()
        End Try
    End Sub
    ''' <summary>
    ''' Treats the argument as a file path and hashes the file's contents. BitConverter produces
    ''' pairs like AB-CD-…; removing the dashes leaves 32 uppercase hex characters.
    ''' </summary>
    Private Function CreateMD5Sum(ByVal texto As String) As String
        Using md5Hasher As MD5 = MD5.Create()
            Using stream As FileStream = File.OpenRead(texto)
                Dim hashValue As Byte() = md5Hasher.ComputeHash(stream)
                Return BitConverter.ToString(hashValue).Replace("-", String.Empty)
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Hashes the UTF-16 little-endian bytes of the string (two bytes per character, e.g. "7"
    ''' becomes 37 00). It returns the 16-byte MD5 as Base64, which is always 24 characters ending
    ''' in "==".
    ''' </summary>
    Public Function generarMD5(ByVal sCadena As String) As String

        Dim ByteSource() As Byte
        Dim ByteHash() As Byte

        Dim oUTF8 As New UnicodeEncoding()
        Dim oMD5 As New MD5CryptoServiceProvider

        ByteSource = oUTF8.GetBytes(sCadena)
        ByteHash = oMD5.ComputeHash(ByteSource)

        Return Convert.ToBase64String(ByteHash)

    End Function
    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox6.CheckedChanged
        ' While checked, the end date cannot be edited and crear_contrato stores a NULL end date.
        ' Because f_baja is then disabled, limpiarVista leaves both the checkbox and the date as
        ' they are.
        If sender.Checked Then
            f_baja.Enabled = False
        Else
            f_baja.Enabled = True
        End If
    End Sub
    Private Sub Coste_hora_empleado_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Coste_hora_empleado.KeyPress, tb_porcentajeJornada.KeyPress
        ' Applies to both numeric boxes, so a typed comma reaches the invariant-culture parsing in
        ' crear_contrato as a dot.
        If e.KeyChar = "," Then
            e.KeyChar = "."
        End If
    End Sub
    ''' <summary>
    ''' Resets the entry fields after a creation attempt. Controls disabled through their padlock
    ''' keep their values, so several contracts can be entered with the same centre or dates.
    ''' </summary>
    Private Sub limpiarVista()
        If Etts.Enabled Then
            Etts.Text = ""
        End If
        If f_alta.Enabled Then
            f_alta.Value = Date.Now
        End If
        If f_baja.Enabled Then
            f_baja.Value = Date.Now
            CheckBox6.Checked = False
        End If
        Coste_hora_empleado.Text = ""
        ' The number 100 is converted to the text "100", so the working-time percentage defaults
        ' to full time.
        tb_porcentajeJornada.Text = 100
        tb_DirectoIndirecto.SelectedIndex = 0

        grid_contratos_ett.DataSource = Nothing
        grid_contratos_ett.Refresh()
    End Sub
    Private Sub lock_empresa_Click(sender As Object, e As EventArgs) Handles lock_empresa.Click
        ' Locking disables the combo and shows the closed padlock; limpiarVista never clears
        ' cb_empresa either way.
        If cb_empresa.Enabled Then
            cb_empresa.Enabled = False
            lock_empresa.Image = My.Resources.candadoCerrado
        Else
            cb_empresa.Enabled = True
            lock_empresa.Image = My.Resources.candadoAbierto
        End If
    End Sub
    Private Sub lock_ett_Click(sender As Object, e As EventArgs) Handles lock_ett.Click
        ' A locked Etts keeps its text through limpiarVista.
        If Etts.Enabled Then
            Etts.Enabled = False
            lock_ett.Image = My.Resources.candadoCerrado
        Else
            Etts.Enabled = True
            lock_ett.Image = My.Resources.candadoAbierto
        End If
    End Sub
    Private Sub lock_f_alta_Click(sender As Object, e As EventArgs) Handles lock_f_alta.Click
        ' A locked f_alta keeps its date through limpiarVista.
        If f_alta.Enabled Then
            f_alta.Enabled = False
            lock_f_alta.Image = My.Resources.candadoCerrado
        Else
            f_alta.Enabled = True
            lock_f_alta.Image = My.Resources.candadoAbierto
        End If
    End Sub
    Private Sub lock_f_baja_Click(sender As Object, e As EventArgs) Handles lock_f_baja.Click
        ' Locking f_baja also stops limpiarVista from unticking CheckBox6.
        If f_baja.Enabled Then
            f_baja.Enabled = False
            lock_f_baja.Image = My.Resources.candadoCerrado
        Else
            f_baja.Enabled = True
            lock_f_baja.Image = My.Resources.candadoAbierto
        End If
    End Sub
    Private Sub Empleado_KeyUp(sender As Object, e As KeyEventArgs) Handles Empleado.KeyUp
        ' The handler is detached here and reattached at the end, so it stays subscribed exactly
        ' once after each key release.
        RemoveHandler Empleado.KeyUp, AddressOf Empleado_KeyUp
        If e.KeyCode = Keys.Back Then
            ' Backspace with the caret at the start of a text longer than one character clears the
            ' chosen employee and makes the box editable again.
            If Empleado.Focused AndAlso Empleado.Text.Count > 1 And Empleado.SelectionStart = 0 Then
                Empleado.Text = ""
                Empleado.ReadOnly = False
            End If
        ElseIf e.KeyCode = Keys.Escape Then
            Lista_empleados.Hide()
            Empleado.Text = ""
        ElseIf e.KeyCode = Keys.Tab Then
            ' Tab while the suggestion list is open picks its first entry and runs the same code
            ' as a click on the list.
            If Lista_empleados.Visible Then
                Lista_empleados.Hide()
                Lista_empleados.SelectedIndex = 0
                Call lista_empleados_Click(Lista_empleados, New System.EventArgs)
            End If
        Else
            ' Any other key, except Shift, pressed while part of a longer text is selected wipes
            ' the box so typing starts a new search.
            If Empleado.Focused And Empleado.Text.Count > 1 And Empleado.SelectionLength > 0 And Not e.KeyCode = Keys.Tab And Not e.KeyCode = Keys.ShiftKey Then
                Empleado.Text = ""
                Empleado.ReadOnly = False
            End If
        End If
        AddHandler Empleado.KeyUp, AddressOf Empleado_KeyUp
    End Sub
    Private Sub Etts_KeyUp(sender As Object, e As KeyEventArgs) Handles Etts.KeyUp
        ' Same key handling as Empleado_KeyUp, applied to Etts and its suggestion list Lista_etts.
        RemoveHandler Etts.KeyUp, AddressOf Etts_KeyUp
        If e.KeyCode = Keys.Back Then
            If Etts.Focused AndAlso Etts.Text.Count > 1 And Etts.SelectionStart = 0 Then
                Etts.Text = ""
                Etts.ReadOnly = False
            End If
        ElseIf e.KeyCode = Keys.Escape Then
            Lista_etts.Hide()
            Etts.Text = ""
        ElseIf e.KeyCode = Keys.Tab Then
            If Lista_etts.Visible Then
                Lista_etts.Hide()
                Lista_etts.SelectedIndex = 0
                Call lista_Etts_Click(Lista_etts, New System.EventArgs)
            End If
        Else
            If Etts.Focused And Etts.Text.Count > 1 And Etts.SelectionLength > 0 And Not e.KeyCode = Keys.Tab And Not e.KeyCode = Keys.ShiftKey Then
                Etts.Text = ""
                Etts.ReadOnly = False
            End If
        End If
        AddHandler Etts.KeyUp, AddressOf Etts_KeyUp
    End Sub

    ''' <summary>
    ''' Only id_ 1 does anything. Each call adds its handlers again, so calling it twice for the
    ''' same grid runs each formatting handler twice per binding.
    ''' </summary>
    Public Sub formato_dtg(ByVal id_ As Integer, ByVal dtg As DataGridView)
        Select Case id_
            Case 1
                'Colorear filas alternas
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_solo_alternar_color_filas
                AddHandler dtg.DataBindingComplete, AddressOf dgv_DataBindingComplete_ocultar_columnas

        End Select
    End Sub
    Public Sub dgv_DataBindingComplete_solo_alternar_color_filas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            ' Raised borders and centred cells are applied on every completed binding, along with
            ' the row colours below.
            sender.CellBorderStyle = DataGridViewCellBorderStyle.Raised
            sender.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            Dim row As DataGridViewRow
            For Each row In sender.Rows
                ' The colour depends on the last digit of the row index: index 12 ends in 2 and
                ' gets LightGray, while index 13 gets WhiteSmoke, so rows alternate.
                If "0,2,4,6,8".Contains(row.Index.ToString.Substring(row.Index.ToString.Length - 1, 1)) Then
                    row.DefaultCellStyle.BackColor = Color.LightGray
                Else
                    row.DefaultCellStyle.BackColor = Color.WhiteSmoke
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    Public Sub dgv_DataBindingComplete_ocultar_columnas(sender As DataGridView, e As DataGridViewBindingCompleteEventArgs)
        Try
            Dim dtg As New DataGridView
            dtg = sender

            ' Only the grid named dtg_pedidos_cybenor has its id columns hidden; other grids are
            ' left unchanged.
            If dtg.Name = "dtg_pedidos_cybenor" Then
                'Ocultar columnas ID si las hubiese
                For Each col As DataGridViewColumn In dtg.Columns
                    If col.Name = "id_centro_cotizacion" Or col.Name = "id_codigoPedidoMurano" Or col.Name = "id_empresaMatriz" Then
                        col.Visible = False
                    End If
                Next
            End If


        Catch ex As Exception

        End Try
    End Sub
End Class
