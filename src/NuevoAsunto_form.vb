Imports System.Text.RegularExpressions
Imports MySqlConnector
''' <summary>
''' Lets a user type a matter code ("asunto") and either create it with its base subasunto, update
''' an existing matter, or change an existing matter's state. On load a background worker fills five
''' combo boxes from the database, marshalling each binding to the UI thread with Invoke. When the
''' code box loses focus, asunto_Leave clears the form and, if consultaExisteAsunto finds the code,
''' reloads that matter's fields for the form's company and shows the state button. The create
''' button validates the required fields, searches for the code within the selected delegation's
''' company, asks for confirmation, then calls guardarAsunto or modificarAsunto. After a creation,
''' _creado and _datos_creado expose the new code and its subasunto row to whoever opened the form.
''' </summary>
Public Class NuevoAsunto_form
    Private tool As New Tools
    ''' <summary>
    ''' Employee code used to filter the delegation list, and passed to err.getError with every
    ''' reported failure.
    ''' </summary>
    Public _auth_id As Long
    ''' <summary>
    ''' Company filter for the delegation list, the reload in asunto_Leave and the state update; the
    ''' worker reads it on Load, so it must be set before the form is shown.
    ''' </summary>
    Public _id_empresa As String
    Private err As New ControlErrores
    ''' <summary>
    ''' Set only by guardarAsunto, to the code exactly as typed (not upper-cased), just before the
    ''' fields are cleared.
    ''' </summary>
    Public _creado As String
    ''' <summary>
    ''' Replaced by guardarAsunto with the new subasunto's row; it keeps the empty table if no
    ''' creation happens.
    ''' </summary>
    Public _datos_creado As New Hashtable

    Private Sub NuevoAsunto_form_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Lists are filled off the UI thread, so the combos stay empty until the worker reaches
        ' each Invoke.
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub NuevoAsunto_form_Closed(sender As Object, e As EventArgs) Handles Me.Closed
    End Sub

    ''' <summary>
    ''' Opens its own MySqlConnection instead of BBDD and reuses it for five queries run in a fixed
    ''' order: delegations, business centres, divisions, activities, states. Each result goes into a
    ''' fresh DataSet bound through Invoke, because the combos belong to the UI thread. Any
    ''' exception stops the remaining lists from loading and shows the message built by
    ''' err.getError.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            ' Called through Invoke because DoWork runs on a worker thread and the form must be
            ' touched on the UI thread.
            Invoke(Sub() tool.CenterForm(Me, Me.ParentForm))

            Dim conn As New MySqlConnection(New BBDD().conectionString)
            conn.Open()

            Dim strSQL As String
            Dim comand As MySqlCommand
            Dim drAdapter As MySqlDataAdapter
            Dim dataSet As DataSet

            ' The WHERE conditions on d make the LEFT JOIN act as an inner join: only delegations
            ' that exist, belong to _id_empresa and allow matter creation are listed for this
            ' employee.
            strSQL = "SELECT r.id_delegacion, d.delegacion FROM relacion_empleado_delegacion AS r LEFT JOIN delegaciones AS d ON d.id_delegacion = r.id_delegacion " &
                        "WHERE r.cod_empleado = @cod_empleado AND d.id_empresa = @id_empresa AND d.is_permitido_crear_asuntos = 1"

            comand = New MySqlCommand With {
                .CommandText = strSQL,
                .CommandType = CommandType.Text,
                .Connection = conn
            }
            comand.Parameters.AddWithValue("@cod_empleado", _auth_id)
            comand.Parameters.AddWithValue("@id_empresa", Me._id_empresa)

            drAdapter = New MySqlDataAdapter(comand)
            dataSet = New DataSet
            drAdapter.Fill(dataSet)

            ' ResetText clears the displayed text after binding, so the required-field check sees
            ' an empty delegation until the user picks one.
            Invoke(Sub()
                       delegacion.DataSource = dataSet.Tables(0)
                       delegacion.DisplayMember = "delegacion"
                       delegacion.ValueMember = "id_delegacion"
                       delegacion.ResetText()
                   End Sub)


            ' Display and value are the same string code, which is why cn.SelectedValue is later
            ' written quoted into SQL.
            strSQL = "SELECT siglas_centro_negocio AS cod_cn FROM centros_negocio"

            comand = New MySqlCommand With {
                .CommandText = strSQL,
                .CommandType = CommandType.Text,
                .Connection = conn
            }

            drAdapter = New MySqlDataAdapter(comand)
            dataSet = New DataSet
            drAdapter.Fill(dataSet)

            Invoke(Sub()
                       cn.DataSource = dataSet.Tables(0)
                       cn.DisplayMember = "cod_cn"
                       cn.ValueMember = "cod_cn"
                       cn.ResetText()
                   End Sub)

            ' Division ids are numeric and go unquoted into the INSERT and UPDATE statements.
            strSQL = "SELECT id_division, cod_division FROM divisiones"

            comand = New MySqlCommand With {
                .CommandText = strSQL,
                .CommandType = CommandType.Text,
                .Connection = conn
            }

            drAdapter = New MySqlDataAdapter(comand)
            dataSet = New DataSet
            drAdapter.Fill(dataSet)

            Invoke(Sub()
                       div.DataSource = dataSet.Tables(0)
                       div.DisplayMember = "cod_division"
                       div.ValueMember = "id_division"
                       div.ResetText()
                   End Sub)

            strSQL = "SELECT id_actividad, cod_actividad FROM actividades"

            comand = New MySqlCommand With {
                .CommandText = strSQL,
                .CommandType = CommandType.Text,
                .Connection = conn
            }

            drAdapter = New MySqlDataAdapter(comand)
            dataSet = New DataSet
            drAdapter.Fill(dataSet)

            Invoke(Sub()
                       act.DataSource = dataSet.Tables(0)
                       act.DisplayMember = "cod_actividad"
                       act.ValueMember = "id_actividad"
                       act.ResetText()
                   End Sub)

            ' Only states that allow booking hours are offered; the state text is both display and
            ' value and is stored as estado_asunto_libro.
            strSQL = "SELECT estado_asunto_libro AS estado FROM estados_asuntos WHERE is_permitido_picar_horas = 1"

            comand = New MySqlCommand With {
                .CommandText = strSQL,
                .CommandType = CommandType.Text,
                .Connection = conn
            }

            drAdapter = New MySqlDataAdapter(comand)
            dataSet = New DataSet
            drAdapter.Fill(dataSet)

            Invoke(Sub()
                       estado.DataSource = dataSet.Tables(0)
                       estado.DisplayMember = "estado"
                       estado.ValueMember = "estado"
                       estado.ResetText()
                   End Sub)


            conn.Close()
        Catch ex As MySqlException
            ' MySQL errors pass their error number to the logger; any other exception passes 0,
            ' under the same "Carga asunto" context.
            Dim mensaje As String = err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga asunto", Nothing, Nothing, ex.Number)
            Invoke(Sub() MsgBox(mensaje, MsgBoxStyle.Critical))
        Catch ex As Exception
            Dim mensaje As String = err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga asunto", Nothing, Nothing, 0)
            Invoke(Sub() MsgBox(mensaje, MsgBoxStyle.Critical))
        End Try

    End Sub

    ''' <summary>
    ''' Runs only when validation passes. The existence lookup upper-cases the code and joins the
    ''' selected delegation to its company, so the same code under another company counts as new.
    ''' Example: typing "p12/056" searches for 'P12/056'.
    ''' </summary>
    Private Sub crearAsunto_Click(sender As Object, e As EventArgs) Handles crearAsunto.Click
        If comprobarCamposObligatorios() Then
            Try
                Dim asuntoUPPER As String = asunto.Text.ToUpper
                Dim objAsunto As New BBDD
                If objAsunto.isOpen = False Then
                    objAsunto.abrirConexion()
                End If

                ' existe starts True and is cleared only when the query returns no rows; id_asunto
                ' is read only when existe stays True.
                Dim existe As Boolean = True
                Dim id_asunto As Integer = -1

                Dim dr As MySqlDataReader = objAsunto.consulta("SELECT a.id_asunto
                    FROM asuntos a
                    JOIN delegaciones d ON a.id_delegacion_libro_asuntos = d.id_delegacion
                    JOIN delegaciones d2 ON d.id_empresa = d2.id_empresa
                    WHERE a.asunto = '" & escaparSql(asuntoUPPER) & "'
                    AND d2.id_delegacion = " & delegacion.SelectedValue & ";")

                If dr.HasRows = False Then
                    existe = False

                Else
                    ' Only the first matching row is read, so if the company has the code more
                    ' than once, that first id is the one updated.
                    dr.Read()
                    id_asunto = dr("id_asunto")
                End If

                dr.Close()
                ' Closed before the confirmation, because guardarAsunto and modificarAsunto each
                ' open their own BBDD connection.
                objAsunto.cerrarConexion()

                ' Answering No returns with every field unchanged, so the user can edit and try
                ' again.
                If existe Then
                    If MsgBox("Vas a modificar el asunto indicado, ¿Quieres continuar?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        modificarAsunto(id_asunto)
                    Else
                        Return
                    End If

                Else
                    If MsgBox("Vas a crear un asunto nuevo, ¿Quieres continuar?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        guardarAsunto()
                    Else
                        Return
                    End If
                End If

            Catch ex As MySqlException
                ' Covers failures in the lookup and in whichever of guardarAsunto or
                ' modificarAsunto ran, all logged as "Crear asunto".
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Crear asunto", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Crear asunto", Nothing, Nothing, 0), MsgBoxStyle.Critical)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks asunto, nombre_asunto, delegacion and estado in that order and stops at the first
    ''' failure, colouring it LightCoral (empty) or with red text (bad format). Fields before the
    ''' failure are reset to white; later ones keep their colour. cn, div, act and the free-text
    ''' fields are optional.
    ''' </summary>
    Private Function comprobarCamposObligatorios() As Boolean
        ' General codes are one to three letters, two digits, a slash and three digits: "P12/056"
        ' passes and "P1/056" fails. Generic codes are one to three letters and one or two digits:
        ' "GE2" passes and "GE123" fails.
        Dim regexGeneral As Regex = New Regex("^[A-Za-z]{1,3}[0-9]{2}\/[0-9]{3}$")
        Dim regexGenerico As Regex = New Regex("^[A-Za-z]{1,3}[0-9]{1,2}$")
        Dim asuntoUPPER As String = asunto.Text.ToUpper
        If asuntoUPPER.Trim = "" Then
            asunto.BackColor = Color.LightCoral
            Return False
        Else
            asunto.BackColor = Color.White

            ' Any code starting with G is checked only against the generic pattern, so "G12/001"
            ' is rejected because that pattern has no slash.
            If asuntoUPPER.StartsWith("G") Then
                If regexGenerico.Matches(asuntoUPPER).Count = 0 Then
                    asunto.ForeColor = Color.Red
                    MsgBox("Formato de asunto incorrecto, Ej: GE2", MsgBoxStyle.Critical)
                    Return False
                End If
            Else
                If regexGeneral.Matches(asuntoUPPER).Count = 0 Then
                    asunto.ForeColor = Color.Red
                    MsgBox("Formato de asunto incorrecto, Ej: P12/056", MsgBoxStyle.Critical)
                    Return False
                End If
            End If

            If nombre_asunto.Text.Trim = "" Then
                nombre_asunto.BackColor = Color.LightCoral
                Return False
            Else
                nombre_asunto.BackColor = Color.White

                ' Checks the combo's visible text, not SelectedValue, so any typed text passes
                ' this step.
                If delegacion.Text.Trim = "" Then
                    delegacion.BackColor = Color.LightCoral
                    Return False
                Else
                    delegacion.BackColor = Color.White

                    If estado.Text.Trim = "" Then
                        estado.BackColor = Color.LightCoral
                        Return False
                    Else
                        estado.BackColor = Color.White
                    End If

                End If
            End If

            Return True

        End If
    End Function

    ''' <summary>
    ''' Inserts the matter and its base subasunto, commits, then reads the new subasunto's summary
    ''' row into _datos_creado and clears the form for the next entry.
    ''' </summary>
    Private Sub guardarAsunto()
        Dim objAsunto As New BBDD
        If objAsunto.isOpen = False Then
            objAsunto.abrirConexion()
        End If
        ' The transaction is begun on the BBDD connection here and committed after both inserts.
        objAsunto.myTrans = objAsunto.conexion.BeginTransaction

        ' The chosen delegation fills all three delegation columns. Unselected cn, div or act
        ' (SelectedIndex -1) and empty text boxes become SQL NULL, and text values go through
        ' escaparSql. Example: cliente "" gives NULL and "O'Neil" gives 'O''Neil'.
        Dim sql As String = "INSERT INTO asuntos (asunto, f_notificacion, id_delegacion_almacen, cod_cn, id_division, id_actividad, " & vbCrLf &
                            "estado_asunto_libro, id_delegacion_proxima, id_delegacion_libro_asuntos, cliente, cod_oferta, num_pedido_contrato, observaciones) " & vbCrLf &
                            "VALUES ('" & escaparSql(asunto.Text) & "', NOW(), " & delegacion.SelectedValue & ", " &
                                        "" & IIf(cn.SelectedIndex = -1, "NULL", "'" & escaparSql(cn.SelectedValue) & "'") & ", " &
                                        "" & IIf(div.SelectedIndex = -1, "NULL", div.SelectedValue) & ", " &
                                        "" & IIf(act.SelectedIndex = -1, "NULL", act.SelectedValue) & ", " &
                                        "'" & escaparSql(estado.SelectedValue) & "'" & ", " &
                                        delegacion.SelectedValue & ", " &
                                        delegacion.SelectedValue & ", " &
                                        IIf(cliente.Text = "", "NULL", "'" & escaparSql(cliente.Text) & "'") & ", " &
                                        IIf(cod_oferta.Text = "", "NULL", "'" & escaparSql(cod_oferta.Text) & "'") & ", " &
                                        IIf(num_pedido_contrato.Text = "", "NULL", "'" & escaparSql(num_pedido_contrato.Text) & "'") & ", " &
                                        IIf(observaciones.Text = "", "NULL", "'" & escaparSql(observaciones.Text) & "'") & ");"

        objAsunto.manipuladorDatos(sql)
        ' The id returned by ultimo_id links the subasunto row inserted next to this matter.
        Dim id_asunto As Integer = objAsunto.ultimo_id("asuntos")

        ' Subasunto number 0 is the base entry. The matter's name is stored only here, and
        ' observaciones is repeated as its descripcion.
        sql = "INSERT INTO subasuntos (id_asunto, subasunto, nombre_subasunto, descripcion) VALUES (" & id_asunto & ", 0, '" & escaparSql(nombre_asunto.Text) & "', " &
                                        IIf(observaciones.Text = "", "NULL", "'" & escaparSql(observaciones.Text) & "'") & ");"

        objAsunto.manipuladorDatos(sql)
        objAsunto.myTrans.Commit()
        objAsunto.myTrans = Nothing

        ' The display code is the matter code plus "-", siglas_prev, the number and siglas_post,
        ' added only when one of those is non-empty or non-zero. Example: P12/056 with subasunto 3
        ' gives "P12/056-3", and with 0 and empty siglas gives "P12/056". Allowed hour types come
        ' from the matter's own links (by type or grouping). When there are none, GROUP_CONCAT
        ' gives NULL, and IFNULL falls back to the maintenance list if mtto_nobita = 1, otherwise
        ' to the generic list.
        Dim dr As MySqlDataReader = objAsunto.consulta("SELECT 
		                                                s.id_subasunto,
		                                                s.id_asunto As id_asunto_padre,
		                                                a.asunto AS asunto_padre,
		                                                CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                                                CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS subasunto,
		                                                a.estado_asunto_libro,
		                                                a.id_division,
		                                                 IFNULL(GROUP_CONCAT(th.id_tipo_hora ORDER BY id_tipo_hora ASC),IF(a.mtto_nobita = 1,(SELECT
															GROUP_CONCAT(id_tipo_hora ORDER BY id_tipo_hora ASC) AS ids_tipos_horas_permitidos
														FROM
															tipos_horas 
														WHERE
															is_permitida_mtto = '1'),(SELECT
															GROUP_CONCAT(id_tipo_hora ORDER BY id_tipo_hora ASC) AS ids_tipos_horas_permitidos
														FROM
															tipos_horas 
														WHERE
															is_permitida_generica = '1'))) AS ids_tipos_horas_permitidos,
		                                                d.division
                                                FROM subasuntos AS s
                                                LEFT JOIN asuntos AS a ON s.id_asunto = a.id_asunto
                                                LEFT JOIN asuntos_tipos_horas_permitidas AS hp ON hp.id_asunto = a.id_asunto 
                                                LEFT JOIN tipos_horas As th ON th.id_tipo_hora = hp.id_tipo_hora_permitida OR th.id_agrupacion_tipo_hora = hp.id_agrupacion_hora
                                                LEFT JOIN estados_asuntos AS e_a On e_a.estado_asunto_libro = a.estado_asunto_libro
                                                LEFT JOIN divisiones AS d ON d.id_division = a.id_division
                                                WHERE s.id_subasunto = " & objAsunto.ultimo_id("subasuntos") & " GROUP BY s.id_subasunto
                                                ORDER BY a.asunto ASC")

        ' Appending "" turns DBNull into an empty string. Hashtable.Add throws on a repeated key,
        ' so this loop relies on the query returning one row, which GROUP BY on a single id
        ' ensures.
        Dim data As New Hashtable
        While dr.Read()
            data.Add("id_subasunto", dr("id_subasunto") & "")
            data.Add("id_asunto_padre", dr("id_asunto_padre") & "")
            data.Add("asunto_padre", dr("asunto_padre") & "")
            data.Add("estado_asunto_libro", dr("estado_asunto_libro") & "")
            data.Add("id_division", dr("id_division") & "")
            data.Add("ids_tipos_horas_permitidos", dr("ids_tipos_horas_permitidos") & "")
            data.Add("subasunto", dr("subasunto") & "")
        End While

        dr.Close()
        objAsunto.cerrarConexion()

        ' Captured before the text boxes are cleared below.
        Me._creado = asunto.Text
        Me._datos_creado = data

        asunto.Text = ""
        nombre_asunto.Text = ""
        observaciones.Text = ""
        cliente.Text = ""
        cod_oferta.Text = ""
        num_pedido_contrato.Text = ""

        estado.ResetText()
        delegacion.ResetText()
        cn.ResetText()
        div.ResetText()
        act.ResetText()
    End Sub

    ''' <summary>
    ''' Overwrites every editable column of the matter with id_asunto and resets f_notificacion to
    ''' NOW(). nombre_asunto and the subasuntos are not written.
    ''' </summary>
    Private Sub modificarAsunto(ByVal id_asunto As Integer)


        Dim objAsunto As New BBDD
        If objAsunto.isOpen = False Then
            objAsunto.abrirConexion()
        End If
        objAsunto.myTrans = objAsunto.conexion.BeginTransaction

        Dim dr As MySqlDataReader = objAsunto.consulta("SELECT * FROM asuntos WHERE id_asunto = " & id_asunto & ";")
        While dr.Read

        End While
        dr.Close()

        ' Uses the same NULL and quoting rules as the INSERT in guardarAsunto, and the selected
        ' delegation again fills all three delegation columns.
        Dim sql As String = "UPDATE asuntos SET f_notificacion = NOW(), id_delegacion_almacen = " & delegacion.SelectedValue & ", " &
                            "cod_cn = " & IIf(cn.SelectedIndex = -1, "NULL", "'" & escaparSql(cn.SelectedValue) & "'") & ", " &
                            "id_division = " & IIf(div.SelectedIndex = -1, "NULL", div.SelectedValue) & ", id_actividad = " & IIf(act.SelectedIndex = -1, "NULL", act.SelectedValue) & ", " &
                            "estado_asunto_libro = '" & escaparSql(estado.SelectedValue) & "', id_delegacion_proxima = " & delegacion.SelectedValue & ", " &
                            "id_delegacion_libro_asuntos = " & delegacion.SelectedValue & ", cliente = " & IIf(cliente.Text = "", "NULL", "'" & escaparSql(cliente.Text) & "'") & ", " &
                            "cod_oferta = " & IIf(cod_oferta.Text = "", "NULL", "'" & escaparSql(cod_oferta.Text) & "'") & ", " &
                            "num_pedido_contrato = " & IIf(num_pedido_contrato.Text = "", "NULL", "'" & escaparSql(num_pedido_contrato.Text) & "'") & ", " &
                            "observaciones = " & IIf(observaciones.Text = "", "NULL", "'" & escaparSql(observaciones.Text) & "'") & " WHERE id_asunto = " & id_asunto & ";"

        objAsunto.manipuladorDatos(sql)
        objAsunto.myTrans.Commit()

        objAsunto.cerrarConexion()
    End Sub

    ''' <summary>
    ''' Does nothing unless the state box shows "Abierto"; the button handler still clears the form
    ''' afterwards.
    ''' </summary>
    Private Sub cambiarEstadoAsunto()
        Dim objAsunto As New BBDD
        If estado.Text = "Abierto" Then
            If objAsunto.isOpen = False Then
                objAsunto.abrirConexion()
            End If

            Dim sql As String

            ' Only this company's asunto with the code changes, the one that the window loaded.
            sql = "UPDATE asuntos a JOIN delegaciones d ON a.id_delegacion_libro_asuntos = d.id_delegacion SET a.estado_asunto_libro = '" & escaparSql(estado.SelectedValue) & "' WHERE a.asunto = '" & escaparSql(asunto.Text) & "' AND d.id_empresa = '" & escaparSql(Me._id_empresa) & "';"

            objAsunto.manipuladorDatos(sql)

            objAsunto.cerrarConexion()

        End If

    End Sub

    ''' <summary>
    ''' Searches by the code as typed across every company, with no company filter. It returns the
    ''' result for the last row read: True only if that row's state is not NULL. Example: two rows
    ''' where the second has a NULL state gives False.
    ''' </summary>
    Private Function consultaExisteAsunto() As Boolean

        Dim existe As Boolean = False

        Dim objAsunto As New BBDD
        If objAsunto.isOpen = False Then
            objAsunto.abrirConexion()
        End If

        Dim dr As MySqlDataReader = objAsunto.consulta("SELECT cod_cn, id_division, id_actividad, estado_asunto_libro, id_delegacion_libro_asuntos, cliente, cod_oferta, num_pedido_contrato, observaciones FROM asuntos WHERE asunto = '" & escaparSql(asunto.Text) & "';")
        If Not dr.HasRows Then
            existe = False
            dr.Close()
        Else
            While dr.Read
                existe = IIf(IsDBNull(dr("estado_asunto_libro")), False, True)
            End While
            dr.Close()
        End If

        objAsunto.cerrarConexion()

        Return existe
    End Function

    ''' <summary>
    ''' Each Enter handler undoes the colours set by comprobarCamposObligatorios on that field.
    ''' </summary>
    Private Sub asunto_Enter(sender As Object, e As EventArgs) Handles asunto.Enter
        asunto.BackColor = Color.White
        asunto.ForeColor = Color.Black
    End Sub

    Private Sub nombre_asunto_Enter(sender As Object, e As EventArgs) Handles nombre_asunto.Enter
        nombre_asunto.BackColor = Color.White
        nombre_asunto.ForeColor = Color.Black
    End Sub

    Private Sub delegacion_Enter(sender As Object, e As EventArgs) Handles delegacion.Enter
        delegacion.BackColor = Color.White
        delegacion.ForeColor = Color.Black
    End Sub

    Private Sub estado_Enter(sender As Object, e As EventArgs) Handles estado.Enter
        estado.BackColor = Color.White
        estado.ForeColor = Color.Black
    End Sub

    Private Sub NuevoAsunto_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        ' The Enter character's code (13) equals Keys.Enter, so pressing Enter is swallowed
        ' instead of acting on the form.
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Every time focus leaves the code box, the other fields are cleared and the state button is
    ''' hidden, so values from a previous code never linger. They are refilled only when the code
    ''' exists.
    ''' </summary>
    Private Sub asunto_Leave(sender As Object, e As EventArgs) Handles asunto.Leave
        nombre_asunto.Text = ""
        observaciones.Text = ""
        cliente.Text = ""
        cod_oferta.Text = ""
        num_pedido_contrato.Text = ""

        estado.ResetText()
        delegacion.ResetText()
        cn.ResetText()
        div.ResetText()
        act.ResetText()
        Bt_CambiarEstadoAsunto.Visible = False

        If consultaExisteAsunto() Then
            Dim objAsunto As New BBDD
            If objAsunto.isOpen = False Then
                objAsunto.abrirConexion()
            End If

            ' Limited to the form's company and grouped by delegation; if several rows come back,
            ' the loop leaves the last row's values in the controls.
            Dim dr As MySqlDataReader = objAsunto.consulta("SELECT a.cod_cn, a.id_division, a.id_actividad, a.estado_asunto_libro, a.id_delegacion_libro_asuntos, a.cliente, a.cod_oferta, a.num_pedido_contrato, a.observaciones FROM asuntos a JOIN delegaciones d ON a.id_delegacion_libro_asuntos = d.id_delegacion
JOIN delegaciones d2 ON d.id_empresa = d2.id_empresa
WHERE a.asunto = '" & escaparSql(asunto.Text) & "' AND d2.id_empresa = '" & escaparSql(Me._id_empresa) & "' GROUP BY a.id_delegacion_libro_asuntos;")
            While dr.Read
                observaciones.Text = IIf(IsDBNull(dr("observaciones")), "", dr("observaciones"))
                cliente.Text = IIf(IsDBNull(dr("cliente")), "", dr("cliente"))
                cod_oferta.Text = IIf(IsDBNull(dr("cod_oferta")), "", dr("cod_oferta"))
                num_pedido_contrato.Text = IIf(IsDBNull(dr("num_pedido_contrato")), "", dr("num_pedido_contrato"))
                ' The state is set through Text rather than SelectedValue, so a state outside the
                ' bound list still shows.
                estado.Text = IIf(IsDBNull(dr("estado_asunto_libro")), "", dr("estado_asunto_libro"))
                delegacion.SelectedValue = IIf(IsDBNull(dr("id_delegacion_libro_asuntos")), -1, dr("id_delegacion_libro_asuntos"))
                ' Nullable keys are applied only when present; otherwise the combo keeps the empty
                ' text set by ResetText above.
                If Not IsDBNull(dr("cod_cn")) Then
                    cn.SelectedValue = dr("cod_cn")
                End If
                If Not IsDBNull(dr("id_division")) Then
                    div.SelectedValue = dr("id_division")
                End If
                If Not IsDBNull(dr("id_actividad")) Then
                    act.SelectedValue = dr("id_actividad")
                End If
            End While

            dr.Close()
            objAsunto.cerrarConexion()

            ' Shown only after a matter was found and loaded, making the state change available
            ' just for existing codes.
            Bt_CambiarEstadoAsunto.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' The form is cleared even when cambiarEstadoAsunto made no change because the state was not
    ''' "Abierto".
    ''' </summary>
    Private Sub Bt_CambiarEstadoAsunto_Click(sender As Object, e As EventArgs) Handles Bt_CambiarEstadoAsunto.Click
        cambiarEstadoAsunto()

        asunto.Text = ""
        nombre_asunto.Text = ""
        observaciones.Text = ""
        cliente.Text = ""
        cod_oferta.Text = ""
        num_pedido_contrato.Text = ""

        estado.ResetText()
        delegacion.ResetText()
        cn.ResetText()
        div.ResetText()
        act.ResetText()
    End Sub

    Private Function escaparSql(ByVal valor As Object) As String
        ' Doubles each backslash and each single quote for embedding inside a quoted SQL literal.
        ' Example: "O'Neil" becomes "O''Neil" and "C:\x" becomes "C:\\x".
        Return Replace(Replace(CStr(valor), "\", "\\"), "'", "''")
    End Function
End Class
