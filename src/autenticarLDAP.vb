Imports System.DirectoryServices
Imports MySqlConnector

''' <summary>
''' Checks a login in two steps: first an LDAP bind with the user's own credentials, then the
''' matching employee row and permissions in the database. The outcome lands in validado and
''' id_empleado_auth.
''' </summary>
Public Class autenticarLDAP
	Public id_empleado_auth As Long
	''' <summary>
	''' Set True as soon as the bind succeeds, before the permission check, so it can stay True when
	''' autenticarUsuarioLDAP returns False.
	''' </summary>
	Public validado As Boolean = False
	Private tool As New Tools
	Private err As New ControlErrores
	Private permisos As New Hashtable
	' Under Mono, closing an entry's LDAP connection (its finalizer, or Dispose) while the
	' connection's reader thread runs can throw on either thread and end the program. The entries
	' stay referenced, so their connections are left open until the program ends.
	Private Shared entradas As New List(Of DirectoryEntry)

	Public Function autenticarUsuarioLDAP(path As String, dominio As String, email As String, contrasena As String) As Boolean
		Dim domainPath As String = "dc=solvirel-e,dc=com"
		Dim emailUser As String = ""
		Dim _domainEmail As String = ""

		If email.Contains("@") Then
			Dim userEmail() As String = Split(email, "@")
			Dim domainEmail() As String = Split(userEmail(1), ".")
			domainPath = "dc=" & domainEmail(0) & ",dc=" & domainEmail(1)
			emailUser = userEmail(0)
			_domainEmail = domainEmail(0) & "." & domainEmail(1)
		Else
			emailUser = email
			_domainEmail = "solvirel-e.com"
		End If


		' Crear el nombre distinguido del directorio activo
		Dim distinguishedName As String = "uid=" & emailUser & ",ou=people," & domainPath

		Dim BBDD As BBDD = Nothing
		Dim obtenerIdEmpleado As MySqlDataReader = Nothing
		' Crear el objeto DirectoryEntry
		Dim entry As New DirectoryEntry("LDAP://" & dominio, distinguishedName, contrasena, AuthenticationTypes.None)
		entradas.Add(entry)

		' Intentar autenticar al usuario
		Try
			BBDD = New BBDD
			If Not BBDD.isOpen Then BBDD.abrirConexion()
			' Forces the bind, so wrong credentials throw here and reach the general Catch, which
			' shows the error and returns False.
			entry.RefreshCache()
			validado = True
			Dim emailConsulta As String = (emailUser & "@" & _domainEmail).Replace("\", "\\").Replace("'", "''")
			obtenerIdEmpleado = BBDD.consulta("SELECT cod_empleado, IFNULL(is_activo_doraemon, 0) AS is_activo_doraemon FROM empleados WHERE email = '" & emailConsulta & "'")
			Dim is_activo As Integer = 0
			' With several matching rows the last one wins; with none, is_activo stays 0 and
			' access is refused.
			While obtenerIdEmpleado.Read
				id_empleado_auth = Long.Parse(obtenerIdEmpleado.Item("cod_empleado"))
				is_activo = Integer.Parse(obtenerIdEmpleado.Item("is_activo_doraemon"))
			End While

			permisos = tool.getPermisos(CInt(id_empleado_auth))


			' Access needs the _acceso_nobita permission value, an active flag other than 0 and a
			' positive employee id.
			If Not permisos.ContainsValue("_acceso_nobita") Or is_activo = 0 Or id_empleado_auth <= 0 Or IsNothing(id_empleado_auth) Then
				MsgBox("no tienes permiso para acceder", MsgBoxStyle.Critical)
				obtenerIdEmpleado.Close()
				BBDD.cerrarConexion()
				Return False
			End If
			obtenerIdEmpleado.Close()
			BBDD.cerrarConexion()
			tool.log(id_empleado_auth, "", "Info", "El usuario " & emailUser & " ha iniciado sesión", "", True)


			Return True

		Catch ex As MySqlException
			MsgBox(err.getError(id_empleado_auth, Nothing, "MySqlException", ex.Message, "Loging", Nothing, Nothing, ex.Number), vbCritical)
			Return False
		Catch ex As Exception
			MsgBox(err.getError(id_empleado_auth, emailUser, "Auth", ex.Message, "Loging", Nothing, Nothing, 0), vbCritical)
			Return False
		Finally
			' Runs on every path, including the Catch branches, to release the reader and the
			' connection.
			If obtenerIdEmpleado IsNot Nothing AndAlso Not obtenerIdEmpleado.IsClosed Then obtenerIdEmpleado.Close()
			If BBDD IsNot Nothing Then BBDD.cerrarConexion()
		End Try
	End Function
End Class
