' Manages the ETT documentation panel, the ETT condition history and the ETT search box for the
' supplier chosen on this form. pintar_documentos_ett builds one row of controls for each file
' type. rellenar_documentos_ett then fills those rows from the newest history records, so it has
' to run after the rows exist. Every control name starts with the file-type id, which is how the
' add handler finds its row. The condition saves insert a new open row and then close the previous
' open one by setting F_fin. The search box narrows todasEtts as the user types, and elegirEtts
' commits the chosen name and loads that supplier's orders.
Imports System.ComponentModel
Imports System.IO
Imports MySqlConnector

Partial Public Class Subcontratas_form
    Inherits Form

    ''' <summary>
    ''' Rebuilds the panel from scratch with one row of seven controls for each file type of
    ''' submodule 32. Each control is named "&lt;id_tipo_fichero&gt;_&lt;role&gt;_", so handlers can
    ''' get the type id back with Split("_")(0) and find the other controls of the same row by exact
    ''' name.
    ''' </summary>
    Private Sub pintar_documentos_ett()
        Panel_Documentos_Ett.VerticalScroll.Visible = True
        ' Clearing first means calling this again replaces the rows instead of adding a second set
        ' with the same names.
        Panel_Documentos_Ett.Controls.Clear()

        Dim bd As New BBDD
        ' The connection is opened here only when needed and is closed at the end of the method.
        If bd.isOpen = False Then bd.abrirConexion()

        Dim sql_docs As String
        sql_docs = "SELECT t.id_tipo_fichero, t.tipo_fichero
