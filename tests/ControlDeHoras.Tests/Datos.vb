Imports MySqlConnector

''' <summary>
''' Reads and writes the test database (the one the program is connected to, through BBDD) and loads
''' the shared test data once.
''' </summary>
Public Module Datos
    Private cargados As Boolean = False

    Private Function Comando(conexion As MySqlConnection, sql As String, valores As Object()) As MySqlCommand
        Dim cmd As New MySqlCommand(sql, conexion)
        For i As Integer = 0 To valores.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, valores(i))
        Next
        Return cmd
    End Function

    ''' <summary>Runs a statement with the values as @p0, @p1...; returns the rows affected.</summary>
    Public Function Ejecutar(sql As String, ParamArray valores As Object()) As Integer
        Using conexion As New MySqlConnection(New BBDD().conectionString)
            conexion.Open()
            Return Comando(conexion, sql, valores).ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>The first column of the first row, or Nothing.</summary>
    Public Function Valor(sql As String, ParamArray valores As Object()) As Object
        Using conexion As New MySqlConnection(New BBDD().conectionString)
            conexion.Open()
            Dim v As Object = Comando(conexion, sql, valores).ExecuteScalar()
            Return If(IsDBNull(v), Nothing, v)
        End Using
    End Function

    Public Function Tabla(sql As String, ParamArray valores As Object()) As DataTable
        Using conexion As New MySqlConnection(New BBDD().conectionString)
            conexion.Open()
            Dim t As New DataTable
            t.Load(Comando(conexion, sql, valores).ExecuteReader())
            Return t
        End Using
    End Function

    ''' <summary>Loads datos.sql (companies, centres, employees, asuntos...) into both databases, once.</summary>
    Public Sub Cargar()
        If cargados Then Return
        Dim sql As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "datos.sql"))
        For Each cadena As String In {Global.ControlDeHoras.My.MySettings.Default.db_prod, Global.ControlDeHoras.My.MySettings.Default.db_dev}
            Using conexion As New MySqlConnection(cadena)
                conexion.Open()
                Dim cmd As New MySqlCommand(sql, conexion)
                cmd.ExecuteNonQuery()
            End Using
        Next
        cargados = True
    End Sub
End Module
