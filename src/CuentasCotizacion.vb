''' <summary>
''' Loads, for one company, the contribution accounts whose delegation is linked to the given
''' employee code, returning distinct labels and filling two lookups as a side effect. ids maps each
''' account id to a row table, and cids maps each display label to its id. getCC must run before
''' getIds, getCIds or getI return anything. ids is cleared on each call, while cids keeps entries
''' from earlier calls.
''' </summary>
Public Class CuentasCotizacion
    Private todosCC As List(Of String)
    Private ids As Hashtable
    Private cids As Hashtable
    Dim id_empresa As String = ""
    Dim _auth_id As String = ""
    Public Sub New(id_empresa As String, _auth_id As String)
        ids = New Hashtable
        cids = New Hashtable
        Me.id_empresa = id_empresa
        Me._auth_id = _auth_id
    End Sub
    Public Function getCC() As List(Of String)
        Dim bs As New BindingSource
        Dim result As New Hashtable
        ids.Clear()
        Dim BBDD As New BBDD
        If Not BBDD.isOpen Then BBDD.abrirConexion()

        Dim read As MySqlConnector.MySqlDataReader = Nothing
        Try
        ' Both filter values pass through EscapeString, with Nothing sent as an empty string;
        ' labels come back as the account followed by the company in parentheses.
        read = BBDD.consulta("SELECT
		                            c.id_cuenta_cotizacion,
		                            CONCAT(c.cuenta_cotizacion, ' (', emp.empresa, ')') AS cuenta_cotizacion
                            FROM cuentas_cotizacion AS c
                            LEFT JOIN empresas As emp ON emp.id_empresa = c.id_empresa
                            WHERE emp.id_empresa = '" & MySqlConnector.MySqlHelper.EscapeString(If(id_empresa, "")) & "' AND c.id_delegacion IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = '" & MySqlConnector.MySqlHelper.EscapeString(If(_auth_id, "")) & "') ORDER BY c.cuenta_cotizacion ASC")
        todosCC = New List(Of String)
        While read.Read()
            Dim empresaH As New Hashtable
            empresaH.Add("id_cuenta_cotizacion", read("id_cuenta_cotizacion"))
            empresaH.Add("cuenta_cotizacion", read("cuenta_cotizacion"))
            If Not ids.ContainsKey(read("id_cuenta_cotizacion")) Then
                ids.Add(read("id_cuenta_cotizacion"), empresaH)
                ' A label is mapped only on an id's first appearance and only if not yet mapped,
                ' so two ids sharing one label resolve to the first.
                If Not cids.ContainsKey(read("cuenta_cotizacion")) Then
                    cids.Add(read("cuenta_cotizacion"), read("id_cuenta_cotizacion"))
                End If
            End If
            Dim empresaStr As String = ""
            empresaStr = read("cuenta_cotizacion")
            If Not todosCC.Contains(empresaStr) Then todosCC.Add(empresaStr)
        End While
        bs.DataSource = result
        Finally
            ' The reader stays Nothing if consulta threw, hence the check; the connection is
            ' closed either way.
            If read IsNot Nothing Then read.Close()
            BBDD.cerrarConexion()
        End Try
        Return todosCC
    End Function
    Public Function getIds() As Hashtable
        Return ids
    End Function

    Public Function getCIds() As Hashtable
        Return cids
    End Function

    Public Function getI(cc As String) As String
        ' An unknown label gives Nothing from the Hashtable.
        Return cids(cc)
    End Function
End Class