FROM tipos_ficheros AS t
WHERE t.id_submodulo = 32"

        Dim adaptador As New MySqlDataAdapter(sql_docs, bd.conexion)
        Dim tabla_Tipos_fichero = New DataTable
        adaptador.Fill(tabla_Tipos_fichero)

        ' altura is the top of the current row. It starts at 20 and goes up by 50 for each file
        ' type, so the first three rows sit at 20, 70 and 120.
        Dim altura = 20
        For Each fila_fichero In tabla_Tipos_fichero.Rows
            Dim CheckBox As New CheckBox()
            ' For example, type id 7 gives the check box the name "7_documento_", and its other
            ' controls get "7_numero-documento_", "7_DTP-inicio_" and so on.
            CheckBox.Name = fila_fichero("id_tipo_fichero") & "_documento_"
            CheckBox.Text = fila_fichero("tipo_fichero")
            CheckBox.Height = 20
            CheckBox.Width = 210
            CheckBox.Location = New System.Drawing.Point(15, altura)
            CheckBox.Visible = True
            CheckBox.Enabled = True
            Panel_Documentos_Ett.Controls.Add(CheckBox)

            Dim TextoNumero As New TextBox()
            TextoNumero.Name = fila_fichero("id_tipo_fichero") & "_numero-documento_"
            TextoNumero.Text = ""
            TextoNumero.Height = 20
            TextoNumero.Width = 155
            TextoNumero.Location = New System.Drawing.Point(230, altura)
            TextoNumero.Visible = True
            TextoNumero.Enabled = True
            Panel_Documentos_Ett.Controls.Add(TextoNumero)

            Dim DTP_inicio As New DateTimePicker()
            DTP_inicio.Name = fila_fichero("id_tipo_fichero") & "_DTP-inicio_"
            DTP_inicio.Text = ""
            DTP_inicio.Height = 20
            DTP_inicio.Width = 100
            DTP_inicio.Location = New System.Drawing.Point(390, altura)
            DTP_inicio.Visible = True
            DTP_inicio.Enabled = True
            DTP_inicio.Format = DateTimePickerFormat.Short
            Panel_Documentos_Ett.Controls.Add(DTP_inicio)

            Dim DTP_fin As New DateTimePicker()
            DTP_fin.Name = fila_fichero("id_tipo_fichero") & "_DTP-fin_"
            DTP_fin.Text = ""
            DTP_fin.Height = 20
            DTP_fin.Width = 100
            DTP_fin.Location = New System.Drawing.Point(495, altura)
            DTP_fin.Visible = True
            DTP_fin.Enabled = True
            DTP_fin.Format = DateTimePickerFormat.Short
            Panel_Documentos_Ett.Controls.Add(DTP_fin)

            Dim boton_add_doc As New Button()
            boton_add_doc.Name = fila_fichero("id_tipo_fichero") & "_guardar_"
            boton_add_doc.Image = My.Resources.añadir
            boton_add_doc.ImageAlign = ContentAlignment.MiddleCenter
            boton_add_doc.Height = 40
            boton_add_doc.Width = 40
            ' The 40-pixel buttons are placed at altura - 9, so their centre (altura + 11) lines
            ' up with the centre of the 20-pixel inputs (altura + 10).
            boton_add_doc.Location = New System.Drawing.Point(600, altura - 9)
            boton_add_doc.Visible = True
            boton_add_doc.Enabled = True
            ' Only the add button gets a Click handler, and the handler reads the type id from
            ' this button's Name.
            AddHandler boton_add_doc.Click, AddressOf Me.añadir_documento_ett
            Panel_Documentos_Ett.Controls.Add(boton_add_doc)

            Dim boton_modificar_doc As New Button()
            boton_modificar_doc.Name = fila_fichero("id_tipo_fichero") & "_modificar_"
            boton_modificar_doc.Image = My.Resources.folder
            boton_modificar_doc.ImageAlign = ContentAlignment.MiddleCenter
            boton_modificar_doc.Height = 40
            boton_modificar_doc.Width = 40
            boton_modificar_doc.Location = New System.Drawing.Point(645, altura - 9)
            boton_modificar_doc.Visible = True
            boton_modificar_doc.Enabled = False
            Panel_Documentos_Ett.Controls.Add(boton_modificar_doc)

            Dim boton_descargar_doc As New Button()
            boton_descargar_doc.Name = fila_fichero("id_tipo_fichero") & "_descargar_"
            boton_descargar_doc.Image = My.Resources.folder
            boton_descargar_doc.ImageAlign = ContentAlignment.MiddleCenter
            boton_descargar_doc.Height = 40
            boton_descargar_doc.Width = 40
            boton_descargar_doc.Location = New System.Drawing.Point(692, altura - 9)
            boton_descargar_doc.Visible = True
            boton_descargar_doc.Enabled = True
            Panel_Documentos_Ett.Controls.Add(boton_descargar_doc)

            altura = altura + 50
        Next

        bd.cerrarConexion()

    End Sub

    ''' <summary>
    ''' Loads the history rows of the selected supplier (subcontrataSelect) and writes each one into
    ''' the panel controls whose names contain its file-type id. It then reads the open condition
    ''' rows into the condition text boxes. Controls that no row touches keep what
    ''' pintar_documentos_ett gave them.
    ''' </summary>
    Private Sub rellenar_documentos_ett()
        Dim bd As New BBDD
        If bd.isOpen = False Then bd.abrirConexion()

        Dim sql_docs As String
        ' The correlated subquery keeps, for each tipo_fichero of this supplier, only the rows
        ' whose fecha_fin equals the newest fecha_fin. If two rows share that date, both are
        ' returned, and the one read later overwrites the controls.
        sql_docs = "SELECT hd.* 
