''' <summary>
''' Turns an exception description into a user-facing Spanish message, probing connectivity first to
''' decide which message applies. The exception is classified by type and written to the error log
''' through the Tools instance only when the network is up and both configured hosts answer a ping.
''' Any connectivity failure, including a throw during the probe, yields a "no connection" message
''' instead. A MySQL failure that is connectivity-related or has code 1205 causes the pending action
''' to be queued.
''' </summary>
Public Class ControlErrores
    Private tool As Tools
    Public Sub New()
        tool = New Tools()
    End Sub
    Public Function getError(Optional auth_id As String = Nothing, Optional usuario As String = Nothing, Optional tipoExcepcion As String = Nothing, Optional mensaje As String = Nothing, Optional zona As String = Nothing, Optional accion As String = Nothing, Optional data As ArrayList = Nothing, Optional ErrorCode As Integer = 0) As String
        Dim textoError As String = ""
        Dim servidor As Boolean = False
        ' Incomplete credentials short-circuit here: no ping, no log entry and no queuing.
        If (tipoExcepcion = "Incompleted-Auth") Then
            textoError = "Error de autenticación, compruebe que todos los campos estan rellenos."
            Return textoError
        Else
            Try
                If (My.Computer.Network.IsAvailable) Then
                    If (My.Computer.Network.Ping(My.Settings.host_internet)) Then
                        If (My.Computer.Network.Ping(My.Settings.host_servidor)) Then
                            Select Case tipoExcepcion
                                Case "SqlException", "MySqlException"
                                    textoError = "Error " & ErrorCode & " de BBDD (" & zona & "): " & mensaje
                                    If (ErrorCode = 1205) Then servidor = True
                                Case "Auth"
                                    textoError = "Error de autenticación para " & usuario & ", usuario o contraseña incorrectos."
                                Case Else
                                    textoError = "Error de código fuente (" & zona & "): " & mensaje
                            End Select
                            ' An auth_id of "0" is logged as Nothing rather than as an id.
                            auth_id = IIf(auth_id = "0", Nothing, auth_id)
                            tool.log(auth_id, "", "Error", textoError, mensaje, True) 'LOG DE ERRORES
                        Else
                            textoError = "Sin acceso a la red local (" & zona & "): " & mensaje
                            servidor = True
                        End If
                    Else
                        textoError = "Sin internet, compruebe su conexión (" & zona & "): " & mensaje
                        servidor = True
                    End If
                Else
                    textoError = "Sin internet, compruebe su conexión (" & zona & "): " & mensaje
                    servidor = True
                End If
            Catch ex As Exception 'Salta una excepción al inicio de Windows en el control del ping y pierde el foco el sistema.
                textoError = "Sin internet, compruebe su conexión (" & zona & "): " & mensaje
                servidor = True
            End Try
            ' servidor marks failures worth retrying; e.g. a MySqlException with ErrorCode 1205
            ' and accion "x" logs "Error 1205 de BBDD (...)" and then queues "x" with data.
            If (servidor) Then
                If (tipoExcepcion = "MySqlException") Then
                    ' For a String, comparison with Nothing treats Nothing as empty, so an empty
                    ' accion is not queued either.
                    If (accion <> Nothing) Then
                        Tools.encolar(accion, data)
                        ' The shared counter is recomputed as getTotalCola plus one for the item
                        ' just enqueued.
                        Tools.totalCola = tool.getTotalCola() + 1
                    End If
                End If
            End If
            Return textoError
        End If
    End Function
End Class
