' Reads and writes ett contract data for the subcontractors form and builds the certification tab
' at run time. Both lookups take the conditions row in force on the date in dtp_F_pedido_ett and
' return it as a Hashtable, with "0" strings when no row applies. The button handler inserts an
' etts_contrato_pedido row and rebinds the order grid. On the certification tab, entering builds
' the header and period pickers once, each period change runs filtrar_ett_asuntos to rebuild the
' ett and asunto button groups, and each of those buttons runs filtrar_empleados. All of these
' share tlp_certificar, where groups and pickers are found and removed by Name.
Imports System.Runtime.CompilerServices
Imports MySqlConnector
Partial Public Class Subcontratas_form
    Inherits System.Windows.Forms.Form

    'si existe un contrato vigente, da el id del contrato para el etts. Sino, muestra un registro vacio
    Public Function recuperar_datos_comision_ett(ett As Integer) As Hashtable
        ' Returns the six commission fields of the single conditions row for centre ett that is in
        ' force on the order date. The keys are the same whether or not a row is found, so callers
        ' can index them without checking.
        Dim hashtable_datos_comision As New Hashtable()
        Dim sqlConector As New BBDD
        'verificamos si abierta la conexion
        If sqlConector.isOpen = False Then
            sqlConector.abrirConexion()
        End If

        ' Formatted as yyyy-MM-dd so that the string compares correctly against the F_inicio and
        ' F_fin dates in the query.
        Dim fecha_pedido = dtp_F_pedido_ett.Value.ToString("yyyy-MM-dd")

        ' A row matches when it started strictly before the order date and either ends strictly
        ' after it or has no end, so a row starting on the order date itself does not match. When
        ' several rows overlap, ORDER BY F_inicio DESC LIMIT 1 keeps the one with the latest
        ' start.
        Dim consulta As String = "SELECT hc.id_Condiciones_Etts, hc.Coste_Hora_Facturada_hasta14, hc.Coste_Hora_Facturada_mas14, hc.Porc_Ett_Desplazamiento, hc.Porc_Ett_Dieta, hc.Porc_Ett_Incidencia 
