Imports System.Data.Odbc
Imports MySqlConnector
''' <summary>
''' Wraps a single MySqlConnection; every command built here shares it and joins whatever
''' transaction is held in myTrans.
''' </summary>
Public Class BBDD
    'Property
    Public conexion As MySqlConnection
    Public conectionString As String
    ' Not made here: BBDD is made on the workers' threads too, and a form made there measures
    ' its text with libgdiplus beside the windows' thread, which corrupts libgdiplus under Mono.
    Public entorno As Entorno_form
    Public myTrans As MySqlTransaction
    Dim tool As Tools = New Tools()
    Dim err As ControlErrores = New ControlErrores()
    Public db_prod As String = My.Settings.db_prod
    Public db_dev As String = My.Settings.db_dev

    Sub New()
        conexion = New MySqlConnection
        ' Entorno_form.entorno picks the database; 0 gives db_prod ("intranet"), any other value
        ' gives db_dev ("Preproduccion").
        If Entorno_form.entorno = Entorno_form.E_Entorno.Produccion Then
            conexion.ConnectionString = db_prod
        Else
            conexion.ConnectionString = db_dev
        End If
        conectionString = conexion.ConnectionString
    End Sub

    'Traer datos
    Public Function consulta(sentenciaSql As String) As MySqlDataReader
        ' The caller owns the returned reader and must close it before running another command on
        ' this connection, since a MySQL connection serves one open reader at a time.
        Return montadorSentencia(sentenciaSql).ExecuteReader()
    End Function

    'Traer datos con parametros
    Public Function consulta(sentenciaSql As String, parametros As Dictionary(Of String, Object)) As MySqlDataReader
        Dim comando As MySqlCommand = montadorSentencia(sentenciaSql)
        For Each p As KeyValuePair(Of String, Object) In parametros
            comando.Parameters.AddWithValue(p.Key, p.Value)
        Next
        Return comando.ExecuteReader()
    End Function

    ' Insertar Actualizar
    Public Function manipuladorDatos(sentenciaSql As String) As Integer
        Return montadorSentencia(sentenciaSql).ExecuteNonQuery()
    End Function

    ' Montar y Preparar Sentecias.
    Private Function montadorSentencia(sentenciaSql As String) As MySqlCommand
        Dim comando As New MySqlCommand
        comando.CommandText = sentenciaSql
        comando.CommandType = CommandType.Text
        comando.Connection = Me.conexion
        ' Commands run inside myTrans whenever it has been set; when it is Nothing they run
        ' outside any transaction.
        comando.Transaction = Me.myTrans
        ' A timeout of 0 means no limit, so a slow statement blocks the caller for as long as it
        ' runs.
        comando.CommandTimeout = 0
        Return comando
    End Function

    'ultimo Id
    Public Function ultimo_id(tabla As String) As Long
        Dim rs As MySqlDataReader
        Dim val As Long
        ' LAST_INSERT_ID() is the id that this connection's last insert issued, so it must run on
        ' the connection that made the insert into tabla, right after it. Inserts by other clients
        ' don't change it.
        rs = Me.consulta("select last_insert_id() as auto_increment")
        Do While rs.Read()
            val = Long.Parse(CType(rs("auto_increment"), String))
            Exit Do
        Loop
        rs.Close()
        Return val
    End Function

    ' Cerrar Sesion
    Public Sub cerrarConexion()
        If conexion.State = Data.ConnectionState.Open Then
            conexion.Close()
        End If
    End Sub

    ' Abrir Conexion
    Public Sub abrirConexion()
        conexion.Open()
    End Sub

    ' Verificadores de estado de conexiones
    Public Function isOpen() As Boolean
        ' When there is no internet the connection is closed and False is returned, so callers
        ' that test isOpen will reopen it.
        If tool.hayInternet Then
            If conexion.State = Data.ConnectionState.Open Then
                Return True
            Else
                Return False
            End If
        Else
            conexion.Close()
            Return False
        End If
    End Function


End Class
