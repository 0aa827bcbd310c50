Imports MySqlConnector


''' <summary>
''' Lists the sub-matters an employee may pick for a company as display names, and fills the
''' name-keyed table that getIds hands out. Each getAsuntos call replaces both, so getIds must be
''' read after the getAsuntos call whose rows it should reflect.
''' </summary>
Public Class Asuntos
	Dim todosAsuntos As List(Of String)   ' Lista de los planes que vamos a tratar, hay uno por cada plan distinto
	''' <summary>
	''' Maps each display name to a Hashtable of that row's columns as strings. When two rows share
	''' a display name, only the first one read is stored.
	''' </summary>
	Dim ids As New Hashtable
	''' <summary>
	''' This and _auth_id are pasted unquoted into the SQL text, so they must hold numeric ids for
	''' the queries to parse.
	''' </summary>
	Private id_empresa As String = ""
	Private _auth_id As String = ""

       Public Sub New(ByVal id_empresa As String, ByVal _auth_id As String)
           Me.id_empresa = id_empresa
           Me._auth_id = _auth_id
       End Sub
       ''' <summary>
       ''' Returns the display names of sub-matters open for logging hours, one per sub-matter and
       ''' ordered by parent matter name. It rebuilds ids with the same names, plus the division and
       ''' allowed hour types of each row.
       ''' </summary>
       Public Function getAsuntos(buscarAsuntosCerrados As Boolean) As List(Of String)
           Dim sortedList As New BindingSource
           Dim ht As New Hashtable
           Dim queryAsuntosCerrados As String = ""
           ' Emptied first so ids holds only rows from this call, even if the query returns
           ' nothing.
           ids.Clear()

           Dim BBDD As New BBDD
           ' Opens the connection only if BBDD reports it closed; the Finally block closes it
           ' again.
           If Not BBDD.isOpen Then BBDD.abrirConexion()

           ' True adds no state filter; False drops parent matters in the 'Cerrado' or 'Terminado'
           ' state by appending that clause to the WHERE.
           If buscarAsuntosCerrados Then
               queryAsuntosCerrados = ""
           Else
               queryAsuntosCerrados = " AND NOT a.estado_asunto_libro IN ('Cerrado', 'Terminado')"
           End If

           ' A row qualifies when both its state and its parent matter allow logging hours and the
           ' matter has no replacement set. The matter's delegation must belong to this company,
           ' one of its child companies or its parent. The employee must be linked to the matter's
           ' book or next delegation or to the sub-matter's own delegation; otherwise the matter
           ' must sit in the company's central delegation in one of the three listed states, since
           ' AND binds tighter than OR there. GROUP BY gives one row per sub-matter despite the
           ' hour-type joins.
           Dim resultado As MySqlDataReader = BBDD.consulta("SELECT
	                                                    s.id_subasunto,
	                                                    s.id_asunto AS id_asunto_padre,
	                                                    a.asunto AS asunto_padre,
	                                                    CONCAT(
		                                                    a.asunto,
	                                                    IF
	                                                    ( s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', CONCAT( '-', s.siglas_prev, IF ( s.subasunto <> 0, s.subasunto, '' ), s.siglas_post ), '' )) AS subasunto,
	                                                    a.estado_asunto_libro,
	                                                    a.id_division,
	                                                    IFNULL(
		                                                    GROUP_CONCAT( DISTINCT th.id_tipo_hora ORDER BY id_tipo_hora ASC ),
	                                                    IF
		                                                    (
			                                                    a.mtto_nobita = 1,(
			                                                    SELECT
				                                                    GROUP_CONCAT( id_tipo_hora ORDER BY id_tipo_hora ASC ) AS ids_tipos_horas_permitidos 
			                                                    FROM
				                                                    tipos_horas 
			                                                    WHERE
				                                                    is_permitida_mtto = '1' 
				                                                    ),(
			                                                    SELECT
				                                                    GROUP_CONCAT( id_tipo_hora ORDER BY id_tipo_hora ASC ) AS ids_tipos_horas_permitidos 
			                                                    FROM
				                                                    tipos_horas 
			                                                    WHERE
				                                                    is_permitida_generica = '1' 
			                                                    ))) AS ids_tipos_horas_permitidos,
	                                                    d.division 
                                                    FROM
	                                                    subasuntos AS s
	                                                    LEFT JOIN asuntos AS a ON a.id_asunto = s.id_asunto
	                                                    LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
	                                                    LEFT JOIN asuntos_tipos_horas_permitidas AS hp ON hp.id_asunto = a.id_asunto
	                                                    LEFT JOIN tipos_horas AS th ON th.id_tipo_hora = hp.id_tipo_hora_permitida 
															                                                    OR th.id_agrupacion_tipo_hora = hp.id_agrupacion_hora
	                                                    LEFT JOIN estados_asuntos AS e_a ON e_a.estado_asunto_libro = a.estado_asunto_libro
	                                                    LEFT JOIN divisiones AS d ON d.id_division = a.id_division
                                                    WHERE
		                                                    e_a.is_permitido_picar_horas = 1 
	                                                    AND
		                                                    a.is_permitido_picar_horas = 1 
	                                                    AND
		                                                    a.id_asunto_equiv_borrar_sustituir IS NULL 
	                                                    AND (
				                                                    dlg.id_empresa = " & id_empresa & "
			                                                    OR
				                                                    FIND_IN_SET( dlg.id_empresa, ( SELECT 
															                                IFNULL( GROUP_CONCAT( e2.id_empresa ), 0 ) AS ids_empresa_padre
															                                FROM empresas AS e2
															                                WHERE e2.id_empresa_padre = " & id_empresa & "
															                                GROUP BY e2.id_empresa_padre) )
                                                                OR
				                                                    dlg.id_empresa IN ( SELECT 
															                                IFNULL( GROUP_CONCAT( e2.id_empresa_padre ), 0 ) AS ids_empresa_padre
															                                FROM empresas AS e2
															                                WHERE e2.id_empresa = " & id_empresa & "
															                                GROUP BY e2.id_empresa_padre)
			                                                    )
	                                                    AND 
			                                                    (
					                                                    (
						                                                    a.id_delegacion_libro_asuntos IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " )
						                                                    OR
						                                                    (a.id_delegacion_proxima IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " ))
                                                                            OR 
                                                                            s.id_delegacion IN ( SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & " )
					                                                    )
					                                                    OR
						                                                    a.id_delegacion_libro_asuntos IN ( SELECT 
															                                                        IFNULL( GROUP_CONCAT( e2.id_delegacion_central ), 0 ) AS ids_delegacion_central
															                                                        FROM empresas AS e2
															                                                        WHERE e2.id_empresa = " & id_empresa & "
															                                                        GROUP BY e2.id_empresa_padre)
						                                                    AND a.estado_asunto_libro IN ( 'Gastos Delegación', 'Gastos Generales', 'Picaje de Horas' )
				                                                    ) 
	                                                    " & queryAsuntosCerrados & " 
                                                    GROUP BY
	                                                    s.id_subasunto 
                                                    ORDER BY
	                                                    a.asunto ASC;")

           ' A fresh list each call, so a list returned by an earlier call is left untouched.
           todosAsuntos = New List(Of String)
           Try
           While resultado.Read
               Dim op As New Hashtable
               ' Concatenating with an empty string turns DBNull columns into empty strings, so
               ' every stored value is a String.
               op.Add("id_subasunto", resultado.Item("id_subasunto") & "")
               op.Add("id_asunto_padre", resultado.Item("id_asunto_padre") & "")
               op.Add("asunto_padre", resultado.Item("asunto_padre") & "")
               op.Add("estado_asunto_libro", resultado.Item("estado_asunto_libro") & "")
               op.Add("id_division", resultado.Item("id_division") & "")
               ' Comma-joined hour type ids in ascending order: those allowed for the matter
               ' directly or through their grouping. When it has none, this is every type flagged
               ' for maintenance if mtto_nobita is 1, and every generic type otherwise.
               op.Add("ids_tipos_horas_permitidos", resultado.Item("ids_tipos_horas_permitidos") & "")
               ' The display name is the parent matter name, followed, when any suffix part is
               ' set, by a hyphen, siglas_prev, the sub-matter number if non-zero and siglas_post.
               ' For example, matter A100 with prefix X, number 2 and no postfix gives A100-X2,
               ' and with all parts empty or zero it is just A100.
               op.Add("subasunto", resultado.Item("subasunto") & "")
               ' Distinct sub-matters can share a display name; the first one read, in matter-name
               ' order, is the only one kept in ids and in the list.
               If Not ids.ContainsKey(resultado.Item("subasunto") & "") Then ids.Add(resultado.Item("subasunto") & "", op)
               If Not todosAsuntos.Contains(resultado.Item("subasunto") & "") Then todosAsuntos.Add(resultado.Item("subasunto") & "")
           End While
           sortedList.DataSource = ht

           Finally
           ' Runs even if reading fails, so the reader and connection are released before the
           ' exception leaves the method.
           resultado.Close()
           BBDD.cerrarConexion()
           End Try
           Return todosAsuntos
       End Function
       ''' <summary>
       ''' Returns the display names of sub-matters that have hour logs dated between f_ini and
       ''' f_fin, both inclusive, for this company or its child companies. Entries in ids here carry
       ''' only the id, parent, state and name columns, not division or hour types.
       ''' </summary>
       Public Function getAsuntos(ByVal centros As String, f_ini As String, f_fin As String) As List(Of String)
		Dim sortedList As New BindingSource
		Dim ht As New Hashtable
		ids.Clear()

		Dim BBDD As New BBDD
		If Not BBDD.isOpen Then BBDD.abrirConexion()


		' Child company ids come from the emp subquery as one comma list matched with FIND_IN_SET.
		' With centros set, only logs from those work centres count. With it empty, the matter
		' must sit in one of the employee's book or next delegations or be in one of the three
		' listed states, whatever its delegation.
		Dim resultado As MySqlDataReader = BBDD.consulta("SELECT
		                                            s.id_subasunto,
		                                            s.id_asunto As id_asunto_padre,
		                                            a.asunto AS asunto_padre,
		                                            CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
								                                            CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS subasunto,
		                                            a.estado_asunto_libro
                                            FROM historico_picajes AS hp
                                            LEFT JOIN contratos_centros_trabajo AS ccc ON ccc.id_historico_contrato = hp.id_historico_contrato
                                            LEFT JOIN subasuntos AS s ON s.id_subasunto = hp.id_subasunto
                                            LEFT JOIN asuntos AS a ON s.id_asunto = a.id_asunto
                                            LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                                            LEFT JOIN (
                                                    SELECT 
                                                        e2.id_empresa_padre,
                                                        IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                                    FROM empresas AS e2
                                                    WHERE e2.id_empresa_padre = " & id_empresa & "
                                                    GROUP BY e2.id_empresa_padre
                                                ) AS emp ON emp.id_empresa_padre = " & id_empresa & "
                                            WHERE (dlg.id_empresa = " & id_empresa & " OR FIND_IN_SET(dlg.id_empresa, emp.ids_empresa)) AND hp.f_picaje BETWEEN " & textoSql(f_ini) & " AND " & textoSql(f_fin) & " " & IIf(centros <> "", " AND ccc.id_centro_trabajo IN (" & listaSql(centros) & ")", " AND (a.id_delegacion_libro_asuntos IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & ") OR a.id_delegacion_proxima IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = " & _auth_id & ") OR (a.estado_asunto_libro IN ( 'Picaje de Horas', 'Gastos Delegación', 'Gastos Generales' )))") & " GROUP BY s.id_subasunto
                                            ORDER BY a.asunto ASC")

		todosAsuntos = New List(Of String)
		Try
		While resultado.Read
			Dim op As New Hashtable
			op.Add("id_subasunto", resultado.Item("id_subasunto") & "")
			op.Add("id_asunto_padre", resultado.Item("id_asunto_padre") & "")
			op.Add("asunto_padre", resultado.Item("asunto_padre") & "")
			op.Add("estado_asunto_libro", resultado.Item("estado_asunto_libro") & "")
			op.Add("subasunto", resultado.Item("subasunto") & "")

			' As in the other overload, the first row read wins when display names repeat.
			If Not ids.ContainsKey(resultado.Item("subasunto") & "") Then ids.Add(resultado.Item("subasunto") & "", op)
			If Not todosAsuntos.Contains(resultado.Item("subasunto") & "") Then todosAsuntos.Add(resultado.Item("subasunto") & "")
		End While
		sortedList.DataSource = ht

		Finally
		resultado.Close()
		BBDD.cerrarConexion()
		End Try
		Return todosAsuntos
	End Function
	''' <summary>
	''' Returns the field itself, not a copy, so a later getAsuntos call clears and refills the
	''' table a caller already holds.
	''' </summary>
	Public Function getIds() As Hashtable
		Return ids
	End Function
	''' <summary>
	''' Wraps a value in single quotes after doubling backslashes and quotes, with Nothing treated
	''' as empty; for example a'b\c becomes 'a''b\\c'.
	''' </summary>
	Private Function textoSql(valor As String) As String
		Return "'" & If(valor, "").Replace("\", "\\").Replace("'", "''") & "'"
	End Function
	''' <summary>
	''' Turns a comma list into quoted SQL items, trimming spaces and then single quotes from each
	''' item; for example 3, '7',9 becomes '3', '7', '9'.
	''' </summary>
	Private Function listaSql(valores As String) As String
		Dim partes As New List(Of String)
		For Each parte As String In If(valores, "").Split(","c)
			partes.Add(textoSql(parte.Trim().Trim("'"c)))
		Next
		Return String.Join(", ", partes)
	End Function
End Class
