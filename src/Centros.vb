''' <summary>
''' Loads the work centres of one company that the authenticated employee may see, as display
''' strings "(code) name", and fills lookup tables from the same rows. Each getCentros overload
''' opens its own BBDD connection, runs one parameterised query limited to the delegations linked to
''' _auth_id, and closes the reader and then the connection in Finally. The first overload lists all
''' the company's centres; the second keeps only centres tied to contracts in a date range,
''' optionally narrowed to given contribution accounts. getIds, getCIds and getI read what the
''' getCentros calls left behind.
''' </summary>
Public Class Centros
    Dim todosCentros As List(Of String)
    ''' <summary>
    ''' Maps each id_centro_trabajo to a Hashtable of that row's code, id and name; cleared at the
    ''' start of each getCentros call.
    ''' </summary>
    Dim ids As Hashtable = New Hashtable
    ''' <summary>
    ''' Maps the centro_trabajo column value to its id; nothing here clears it, so it accumulates
    ''' over every call on this instance.
    ''' </summary>
    Dim cids As Hashtable = New Hashtable
    Private id_empresa As String = ""
    Private _auth_id As String = ""

    Public Sub New(id_empresa As String, _auth_id As String)
        Me.id_empresa = id_empresa
        Me._auth_id = _auth_id
    End Sub

    Public Function getCentros() As List(Of String)
        Dim bnd As BindingSource = New BindingSource()
        Dim source As Hashtable = New Hashtable()
        ids.Clear()
        Dim dbs As BBDD = New BBDD()

        ' isOpen is False both when the new connection is closed and when Tools reports no
        ' internet, so either way an open is attempted here.
        If Not dbs.isOpen() Then dbs.abrirConexion()

        Dim rs As MySqlConnector.MySqlDataReader = Nothing
        Dim parametros As New Dictionary(Of String, Object)
        parametros.Add("@id_empresa", id_empresa)
        parametros.Add("@auth_id", _auth_id)
        Try

        rs = dbs.consulta("SELECT 
		                            c.cod_ct_asesoria,
		                            c.id_centro_trabajo,
		                            CONCAT(c.centro_trabajo, ' (', emp.empresa, ')') AS centro_trabajo
                            FROM centros_trabajo AS c
                            LEFT JOIN empresas As emp ON emp.cod_empresa = c.cod_empresa
                            WHERE emp.id_empresa = @id_empresa  AND c.id_delegacion IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = @auth_id) ORDER BY c.centro_trabajo ASC", parametros)

        todosCentros = New List(Of String)
        While rs.Read()
            ' Agregamos el centro a la hashtable
            Dim centro_source As Hashtable = New Hashtable()
            centro_source.Add("cod_ct_asesoria", rs("cod_ct_asesoria"))
            centro_source.Add("id_centro_trabajo", rs("id_centro_trabajo"))
            centro_source.Add("centro_trabajo", rs("centro_trabajo"))

            ' Only the first row seen for an id is stored, and cids changes only for such a row; a
            ' repeated id leaves both tables as they were.
            If Not ids.ContainsKey(rs("id_centro_trabajo")) Then
                ids.Add(rs("id_centro_trabajo"), centro_source)
                ' When two ids share a name the earlier one is kept, including one stored by a
                ' previous call.
                If Not cids.ContainsKey(rs("centro_trabajo")) Then
                    cids.Add(rs("centro_trabajo"), rs("id_centro_trabajo"))
                End If
            End If

            Dim nc As String = ""
            ' Example: code 07 and centro_trabajo "Norte" give "(07) Norte"; identical strings are
            ' listed once.
            nc = "(" & rs("cod_ct_asesoria") & ") " & rs("centro_trabajo")
            If Not todosCentros.Contains(nc) Then
                todosCentros.Add(nc)
            End If
        End While
        bnd.DataSource = source
        Finally
            If rs IsNot Nothing Then rs.Close()
            dbs.cerrarConexion()
        End Try

        Return todosCentros
    End Function
    Public Function getCentros(ccs As String, f_ini As String, f_fin As String) As List(Of String)

        Dim bnd As BindingSource = New BindingSource()
        Dim source As Hashtable = New Hashtable()
        ids.Clear()
        Dim dbs As BBDD = New BBDD()

        If Not dbs.isOpen() Then dbs.abrirConexion()

        Dim rs As MySqlConnector.MySqlDataReader = Nothing
        Dim parametros As New Dictionary(Of String, Object)
        parametros.Add("@f_ini", f_ini)
        parametros.Add("@f_fin", f_fin)
        parametros.Add("@id_empresa", id_empresa)
        parametros.Add("@auth_id", Me._auth_id)
        Dim filtroCuentas As String = ""
        ' An empty ccs adds no account filter; otherwise each comma-separated value becomes its
        ' own parameter.
        If ccs <> "" Then
            Dim nombresCuentas As New List(Of String)
            Dim valoresCuentas As String() = ccs.Split(","c)
            For i As Integer = 0 To valoresCuentas.Length - 1
                Dim nombreCuenta As String = "@cc" & i
                nombresCuentas.Add(nombreCuenta)
                ' Spaces and single quotes around each value are stripped, so "'12', '15'" binds
                ' @cc0 = 12 and @cc1 = 15, and the filter reads IN (@cc0, @cc1).
                parametros.Add(nombreCuenta, valoresCuentas(i).Trim().Trim("'"c))
            Next
            filtroCuentas = " AND cco.id_cuenta_cotizacion IN (" & String.Join(", ", nombresCuentas) & ")"
        End If
        Try
        ' Keeps contracts that start by f_fin and either have no end or end between f_ini and
        ' f_fin, joins their centre assignments inside the range, drops rows with no centre, and
        ' DISTINCT lists each centre once.
        rs = dbs.consulta("SELECT
        DISTINCT ct.id_centro_trabajo, ct.cod_ct_asesoria, ct.centro_trabajo
        FROM historico_contratos AS hc
        LEFT JOIN centros_cotizacion AS cco ON cco.id_centro_cotizacion = hc.id_centro_cotizacion
        LEFT JOIN empresas As emp ON emp.cod_empresa = cco.cod_empresa
        LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND ((cct.f_inicio >= @f_ini  OR cct.f_inicio = hc.f_alta) AND (cct.f_fin <= @f_fin OR cct.f_fin IS NULL))
        LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
        LEFT JOIN cuentas_cotizacion AS ccc ON ccc.id_cuenta_cotizacion = cco.id_cuenta_cotizacion
        WHERE (hc.f_baja >= @f_ini OR hc.f_baja IS NULL) AND hc.f_alta <= @f_fin AND (hc.f_baja <= @f_fin OR hc.f_baja IS NULL) AND emp.id_empresa = @id_empresa" & filtroCuentas & " AND ct.id_centro_trabajo IS NOT NULL
        AND ccc.id_delegacion IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = @auth_id) ORDER BY ct.centro_trabajo ASC", parametros)

        todosCentros = New List(Of String)

        While rs.Read()

            ' Agregamos el centro a la hashtable
            Dim centro_source As Hashtable = New Hashtable()
            centro_source.Add("cod_ct_asesoria", rs("cod_ct_asesoria"))
            centro_source.Add("id_centro_trabajo", rs("id_centro_trabajo"))
            centro_source.Add("centro_trabajo", rs("centro_trabajo"))


            If Not ids.ContainsKey(rs("id_centro_trabajo")) Then
                ids.Add(rs("id_centro_trabajo"), centro_source)
                If Not cids.ContainsKey(rs("centro_trabajo")) Then
                    cids.Add(rs("centro_trabajo"), rs("id_centro_trabajo"))
                End If
            End If
            Dim nc As String = ""
            nc = "(" & rs("cod_ct_asesoria") & ") " & rs("centro_trabajo")
            If Not todosCentros.Contains(nc) Then
                todosCentros.Add(nc)
            End If
        End While
        bnd.DataSource = source
        Finally
            If rs IsNot Nothing Then rs.Close()
            dbs.cerrarConexion()
        End Try

        Return todosCentros
    End Function
    ''' <summary>
    ''' Returns the live table, so a later getCentros call clears and refills what the caller holds.
    ''' </summary>
    Public Function getIds() As Hashtable
        Return ids
    End Function
    Public Function getCIds() As Hashtable
        Return cids
    End Function

    ''' <summary>
    ''' Looks cc up among centro_trabajo values, not display strings; an unknown name gives Nothing.
    ''' </summary>
    Public Function getI(cc As String) As String
        Return cids.Item(cc)
    End Function

End Class