FROM etts_historico_condiciones_ett_comision_ett AS hc
WHERE hc.id_centro_cotizacion = '" & ett & "' AND hc.F_inicio < '" & fecha_pedido & "' AND (hc.F_fin > '" & fecha_pedido & "' OR hc.F_fin IS NULL) ORDER BY hc.F_inicio DESC LIMIT 1"

        Dim reader As MySqlDataReader
        reader = sqlConector.consulta(consulta)
        ' With no matching row every key gets the string "0" instead of a column value, so
        ' consumers must convert whatever type they receive.
        If reader.HasRows = False Then
            reader.Close()
            hashtable_datos_comision.Add("id_Condiciones_Etts", "0")
            hashtable_datos_comision.Add("Coste_Hora_Facturada_hasta14", "0")
            hashtable_datos_comision.Add("Coste_Hora_Facturada_mas14", "0")
            hashtable_datos_comision.Add("Porc_Ett_Desplazamiento", "0")
            hashtable_datos_comision.Add("Porc_Ett_Dieta", "0")
            hashtable_datos_comision.Add("Porc_Ett_Incidencia", "0")
        Else

            ' Because of LIMIT 1 this loop runs once; a second pass would make Hashtable.Add throw
            ' on the repeated keys.
            While reader.Read()
                hashtable_datos_comision.Add("id_Condiciones_Etts", reader("id_Condiciones_Etts"))
                hashtable_datos_comision.Add("Coste_Hora_Facturada_hasta14", reader("Coste_Hora_Facturada_hasta14"))
                hashtable_datos_comision.Add("Coste_Hora_Facturada_mas14", reader("Coste_Hora_Facturada_mas14"))
                hashtable_datos_comision.Add("Porc_Ett_Desplazamiento", reader("Porc_Ett_Desplazamiento"))
                hashtable_datos_comision.Add("Porc_Ett_Dieta", reader("Porc_Ett_Dieta"))
                hashtable_datos_comision.Add("Porc_Ett_Incidencia", reader("Porc_Ett_Incidencia"))
            End While
            reader.Close()
        End If
        ' The reader has already been closed on both branches before the connection is closed
        ' here.
        sqlConector.cerrarConexion()

        Return hashtable_datos_comision
    End Function

    ''' <summary>
    ''' Same lookup as recuperar_datos_comision_ett, but against the per-category table and also
    ''' filtered by id_puesto. It returns the normal hourly price and the night and holiday
    ''' percentages.
    ''' </summary>
    Public Function recuperar_datos_ett_por_categoria(ett As Integer, id_puesto As String) As Hashtable
        Dim hashtable_datos_ett_por_categoria As New Hashtable()
        Dim sqlConector As New BBDD
        'verificamos si abierta la conexion
        If sqlConector.isOpen = False Then
            sqlConector.abrirConexion()
        End If

        Dim fecha_pedido = dtp_F_pedido_ett.Value.ToString("yyyy-MM-dd")

        ' id_puesto is escaped, and Nothing becomes an empty string, which matches only rows whose
        ' id_puesto is empty. The date window and the latest-start rule are the same as in the
        ' commission lookup.
        Dim consulta As String = "SELECT hc.id_Condiciones_Etts, hc.id_puesto, hc.Precio_H_Normal, hc.Porc_H_Nocturna, hc.Porc_H_Festiva 
FROM etts_historico_condiciones_ett_por_categoria AS hc
WHERE hc.id_centro_cotizacion = '" & ett & "' AND id_puesto = '" & MySqlHelper.EscapeString(If(id_puesto, "")) & "' AND hc.F_inicio < '" & fecha_pedido & "' AND (hc.F_fin > '" & fecha_pedido & "' OR hc.F_fin IS NULL) ORDER BY hc.F_inicio DESC LIMIT 1"

        Dim reader As MySqlDataReader
        reader = sqlConector.consulta(consulta)
        If reader.HasRows = False Then
            reader.Close()
            ' The fallback sets id_puesto to "0", not to the requested value.
            hashtable_datos_ett_por_categoria.Add("id_Condiciones_Etts", "0")
            hashtable_datos_ett_por_categoria.Add("id_puesto", "0")
            hashtable_datos_ett_por_categoria.Add("Precio_H_Normal", "0")
            hashtable_datos_ett_por_categoria.Add("Porc_H_Nocturna", "0")
            hashtable_datos_ett_por_categoria.Add("Porc_H_Festiva", "0")
        Else

            While reader.Read()
                hashtable_datos_ett_por_categoria.Add("id_Condiciones_Etts", reader("id_Condiciones_Etts"))
                hashtable_datos_ett_por_categoria.Add("id_puesto", reader("id_puesto"))
                hashtable_datos_ett_por_categoria.Add("Precio_H_Normal", reader("Precio_H_Normal"))
                hashtable_datos_ett_por_categoria.Add("Porc_H_Nocturna", reader("Porc_H_Nocturna"))
                hashtable_datos_ett_por_categoria.Add("Porc_H_Festiva", reader("Porc_H_Festiva"))
            End While
            reader.Close()
        End If
        sqlConector.cerrarConexion()

        Return hashtable_datos_ett_por_categoria
    End Function

    ''' <summary>
    ''' Creates a contract for the selected centre and order, dated from dtp_F_pedido_ett with the
    ''' planned end taken from DateTimePicker6, then rebinds the open-orders grid.
    ''' </summary>
    Private Sub bt_preciohora_personal_Click(sender As Object, e As EventArgs) Handles bt_preciohora_personal.Click
        Dim ett As Integer = cb_Solvirel.SelectedValue

        ' Nothing is inserted unless both a centre and an order are selected; `And` evaluates both
        ' comparisons.
        Dim selected As Boolean = centroscotizacionSelect <> "" And pedidosSelect <> ""

        If selected Then
            Dim subcontrtas As String = subcontrataSelect
            Dim centrocoti As Integer = centroscotizacionSelect
            Dim pedid As String = pedidosSelect
            Dim id_proveedorMurano As Integer = _auth_id
            ' Empty text counts as 0 hours. Any other text must parse as a whole number, so a
            ' value such as 7.5 throws FormatException here, before the insert runs.
            Dim horas_prev As Double = Integer.Parse(IIf(tb_HorasPrevistas.Text = "", 0, tb_HorasPrevistas.Text))

            Dim fecha_contrato As String = dtp_F_pedido_ett.Value.ToString("yyyy-MM-dd")

            Dim fecha_previstaFin As String = DateTimePicker6.Value.ToString("yyyy-MM-dd")
            ' The creation timestamp comes from the local clock of this machine.
            Dim timeNow As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
            'agregar un contrato nuevo 
            Dim sqlConector As New BBDD
            'verificamos si abierta la conexion
            If sqlConector.isOpen = False Then
                sqlConector.abrirConexion()
            End If

            ' The selected value of cb_Solvirel is stored as id_empresaMatriz, and _auth_id is
            ' stored as id_usuario_creacion.
            Dim query As String = "INSERT INTO etts_contrato_pedido (id_centro_cotizacion, id_codigoPedidoMurano, id_empresaMatriz, fecha_contrato, fecha_fin_contrato_prevista, horas_previstas, id_usuario_creacion, fecha_creacion) VALUES
                            (" & centrocoti & ", '" & MySqlHelper.EscapeString(pedid) & "', " & ett & ", '" & fecha_contrato & "', '" & fecha_previstaFin & "', " & horas_prev & ", '" & id_proveedorMurano & "', '" & timeNow & "')"

            ' The connection is opened just for this statement and closed right after it.
            sqlConector.manipuladorDatos(query)
            sqlConector.cerrarConexion()

            Dim bs = New BindingSource
            bs.DataSource = todosPedidosAbiertos

            dtg_pedidos_cybenor.DataSource = bs


        End If
    End Sub

    Private Sub TabPage_certificar_Enter(sender As Object, e As EventArgs) Handles TabPage_certificar.Enter
        Dim ff As New Subcontratas(_id_empresa, _auth_id)

        ' Builds the header only while tlp_certificar is empty, so entering the tab again keeps
        ' the existing controls and the chosen period.
        If tlp_certificar.Controls.Count = 0 Then
            Dim lb_num_certificacion As New Label
            lb_num_certificacion = ff.crear_cuadro_herramienta(4, "lb_num_certificacion", "Certificación", "", 1)

            Dim lb_periodo As New Label
            lb_periodo = ff.crear_cuadro_herramienta(4, "lb_periodo", "Periodo", "", 1)

            Dim dtp_inicio As New DateTimePicker
            dtp_inicio = ff.crear_cuadro_herramienta(3, "dtp_inicio", "", "", 1)
            ' The start picker gets its value before its handler is attached, so this assignment
            ' does not run the filter.
            dtp_inicio.Value = DateSerial(Year(Now), Month(Now), 1)
            AddHandler dtp_inicio.ValueChanged, AddressOf filtrar_ett_asuntos

            Dim dtp_fin As New DateTimePicker
            dtp_fin = ff.crear_cuadro_herramienta(3, "dtp_fin", "", "", 1)
            ' Here the handler is attached first, so setting the end date fires
            ' filtrar_ett_asuntos whenever the value changes. At that moment neither picker is in
            ' tlp_certificar yet, so that first run uses the current-month defaults and places
            ' gb_ett and gb_asuntos in row 2.
            AddHandler dtp_fin.ValueChanged, AddressOf filtrar_ett_asuntos
            ' Day 0 of the next month is the last day of the current one. In March, DateSerial(y,
            ' 4, 0) gives 31 March; in December, month 13 rolls into January of the next year and
            ' day 0 gives 31 December.
            dtp_fin.Value = DateSerial(Year(Now), Month(Now) + 1, 0)

            ' Row 0 holds the certification label; row 1 holds the period label, with the start
            ' and end pickers in columns 1 and 2.
            tlp_certificar.Controls.Add(lb_num_certificacion, 0, 0)
            tlp_certificar.Controls.Add(lb_periodo, 0, 1)
            tlp_certificar.Controls.Add(dtp_inicio, 1, 1)
            tlp_certificar.Controls.Add(dtp_fin, 2, 1)
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the ett and asunto button groups for the period set in the pickers; it is the
    ''' ValueChanged handler of both pickers.
    ''' </summary>
    Public Sub filtrar_ett_asuntos(sender As Object, e As EventArgs)
        Dim ff As New Subcontratas(_id_empresa, _auth_id)

        Dim listadogr = ff.ObtenerControles(Of GroupBox)(tlp_certificar)
        For Each ctrl In listadogr
            ' Removes every result group first, including those built by filtrar_empleados, since
            ' they depend on the old period and adding again would stack new groups into the same
            ' cells.
            If ctrl.Name = "gb_ett" Or ctrl.Name = "gb_asuntos" Or ctrl.Name = "gb_empleados" Or ctrl.Name = "gb_resumen" Or ctrl.Name = "gb_totales" Then
                Dim grupo As New GroupBox
                grupo = CType(ctrl, GroupBox)
                tlp_certificar.Controls.Remove(grupo)
            End If
        Next


        ' Defaults to the current month; the picker values below replace these when the pickers
        ' are found in tlp_certificar.
        Dim fecha_ini As DateTime = DateSerial(Year(Now), Month(Now), 1)
        Dim fechainicio As String = fecha_ini.ToString("yyyy-MM-dd")
        fecha_ini = DateSerial(Year(Now), Month(Now) + 1, 0)
        Dim fechafin As String = fecha_ini.ToString("yyyy-MM-dd")

        Dim dtps As List(Of DateTimePicker) = ff.ObtenerControles(Of DateTimePicker)(tlp_certificar)
        ' Pickers are matched by Name, so these names must stay equal to the ones given in
        ' TabPage_certificar_Enter, otherwise the defaults remain in use.
        For Each d In dtps
            Dim dtp_cc As New DateTimePicker
            If d.Name = "dtp_inicio" Then
                fecha_ini = CType(d, DateTimePicker).Value
                fechainicio = fecha_ini.ToString("yyyy-MM-dd")
            ElseIf d.Name = "dtp_fin" Then
                fecha_ini = CType(d, DateTimePicker).Value
                fechafin = fecha_ini.ToString("yyyy-MM-dd")
            End If
        Next

        Dim gb_ett As New GroupBox
        gb_ett = ff.crear_groupbox("gb_ett", "E.T.T.", "")
        Dim empresamur As String = ff.empresa_murano(_id_empresa)
        Dim det As New DataTable
        ' Lists each provider of the company code from empresa_murano once, and only when it has a
        ' historico_picajes row with f_picaje inside the period; the inner join to hp drops
        ' providers without one. The columns are aliased id and cod, the same pair the asunto
        ' query uses.
        det = ff.Consulta_datatable("SELECT DISTINCT pr.IdProveedor as id, pr.RazonSocial as cod From murano.murano_Proveedores AS pr 
                                        LEFT JOIN centros_cotizacion as cc on cc.murano_CodigoEmpresa=pr.CodigoEmpresa And cc.murano_CodigoProveedor=pr.CodigoProveedor
                                        LEFT JOIN etts_contrato_pedido as t on t.id_centro_cotizacion=cc.id_centro_cotizacion 
                                        LEFT JOIN historico_contratos as hc on cc.id_centro_cotizacion=hc.id_centro_cotizacion
                                        INNER JOIN historico_picajes as hp on hc.id_historico_contrato=hp.id_historico_contrato
                                        WHERE pr.CodigoEmpresa='" & empresamur & "' AND hp.f_picaje >= '" & fechainicio & "' AND hp.f_picaje <= '" & fechafin & "';")
        Dim tlp_ett As New TableLayoutPanel
        tlp_ett = ff.crear_tlp_botones(1, 4, "tlp_ett", 1, det)

        ' Every ett button runs filtrar_empleados. Handlers go only onto the new buttons, because
        ' the old ones left with the removed group.
        Dim buttons As List(Of Button) = ff.ObtenerControles(Of Button)(tlp_ett)
        For Each btn In buttons
            Dim btn_cc As New Button
            AddHandler btn.Click, AddressOf filtrar_empleados
        Next

        gb_ett.Controls.Add(tlp_ett)

        Dim gb_asuntos As New GroupBox

        gb_asuntos = ff.crear_groupbox("gb_asuntos", "Asuntos", "")
        Dim dt_asun As New DataTable
        ' An asunto appears when one of its subasuntos has a historico_picajes row in the period
        ' and the contract's centre has an id_cuenta_cotizacion in the listed set.
        dt_asun = ff.Consulta_datatable("SELECT DISTINCT a.id_asunto as id, a.asunto as cod From asuntos AS a 
                                        LEFT JOIN subasuntos as s on s.id_asunto=a.id_asunto
                                        INNER JOIN historico_picajes as hp on hp.id_subasunto=s.id_subasunto
                                        LEFT JOIN historico_contratos as hc on hc.id_historico_contrato=hp.id_historico_contrato
                                        LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=hc.id_centro_cotizacion
                                        WHERE cc.id_cuenta_cotizacion IN (21,24,25) AND hp.f_picaje >= '" & fechainicio & "' AND hp.f_picaje <= '" & fechafin & "';")
        Dim tlp_asuntos As New TableLayoutPanel
        tlp_asuntos = ff.crear_tlp_botones(3, 4, "tlp_asuntos", 1, dt_asun)

        Dim buttons2 As List(Of Button) = ff.ObtenerControles(Of Button)(tlp_asuntos)
        For Each btn In buttons2
            Dim btn_cc As New Button
            AddHandler btn.Click, AddressOf filtrar_empleados
        Next

        gb_asuntos.Controls.Add(tlp_asuntos)


        ' Both groups start at row 2, below the header rows, and each spans 4 columns and 4 rows:
        ' gb_ett from column 0 and gb_asuntos from column 4.
        tlp_certificar.Controls.Add(gb_ett, 0, 2)
        tlp_certificar.SetColumnSpan(gb_ett, 4)
        tlp_certificar.SetRowSpan(gb_ett, 4)
        tlp_certificar.Controls.Add(gb_asuntos, 4, 2)
        tlp_certificar.SetColumnSpan(gb_asuntos, 4)
        tlp_certificar.SetRowSpan(gb_asuntos, 4)

    End Sub

    ''' <summary>
    ''' Runs when an ett or asunto button is clicked. It clears only the groups below the selectors
    ''' and keeps gb_ett and gb_asuntos, so the choice can still be changed.
    ''' </summary>
    Public Sub filtrar_empleados(sender As Button, e As EventArgs)
        Dim ff As New Subcontratas(_id_empresa, _auth_id)

        Dim listadogr = ff.ObtenerControles(Of GroupBox)(tlp_certificar)
        For Each ctrl In listadogr
            If ctrl.Name = "gb_empleados" Or ctrl.Name = "gb_resumen" Or ctrl.Name = "gb_totales" Then
                Dim grupo As New GroupBox
                grupo = CType(ctrl, GroupBox)
                tlp_certificar.Controls.Remove(grupo)
            End If
        Next

        ' The period is resolved the same way as in filtrar_ett_asuntos.
        Dim fecha_ini As DateTime = DateSerial(Year(Now), Month(Now), 1)
        Dim fechainicio As String = fecha_ini.ToString("yyyy-MM-dd")
        fecha_ini = DateSerial(Year(Now), Month(Now) + 1, 0)
        Dim fechafin As String = fecha_ini.ToString("yyyy-MM-dd")

        Dim dtps As List(Of DateTimePicker) = ff.ObtenerControles(Of DateTimePicker)(tlp_certificar)
        For Each d In dtps
            Dim dtp_cc As New DateTimePicker
            If d.Name = "dtp_inicio" Then
                fecha_ini = CType(d, DateTimePicker).Value
                fechainicio = fecha_ini.ToString("yyyy-MM-dd")
            ElseIf d.Name = "dtp_fin" Then
                fecha_ini = CType(d, DateTimePicker).Value
                fechafin = fecha_ini.ToString("yyyy-MM-dd")
            End If
        Next


        Dim btn As New Button
        btn = sender

        Dim tlp As New TableLayoutPanel

        Dim gb_ett As New GroupBox
        Dim listadogr3 = ff.ObtenerControles(Of GroupBox)(tlp_certificar)
        ' Walks gb_ett, then tlp_ett, then its buttons, and handles each button whose Tag equals
        ' 1. The button's Name is the key looked up in idsEtts_centro_cotiz, whose values are
        ' Hashtables holding an id_proveedor entry.
        For Each ctrl In listadogr3
            If ctrl.Name = "gb_ett" Then
                gb_ett = CType(ctrl, GroupBox)
                Dim listatlp = ff.ObtenerControles(Of TableLayoutPanel)(gb_ett)
                For Each ctrl2 In listatlp
                    If ctrl2.Name = "tlp_ett" Then
                        tlp = CType(ctrl2, TableLayoutPanel)
                        Dim listabtns = ff.ObtenerControles(Of Button)(tlp)
                        For Each ctrl3 In listabtns
                            If ctrl3.Tag = 1 Then

                                Dim pro As String = ctrl3.Name
                                Dim desc_coste As String = 1
                                Dim datosCuenta As New Hashtable

                                ' An entry whose key equals the button name gives the Hashtable of
                                ' data for that provider.
                                For Each datosPro As DictionaryEntry In idsEtts_centro_cotiz
                                    If datosPro.Key = pro Then
                                        datosCuenta = datosPro.Value
                                        For Each propie As DictionaryEntry In datosCuenta
                                            If datosCuenta("id_proveedor") = pro Then
                                                Dim tipo_coste As String = propie.Value
                                                desc_coste = 1
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Next


    End Sub


End Class
