''' <summary>
''' Loads a company's employees from MySQL into two parallel views: a list of display keys of the
''' form "(cod_RRHH) NAME", and a Hashtable that maps each key to a Hashtable of that employee's
''' contract, work-centre, phone and email fields. Both getEmpleados overloads clear and refill the
''' shared ids table and return a fresh list, so getIds reflects only the most recent load.
''' traerNuevos and actualizarContrato work on collections the caller passes in instead: the first
''' appends employees contracted on a date, and the second refreshes or blanks one employee's
''' contract fields for a date. Each public method opens its own BBDD connection and releases it in
''' a Finally block.
''' </summary>
Public Class Empleados
    ''' <summary>
    ''' Holds the list built by the last getEmpleados call. Each overload assigns a new List rather
    ''' than clearing this one, so a list handed out earlier keeps its contents after a later call.
    ''' </summary>
    Private todosEmpleados As List(Of String)
    ''' <summary>
    ''' Maps each display key to a per-employee Hashtable. Both getEmpleados overloads fill it, and
    ''' getIds exposes it. Only the first row seen for a key is stored.
    ''' </summary>
    Private ids As New Hashtable
    ''' <summary>
    ''' Inserted unquoted into the company-filtered WHERE clauses, so the value must form a valid
    ''' SQL literal on its own, such as a number.
    ''' </summary>
    Private id_empresa As String = ""

    ''' <summary>
    ''' The company id is fixed for the life of the instance, and every company-filtered query below
    ''' uses it.
    ''' </summary>
    Sub New(ByVal id_empresa As String)
        Me.id_empresa = id_empresa
    End Sub

    Public Function getEmpleados(ByVal fecha As String, todos As Integer, varios As Boolean) As List(Of String)
        Dim bs As New BindingSource
        Dim empleados_ids As New Hashtable
        Dim bbdd As New BBDD
        Dim datosEmpleados As MySqlConnector.MySqlDataReader
        ' abrirConexion runs only when BBDD reports the connection closed. Once the Try below is
        ' entered, the Finally closes the connection whatever happens.
        If Not bbdd.isOpen Then bbdd.abrirConexion()
        Try
        ' ids is cleared before the query runs, so a query that throws leaves getIds empty rather
        ' than still holding the previous load.
        ids.Clear()
        If Not varios Then
            ' In VB, comparing a String to Nothing with = treats Nothing and "" alike, so an empty
            ' fecha also takes this branch.
            If fecha = Nothing And todos = 1 Then
                ' Every contract of the employee is joined with no date window, so an employee
                ' matches if any contract's work centre or contribution centre resolves to the
                ' company. GROUP BY keeps one row per employee, and non-aggregated columns come
                ' from whichever joined row MySQL picks. The phone column joins the employee's
                ' open lines with commas. A line with both numbers gives "corto - largo" (12 and
                ' 600000000 give "12 - 600000000"); a line missing either number, or no line at
                ' all, gives "N/A". Status is fixed at "Sin Histórico", d_i, contract id and dates
                ' are NULL, and porcentaje_jornada is 100.
                datosEmpleados = bbdd.consulta("SELECT 
	                                e.cod_empleado,
	                                e.cod_RRHH,
	                                UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo,
	                                GROUP_CONCAT(IF(l.num_corto IS NOT NULL AND l.num_largo IS NOT NULL, CONCAT(IFNULL(l.num_corto, ''), IF(l.num_corto IS NULL OR l.num_largo IS NULL, '', ' - ') , IFNULL(l.num_largo, '')), 'N/A')) AS tlf_empleado,
	                                ct.id_centro_trabajo,
		                            IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS centro_trabajo,
	                                CONCAT(IFNULL(tr.cod_retribucion, ''),IFNULL(null, '')) AS retribucion,
	                                null AS d_i,
	                                null AS id_historico_contrato,
	                                z.email,
	                                'Sin Histórico' as estado_empleado,
	                                null AS f_alta,
	                                null AS f_baja,
                                    100 AS porcentaje_jornada
                                FROM empleados AS e 
                                LEFT JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado
                                LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
                                LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                LEFT JOIN empresas AS emp ON emp.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
                                LEFT JOIN tipos_retribucion AS tr ON tr.id_tipo_retribucion = null
                                LEFT JOIN emails_zimbra AS z ON z.id_email = e.id_email
                                LEFT JOIN historico_lineas_empleados AS hl On hl.id_empleado = e.cod_empleado AND hl.f_fin IS NULL
                                LEFT JOIN lineas_telefonicas AS l On l.id_linea = hl.id_linea
                                WHERE emp.id_empresa = " & id_empresa & " GROUP BY e.cod_empleado
                                ORDER BY e.apellidos ASC, e.nombre ASC")
            ElseIf fecha <> Nothing And todos = 1 Then
                ' hc holds only a contract covering fecha (f_alta ≤ fecha ≤ f_baja, open-ended
                ' when f_baja is NULL), while hc2 ranges over all of the employee's contracts.
                ' Because the WHERE accepts either company, an employee with no contract on fecha
                ' still appears; hc's columns are then NULL and the status falls through to "Sin
                ' Histórico". retribucion joins a letter to the contract type: h "H" with
                ' id_contrato 100 gives "H100", any other h gives "S100", and a NULL h gives
                ' "100". d_i keeps "I" and turns any other non-NULL value into "D".
                datosEmpleados = bbdd.consulta("SELECT 
	                                e.cod_empleado,
	                                e.cod_RRHH,
	                                UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo,
	                                GROUP_CONCAT(IF(l.num_corto IS NOT NULL AND l.num_largo IS NOT NULL, CONCAT(IFNULL(l.num_corto, ''), IF(l.num_corto IS NULL OR l.num_largo IS NULL, '', ' - ') , IFNULL(l.num_largo, '')), 'N/A')) AS tlf_empleado,
	                                ct.id_centro_trabajo,
		                            IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS centro_trabajo,
	                                CONCAT(IFNULL(IF(hc.h <> 'H','S',hc.h), ''),IFNULL(hc.id_contrato, '')) AS retribucion,
	                                IF(hc.d_i <> 'I','D',hc.d_i) AS d_i,
	                                hc.id_historico_contrato,
	                                z.email,
	                                If(hc.f_baja IS NULL, if(hc.f_alta > '" & textoSeguro(fecha) & "', 'Prevision de entrada', if(hc.f_alta < '" & textoSeguro(fecha) & "','Alta', 'Sin Histórico')),if(hc.f_baja < '" & textoSeguro(fecha) & "','En Cartera', 'Alta (con Baja planificada)')) as estado_empleado,
	                                hc.f_alta,
	                                hc.f_baja,
                                    ROUND(hc.porcentaje_jornada, 0) AS porcentaje_jornada
                                FROM empleados AS e 
                                LEFT JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND ('" & textoSeguro(fecha) & "' >= hc.f_alta AND ('" & textoSeguro(fecha) & "' <= hc.f_baja OR hc.f_baja IS NULL))
                                LEFT JOIN historico_contratos AS hc2 ON hc2.cod_empleado=e.cod_empleado
                                LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
                                LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= '" & textoSeguro(fecha) & "' AND ('" & textoSeguro(fecha) & "' <= cct.f_fin OR cct.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                LEFT JOIN centros_cotizacion AS cc2 ON cc2.id_centro_cotizacion = hc2.id_centro_cotizacion
                                LEFT JOIN contratos_centros_trabajo As cct2 ON cct2.id_historico_contrato = hc2.id_historico_contrato AND cct2.f_inicio <= '" & textoSeguro(fecha) & "' AND ('" & textoSeguro(fecha) & "' <= cct2.f_fin OR cct2.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct2 ON ct2.id_centro_trabajo = cct2.id_centro_trabajo
                                LEFT JOIN empresas AS emp ON emp.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
                                LEFT JOIN empresas AS emp2 ON emp2.cod_empresa = IFNULL(ct2.cod_empresa, cc2.cod_empresa)
                                LEFT JOIN emails_zimbra AS z ON z.id_email = e.id_email
                                LEFT JOIN historico_lineas_empleados AS hl On hl.id_empleado = e.cod_empleado AND hl.f_fin IS NULL
                                LEFT JOIN lineas_telefonicas AS l On l.id_linea = hl.id_linea
                                WHERE emp.id_empresa = " & id_empresa & " OR emp2.id_empresa = " & id_empresa & " GROUP BY e.cod_empleado
                                ORDER BY e.apellidos ASC, e.nombre ASC")
            ElseIf fecha <> Nothing And todos = 0 Then
                ' The INNER JOIN drops employees who have no contract covering fecha. Status is
                ' judged against fecha. With no f_baja, an f_alta after fecha gives "Prevision de
                ' entrada" and one before it gives "Alta". With an f_baja, an f_baja before fecha
                ' gives "En Cartera", otherwise the result is "Alta (con Baja planificada)". The
                ' join already requires f_alta ≤ fecha ≤ f_baja, so "Prevision de entrada" and "En
                ' Cartera" cannot occur in this branch.
                datosEmpleados = bbdd.consulta("SELECT 
				                    e.cod_empleado,
				                    e.cod_RRHH,
				                    UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo,
				                    GROUP_CONCAT(IF(l.num_corto IS NOT NULL AND l.num_largo IS NOT NULL, CONCAT(IFNULL(l.num_corto, ''), IF(l.num_corto IS NULL OR l.num_largo IS NULL, '', ' - ') , IFNULL(l.num_largo, '')), 'N/A')) AS tlf_empleado,
				                    ct.id_centro_trabajo,
				                    IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS centro_trabajo,
				                    CONCAT(IFNULL(IF(hc.h <> 'H','S',hc.h), ''),IFNULL(hc.id_contrato, '')) AS retribucion,
				                    IF(hc.d_i <> 'I','D',hc.d_i) AS d_i,
				                    hc.id_historico_contrato,
		                            z.email,
				                    If(hc.f_baja IS NULL, if(hc.f_alta > '" & textoSeguro(fecha) & "', 'Prevision de entrada', If(hc.f_alta < '" & textoSeguro(fecha) & "','Alta', 'Sin Histórico')),if(hc.f_baja < '" & textoSeguro(fecha) & "','En Cartera', 'Alta (con Baja planificada)')) as estado_empleado,
				                    hc.f_alta,
				                    hc.f_baja,
                                    ROUND(hc.porcentaje_jornada, 0) AS porcentaje_jornada
                                FROM empleados AS e 
                                INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND ('" & textoSeguro(fecha) & "' >= hc.f_alta AND ('" & textoSeguro(fecha) & "' <= hc.f_baja OR hc.f_baja IS NULL))
                                LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion                                
                                LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= '" & textoSeguro(fecha) & "' AND ('" & textoSeguro(fecha) & "' <= cct.f_fin OR cct.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                LEFT JOIN empresas AS emp ON emp.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
                                LEFT JOIN emails_zimbra AS z ON z.id_email = e.id_email
                                LEFT JOIN historico_lineas_empleados AS hl On hl.id_empleado = e.cod_empleado AND hl.f_fin IS NULL
                                LEFT JOIN lineas_telefonicas AS l On l.id_linea = hl.id_linea
                                WHERE emp.id_empresa = " & id_empresa & " GROUP BY e.cod_empleado
                                ORDER BY e.apellidos ASC, e.nombre ASC")
            Else
                datosEmpleados = bbdd.consulta("SELECT 
				                    e.cod_empleado,
				                    e.cod_RRHH,
				                    UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo,
				                    GROUP_CONCAT(IF(l.num_corto IS NOT NULL AND l.num_largo IS NOT NULL, CONCAT(IFNULL(l.num_corto, ''), IF(l.num_corto IS NULL OR l.num_largo IS NULL, '', ' - ') , IFNULL(l.num_largo, '')), 'N/A')) AS tlf_empleado,
				                    ct.id_centro_trabajo,
				                    IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS centro_trabajo,
				                    CONCAT(IFNULL(IF(hc.h <> 'H','S',hc.h), ''),IFNULL(hc.id_contrato, '')) AS retribucion,
				                    IF(hc.d_i <> 'I','D',hc.d_i) AS d_i,
				                    hc.id_historico_contrato,
		                            z.email,
				                    If(hc.f_baja IS NULL, if(hc.f_alta > NOW(), 'Prevision de entrada', if(hc.f_alta < NOW(),'Alta', 'Sin Histórico')),if(hc.f_baja < NOW(),'En Cartera', 'Alta (con Baja planificada)')) as estado_empleado,
				                    hc.f_alta,
				                    hc.f_baja,
                                    ROUND(hc.porcentaje_jornada, 0) AS porcentaje_jornada
                                FROM empleados AS e 
                                INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND hc.f_alta = (
                                     SELECT MAX(hc2.f_alta) As fecha FROM historico_contratos AS hc2 WHERE hc2.cod_empleado = e.cod_empleado)
                                LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
                                LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo 
                                LEFT JOIN empresas AS emp ON emp.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
                                LEFT JOIN emails_zimbra AS z ON z.id_email = e.id_email
                                LEFT JOIN historico_lineas_empleados AS hl On hl.id_empleado = e.cod_empleado AND hl.f_fin IS NULL
                                LEFT JOIN lineas_telefonicas AS l On l.id_linea = hl.id_linea
                                WHERE emp.id_empresa = " & id_empresa & " GROUP BY e.cod_empleado
                                ORDER BY e.apellidos ASC, e.nombre ASC")
            End If
        Else
            ' With varios set, fecha is a list such as d1, 'd2', which listaSegura rewrites as
            ' 'd1','d2'. The dates are matched against the fechas table, so a listed date missing
            ' from that table contributes no rows.
            If todos = 1 Then
                datosEmpleados = bbdd.consulta("SELECT 
	                                e.cod_empleado,
	                                e.cod_RRHH,
	                                UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo,
	                                GROUP_CONCAT(IF(l.num_corto IS NOT NULL AND l.num_largo IS NOT NULL, CONCAT(IFNULL(l.num_corto, ''), IF(l.num_corto IS NULL OR l.num_largo IS NULL, '', ' - ') , IFNULL(l.num_largo, '')), 'N/A')) AS tlf_empleado,
	                                ct.id_centro_trabajo,
		                            IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS centro_trabajo,
	                                CONCAT(IFNULL(IF(hc.h <> 'H','S',hc.h), ''),IFNULL(hc.id_contrato, '')) AS retribucion,
	                                IF(hc.d_i <> 'I','D',hc.d_i) AS d_i,
	                                hc.id_historico_contrato,
	                                z.email,
	                                If(hc.f_baja IS NULL, if(hc.f_alta > f.fecha, 'Prevision de entrada', if(hc.f_alta < f.fecha,'Alta', 'Sin Histórico')),if(hc.f_baja < f.fecha,'En Cartera', 'Alta (con Baja planificada)')) as estado_empleado,
	                                hc.f_alta,
	                                hc.f_baja,
                                    ROUND(hc.porcentaje_jornada, 0) AS porcentaje_jornada
                                FROM empleados AS e 
                                INNER JOIN fechas AS f ON f.fecha IN (" & listaSegura(fecha) & ")
                                LEFT JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND (f.fecha >= hc.f_alta AND (f.fecha <= hc.f_baja OR hc.f_baja IS NULL))
                                LEFT JOIN historico_contratos AS hc2 ON hc2.cod_empleado=e.cod_empleado
                                LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
                                LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= f.fecha AND (f.fecha <= cct.f_fin OR cct.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                LEFT JOIN centros_cotizacion AS cc2 ON cc2.id_centro_cotizacion = hc2.id_centro_cotizacion
                                LEFT JOIN contratos_centros_trabajo As cct2 ON cct2.id_historico_contrato = hc2.id_historico_contrato AND cct2.f_inicio <= f.fecha AND (f.fecha <= cct2.f_fin OR cct2.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct2 ON ct2.id_centro_trabajo = cct2.id_centro_trabajo
                                LEFT JOIN empresas AS emp ON emp.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
                                LEFT JOIN empresas AS emp2 ON emp2.cod_empresa = IFNULL(ct2.cod_empresa, cc2.cod_empresa)
                                LEFT JOIN emails_zimbra AS z ON z.id_email = e.id_email
                                LEFT JOIN historico_lineas_empleados AS hl On hl.id_empleado = e.cod_empleado AND hl.f_fin IS NULL
                                LEFT JOIN lineas_telefonicas AS l On l.id_linea = hl.id_linea
                                WHERE emp.id_empresa = " & id_empresa & " OR emp2.id_empresa = " & id_empresa & " GROUP BY e.cod_empleado
                                ORDER BY e.apellidos ASC, e.nombre ASC")
            Else
                ' Only employee/date pairs with a contract covering that date survive the INNER
                ' JOIN, so an employee appears if contracted on at least one listed date.
                datosEmpleados = bbdd.consulta("SELECT 
				                    e.cod_empleado,
				                    e.cod_RRHH,
				                    UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo,
				                    GROUP_CONCAT(IF(l.num_corto IS NOT NULL AND l.num_largo IS NOT NULL, CONCAT(IFNULL(l.num_corto, ''), IF(l.num_corto IS NULL OR l.num_largo IS NULL, '', ' - ') , IFNULL(l.num_largo, '')), 'N/A')) AS tlf_empleado,
				                    ct.id_centro_trabajo,
				                    IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS centro_trabajo,
				                    CONCAT(IFNULL(IF(hc.h <> 'H','S',hc.h), ''),IFNULL(hc.id_contrato, '')) AS retribucion,
				                    IF(hc.d_i <> 'I','D',hc.d_i) AS d_i,
				                    hc.id_historico_contrato,
		                            z.email,
				                    If(hc.f_baja IS NULL, if(hc.f_alta > f.fecha, 'Prevision de entrada', If(hc.f_alta < f.fecha,'Alta', 'Sin Histórico')),if(hc.f_baja < f.fecha,'En Cartera', 'Alta (con Baja planificada)')) as estado_empleado,
				                    hc.f_alta,
				                    hc.f_baja,
                                    ROUND(hc.porcentaje_jornada, 0) AS porcentaje_jornada
                                FROM empleados AS e 
                                INNER JOIN fechas AS f ON f.fecha IN (" & listaSegura(fecha) & ")
                                INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND (f.fecha >= hc.f_alta AND (f.fecha <= hc.f_baja OR hc.f_baja IS NULL))
                                LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion                                
                                LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= f.fecha AND (f.fecha <= cct.f_fin OR cct.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                LEFT JOIN empresas AS emp ON emp.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
                                LEFT JOIN emails_zimbra AS z ON z.id_email = e.id_email
                                LEFT JOIN historico_lineas_empleados AS hl On hl.id_empleado = e.cod_empleado AND hl.f_fin IS NULL
                                LEFT JOIN lineas_telefonicas AS l On l.id_linea = hl.id_linea
                                WHERE emp.id_empresa = " & id_empresa & " GROUP BY e.cod_empleado
                                ORDER BY e.apellidos ASC, e.nombre ASC")
            End If
        End If
        ' Every branch above sorts by surname and then name, and the list keeps the order in which
        ' the rows are read.
        todosEmpleados = New List(Of String)
        While datosEmpleados.Read()
            ' Each row becomes its own Hashtable keyed by column name. actualizarContrato later
            ' overwrites these same keys, so renaming a key here means changing it there too.
            Dim empleado As New Hashtable
            ' cod_empleado, cod_RRHH and porcentaje_jornada are stored as returned, so a NULL
            ' arrives as DBNull. The other fields are concatenated with "", and VB's & treats
            ' DBNull as an empty string, so they are always Strings.
            empleado.Add("cod_empleado", datosEmpleados("cod_empleado"))
            empleado.Add("cod_RRHH", datosEmpleados("cod_RRHH"))
            empleado.Add("tlf_empleado", datosEmpleados("tlf_empleado") & "")
            empleado.Add("id_centro_trabajo", datosEmpleados("id_centro_trabajo") & "")
            empleado.Add("centro_trabajo", datosEmpleados("centro_trabajo") & "")
            empleado.Add("retribucion", datosEmpleados("retribucion") & "")
            empleado.Add("d_i", datosEmpleados("d_i") & "")
            empleado.Add("email", datosEmpleados("email") & "")
            empleado.Add("id_historico_contrato", datosEmpleados("id_historico_contrato") & "")
            empleado.Add("estado_empleado", datosEmpleados("estado_empleado") & "")
            empleado.Add("f_alta", datosEmpleados("f_alta") & "")
            empleado.Add("f_baja", datosEmpleados("f_baja") & "")
            empleado.Add("porcentaje_jornada", datosEmpleados("porcentaje_jornada"))
            Dim empleado_string As String = ""
            ' The key combines the HR code with the upper-cased name: cod_RRHH 57 and "APELLIDOS,
            ' NOMBRE" give "(57) APELLIDOS, NOMBRE". A NULL code gives "() APELLIDOS, NOMBRE".
            empleado_string = "(" & datosEmpleados("cod_RRHH") & ") " & datosEmpleados("nombre_completo")
            ' When two rows produce the same key, only the first row's data is kept, and the next
            ' line adds the key to the list once. The list and the table therefore hold the same
            ' keys.
            If Not ids.ContainsKey(empleado_string) Then ids.Add(empleado_string, empleado)
            If Not todosEmpleados.Contains(empleado_string) Then todosEmpleados.Add(empleado_string)
        End While
        bs.DataSource = empleados_ids
        datosEmpleados.Close()
        Finally
            ' Runs even when the query or a read throws, so the connection opened above is
            ' released.
            bbdd.cerrarConexion()
        End Try
        Return todosEmpleados
    End Function

    ''' <summary>
    ''' Lists employees holding a contract that is open-ended or ends on or after fechaIni; the
    ''' comparison is &gt;=, so an end date equal to fechaIni still counts. When centros is
    ''' non-empty, results are further limited to the work-centre ids it lists, comma-separated.
    ''' Status is only "Alta" for a contract with no f_baja or "En Cartera" for one with an end
    ''' date. GROUP BY keeps one row per employee, and with no ORDER BY the list follows whatever
    ''' order MySQL returns.
    ''' </summary>
    Public Function getEmpleados(ByVal fechaIni As String, ByVal fechaFin As String, centros As String) As List(Of String)
        Dim bs As New BindingSource
        Dim empleados_ids As New Hashtable
        Dim bbdd As New BBDD
        Dim datosEmpleados As MySqlConnector.MySqlDataReader
        If Not bbdd.isOpen Then bbdd.abrirConexion()
        Try
        ' This overload shares the ids field with the other one, so calling either replaces what
        ' getIds returns.
        ids.Clear()
        ' IIf evaluates both of its arms, so listaSegura(centros) runs even when centros is empty
        ' (yielding '' without effect). centros must not be Nothing, because listaSegura splits
        ' it. The cct join has no date window, so a contract matches centros if any of its
        ' work-centre assignments is in the list.
        datosEmpleados = bbdd.consulta("SELECT
	                            e.cod_empleado,
	                            e.cod_RRHH,
	                            UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo,
	                            GROUP_CONCAT(IF(l.num_corto IS NOT NULL AND l.num_largo IS NOT NULL, CONCAT(IFNULL(l.num_corto, ''), IF(l.num_corto IS NULL OR l.num_largo IS NULL, '', ' - ') , IFNULL(l.num_largo, '')), 'N/A')) AS tlf_empleado,
	                            ct.id_centro_trabajo,
		                        IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS centro_trabajo,
	                            CONCAT(IFNULL(IF(hc.h <> 'H','S',hc.h), ''),IFNULL(hc.id_contrato, '')) AS retribucion,
	                            IF(hc.d_i <> 'I','D',hc.d_i) AS d_i,
	                            hc.id_historico_contrato,
	                            z.email,
	                            If(hc.f_baja IS NULL, 'Alta', 'En Cartera') as estado_empleado,
	                            hc.f_alta,
	                            hc.f_baja,
	                            ROUND(hc.porcentaje_jornada, 0) AS porcentaje_jornada
                            FROM historico_contratos AS hc 
                            LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado
                            LEFT JOIN historico_lineas_empleados AS hl On hl.id_empleado = e.cod_empleado AND hl.f_fin IS NULL
                            LEFT JOIN lineas_telefonicas AS l On l.id_linea = hl.id_linea
                            LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion
                            LEFT JOIN contratos_centros_trabajo AS cct ON cct.id_historico_contrato = hc.id_historico_contrato
                            LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                            LEFT JOIN empresas AS emp ON emp.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
                            LEFT JOIN emails_zimbra AS z ON z.id_email = e.id_email
                            WHERE (hc.f_baja >= '" & textoSeguro(fechaIni) & "' OR hc.f_baja IS NULL) " & IIf(centros <> "", " AND cct.id_centro_trabajo IN (" & listaSegura(centros) & ")", "") & " GROUP BY e.cod_empleado")
        todosEmpleados = New List(Of String)
        ' Uses the same row-to-table mapping and first-key-wins rule as the first overload; a
        ' column added to one loop has to be added to the other for the field tables to match.
        While datosEmpleados.Read()
            Dim empleado As New Hashtable
            empleado.Add("cod_empleado", datosEmpleados("cod_empleado"))
            empleado.Add("cod_RRHH", datosEmpleados("cod_RRHH"))
            empleado.Add("tlf_empleado", datosEmpleados("tlf_empleado") & "")
            empleado.Add("id_centro_trabajo", datosEmpleados("id_centro_trabajo") & "")
            empleado.Add("centro_trabajo", datosEmpleados("centro_trabajo") & "")
            empleado.Add("retribucion", datosEmpleados("retribucion") & "")
            empleado.Add("d_i", datosEmpleados("d_i") & "")
            empleado.Add("email", datosEmpleados("email") & "")
            empleado.Add("id_historico_contrato", datosEmpleados("id_historico_contrato") & "")
            empleado.Add("estado_empleado", datosEmpleados("estado_empleado") & "")
            empleado.Add("f_alta", datosEmpleados("f_alta") & "")
            empleado.Add("f_baja", datosEmpleados("f_baja") & "")
            empleado.Add("porcentaje_jornada", datosEmpleados("porcentaje_jornada"))
            Dim empleado_string As String = ""
            empleado_string = "(" & datosEmpleados("cod_RRHH") & ") " & datosEmpleados("nombre_completo")
            If Not ids.ContainsKey(empleado_string) Then ids.Add(empleado_string, empleado)
            If Not todosEmpleados.Contains(empleado_string) Then todosEmpleados.Add(empleado_string)
        End While
        bs.DataSource = empleados_ids
        datosEmpleados.Close()
        Finally
            bbdd.cerrarConexion()
        End Try
        Return todosEmpleados
    End Function


    ''' <summary>
    ''' Returns the live table, not a copy. Changes made by the caller are seen by this instance,
    ''' and the next getEmpleados call clears it.
    ''' </summary>
    Public Function getIds() As Hashtable
        Return Me.ids
    End Function

    ''' <summary>
    ''' Prepares a value for embedding between single quotes in a MySQL literal by doubling each
    ''' backslash and each quote, so O'B\x becomes O''B\\x. Concatenating with "" first turns
    ''' Nothing into an empty string.
    ''' </summary>
    Private Function textoSeguro(ByVal texto As String) As String
        Return (texto & "").Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Turns the input a, 'b' ,c into 'a','b','c' by trimming, escaping and re-quoting each
    ''' comma-separated item. An empty string gives '' (one empty item), and Nothing cannot be split
    ''' and throws. An item cannot itself contain a comma.
    ''' </summary>
    Private Function listaSegura(ByVal lista As String) As String
        Dim partes As New List(Of String)
        For Each parte As String In lista.Split(","c)
            ' Spaces are trimmed before quotes, so  'x'  loses both, but spaces inside the quotes,
            ' as in ' x ', are kept.
            partes.Add("'" & textoSeguro(parte.Trim().Trim("'"c)) & "'")
        Next
        Return String.Join(",", partes)
    End Function

    ''' <summary>
    ''' Adds to caller-owned collections every employee of the company whose contract covers
    ''' fechaSelect, using the same key and field layout as getEmpleados. Keys already present are
    ''' left untouched, so this only appends newcomers and never refreshes or removes entries. The
    ''' instance's own ids table and list are not modified.
    ''' </summary>
    Public Sub traerNuevos(ByRef todosEmpleados As List(Of String), ByRef empleados_ids As Hashtable, fechaSelect As String)
        Dim bbdd As New BBDD
        Dim datosEmpleados As MySqlConnector.MySqlDataReader
        If Not bbdd.isOpen Then bbdd.abrirConexion()
        Try
        datosEmpleados = bbdd.consulta("SELECT 
				                    e.cod_empleado,
				                    e.cod_RRHH,
				                    UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo,
				                    GROUP_CONCAT(IF(l.num_corto IS NOT NULL AND l.num_largo IS NOT NULL, CONCAT(IFNULL(l.num_corto, ''), IF(l.num_corto IS NULL OR l.num_largo IS NULL, '', ' - ') , IFNULL(l.num_largo, '')), 'N/A')) AS tlf_empleado,
				                    ct.id_centro_trabajo,
				                    IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS centro_trabajo,
				                    CONCAT(IFNULL(IF(hc.h <> 'H','S',hc.h), ''),IFNULL(hc.id_contrato, '')) AS retribucion,
				                    IF(hc.d_i <> 'I','D',hc.d_i) AS d_i,
				                    hc.id_historico_contrato,
		                            z.email,
				                    If(hc.f_baja IS NULL, if(hc.f_alta > '" & textoSeguro(fechaSelect) & "', 'Prevision de entrada', If(hc.f_alta < '" & textoSeguro(fechaSelect) & "','Alta', 'Sin Histórico')),if(hc.f_baja < '" & textoSeguro(fechaSelect) & "','En Cartera', 'Alta (con Baja planificada)')) as estado_empleado,
				                    hc.f_alta,
				                    hc.f_baja,
                                    ROUND(hc.porcentaje_jornada, 0) AS porcentaje_jornada
                                FROM empleados AS e 
                                INNER JOIN historico_contratos AS hc ON hc.cod_empleado=e.cod_empleado AND ('" & textoSeguro(fechaSelect) & "' >= hc.f_alta AND ('" & textoSeguro(fechaSelect) & "' <= hc.f_baja OR hc.f_baja IS NULL))
                                LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion                                
                                LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= '" & textoSeguro(fechaSelect) & "' AND ('" & textoSeguro(fechaSelect) & "' <= cct.f_fin OR cct.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                LEFT JOIN empresas AS emp ON emp.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
                                LEFT JOIN emails_zimbra AS z ON z.id_email = e.id_email
                                LEFT JOIN historico_lineas_empleados AS hl On hl.id_empleado = e.cod_empleado AND hl.f_fin IS NULL
                                LEFT JOIN lineas_telefonicas AS l On l.id_linea = hl.id_linea
                                WHERE emp.id_empresa = " & id_empresa & " GROUP BY e.cod_empleado
                                ORDER BY e.apellidos ASC, e.nombre ASC")
        While datosEmpleados.Read()
            Dim empleado As New Hashtable
            empleado.Add("cod_empleado", datosEmpleados("cod_empleado"))
            empleado.Add("cod_RRHH", datosEmpleados("cod_RRHH"))
            empleado.Add("tlf_empleado", datosEmpleados("tlf_empleado") & "")
            empleado.Add("id_centro_trabajo", datosEmpleados("id_centro_trabajo") & "")
            empleado.Add("centro_trabajo", datosEmpleados("centro_trabajo") & "")
            empleado.Add("retribucion", datosEmpleados("retribucion") & "")
            empleado.Add("d_i", datosEmpleados("d_i") & "")
            empleado.Add("email", datosEmpleados("email") & "")
            empleado.Add("id_historico_contrato", datosEmpleados("id_historico_contrato") & "")
            empleado.Add("estado_empleado", datosEmpleados("estado_empleado") & "")
            empleado.Add("f_alta", datosEmpleados("f_alta") & "")
            empleado.Add("f_baja", datosEmpleados("f_baja") & "")
            empleado.Add("porcentaje_jornada", datosEmpleados("porcentaje_jornada"))
            Dim empleado_string As String = ""
            empleado_string = "(" & datosEmpleados("cod_RRHH") & ") " & datosEmpleados("nombre_completo")
            ' A key already in empleados_ids keeps its old field table. The list check is
            ' separate, so a key present in only one collection is still added to the other.
            If Not empleados_ids.ContainsKey(empleado_string) Then empleados_ids.Add(empleado_string, empleado)
            If Not todosEmpleados.Contains(empleado_string) Then todosEmpleados.Add(empleado_string)
        End While
        datosEmpleados.Close()
        Finally
            ' Releases the connection even if the query or a read throws.
            bbdd.cerrarConexion()
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes one employee's contract fields in the caller's table from the contract covering
    ''' fechaSelect within this company. Returns True when no such contract exists. cod_empleado is
    ''' inserted unquoted and must form a valid SQL literal. empleado is the display key used in
    ''' empleados_ids.
    ''' </summary>
    Public Function actualizarContrato(ByRef todosEmpleados As List(Of String), ByRef empleados_ids As Hashtable, id_estado_alerta As String, fechaSelect As String, cod_empleado As String, empleado As String, ByRef Aeliminar As ArrayList) As Boolean
        Dim bbdd As New BBDD
        Dim datosEmpleados As MySqlConnector.MySqlDataReader
        If Not bbdd.isOpen Then bbdd.abrirConexion()

        ' hayContrato records whether any row passed the company and date filter. noCualificado is
        ' the return value and is set only on the no-contract path.
        Dim hayContrato As Boolean = False
        Dim noCualificado As Boolean = False

        Try
        ' Unlike the list queries there is no GROUP BY, so an employee with several qualifying
        ' contract or work-centre rows yields one row for each.
        datosEmpleados = bbdd.consulta("SELECT 
				                    UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS nombre_completo,
				                    ct.id_centro_trabajo,
				                    IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'),NULL) AS centro_trabajo,
				                    CONCAT(IFNULL(IF(hc.h <> 'H','S',hc.h), ''),IFNULL(hc.id_contrato, '')) AS retribucion,
				                    IF(hc.d_i <> 'I','D',hc.d_i) AS d_i,
				                    hc.id_historico_contrato,
				                    If(hc.f_baja IS NULL, if(hc.f_alta > '" & textoSeguro(fechaSelect) & "', 'Prevision de entrada', If(hc.f_alta < '" & textoSeguro(fechaSelect) & "','Alta', 'Sin Histórico')),if(hc.f_baja < '" & textoSeguro(fechaSelect) & "','En Cartera', 'Alta (con Baja planificada)')) as estado_empleado,
				                    hc.f_alta,
				                    hc.f_baja,
                                    ROUND(hc.porcentaje_jornada, 0) AS porcentaje_jornada
                                FROM historico_contratos AS hc
                                INNER JOIN empleados AS e ON hc.cod_empleado=e.cod_empleado 
                                LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion                                
                                LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= '" & textoSeguro(fechaSelect) & "' AND ('" & textoSeguro(fechaSelect) & "' <= cct.f_fin OR cct.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                LEFT JOIN empresas AS emp ON emp.cod_empresa = IFNULL(ct.cod_empresa, cc.cod_empresa)
                                WHERE emp.id_empresa = " & id_empresa & " AND ('" & textoSeguro(fechaSelect) & "' >= hc.f_alta AND ('" & textoSeguro(fechaSelect) & "' <= hc.f_baja OR hc.f_baja IS NULL)) AND hc.cod_empleado = " & cod_empleado)
        ' Each row overwrites the previous one, so with several rows the last row read wins.
        ' porcentaje_jornada is stored as a String here, whereas the loaders store the raw
        ' database value.
        While datosEmpleados.Read()
            hayContrato = True
            ' A row for a key missing from the table still sets hayContrato but updates nothing.
            ' The assignments are late-bound indexing into the inner Hashtable.
            If empleados_ids.ContainsKey(empleado) Then
                empleados_ids.Item(empleado)("id_centro_trabajo") = datosEmpleados("id_centro_trabajo") & ""
                empleados_ids.Item(empleado)("centro_trabajo") = datosEmpleados("centro_trabajo") & ""
                empleados_ids.Item(empleado)("retribucion") = datosEmpleados("retribucion") & ""
                empleados_ids.Item(empleado)("d_i") = datosEmpleados("d_i") & ""
                empleados_ids.Item(empleado)("id_historico_contrato") = datosEmpleados("id_historico_contrato") & ""
                empleados_ids.Item(empleado)("estado_empleado") = datosEmpleados("estado_empleado") & ""
                empleados_ids.Item(empleado)("f_alta") = datosEmpleados("f_alta") & ""
                empleados_ids.Item(empleado)("f_baja") = datosEmpleados("f_baja") & ""
                empleados_ids.Item(empleado)("porcentaje_jornada") = datosEmpleados("porcentaje_jornada") & ""
            End If
        End While
        If Not hayContrato Then
            ' id_estado_alerta is a String compared with the number 4, so VB converts it to a
            ' number: "4" matches, and a non-numeric value makes the conversion throw. On a match
            ' the key is queued in Aeliminar and its table entry is left as it was.
            If id_estado_alerta = 4 Then
                Aeliminar.Add(empleado)
            Else
                ' Otherwise the contract fields are blanked but the entry is kept. This path
                ' indexes the key without checking it, so empleado must be present in
                ' empleados_ids or the lookup on Nothing throws.
                empleados_ids.Item(empleado)("id_centro_trabajo") = ""
                empleados_ids.Item(empleado)("centro_trabajo") = ""
                empleados_ids.Item(empleado)("retribucion") = ""
                empleados_ids.Item(empleado)("d_i") = ""
                empleados_ids.Item(empleado)("id_historico_contrato") = ""
                empleados_ids.Item(empleado)("estado_empleado") = ""
                empleados_ids.Item(empleado)("f_alta") = ""
                empleados_ids.Item(empleado)("f_baja") = ""
                empleados_ids.Item(empleado)("porcentaje_jornada") = ""
            End If
            ' Set in both sub-branches, so the caller gets True whether the employee was queued
            ' for removal or only blanked.
            noCualificado = True
        End If
        datosEmpleados.Close()
        Finally
            ' Runs even if the query throws, so the connection opened at the start is always
            ' released once the Try is entered.
            bbdd.cerrarConexion()
        End Try
        Return noCualificado
    End Function
End Class