FROM historico_documentacion_etts AS hd
WHERE hd.CodigoProveedor = @proveedor AND hd.fecha_fin = (SELECT MAX(a.fecha_fin) FROM historico_documentacion_etts AS a WHERE a.tipo_fichero = hd.tipo_fichero AND a.CodigoProveedor = hd.CodigoProveedor)"

        Dim adaptador As New MySqlDataAdapter(sql_docs, bd.conexion)
        adaptador.SelectCommand.Parameters.AddWithValue("@proveedor", subcontrataSelect)
        Dim tabla_docs_etts = New DataTable
        adaptador.Fill(tabla_docs_etts)

        ' For every history row, every control in the panel is scanned and handled according to
        ' its type (check box, text box or date picker).
        For Each fila In tabla_docs_etts.Rows
            Dim id_tipo_fichero As Integer = fila("tipo_fichero")

            For Each c As Control In Panel_Documentos_Ett.Controls

                If TypeOf c Is CheckBox Then
                    Dim casilla As CheckBox = CType(c, CheckBox)
                    If casilla.Name.Contains(id_tipo_fichero) Then
                        casilla.Checked = True
                    End If
                    ' The colour is chosen from how close fecha_fin is. For example, a fecha_fin
                    ' 20 days from now minus 30 days is 10 days ago, which is earlier than Now, so
                    ' the colour is Orange.
                    If fila("fecha_fin").AddDays(-30) < Now Then
                        casilla.ForeColor = Color.Orange
                    ElseIf fila("fecha_fin").AddDays(-10) < Now Then
                        casilla.ForeColor = Color.Red
                    Else
                        casilla.ForeColor = System.Drawing.SystemColors.Control
                    End If
                End If

                If TypeOf c Is TextBox Then
                    Dim caja_texto As TextBox = CType(c, TextBox)
                    If caja_texto.Name.Contains(id_tipo_fichero) Then
                        caja_texto.Text = fila("numero_documento")
                    End If
                    If fila("fecha_fin").AddDays(-30) < Now Then
                        caja_texto.ForeColor = Color.Orange
                    ElseIf fila("fecha_fin").AddDays(-10) < Now Then
                        caja_texto.ForeColor = Color.Red
                    Else
                        caja_texto.ForeColor = System.Drawing.SystemColors.Control
                    End If
                End If

                If TypeOf c Is DateTimePicker Then
                    Dim DateTimePicker As DateTimePicker = CType(c, DateTimePicker)
                    ' Date pickers are matched on the id plus the full suffix, so the start picker
                    ' gets fecha_inicio and the end picker gets fecha_fin.
                    If DateTimePicker.Name.Contains(id_tipo_fichero & "_DTP-inicio_") Then
                        DateTimePicker.Value = (fila("fecha_inicio"))
                    ElseIf DateTimePicker.Name.Contains(id_tipo_fichero & "_DTP-fin_") Then
                        DateTimePicker.Value = (fila("fecha_fin"))
                    End If
                    If fila("fecha_fin").AddDays(-30) < Now Then
                        DateTimePicker.ForeColor = Color.Orange
                    ElseIf fila("fecha_fin").AddDays(-10) < Now Then
                        DateTimePicker.ForeColor = Color.Red
                    Else
                        DateTimePicker.ForeColor = System.Drawing.SystemColors.Control
                    End If
                End If

            Next
        Next

        Dim LeerSQL As MySqlDataReader
        Dim sql As String
        Dim condiciones_generales_id As Integer
        ' F_fin IS NULL selects only the condition rows that are still open.
        sql = "SELECT hc.* 
