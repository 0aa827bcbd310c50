Imports MySqlConnector
Imports System.Threading

''' <summary>
''' Shared by the whole app, and holds a queue of failed work that a timer replays once both ping
''' checks pass. Also has form helpers, a permission lookup and a log writer that falls back to that
''' queue.
''' </summary>
Public Class Tools
    Private entorno As Entorno_form
    ''' <summary>
    ''' Filled by log and read by insertarLog on its own thread, through a copy of this instance.
    ''' </summary>
    Private auth_id, id_historico_picaje, tipo_mensaje, mensaje, motivo As String
    Private tempoCallBack As TimerCallback
    Private tempo As System.Threading.Timer
    ' The thread of the windows, where cargarTempo is called (the login).
    Private contexto As SynchronizationContext
    ''' <summary>
    ''' Keys are "insertar", "modificar" and "logs", each mapping to an ArrayList of pending items;
    ''' encolar creates a key's list the first time that key is used. Every read and write of it
    ''' takes a lock on this object.
    ''' </summary>
    Public Shared arrayErrores As Hashtable = New Hashtable()
    ''' <summary>
    ''' Set while a replay is running, so a timer tick that lands during a long replay takes nothing
    ''' from the queue and returns.
    ''' </summary>
    Dim ocupado As Boolean

    ''' <summary>
    ''' Shared counters: vaciarArray adds to the success and error counts, and the get functions
    ''' below read them.
    ''' </summary>
    Public Shared totalCola As Integer = 0
    Public Shared correctosCola As Integer = 0
    Public Shared erroresCola As Integer = 0

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Must be called on the windows' thread, because contexto is captured here and later used to
    ''' run the replay there. The timer fires at once (due time 0) and then every 2000 ms on a pool
    ''' thread.
    ''' </summary>
    Public Sub cargarTempo()
        contexto = SynchronizationContext.Current
        tempoCallBack = AddressOf vaciarArray
        tempo = New System.Threading.Timer(tempoCallBack, Nothing, 0, 2000)
        ocupado = False
    End Sub
    ''' <summary>
    ''' Runs on each timer tick. It does nothing unless hayInternet is true, then takes the whole
    ''' queue in one step and replays it on the windows' thread.
    ''' </summary>
    Private Sub vaciarArray()
        Try
            If hayInternet() Then
                Dim arrayTemp As Hashtable = New Hashtable()

                ' The queue is taken only when no earlier pass is replaying it, and under the lock
                ' that the writers take, so no entry is lost between the copy and the clear.
                SyncLock arrayErrores
                    If ocupado = False Then
                        arrayTemp = DirectCast(arrayErrores.Clone(), Hashtable)
                        arrayErrores.Clear()
                    End If
                End SyncLock

                ' When the lock step skipped the copy, arrayTemp stays empty and this test is
                ' false, so those entries wait for a later tick.
                If arrayTemp.Count > 0 And ocupado = False Then
                    ocupado = True
                    ' The hidden Partes window that replays the queue is made and used on the windows' thread:
                    ' a form made on the timer's thread measures its text there, which corrupts libgdiplus.
                    contexto.Send(Sub(estado)
                                      Dim seleccion As NuevoParte_form = New NuevoParte_form

                                      Dim myEnumerator As IDictionaryEnumerator = arrayTemp.GetEnumerator()
                                      While myEnumerator.MoveNext()
                                          Dim temp As DictionaryEntry = myEnumerator.Current

                                          ' Each "insertar" item is indexed 0 to 10. Item 10 is
                                          ' put into the form's notas box before the call, and
                                          ' items 8 and 9 follow the literal True argument.
                                          If temp.Key = "insertar" Then
                                              For Each value In temp.Value
                                                  seleccion.notas.Text = value(10)
                                                  seleccion.guardarPicaje(value(0), value(1), value(2), value(3), value(4), value(5), value(6), value(7), True, value(8), value(9))
                                                  correctosCola += 1
                                              Next

                                          ElseIf temp.Key = "modificar" Then
                                              ' Each "modificar" item is indexed 0 to 15, with
                                              ' True passed between items 13 and 14.
                                              For Each value In temp.Value
                                                  seleccion.modificarPicaje(value(0), value(1), value(2), value(3), value(4), value(5), value(6), value(7), value(8), value(9), value(10), value(11), value(12), value(13), True, value(14), value(15))
                                                  correctosCola += 1
                                              Next
                                          ElseIf temp.Key = "logs" Then
                                              ' Each "logs" item is a complete SQL statement text,
                                              ' as built in insertarLog, so all of them share one
                                              ' connection here.
                                              Dim bd = New BBDD()

                                              If (Not bd.isOpen()) Then : bd.abrirConexion() : End If
                                              ' A statement that fails is counted as an error, and the rest still run.
                                              For Each sentencia In temp.Value
                                                  Try
                                                      bd.manipuladorDatos(sentencia)
                                                      correctosCola += 1
                                                  Catch ex As Exception
                                                      erroresCola += 1
                                                  End Try
                                              Next
                                              bd.cerrarConexion()
                                          End If
                                      End While
                                  End Sub, Nothing)
                    arrayTemp.Clear()

                    ocupado = False
                End If
            End If
        Catch msqlEx As MySqlException
            erroresCola += 1
            ocupado = False
        Catch ex As Exception
            ocupado = False
            erroresCola += 1
        End Try
    End Sub
    ' Adds one entry to the queue under its accion, with the lock that vaciarArray takes to copy
    ' and clear the queue.
    Public Shared Sub encolar(accion As String, dato As Object)
        SyncLock arrayErrores
            ' Lazily creates the list for an accion that has not been queued yet.
            If Not arrayErrores.ContainsKey(accion) Then arrayErrores.Add(accion, New ArrayList())
            arrayErrores(accion).Add(dato)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Counts the pending items across all keys. For example, 2 "insertar" items and 3 "logs" items
    ''' give 5.
    ''' </summary>
    Public Function getElementosArrayErrores() As Integer
        Dim elementos As Integer = 0
        SyncLock arrayErrores
            Dim myEnumerator As IDictionaryEnumerator = arrayErrores.GetEnumerator()
            While myEnumerator.MoveNext()
                Dim temp As DictionaryEntry = myEnumerator.Current

                For Each value In temp.Value
                    elementos += 1
                Next
            End While
        End SyncLock
        Return elementos
    End Function

    ''' <summary>
    ''' These instance getters return the shared counters, so every Tools instance reports the same
    ''' numbers.
    ''' </summary>
    Public Function getTotalCola() As Integer
        Return totalCola
    End Function

    Public Function getCorrectosCola() As Integer
        Return correctosCola
    End Function

    Public Function getErroresCola() As Integer
        Return erroresCola
    End Function

    ' Centrar un formulario hijo en el padre
    Sub CenterForm(ByVal frm As Form, Optional ByVal parent As Form = Nothing)
        Dim rc As Rectangle
        If parent IsNot Nothing Then
            rc = parent.RectangleToScreen(parent.ClientRectangle)
        Else
            rc = Screen.FromPoint(frm.Location).WorkingArea
        End If

        ' The form is centred in rc using integer division. With rc at 0,0 sized 1000x800 and a
        ' 300x200 form, x = (1000-300)\2 = 350 and y = (800-200)\2 = 300.
        Dim x As Integer = rc.Left + (rc.Width - frm.Width) \ 2
        Dim y As Integer = rc.Top + (rc.Height - frm.Height) \ 2

        frm.Location = New Point(x, y)
    End Sub

    ' Método que comprueba si hay internet
    Public Function hayInternet() As Boolean
        Try
            If My.Computer.Network.IsAvailable Then
                If My.Computer.Network.Ping(My.Settings.host_internet) Then
                    If My.Computer.Network.Ping(My.Settings.host_servidor) Then
                        Return True
                    End If
                End If
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gathers the permissions for module 10, both those given to the user directly and those given
    ''' through the user's roles. They are returned as id string mapped to slug.
    ''' </summary>
    Public Function getPermisos(auth_id As Integer) As Hashtable
        Dim bd As New BBDD()
        Dim dr As MySqlDataReader
        Dim hshPermisos As New Hashtable()
        If (Not bd.isOpen()) Then : bd.abrirConexion() : End If

        Dim sql As String =
                          "Select
		                                pu.permission_id AS id,
		                                p.slug
                                FROM permission_user AS pu 
                                LEFT JOIN permissions As p ON p.id=pu.permission_id
                                WHERE pu.user_id = " & auth_id & " AND p.id_modulo = 10
                                UNION
                                 SELECT
		                                pr.permission_id AS id,
		                                p.slug
                                FROM role_user AS ru 
                                LEFT JOIN permission_role As pr ON pr.role_id = ru.role_id
                                LEFT JOIN permissions As p ON p.id=pr.permission_id
                                WHERE ru.user_id = " & auth_id & " AND p.id_modulo = 10
                                ORDER BY slug ASC"

        dr = bd.consulta(sql)
        Dim permisos = New List(Of String)
        While dr.Read()
            ' The id becomes a string key. If a second row has the same id, the first slug read is
            ' kept and the rest are skipped.
            If (Not hshPermisos.Contains(dr("id") & "")) Then
                hshPermisos.Add(dr("id") & "", dr("slug"))
            End If
        End While
        dr.Close()
        bd.cerrarConexion()

        Return hshPermisos
    End Function

    ''' <summary>
    ''' Closes the first open form named "ventanaLoad".
    ''' </summary>
    Public Sub cerrarLoad()
        For Each frm In Application.OpenForms()
            If (frm.Name.Equals("ventanaLoad")) Then
                Try
                    ' The window opening inside the loader's loop has disabled the loader with its
                    ' own ShowDialog, and a disabled window ignores Close.
                    frm.Enabled = True
                    ' The loop is left right after Close, whether or not it throws, so it does not
                    ' keep enumerating OpenForms after that call.
                    frm.close()
                Catch ex As Exception
                    Exit For
                End Try
                Exit For
            End If
        Next
    End Sub

#Region "LOG"
    ''' <summary>
    ''' Stores the message in fields and writes it on a new thread. When asincrono is False the
    ''' thread runs in the foreground, so the process waits for the write before it exits.
    ''' </summary>
    Public Sub log(auth_id As String, id_historico_picaje As String, tipo_mensaje As String, mensaje As String, motivo As String, asincrono As Boolean)
        Me.auth_id = auth_id
        Me.id_historico_picaje = id_historico_picaje
        Me.tipo_mensaje = tipo_mensaje
        Me.mensaje = mensaje
        Me.motivo = motivo

        ' The thread writes from a copy, so a second call on this instance cannot change its fields first.
        Dim copia As Tools = DirectCast(MemberwiseClone(), Tools)
        Dim hilo As Thread = New Thread(AddressOf copia.insertarLog)
        hilo.IsBackground = asincrono
        hilo.Start()
    End Sub

    ''' <summary>
    ''' Backslashes are doubled before quotes are escaped, so the backslash added before a quote is
    ''' not doubled again. For example, O'Brien becomes O\'Brien, and Nothing becomes "".
    ''' </summary>
    Private Shared Function escaparTexto(texto As String) As String
        If texto Is Nothing Then Return ""
        Return texto.Replace("\", "\\").Replace("'", "\'")
    End Function

    ''' <summary>
    ''' Null or empty text gives the unquoted NULL keyword; anything else gives an escaped, quoted
    ''' literal.
    ''' </summary>
    Private Shared Function literalSql(texto As String) As String
        If String.IsNullOrEmpty(texto) Then Return "NULL"
        Return "'" & escaparTexto(texto) & "'"
    End Function

    ''' <summary>
    ''' The parameter form of literalSql: empty text is stored as a database NULL.
    ''' </summary>
    Private Shared Function valorParametro(texto As String) As Object
        If String.IsNullOrEmpty(texto) Then Return DBNull.Value
        Return texto
    End Function

    ''' <summary>
    ''' The statement is built as literal text first, because that text is what gets queued under
    ''' "logs" whenever the parameterized insert cannot be done.
    ''' </summary>
    Private Sub insertarLog()
        Dim sql_insert As String = "INSERT INTO log_picajes (id_empleado, id_historico_picaje, fh_log, tipo_mensaje, mensaje, motivo) VALUES (" & literalSql(auth_id) & ", " & literalSql(id_historico_picaje) & ", NOW(), '" & escaparTexto(tipo_mensaje) & "', '" & escaparTexto(mensaje) & "', " & literalSql(motivo) & ");"

        If hayInternet() Then
            Dim dbConn As New MySqlConnection
            ' The shared environment setting chooses between the production and development
            ' connection strings.
            If Entorno_form.entorno = Entorno_form.E_Entorno.Produccion Then
                dbConn.ConnectionString = My.Settings.db_prod
            Else
                dbConn.ConnectionString = My.Settings.db_dev
            End If

            Try
                dbConn.Open()
                Dim command2 As New MySqlCommand With {
                    .CommandText = "INSERT INTO log_picajes (id_empleado, id_historico_picaje, fh_log, tipo_mensaje, mensaje, motivo) VALUES (@id_empleado, @id_historico_picaje, NOW(), @tipo_mensaje, @mensaje, @motivo);",
                    .CommandType = CommandType.Text,
                    .Connection = dbConn
                }
                command2.Parameters.AddWithValue("@id_empleado", valorParametro(auth_id))
                command2.Parameters.AddWithValue("@id_historico_picaje", valorParametro(id_historico_picaje))
                ' tipo_mensaje and mensaje are stored as "" when Nothing, never NULL, matching the
                ' quoted form used in sql_insert.
                command2.Parameters.AddWithValue("@tipo_mensaje", If(tipo_mensaje, ""))
                command2.Parameters.AddWithValue("@mensaje", If(mensaje, ""))
                command2.Parameters.AddWithValue("@motivo", valorParametro(motivo))
                command2.ExecuteNonQuery()
                dbConn.Close()
            Catch ex As Exception
                ' The fallback error row is tried only if the connection is still open. If Open
                ' itself failed, the message is queued and the user is told.
                If hayInternet() And dbConn.State = ConnectionState.Open Then
                    Dim command2 As New MySqlCommand With {
                        .CommandText = "INSERT INTO log_picajes (id_empleado, id_historico_picaje, fh_log, tipo_mensaje, mensaje, motivo) VALUES (@id_empleado, NULL, NOW(), 'Error', 'Insert log', @motivo);",
                        .CommandType = CommandType.Text,
                        .Connection = dbConn
                    }
                    command2.Parameters.AddWithValue("@id_empleado", valorParametro(auth_id))
                    ' Quotes are removed from the exception text before it is stored as the
                    ' motivo.
                    command2.Parameters.AddWithValue("@motivo", ex.Message.Replace("'", ""))
                    ' If this insert fails too, the message is queued, as without a connection.
                    Try
                        command2.ExecuteNonQuery()
                    Catch
                        encolar("logs", sql_insert)
                    End Try
                Else
                    encolar("logs", sql_insert)

                    ' This message box is raised from the log thread, not from the windows'
                    ' thread.
                    MsgBox("No se puede registrar en el log el siguiente mensaje: " & mensaje, vbCritical, Nothing)
                End If
                dbConn.Close()
            End Try
        Else
            ' With no connectivity the statement is only queued, and vaciarArray replays it later.
            encolar("logs", sql_insert)
        End If
    End Sub
#End Region
End Class
