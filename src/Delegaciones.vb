''' <summary>
''' Loads the delegations of one company that are allowed to create cases and returns sorted display
''' entries. It fills ids (id to row table) and dids (bare name to id) as it reads. Both lookups are
''' cleared on each getDelegaciones call, which must precede getIds, getDIds or getI.
''' </summary>
Public Class Delegaciones
    Private todosDelegaciones As List(Of String)
    Private ids As Hashtable
    Private dids As Hashtable
    Dim id_empresa As String = ""
    Dim _auth_id As String = ""
    Public Sub New(id_empresa As String, _auth_id As String)
        ids = New Hashtable
        dids = New Hashtable
        Me.id_empresa = id_empresa
        Me._auth_id = _auth_id
    End Sub
    Public Function getDelegaciones() As List(Of String)
        Dim bs As New BindingSource
        Dim result As New Hashtable
        ids.Clear()
        dids.Clear()
        Dim BBDD As New BBDD
        If Not BBDD.isOpen Then BBDD.abrirConexion()
        ' Rows are filtered by the escaped company id, with Nothing sent as an empty string, and
        ' by is_permitido_crear_asuntos = 1, then ordered by name.
        Dim read As MySqlConnector.MySqlDataReader = BBDD.consulta("SELECT 
		                            d.delegacion,
		                            d.id_delegacion
                            FROM delegaciones AS d
                            LEFT JOIN empresas As emp ON emp.id_empresa = d.id_empresa
                            WHERE emp.id_empresa = '" & MySqlConnector.MySqlHelper.EscapeString(If(id_empresa, "")) & "' AND d.is_permitido_crear_asuntos = 1 ORDER BY d.delegacion ASC")
        todosDelegaciones = New List(Of String)
        Try
        While read.Read()
            Dim delegacionH As New Hashtable
            delegacionH.Add("id_delegacion", read("id_delegacion"))
            delegacionH.Add("delegacion", read("delegacion"))
            If Not ids.ContainsKey(read("id_delegacion")) Then
                ids.Add(read("id_delegacion"), delegacionH)
                ' When names repeat, the first id seen for a name keeps the mapping.
                If Not dids.ContainsKey(read("delegacion")) Then
                    dids.Add(read("delegacion"), read("id_delegacion"))
                End If
            End If
            Dim delegacionStr As String = ""
            ' Entries read "(id) name", e.g. id 3 and name Norte give "(3) Norte", while dids is
            ' keyed by the bare name, so getI needs the name without this prefix.
            delegacionStr = "(" & read("id_delegacion") & ") " & read("delegacion")
            If Not todosDelegaciones.Contains(delegacionStr) Then todosDelegaciones.Add(delegacionStr)
        End While
        bs.DataSource = result
        Finally
        ' Reader and connection are closed even if reading fails partway.
        read.Close()
        BBDD.cerrarConexion()
        End Try
        Return todosDelegaciones
    End Function
    Public Function getIds() As Hashtable
        Return ids
    End Function

    Public Function getDIds() As Hashtable
        Return dids
    End Function

    Public Function getI(cc As String) As String
        Return dids(cc)
    End Function
End Class