FROM etts_historico_condiciones_ett AS hc
WHERE hc.id_contrato_ett = " & condiciones_generales_id & " AND hc.F_fin IS NULL"
        LeerSQL = bd.consulta(sql)
        If LeerSQL.HasRows Then
            ' Each row read overwrites the same text boxes, so the last row returned is the one
            ' shown. Format with "N" shows each number with group separators and the culture's
            ' default decimals.
            While LeerSQL.Read
                tb_incr_Nocturna.Text = Format(LeerSQL("Incr_H_Nocturna_Empl"), "N")
                tb_incr_Festivo.Text = Format(LeerSQL("Incr_H_Festiva_Empl"), "N")

                TextBox9.Text = Format(LeerSQL("Precio_Empl_Desplazamiento"), "N")
                TextBox10.Text = Format(LeerSQL("Precio_Empl_Dieta"), "N")
                TextBox11.Text = Format(LeerSQL("Precio_Empl_Incidencia"), "N")

                tb_coste_h_normal.Text = Format(LeerSQL("Precio_Ett_H_Normal"), "N")
                tb_hora_hasta14.Text = Format(LeerSQL("Precio_Ett_H_Nocturna"), "N")
                tb_hora_mas14.Text = Format(LeerSQL("Precio_Ett_H_Festiva"), "N")

                tb_porc_desplazamiento.Text = Format(LeerSQL("Porc_Ett_Desplazamiento"), "N")
                tb_porc_dieta.Text = Format(LeerSQL("Porc_Ett_Dieta"), "N")
                tb_porc_incidencia.Text = Format(LeerSQL("Porc_Ett_Incidencia"), "N")

            End While
        End If
        ' The reader is closed before cerrarConexion closes the connection underneath it.
        LeerSQL.Close()

        bd.cerrarConexion()

    End Sub

    ''' <summary>
    ''' Joins ruta_archivos and carpeta_upload with no separator between them, so any separator has
    ''' to be part of one of the two values. Dir with FileAttribute.Directory returns "" when
    ''' nothing exists at the path, and in that case MkDir creates the folder. The function returns
    ''' the joined path.
    ''' </summary>
    Private Function crear_carpeta_upload(carpeta_upload As String)
        Dim ruta As String = ruta_archivos & carpeta_upload

        If Dir(ruta, FileAttribute.Directory) = "" Then
            MkDir(ruta)
        End If

        Return ruta
    End Function

    ''' <summary>
    ''' Click handler for each row's add button. For example, "7_guardar_" split on "_" gives "7",
    ''' which finds "7_numero-documento_", "7_DTP-inicio_" and "7_DTP-fin_". Nothing happens while
    ''' no supplier is selected.
    ''' </summary>
    Private Sub añadir_documento_ett(ByVal sender As Button, ByVal e As System.EventArgs)
        If subcontrataSelect <> "" Then
            Dim id_tipo_fichero As String = sender.Name.Split("_")(0)
            Dim numero_documento As TextBox = Panel_Documentos_Ett.Controls(id_tipo_fichero & "_numero-documento_")
            Dim DTP_inicio As DateTimePicker = Panel_Documentos_Ett.Controls(id_tipo_fichero & "_DTP-inicio_")
            Dim DTP_fin As DateTimePicker = Panel_Documentos_Ett.Controls(id_tipo_fichero & "_DTP-fin_")

            Dim bd As New BBDD
            If bd.isOpen = False Then bd.abrirConexion()

            Dim sql As String = "INSERT INTO historico_documentacion_etts (CodigoProveedor, tipo_fichero, numero_documento, fecha_inicio, fecha_fin) VALUES (@proveedor, @tipo_fichero, @numero, @fecha_inicio, @fecha_fin)"
            Dim insercion As New MySqlCommand(sql, bd.conexion)
            insercion.Parameters.AddWithValue("@proveedor", subcontrataSelect)
            insercion.Parameters.AddWithValue("@tipo_fichero", id_tipo_fichero)
            insercion.Parameters.AddWithValue("@numero", numero_documento.Text)
            ' Both dates are sent as yyyy-MM-dd text, so only the date part of each picker is
            ' stored.
            insercion.Parameters.AddWithValue("@fecha_inicio", DTP_inicio.Value.ToString("yyyy-MM-dd"))
            insercion.Parameters.AddWithValue("@fecha_fin", DTP_fin.Value.ToString("yyyy-MM-dd"))
            insercion.ExecuteNonQuery()

            bd.cerrarConexion()

            ' The connection is closed before the refresh, because rellenar_documentos_ett opens
            ' its own connection and reloads the panel, which now includes the new row.
            rellenar_documentos_ett()
        End If
    End Sub

    ''' <summary>
    ''' Saves commission conditions for the selected centre (centroscotizacionSelect) as a new
    ''' version. It finds the open row, inserts a new open row, and then sets F_fin = Now() on the
    ''' old row. The id is read before the insert so that the new row, which also has F_fin NULL, is
    ''' not mistaken for the old one.
    ''' </summary>
    Private Sub añadir_condiciones_ett_comision_ett()
        Dim centro_cotizacion_id As String = centroscotizacionSelect
        Dim fecha_inicio As String = dtp_inicio_condiciones_ett.Value.ToString("yyyy-MM-dd")

        ' An empty box becomes 0. Any other text goes through Decimal.Parse with the current
        ' culture, so non-numeric text throws here, before anything is written to the database.
        Dim hasta14 As Decimal = If(tb_hora_hasta14.Text.Length = 0, 0D, Decimal.Parse(tb_hora_hasta14.Text))
        Dim mas14 As Decimal = If(tb_hora_mas14.Text.Length = 0, 0D, Decimal.Parse(tb_hora_mas14.Text))

        Dim Porc_desp As Decimal = If(tb_porc_desplazamiento.Text.Length = 0, 0D, Decimal.Parse(tb_porc_desplazamiento.Text))
        Dim Porc_dieta As Decimal = If(tb_porc_dieta.Text.Length = 0, 0D, Decimal.Parse(tb_porc_dieta.Text))
        Dim Porc_incid As Decimal = If(tb_porc_incidencia.Text.Length = 0, 0D, Decimal.Parse(tb_porc_incidencia.Text))

        Dim bd As New BBDD
        If bd.isOpen = False Then bd.abrirConexion()

        Dim sql As String
        Dim LeerSQL As MySqlDataReader

        ' The value -1 means no open row was found. It then stays -1 and the closing UPDATE is
        ' skipped.
        Dim condicion_generales_id As Integer = -1

        'seleccionamos los id de los contratos que cambiamos, para marcarlos con fecha fin
        sql = "SELECT hc.id_Condiciones_Etts 
FROM etts_historico_condiciones_ett_comision_ett AS hc
WHERE hc.id_centro_cotizacion = @centro AND hc.F_fin IS NULL"
        Dim consulta_condiciones As New MySqlCommand(sql, bd.conexion)
        consulta_condiciones.Parameters.AddWithValue("@centro", centro_cotizacion_id)
        LeerSQL = consulta_condiciones.ExecuteReader()
        If LeerSQL.HasRows Then
            While LeerSQL.Read
                ' If several rows are open, only the id read last is kept, and only that row gets
                ' closed.
                condicion_generales_id = LeerSQL("id_Condiciones_Etts")
            End While
        End If
        LeerSQL.Close()

        'insertamos los nuevo contratos
        sql = "INSERT INTO etts_historico_condiciones_ett_comision_ett (id_centro_cotizacion, Coste_Hora_Facturada_hasta14, Coste_Hora_Facturada_mas14, Porc_Ett_Desplazamiento, Porc_Ett_Dieta, Porc_Ett_Incidencia, 
                            F_inicio, cod_empl_creacion, Fh_creacion) VALUES (@centro, @hasta14, @mas14, @porc_desp, 
                            @porc_dieta, @porc_incid, @fecha_inicio, @usuario, Now())"

        ' Parameters follow the INSERT column order: @hasta14 (tb_hora_hasta14) fills
        ' Coste_Hora_Facturada_hasta14 and @mas14 (tb_hora_mas14) fills
        ' Coste_Hora_Facturada_mas14, the boxes recuperar_datos_comision_ett fills back. F_fin is
        ' left out so the new row starts open.
        Dim insercion As New MySqlCommand(sql, bd.conexion)
        insercion.Parameters.AddWithValue("@centro", centro_cotizacion_id)
        insercion.Parameters.AddWithValue("@hasta14", hasta14)
        insercion.Parameters.AddWithValue("@mas14", mas14)
        insercion.Parameters.AddWithValue("@porc_desp", Porc_desp)
        insercion.Parameters.AddWithValue("@porc_dieta", Porc_dieta)
        insercion.Parameters.AddWithValue("@porc_incid", Porc_incid)
        insercion.Parameters.AddWithValue("@fecha_inicio", fecha_inicio)
        insercion.Parameters.AddWithValue("@usuario", _auth_id)
        insercion.ExecuteNonQuery()

        'marcamos con fecha fin los contratos cambiados y que estaban activos
        If condicion_generales_id <> -1 Then
            ' F_fin is set from the server clock through MySQL's Now(). The id is an Integer, so
            ' it is joined into the SQL as digits.
            sql = "UPDATE etts_historico_condiciones_ett_comision_ett SET F_fin = Now() WHERE id_Condiciones_Etts = " & condicion_generales_id
            bd.manipuladorDatos(sql)
        End If

        bd.cerrarConexion()
    End Sub

    ''' <summary>
    ''' Same versioning as the commission save, but the open row is looked up by both centre and job
    ''' position (id_puestoSelect), and the values come from the hourly-price boxes.
    ''' </summary>
    Private Sub añadir_condiciones_ett_por_categoria()
        Dim centro_cotizacion_id As String = centroscotizacionSelect
        Dim cat_id As String = id_puestoSelect
        Dim fecha_inicio As String = dtp_inicio_condiciones_ett.Value.ToString("yyyy-MM-dd")

        ' The same rule applies: an empty box gives 0 and other text is parsed with Decimal.Parse
        ' before any SQL runs.
        Dim h_normal As Decimal = If(tb_coste_h_normal.Text.Length = 0, 0D, Decimal.Parse(tb_coste_h_normal.Text))
        Dim h_inc_Noct As Decimal = If(tb_incr_Nocturna.Text.Length = 0, 0D, Decimal.Parse(tb_incr_Nocturna.Text))
        Dim h_inc_fest As Decimal = If(tb_incr_Festivo.Text.Length = 0, 0D, Decimal.Parse(tb_incr_Festivo.Text))

        Dim bd As New BBDD
        If bd.isOpen = False Then bd.abrirConexion()

        Dim sql As String
        Dim LeerSQL As MySqlDataReader

        ' The value -1 stays when no open row exists for this centre and position, and then no row
        ' is closed.
        Dim condicion_generales_id As Integer = -1

        'seleccionamos los id de los contratos que cambiamos, para marcarlos con fecha fin
        sql = "SELECT hc.id_Condiciones_Etts 
FROM etts_historico_condiciones_ett_por_categoria AS hc
WHERE hc.id_centro_cotizacion = @centro AND hc.id_puesto = @puesto AND hc.F_fin IS NULL"
        Dim consulta_condiciones As New MySqlCommand(sql, bd.conexion)
        consulta_condiciones.Parameters.AddWithValue("@centro", centro_cotizacion_id)
        consulta_condiciones.Parameters.AddWithValue("@puesto", cat_id)
        LeerSQL = consulta_condiciones.ExecuteReader()
        If LeerSQL.HasRows Then
            While LeerSQL.Read
                condicion_generales_id = LeerSQL("id_Condiciones_Etts")
            End While
        End If
        LeerSQL.Close()

        'insertamos los nuevo contratos
        sql = "INSERT INTO etts_historico_condiciones_ett_por_categoria (id_centro_cotizacion, id_puesto, Precio_H_Normal, Porc_H_Nocturna, Porc_H_Festiva, 
                            F_inicio, cod_empl_creacion, Fh_creacion) VALUES (@centro, @puesto, @h_normal, @h_inc_noct, @h_inc_fest, @fecha_inicio, @usuario, Now())"

        ' @h_inc_noct (tb_incr_Nocturna) fills Porc_H_Nocturna and @h_inc_fest (tb_incr_Festivo) fills
        ' Porc_H_Festiva, following the column order of the INSERT.
        Dim insercion As New MySqlCommand(sql, bd.conexion)
        insercion.Parameters.AddWithValue("@centro", centro_cotizacion_id)
        insercion.Parameters.AddWithValue("@puesto", cat_id)
        insercion.Parameters.AddWithValue("@h_normal", h_normal)
        insercion.Parameters.AddWithValue("@h_inc_noct", h_inc_Noct)
        insercion.Parameters.AddWithValue("@h_inc_fest", h_inc_fest)
        insercion.Parameters.AddWithValue("@fecha_inicio", fecha_inicio)
        insercion.Parameters.AddWithValue("@usuario", _auth_id)
        insercion.ExecuteNonQuery()

        'marcamos con fecha fin los contratos cambiados y que estaban activos
        If condicion_generales_id <> -1 Then
            sql = "UPDATE etts_historico_condiciones_ett_por_categoria SET F_fin = Now() WHERE id_Condiciones_Etts = " & condicion_generales_id
            ' Closes only the previous version found before the insert; the row just inserted
            ' stays open.
            bd.manipuladorDatos(sql)
        End If

        bd.cerrarConexion()
    End Sub

    Private Sub Condiciones_etts_por_categoria_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Condiciones_etts_por_categoria.Click
        ' The button click only hands the work to the versioned save.
        añadir_condiciones_ett_por_categoria()
    End Sub

    Private Sub Condiciones_etts_comision_ett_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Condiciones_etts_comision_ett.Click
        añadir_condiciones_ett_comision_ett()
    End Sub

    ''' <summary>
    ''' Records a contract row that links the selected centre, the order (pedidosSelect) and the
    ''' parent company chosen in cb_Solvirel, then reloads the grid of open orders for the centre.
    ''' </summary>
    Private Sub Guardar_contrato_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Guardar_contrato.Click
        ' SelectedValue is converted to Integer here, before the selection check, so this
        ' conversion runs even when nothing is inserted.
        Dim empresa_matriz_id As Integer = cb_Solvirel.SelectedValue

        If centroscotizacionSelect <> "" And pedidosSelect <> "" Then
            Dim ett_id As String = subcontrataSelect
            ' The centre string is converted implicitly to Integer, and text that is not numeric
            ' throws InvalidCastException.
            Dim centro_de_cotizacion_id As Integer = centroscotizacionSelect
            Dim id_pedido_murano As String = pedidosSelect
            Dim usuario_id As Integer = _auth_id
            ' IIf turns an empty box into 0. Integer.Parse accepts only whole numbers, so "40"
            ' becomes 40.0 while "7.5" throws.
            Dim horas_contratadas As Double = Integer.Parse(IIf(tb_HorasPrevistas.Text = "", 0, tb_HorasPrevistas.Text))

            Dim fecha_inicio_contrato As String = dtp_F_pedido_ett.Value.ToString("yyyy-MM-dd")
            Dim fecha_finpre_contrato As String = DateTimePicker6.Value.ToString("yyyy-MM-dd")
            ' The creation time comes from the client clock, unlike the condition inserts above,
            ' which use the server's Now().
            Dim fecha_creacion As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss")

            Dim bd As New BBDD
            If bd.isOpen = False Then bd.abrirConexion()

            Dim sql As String

            sql = "INSERT INTO etts_contrato_pedido (id_centro_cotizacion, id_codigoPedidoMurano, id_empresaMatriz, fecha_contrato, fecha_fin_contrato_prevista, horas_previstas, id_usuario_creacion, fecha_creacion) VALUES
                            (@centro, @pedido, @empresa, @fecha_contrato, @fecha_fin, @horas, @usuario, @fecha_creacion)"
            Dim insercion As New MySqlCommand(sql, bd.conexion)
            insercion.Parameters.AddWithValue("@centro", centro_de_cotizacion_id)
            insercion.Parameters.AddWithValue("@pedido", id_pedido_murano)
            insercion.Parameters.AddWithValue("@empresa", empresa_matriz_id)
            insercion.Parameters.AddWithValue("@fecha_contrato", fecha_inicio_contrato)
            insercion.Parameters.AddWithValue("@fecha_fin", fecha_finpre_contrato)
            insercion.Parameters.AddWithValue("@horas", horas_contratadas)
            insercion.Parameters.AddWithValue("@usuario", usuario_id.ToString())
            insercion.Parameters.AddWithValue("@fecha_creacion", fecha_creacion)
            insercion.ExecuteNonQuery()

            bd.cerrarConexion()

            ' The grid is bound to a fresh BindingSource over the reloaded list, so it shows the
            ' contract just saved.
            todosPedidosAbiertos = subcontratas.getPedidosAbiertos(centroscotizacionSelect)
            Dim origen_datos_pedidos As New BindingSource
            origen_datos_pedidos.DataSource = todosPedidosAbiertos
            dtg_pedidos_cybenor.DataSource = origen_datos_pedidos

        End If
    End Sub

    ''' <summary>
    ''' Type-ahead filter that runs once the text is longer than one character. The text is
    ''' lower-cased and split on spaces, and each non-empty term narrows the result with a
    ''' case-insensitive substring test, so every term must match. For example, "con sur" keeps only
    ''' names that contain both "con" and "sur".
    ''' </summary>
    Private Sub Etts_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Etts.TextChanged
        If sender.Text.ToString.Count > 1 Then
            Dim valoresSeparados = Etts.Text.ToLower.Split(New Char() {" "c})
            Lista_etts.Items.Clear()

            Dim result As String() = todasEtts.ToArray

            For Each valorSeparado In valoresSeparados
                If valorSeparado <> "" Then
                    ' Distinct removes repeated names, so the count checks below work on unique
                    ' entries.
                    result = result.Where(Function(s) s.ToLower.Contains(valorSeparado)).Select(Function(s) s).Distinct.ToArray
                End If
            Next

            ' With one match the name is selected and committed at once; with no match the last
            ' typed character is removed; with several matches the list is shown.
            If result.Count = 1 Then
                Lista_etts.Items.AddRange(result)
                Lista_etts.SetSelected(0, True)
                Call elegirEtts()
                Lista_etts.Hide()
            ElseIf result.Count = 0 Then
                ' Removing a character sets Text, which raises this handler again on the shorter
                ' text. This repeats until something matches or the text is down to one character.
                Etts.Text = Etts.Text.Remove(Etts.Text.Length - 1)
                Etts.Select(Etts.Text.Length, 0)
            Else
                Lista_etts.Items.AddRange(result)
                Lista_etts.Show()
                Lista_etts.BringToFront()
            End If

            ' The list is sized for its items plus one spare row, with at least two rows. For
            ' example, 3 items give 4 × ItemHeight and an empty list gives 2 × ItemHeight.
            Lista_etts.Height = Lista_etts.ItemHeight * (Math.Max(Lista_etts.Items.Count, 1) + 1)
        Else
            sender.Text.ToString().Count
        End If
    End Sub

    'Controla todo lo que pasa tras elegir una ett
    Private Sub elegirEtts()
        ' Does nothing when no list item is selected.
        If Lista_etts.SelectedIndex < 0 Then
            Exit Sub
        Else
            Dim elegir = Lista_etts.SelectedItem.ToString
            ' Etts_ids is looked up by the displayed name to get id_proveedor.
            EttsSelect = Etts_ids(elegir)("id_proveedor")

            ' The handler is detached while the chosen name is written, so that writing it does
            ' not filter the list again. It is attached again right after.
            RemoveHandler Etts.TextChanged, AddressOf Etts_TextChanged
            Etts.Text = elegir
            ' Read-only locks the committed choice, so the box no longer accepts typing.
            Etts.ReadOnly = True
            Etts.BackColor = Color.White
            AddHandler Etts.TextChanged, AddressOf Etts_TextChanged

            Lista_etts.Enabled = False
            Lista_etts.Items.Clear()
            Lista_etts.Hide()

            ' Gets the supplier's Murano id from the chosen name, then loads its orders for the
            ' company selected in cb_empresa, followed by the order ids.
            Dim idetts As String = subcontratas.id_proveedor_murano(Etts.Text)
            todosPedidos_empleados = subcontratas.getPedidos(idetts, cb_empresa.SelectedValue)
            pedidos_empleados_ids = subcontratas.getIdsPedidos()

        End If
    End Sub

    ''' <summary>
    ''' Enter commits the highlighted item, or the first item when none is highlighted. Setting
    ''' Etts.Text here raises Etts_TextChanged, which filters the list again before elegirEtts runs.
    ''' </summary>
    Private Sub Lista_etts_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Lista_etts.KeyUp
        If e.KeyCode = Keys.Enter Then
            If Lista_etts.SelectedItem = Nothing Then
                Lista_etts.SelectedIndex = 0
            End If
            Etts.Text = Lista_etts.SelectedItem.ToString
            Lista_etts.Hide()
            elegirEtts()
        End If
    End Sub

    Private Sub lista_Etts_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Lista_etts.Click
        ' A mouse click commits whatever item is currently selected.
        elegirEtts()
    End Sub

End Class
