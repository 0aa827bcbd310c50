' Loads lookup lists from the MySQL database for the pickers of subcontratas, ETTs, cuentas and
' centros de cotización, pedidos, empleados and categorías, and builds the WinForms controls that
' show them. Each getX method opens its own BBDD connection, clears its paired Hashtable, reads
' rows into a list of distinct display strings and closes the connection in Finally. The matching
' getIdsX accessor then maps a chosen display string back to a Hashtable of database ids. A
' getIdsX map therefore only holds data after its getX call, and the same map object is emptied
' and refilled on the next call. empresa_murano turns a company id into the code that filters
' murano tables, and crear_tlp_botones lays out single-choice buttons whose Tag marks the chosen
' one.
Imports MySqlConnector

Public Class Subcontratas
    Private todosProveedores As List(Of String)
    ''' <summary>
    ''' Keyed by RazonSocial; each value is a Hashtable with id_proveedor and proveedor, filled by
    ''' getSubcontratas and read by getPedidos.
    ''' </summary>
    Private ids As New Hashtable 'todos los que no son solvirel
    Private todosCodigoCuentaCotizacion As List(Of String)
    Private idsccc As New Hashtable
    Private todosCentrosCotizacion As List(Of String)
    Private idscentroscotizacion As New Hashtable
    Private todosPedidos As List(Of String)
    Private idsPedidos As New Hashtable
    Private todosCategoriasPortugal As List(Of String)
    Private idsCategoriasPortugal As New Hashtable
    ''' <summary>
    ''' A single DataTable instance shared by getPedidosAbiertos and getEmpleadosContrato: each
    ''' clears and refills it and returns the same object, so a table a caller got from one call
    ''' changes when either method runs again.
    ''' </summary>
    Private todosPedidosAbiertos As New DataTable
    Private todosEmpleados As List(Of String)
    Private idsEmpleados As New Hashtable 'para saber los datos de los empleados
    Private todosEtts As List(Of String)
    Private idsEtts As New Hashtable 'todos los que son etts
    Private todosEtts_centro_cotiz As List(Of String)
    Private idsEtts_centro_cotiz As New Hashtable 'todos los que son etts
    ''' <summary>
    ''' Company id given at construction; getSubcontratas, getEtts and getEtts_centro_cotiz pass it
    ''' to empresa_murano to get the murano company code.
    ''' </summary>
    Dim id_empresa As String = ""
    Dim _auth_id As String = ""

    ''' <summary>
    ''' Only stores the values; no database access happens until a getX method is called.
    ''' </summary>
    Public Sub New(id_empresa As String, _auth_id As String)
        Me.id_empresa = id_empresa
        Me._auth_id = _auth_id
    End Sub

    ''' <summary>
    ''' Lists the distinct RazonSocial values of murano proveedores with CodigoEmpresa '1001' and
    ''' rebuilds ids as name to {id_proveedor, proveedor}. getPedidos joins murano_Proveedores on
    ''' the same CodigoEmpresa 1001, so the id it takes from ids belongs to a proveedor its join can
    ''' find.
    ''' </summary>
    Public Function getSubcontratas() As List(Of String)
        Dim resultado = New BindingSource
        Dim tabla = New Hashtable
        ids.Clear()

        Dim bd = New BBDD
        ' The connection is opened only when BBDD reports it closed, and the Finally below closes
        ' it even if the query throws.
        If bd.isOpen() = False Then bd.abrirConexion()
        Try
        Dim empresa_murano = Me.empresa_murano(id_empresa)

        Dim reader = bd.consulta("SELECT DISTINCT
	                                                pr.IdProveedor as codigo,
                                                    pr.RazonSocial as nombre
                                                    FROM murano.murano_Proveedores AS pr WHERE pr.CodigoEmpresa='1001'")
        todosProveedores = New List(Of String)
        While reader.Read()
            Dim tabla_ = New Hashtable
            tabla_.Add("id_proveedor", reader("codigo"))
            tabla_.Add("proveedor", reader("nombre"))
            ' When two proveedores share a RazonSocial, the first row read keeps its id and later
            ' ones are dropped, and the name appears once in the list. Example: rows (P1, 'X')
            ' then (P2, 'X') leave ids('X')('id_proveedor') = P1.
            If Not ids.ContainsKey(reader("nombre")) Then
                ids.Add(reader("nombre"), tabla_)
            End If
            Dim proveedor As String = ""
            proveedor = reader("nombre")
            If Not todosProveedores.Contains(proveedor) Then todosProveedores.Add(proveedor)
        End While
        resultado.DataSource = tabla
        reader.Close()
        Finally
            bd.cerrarConexion()
        End Try
        Return todosProveedores
    End Function

    Public Function getIds() As Hashtable
        Return ids
    End Function

    ''' <summary>
    ''' Lists proveedor names for the company's murano code that reach at least one
    ''' etts_contrato_pedido row through centros_cotizacion. The INNER JOIN on the contracts drops
    ''' proveedores with no centre or no contract, so the LEFT JOIN acts as a required match. A
    ''' proveedor with several contracts yields several rows, which the ContainsKey and Contains
    ''' checks collapse to one entry.
    ''' </summary>
    Public Function getEtts() As List(Of String)
        Dim resultado = New BindingSource
        Dim tabla = New Hashtable
        idsEtts.Clear()

        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()
        Try
        Dim empresa_murano = Me.empresa_murano(id_empresa)

        Dim cmd As New MySqlCommand("SELECT
	                                                pr.IdProveedor as codigo,
                                                    pr.RazonSocial as nombre
                                                    FROM murano.murano_Proveedores AS pr 
                                                    LEFT JOIN centros_cotizacion as cc on cc.murano_CodigoEmpresa=pr.CodigoEmpresa and cc.murano_CodigoProveedor=pr.CodigoProveedor
                                                    INNER JOIN etts_contrato_pedido as t on t.id_centro_cotizacion=cc.id_centro_cotizacion WHERE pr.CodigoEmpresa=@empresa_murano", bd.conexion)
        cmd.Parameters.AddWithValue("@empresa_murano", empresa_murano)
        Dim reader = cmd.ExecuteReader()
        todosEtts = New List(Of String)
        While reader.Read()
            Dim tabla_ = New Hashtable
            tabla_.Add("id_proveedor", reader("codigo"))
            tabla_.Add("proveedor", reader("nombre"))
            If Not idsEtts.ContainsKey(reader("nombre")) Then
                idsEtts.Add(reader("nombre"), tabla_)
            End If
            Dim proveedor As String = ""
            proveedor = reader("nombre")
            If Not todosEtts.Contains(proveedor) Then todosEtts.Add(proveedor)
        End While
        resultado.DataSource = tabla
        reader.Close()
        Finally
            bd.cerrarConexion()
        End Try
        Return todosEtts
    End Function


    Public Function getIdsEtts() As Hashtable
        Return idsEtts
    End Function

    ''' <summary>
    ''' Reads every row of cuentas_cotizacion with no company filter; idsccc maps the
    ''' cuenta_cotizacion text to {id_cuenta_cotizacion, cuenta_cotizacion}, and the first id wins
    ''' when two rows share a text.
    ''' </summary>
    Public Function getCodigoCuentaCotizacion() As List(Of String)
        Dim resultado = New BindingSource
        Dim tabla = New Hashtable
        idsccc.Clear()

        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()
        Try

        Dim reader = bd.consulta("SELECT
	                                                cc.id_cuenta_cotizacion as codigo,
                                                    cc.cuenta_cotizacion as nombre
                                                    FROM cuentas_cotizacion AS cc")
        todosCodigoCuentaCotizacion = New List(Of String)
        While reader.Read()
            Dim tabla_ = New Hashtable
            tabla_.Add("id_cuenta_cotizacion", reader("codigo"))
            tabla_.Add("cuenta_cotizacion", reader("nombre"))
            If Not idsccc.ContainsKey(reader("nombre")) Then
                idsccc.Add(reader("nombre"), tabla_)
            End If
            Dim proveedor As String = ""
            proveedor = reader("nombre")
            If Not todosCodigoCuentaCotizacion.Contains(proveedor) Then todosCodigoCuentaCotizacion.Add(proveedor)
        End While
        resultado.DataSource = tabla
        reader.Close()
        Finally
            bd.cerrarConexion()
        End Try
        Return todosCodigoCuentaCotizacion
    End Function

    Public Function getIdsCCC() As Hashtable
        Return idsccc
    End Function

    ''' <summary>
    ''' The id_empresa parameter here hides the instance field of the same name. The WHERE
    ''' conditions on cu and e drop any row the LEFT JOINs leave unmatched, so only centres whose
    ''' account has tipo_cc 'ETT' and belongs to that company are returned. Each map entry also
    ''' carries the account text.
    ''' </summary>
    Public Function getCentroCotizacion(id_empresa As Integer) As List(Of String)
        Dim resultado = New BindingSource
        Dim tabla = New Hashtable
        idscentroscotizacion.Clear()

        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()
        Try

        Dim reader = bd.consulta("SELECT
	                                                cc.id_centro_cotizacion as codigo,
                                                    cc.centro_cotizacion as nombre,
                                                    cu.cuenta_cotizacion
                                                    FROM centros_cotizacion AS cc
                                                    LEFT JOIN cuentas_cotizacion as cu on cu.id_cuenta_cotizacion=cc.id_cuenta_cotizacion
                                                    LEFT JOIN empresas as e on e.id_empresa=cu.id_empresa
                                                    WHERE cu.tipo_cc= 'ETT' AND e.id_empresa= " & id_empresa)
        todosCentrosCotizacion = New List(Of String)
        While reader.Read()
            Dim tabla_ = New Hashtable
            tabla_.Add("id_centro_cotizacion", reader("codigo"))
            tabla_.Add("centro_cotizacion", reader("nombre"))
            tabla_.Add("cuenta_cotizacion", reader("cuenta_cotizacion"))
            If Not idscentroscotizacion.ContainsKey(reader("nombre")) Then
                idscentroscotizacion.Add(reader("nombre"), tabla_)
            End If
            Dim centro As String = ""
            centro = reader("nombre")
            If Not todosCentrosCotizacion.Contains(centro) Then todosCentrosCotizacion.Add(centro)
        End While
        resultado.DataSource = tabla
        reader.Close()
        Finally
            bd.cerrarConexion()
        End Try
        Return todosCentrosCotizacion
    End Function

    Public Function getIdsCentroCotizacion() As Hashtable
        Return idscentroscotizacion
    End Function

    ''' <summary>
    ''' Returns the open orders (estado 0) of the proveedor named seleccionado for the murano code
    ''' of empresa_solvirel, each shown as CodigoEmpresa-EjercicioPedido-SeriePedido-NumeroPedido,
    ''' e.g. 3, 7, 'A', 15 gives "3-7-A-15". seleccionado must be a RazonSocial that getSubcontratas
    ''' lists: otherwise ids(seleccionado) is Nothing and reading id_proveedor from it throws.
    ''' </summary>
    Public Function getPedidos(seleccionado As String, empresa_solvirel As Integer) As List(Of String)
        Dim resultado = New BindingSource
        Dim tabla = New Hashtable
        idsPedidos.Clear()

        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()
        Try

        Dim empresa_murano = Me.empresa_murano(empresa_solvirel)
        ' Refills ids through its own BBDD instance, so the id_proveedor lookup below works even
        ' when the caller never called getSubcontratas.
        Dim todosProveedores = Me.getSubcontratas()

        Dim cmd As New MySqlCommand("SELECT
                                                    p.IdPedidoPro as codigo,
                                                    CONCAT(p.CodigoEmpresa, '-', p.EjercicioPedido, '-', p.SeriePedido, '-', p.NumeroPedido) as nombre
                                                    FROM murano.murano_CabeceraPedidoProveedor AS p 
                                                    INNER JOIN murano.murano_Proveedores AS m ON m.CodigoEmpresa=1001 AND m.CodigoProveedor= p.CodigoProveedor
                                                    WHERE p.estado= 0 AND p.CodigoEmpresa = @empresa_murano AND m.IdProveedor = @id_proveedor", bd.conexion)
        cmd.Parameters.AddWithValue("@empresa_murano", empresa_murano)
        cmd.Parameters.AddWithValue("@id_proveedor", ids(seleccionado)("id_proveedor"))
        Dim reader = cmd.ExecuteReader()
        todosPedidos = New List(Of String)
        While reader.Read()
            Dim tabla_ = New Hashtable
            tabla_.Add("id_pedido", reader("codigo"))
            tabla_.Add("pedido", reader("nombre"))
            If Not idsPedidos.ContainsKey(reader("nombre")) Then
                idsPedidos.Add(reader("nombre"), tabla_)
            End If
            Dim pedido As String = ""
            pedido = reader("nombre")
            If Not todosPedidos.Contains(pedido) Then todosPedidos.Add(pedido)
        End While
        resultado.DataSource = tabla
        reader.Close()
        Finally
            bd.cerrarConexion()
        End Try
        Return todosPedidos
    End Function

    Public Function getIdsPedidos() As Hashtable
        Return idsPedidos
    End Function

    ''' <summary>
    ''' ett is matched against p.id_centro_cotizacion. The derived table keeps only open murano
    ''' orders, and because it is LEFT JOINed, contracts whose order is closed or absent still
    ''' appear with a null pedido_sage. Rows come newest fecha_contrato first.
    ''' </summary>
    Public Function getPedidosAbiertos(ett As String) As DataTable
        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()

        Dim consulta = "SELECT
p.id_contrato_ett,
pd.nombre as pedido_sage, 
e.Empresa, 
cc.centro_cotizacion,
p.fecha_contrato, 
p.fecha_fin_contrato_prevista, 
p.horas_previstas,
p.id_centro_cotizacion, 
p.id_codigoPedidoMurano, 
p.id_empresaMatriz
FROM etts_contrato_pedido AS p 
LEFT JOIN empresas as e on e.id_empresa=p.id_empresaMatriz
LEFT JOIN centros_cotizacion as cc on cc.id_centro_cotizacion=p.id_centro_cotizacion
LEFT JOIN (SELECT pd.IdPedidoPro as codigo, pd.CodigoEmpresa, CONCAT(pd.CodigoEmpresa, '-', pd.EjercicioPedido, '-', pd.SeriePedido, '-', pd.NumeroPedido) as nombre FROM murano.murano_CabeceraPedidoProveedor AS pd 
WHERE pd.estado= 0 ) as pd on pd.codigo = p.id_codigoPedidoMurano WHERE p.id_centro_cotizacion= @ett ORDER BY p.fecha_contrato DESC "

        Dim reader As New MySqlDataAdapter(consulta, bd.conexion)
        reader.SelectCommand.Parameters.AddWithValue("@ett", ett)
        ' Cleared first so Fill does not append to rows left by an earlier call of this method or
        ' getEmpleadosContrato.
        todosPedidosAbiertos.Clear()
        reader.Fill(todosPedidosAbiertos)
        bd.cerrarConexion()
        Return todosPedidosAbiertos
    End Function

    ''' <summary>
    ''' Uses the same centre filter as getPedidosAbiertos but returns only raw contract columns,
    ''' with no joins or ordering. It fills the same shared table, and Clear removes rows but not
    ''' columns, so after a getPedidosAbiertos call the result also carries that query's extra
    ''' columns, left empty.
    ''' </summary>
    Public Function getEmpleadosContrato(ett As String) As DataTable
        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()

        Dim consulta = "SELECT 
            id_centro_cotizacion, 
            id_codigoPedidoMurano, 
            id_empresaMatriz, 
            fecha_contrato, 
            fecha_fin_contrato_prevista, 
            horas_previstas
            FROM etts_contrato_pedido AS p 
            WHERE id_centro_cotizacion= @ett"

        Dim reader As New MySqlDataAdapter(consulta, bd.conexion)
        reader.SelectCommand.Parameters.AddWithValue("@ett", ett)
        todosPedidosAbiertos.Clear()
        reader.Fill(todosPedidosAbiertos)
        bd.cerrarConexion()
        Return todosPedidosAbiertos
    End Function

    ''' <summary>
    ''' Each entry reads "(cod_empleado) APELLIDOS, NOMBRE", upper-cased by the query. GROUP BY
    ''' gives one row per cod_empleado, and the ORDER BY keeps the list sorted by surname and then
    ''' first name.
    ''' </summary>
    Public Function getEmpleados() As List(Of String)
        Dim resultado = New BindingSource
        Dim tabla = New Hashtable

        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()
        Try

        idsEmpleados.Clear()
        Dim reader = bd.consulta("SELECT 
                                e.cod_empleado,
                                UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo
                                FROM empleados AS e 
                                GROUP BY e.cod_empleado
                                ORDER BY e.apellidos ASC, e.nombre ASC")
        todosEmpleados = New List(Of String)
        While reader.Read()
            Dim tabla_ = New Hashtable
            tabla_.Add("cod_empleado", reader("cod_empleado"))
            tabla_.Add("nombre_completo", reader("nombre_completo"))

            Dim empleado As String = ""
            ' Putting the code in the display text keeps two employees with identical names as
            ' separate entries, so the ContainsKey check below only drops real repeats.
            empleado = "(" & reader("cod_empleado") & ") " & reader("nombre_completo")

            If Not idsEmpleados.ContainsKey(empleado) Then idsEmpleados.Add(empleado, tabla_)
            If Not todosEmpleados.Contains(empleado) Then todosEmpleados.Add(empleado)
        End While
        resultado.DataSource = tabla
        reader.Close()
        Finally
            bd.cerrarConexion()
        End Try

        Return todosEmpleados

    End Function

    Public Function getIdsEmpleados() As Hashtable
        Return idsEmpleados
    End Function

    ''' <summary>
    ''' Rows with a null puesto_pt are left out and the list comes sorted by puesto_pt. The map goes
    ''' from the category text to {id_puesto, categoria}, and the first id wins when two puestos
    ''' share a text.
    ''' </summary>
    Public Function getCategoriasPortugal() As List(Of String)
        Dim resultado = New BindingSource
        Dim tabla = New Hashtable
        idsCategoriasPortugal.Clear()

        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()
        Try

        Dim reader = bd.consulta("SELECT 
fr.puesto_pt as categoria, 
fr.id_puesto
FROM fr_puestos as fr
WHERE fr.puesto_pt IS NOT NULL
ORDER BY fr.puesto_pt")
        todosCategoriasPortugal = New List(Of String)
        While reader.Read()
            Dim tabla_ = New Hashtable
            tabla_.Add("id_puesto", reader("id_puesto"))
            tabla_.Add("categoria", reader("categoria"))
            If Not idsCategoriasPortugal.ContainsKey(reader("categoria")) Then
                idsCategoriasPortugal.Add(reader("categoria"), tabla_)
            End If
            Dim proveedor As String = ""
            proveedor = reader("categoria")
            If Not todosCategoriasPortugal.Contains(proveedor) Then todosCategoriasPortugal.Add(proveedor)
        End While
        resultado.DataSource = tabla
        reader.Close()
        Finally
            bd.cerrarConexion()
        End Try
        Return todosCategoriasPortugal
    End Function

    Public Function getIdsCategoriasPortugal() As Hashtable
        Return idsCategoriasPortugal
    End Function

    ''' <summary>
    ''' Uses the same joins and filter as getEtts but keys the map by IdProveedor instead of
    ''' RazonSocial, pairing each with an id_centro_cotizacion. When one proveedor reaches several
    ''' centres, only the first row's centre is kept, and with no ORDER BY which row comes first is
    ''' not fixed.
    ''' </summary>
    Public Function getEtts_centro_cotiz() As List(Of String)
        Dim resultado = New BindingSource
        Dim tabla = New Hashtable
        idsEtts_centro_cotiz.Clear()

        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()
        Try
        Dim empresa_murano = Me.empresa_murano(id_empresa)

        Dim cmd As New MySqlCommand("SELECT
	                                                cc.id_centro_cotizacion as codigo,
                                                    pr.IdProveedor as nombre
                                                    FROM murano.murano_Proveedores AS pr 
                                                    LEFT JOIN centros_cotizacion as cc on cc.murano_CodigoEmpresa=pr.CodigoEmpresa and cc.murano_CodigoProveedor=pr.CodigoProveedor
                                                    INNER JOIN etts_contrato_pedido as t on t.id_centro_cotizacion=cc.id_centro_cotizacion WHERE pr.CodigoEmpresa=@empresa_murano", bd.conexion)
        cmd.Parameters.AddWithValue("@empresa_murano", empresa_murano)
        Dim reader_ = cmd.ExecuteReader()
        todosEtts_centro_cotiz = New List(Of String)
        While reader_.Read()
            Dim tabla_ = New Hashtable
            tabla_.Add("id_centro_cotizacion", reader_("codigo"))
            tabla_.Add("id_proveedor", reader_("nombre"))
            If Not idsEtts_centro_cotiz.ContainsKey(reader_("nombre")) Then
                idsEtts_centro_cotiz.Add(reader_("nombre"), tabla_)
            End If
            Dim proveedor As String = ""
            proveedor = reader_("nombre")
            If Not todosEtts_centro_cotiz.Contains(proveedor) Then todosEtts_centro_cotiz.Add(proveedor)
        End While
        resultado.DataSource = tabla
        reader_.Close()
        Finally
            bd.cerrarConexion()
        End Try
        Return todosEtts_centro_cotiz
    End Function

    Public Function getIdsEtts_centro_cotiz() As Hashtable
        Return idsEtts_centro_cotiz
    End Function

    ''' <summary>
    ''' Returns cod_empresa_murano for the given empresas row, the last row read if several match,
    ''' and '1003' when none does. The Return inside Try still runs the Finally, so the connection
    ''' closes after the value is taken. Callers that pass the String field rely on VB's implicit
    ''' String to Integer conversion.
    ''' </summary>
    Public Function empresa_murano(id_empresa As Integer) As String
        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()
        Try

        Dim reader = bd.consulta("SELECT e.cod_empresa_murano FROM empresas AS e WHERE e.id_empresa = " & id_empresa)

        Dim cod_empresa As String = "1003"
        While reader.Read()
            cod_empresa = reader("cod_empresa_murano")
        End While
        reader.Close()
        Return cod_empresa
        Finally
            bd.cerrarConexion()
        End Try
    End Function

    ''' <summary>
    ''' Returns the RazonSocial for the given IdProveedor, the last one read if several match, or an
    ''' empty string if none. The table has no murano. prefix here, so it resolves in the
    ''' connection's current database.
    ''' </summary>
    Public Function proveedor_murano(IdProveedor As String) As String
        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()
        Try

        Dim cmd As New MySqlCommand("SELECT p.RazonSocial FROM murano_Proveedores AS p WHERE p.IdProveedor = @IdProveedor", bd.conexion)
        cmd.Parameters.AddWithValue("@IdProveedor", IdProveedor)
        Dim reader = cmd.ExecuteReader()

        Dim empresa_murano As String = ""
        While reader.Read()
            empresa_murano = reader("RazonSocial")
        End While
        reader.Close()
        Return empresa_murano
        Finally
            bd.cerrarConexion()
        End Try
    End Function

    ''' <summary>
    ''' Returns a RazonSocial, not an id: the one for the proveedor whose centros_cotizacion row has
    ''' centro_cotizacion equal to etts, or an empty string. The WHERE on cc makes that LEFT JOIN a
    ''' required match. The join to etts_contrato_pedido can repeat the name once per contract, and
    ''' the loop keeps the last value read.
    ''' </summary>
    Public Function id_proveedor_murano(etts As String) As String
        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()
        Try

        Dim cmd As New MySqlCommand("SELECT p.RazonSocial FROM murano.murano_Proveedores AS p 
LEFT JOIN centros_cotizacion as cc on cc.murano_CodigoEmpresa=p.CodigoEmpresa and cc.murano_CodigoProveedor=p.CodigoProveedor
LEFT JOIN etts_contrato_pedido as cp on cp.id_centro_cotizacion=cc.id_centro_cotizacion WHERE cc.centro_cotizacion = @etts", bd.conexion)
        cmd.Parameters.AddWithValue("@etts", etts)
        Dim reader = cmd.ExecuteReader()

        Dim razonSocial As String = ""
        While reader.Read()
            razonSocial = reader("RazonSocial")
        End While
        reader.Close()
        Return razonSocial
        Finally
            bd.cerrarConexion()
        End Try
    End Function

    ''' <summary>
    ''' Codes 1 to 11 select ComboBox, TextBox, DateTimePicker, Label, Button, CheckBox, ToolStrip,
    ''' NumericUpDown, ListBox, GroupBox and RadioButton in that order; any other code returns a
    ''' bare Object. Because the result is typed Object, callers cast it or use late binding, as
    ''' crear_tlp_botones does.
    ''' </summary>
    Public Function crear_cuadro_herramienta(id_cuadro_herramienta As Integer, nombre As String,
                                             texto As String, tag As String, activo As Integer) As Object
        ' Only activo = 1 enables the control; 0 or any other value disables it.
        Dim activo_ As Boolean = IIf(activo = 1, True, False)
        Dim res = New Object
        If id_cuadro_herramienta = 1 Then
            Dim cb = New ComboBox With {
                .Name = nombre,
                .Dock = DockStyle.Fill,
                .Margin = New Padding(1),
                .DropDownStyle = ComboBoxStyle.DropDown,
                .AutoCompleteMode = AutoCompleteMode.SuggestAppend,
                .AutoCompleteSource = AutoCompleteSource.ListItems,
                .SelectedText = 0,
                .Tag = tag,
                .Enabled = activo_
            }
            res = cb
        ElseIf id_cuadro_herramienta = 2 Then
            Dim tb = New TextBox With {
                .Name = nombre,
                .Text = texto,
                .TextAlign = HorizontalAlignment.Left,
                .Dock = DockStyle.Fill,
                .Margin = New Padding(1),
                .Multiline = False,
                .Tag = tag,
                .Enabled = activo_
            }
            res = tb
        ElseIf id_cuadro_herramienta = 3 Then
            Dim dtp = New DateTimePicker With {
                .Name = nombre,
                .Format = DateTimePickerFormat.Short,
                .Dock = DockStyle.Fill,
                .Tag = tag,
                .Enabled = activo_
            }
            res = dtp
        ElseIf id_cuadro_herramienta = 4 Then
            Dim lb = New Label With {
                .Name = nombre,
                .Text = texto,
                .Dock = DockStyle.Fill,
                .Margin = New Padding(1),
                .TextAlign = ContentAlignment.MiddleCenter,
                .Tag = tag,
                .Enabled = activo_
            }
            res = lb
        ElseIf id_cuadro_herramienta = 5 Then
            Dim btn = New Button With {
                .Name = nombre,
                .Text = texto,
                .Tag = tag,
                .Dock = DockStyle.Fill,
                .Margin = New Padding(1),
                .FlatStyle = FlatStyle.Flat
            }
            ' Flat style with a pale turquoise hover; seleccionar_boton_unico later sets BackColor
            ' to mark or clear the selection.
            btn.FlatAppearance.MouseOverBackColor = Color.PaleTurquoise
            btn.FlatAppearance.BorderSize = 1
            btn.FlatAppearance.BorderColor = Color.DarkGray
            btn.BackColor = Color.Transparent
            btn.TextAlign = ContentAlignment.MiddleCenter
            btn.Enabled = activo_
            res = btn
        ElseIf id_cuadro_herramienta = 6 Then
            Dim chk = New CheckBox With {
                .Name = nombre,
                .Text = texto,
                .Dock = DockStyle.Fill,
                .Margin = New Padding(1),
                .TextAlign = ContentAlignment.MiddleCenter,
                .Tag = tag,
                .Enabled = activo_,
                .Checked = False
            }
            res = chk
        ElseIf id_cuadro_herramienta = 7 Then
            Dim lb = New ToolStrip With {
                .Name = nombre,
                .Dock = DockStyle.Fill,
                .Margin = New Padding(1),
                .Tag = tag,
                .Enabled = activo_
                }
            res = lb
        ElseIf id_cuadro_herramienta = 8 Then
            ' Accepts whole numbers from 0 to 100 only.
            Dim num = New NumericUpDown With {
                .Name = nombre,
                .Dock = DockStyle.Fill,
                .Margin = New Padding(1),
                .Tag = tag,
                .Enabled = activo_,
                .TextAlign = HorizontalAlignment.Center,
                .Maximum = 100,
                .Minimum = 0,
                .DecimalPlaces = 0
                }
            res = num
        ElseIf id_cuadro_herramienta = 9 Then
            Dim lb = New ListBox With {
                .Name = nombre,
                .Dock = DockStyle.Fill,
                .Margin = New Padding(1),
                .Tag = tag,
                .Enabled = activo_
            }
            res = lb
        ElseIf id_cuadro_herramienta = 10 Then
            Dim lb = New GroupBox With {
                .Name = nombre,
                .Text = texto,
                .Dock = DockStyle.Fill,
                .Margin = New Padding(1),
                .Tag = tag,
                .Enabled = activo_
                }
            res = lb
        ElseIf id_cuadro_herramienta = 11 Then
            ' The RadioButton gets no Enabled setting, so activo has no effect on it.
            Dim lb = New RadioButton With {
                .Name = nombre,
                .Text = texto,
                .Dock = DockStyle.Fill,
                .Margin = New Padding(1),
                .Tag = tag
            }
            res = lb
        End If
        Return res
    End Function

    ''' <summary>
    ''' Unlike code 10 of crear_cuadro_herramienta, this GroupBox uses the system flat style and
    ''' sets no margin or enabled state.
    ''' </summary>
    Public Function crear_groupbox(nombre As String, txt As String, tag As String) As GroupBox
        Dim gb = New GroupBox
        gb.Name = nombre
        gb.Text = txt
        gb.Tag = tag
        gb.Dock = DockStyle.Fill
        gb.FlatStyle = System.Windows.Forms.FlatStyle.System
        Return gb
    End Function

    ''' <summary>
    ''' Every column gets the Percent value 1/col and every row gets 1/fila. Percent sizes are
    ''' shared in proportion, so col = 4 gives four styles of 0.25 and four equal widths. Only
    ''' scroll_ = 1 turns on AutoScroll.
    ''' </summary>
    Public Function crear_tlp(col As Integer, fila As Integer, nombre As String, scroll_ As Integer) As TableLayoutPanel
        Dim tlp = New TableLayoutPanel
        tlp.Location = New Point(1, 1)
        tlp.Name = nombre
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        If scroll_ = 1 Then tlp.AutoScroll = True

        For i As Integer = 0 To tlp.ColumnCount - 1
            tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / col))
        Next
        For i As Integer = 0 To tlp.RowCount - 1
            tlp.RowStyles.Add(New RowStyle(SizeType.Percent, 1 / fila))
        Next
        tlp.Dock = DockStyle.Fill
        Return tlp
    End Function

    Public Function crear_tlp_botones(col As Integer, min_filas As Integer,
                                      nombre As String, scroll_ As Integer, dt As DataTable) As TableLayoutPanel
        Dim tlp = New TableLayoutPanel
        ' Row count is the rounded number of rows the data needs, plus one, and never less than
        ' min_filas. Example: 7 data rows with col = 3 gives 7/3 = 2.33, which rounds to 2, plus 1
        ' makes 3 rows for 3+3+1 buttons. Math.Round sends halves to even, so 5 rows with col = 2
        ' gives 2.5, then 2, then 3 rows. Rounding loses at most half a row, so the spare row
        ' always leaves room for every button.
        Dim fila As Integer = Math.Round(dt.Rows.Count / col, 0) + 1
        If fila < min_filas Then fila = min_filas
        tlp.Location = New Point(1, 1)

        tlp.Name = nombre
        tlp.ColumnCount = col
        tlp.RowCount = fila
        tlp.AutoSize = True
        tlp.AutoSizeMode = AutoSizeMode.GrowAndShrink
        If scroll_ = 1 Then tlp.AutoScroll = True

        For i As Integer = 0 To tlp.ColumnCount - 1
            tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1 / col))
        Next
        For i As Integer = 0 To tlp.RowCount - 1
            ' Fixed 30-pixel rows, unlike the percent rows of crear_tlp.
            tlp.RowStyles.Add(New RowStyle(SizeType.Absolute, 30.0F))
        Next
        tlp.Dock = DockStyle.Fill

        ' co and fi walk the grid left to right and move to the next row after col buttons.
        Dim fi = 0, co = 0
        For Each row In dt.Rows
            Dim bt = New Button
            ' dt must have id and cod columns: id becomes the button Name and cod its text, and
            ' every button starts enabled with an empty Tag.
            bt = crear_cuadro_herramienta(5, row("id"), row("cod"), "", 1)
            ' Clicks go to seleccionar_boton_unico, which treats all buttons under this panel as
            ' one single-choice group.
            AddHandler bt.Click, AddressOf seleccionar_boton_unico
            tlp.Controls.Add(bt, co, fi)

            If co < col - 1 Then
                co = co + 1
            Else
                co = 0
                fi = fi + 1
            End If
        Next
        Return tlp
    End Function

    ''' <summary>
    ''' Walks depth first: each direct child that is a T is added, then that child's own
    ''' descendants, so nested matches follow their container. contenedor itself is never included.
    ''' </summary>
    Public Function ObtenerControles(Of T As Control)(contenedor As Control) As List(Of T)
        Dim controles As New List(Of T)

        For Each control As Control In contenedor.Controls
            If TypeOf control Is T Then
                controles.Add(CType(control, T))
            End If

            controles.AddRange(ObtenerControles(Of T)(control)) ' Buscar recursivamente en los controles hijos
        Next

        Return controles
    End Function

    ''' <summary>
    ''' Tag is used as the selection flag, 1 for the chosen button and 0 for the others. The search
    ''' covers the sender's parent and all controls nested in it, so every button there is reset
    ''' before the sender is marked.
    ''' </summary>
    Public Sub seleccionar_boton_unico(sender As Button, e As EventArgs)
        Dim bt_ = New Button
        bt_ = sender
        Dim tbl = New TableLayoutPanel
        ' The button must sit directly in a TableLayoutPanel, as crear_tlp_botones places it; a
        ' parent of another type fails this assignment.
        tbl = bt_.Parent
        ' Mono raises Click with a plain EventArgs, which counts as a left click.
        If Not TypeOf e Is MouseEventArgs OrElse CType(e, MouseEventArgs).Button = MouseButtons.Left Then
            For Each bt In Me.ObtenerControles(Of Button)(tbl)
                bt.BackColor = SystemColors.Control
                bt.Tag = 0
            Next
            bt_.BackColor = Color.PaleGreen
            bt_.Tag = 1
        ElseIf CType(e, MouseEventArgs).Button = MouseButtons.Right Then
            bt_.BackColor = SystemColors.Control
            bt_.Tag = 0
        End If
    End Sub

    ''' <summary>
    ''' Runs the given SQL text and returns a new DataTable on each call, so results from different
    ''' calls do not share a table as they do in getPedidosAbiertos.
    ''' </summary>
    Public Function Consulta_datatable(sql As String) As DataTable
        Dim dt = New DataTable
        Dim bd = New BBDD
        If bd.isOpen() = False Then bd.abrirConexion()

        Dim reader As New MySqlDataAdapter(sql, bd.conexion)
        reader.Fill(dt)
        bd.cerrarConexion()
        Return dt
    End Function

End Class
