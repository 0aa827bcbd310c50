' Collects a subasunto's number, prefix, suffix, name and description for the parent asunto in
' _id_padre, inserts it as a row, then reads the stored row back into _datos_creado and builds
' _creado for the caller. The caller must set the public fields (_id_empresa, _auth_id,
' _asuntoSel, _id_padre) before the form loads, because Load and the save use them. Saving runs
' from the crear button or F12. Failures go through ControlErrores into a message box, and the
' Finally block closes the reader and the connection. Enter moves focus like Tab instead of typing
' a line break.
Imports MySqlConnector

Public Class NuevoSubasunto_form
    Public _asuntoSel As String
    Public _creado As String
    ''' <summary>
    ''' Replaced by the read-back row only when a save succeeds, so it stays an empty table if the
    ''' form is closed without saving.
    ''' </summary>
    Public _datos_creado As Hashtable = New Hashtable
    Public _auth_id As String
    Public _id_empresa As String
    Public _id_padre As String
    Dim asunt As Asuntos
    Dim asuntos_ids As Hashtable
    Public t As Threading.Thread

    Private tool As New Tools
    Dim err As New ControlErrores


    Private Sub NuevoSubasunto_Load(sender As Object, e As EventArgs) Handles Me.Load
        asunt = New Asuntos(_id_empresa, _auth_id)
        tool.CenterForm(Me, ParentForm)
        asunto_lb.Text = _asuntoSel
        ' The typed prefix is capped at 5 characters.
        letra_sub.MaxLength = 5
        subasunto.Text = ""
        Me.BringToFront()
    End Sub

    Private Sub crear_Click(sender As Object, e As EventArgs) Handles crear.Click
        guardarSubasunto()
    End Sub

    Private Sub guardarSubasunto()

        Dim go As Boolean = True

        ' Comparing a String with Nothing in VB treats Nothing as "", so each pair is one
        ' emptiness test. The save is blocked only when number, prefix and suffix are all blank;
        ' name and description are never required.
        If subasunto.Text = "" And subasunto.Text = Nothing And letra_sub.Text = "" And letra_sub.Text = Nothing And
            siglas_post.Text = "" And siglas_post.Text = Nothing Then
            MsgBox("Debes escribir algun subasunto", vbExclamation)
            go = False
        End If

        If go Then

            Dim db As BBDD = Nothing
            Dim datos_creado As MySqlDataReader = Nothing
            Try
                db = New BBDD
                If db.isOpen() = False Then
                    db.abrirConexion()
                End If

                ' Each fragment starts with a comma and holds either an escaped quoted value or
                ' ''. They are joined in the column order of the INSERT below.
                Dim cod_aux1 As String = ", ''"
                Dim cod_aux2 As String = ", ''"
                Dim cod_aux3 As String = ", ''"
                Dim cod_aux4 As String = ", ''"
                Dim cod_aux5 As String

                If subasunto.Text = "" Or subasunto.Text = Nothing Then
                    cod_aux5 = ", 0"
                Else
                    ' The number goes in unquoted. Non-numeric text such as "3a" makes
                    ' Integer.Parse throw, which reaches the generic Exception handler, so nothing
                    ' is inserted and the form stays open. A blank number is stored as 0, which
                    ' the read-back query treats as no number.
                    cod_aux5 = ", " & Integer.Parse(subasunto.Text)
                End If
                If letra_sub.Text = "" Or letra_sub.Text = Nothing Then
                    cod_aux1 = ", ''"
                Else
                    cod_aux1 = ", '" & MySqlHelper.EscapeString(letra_sub.Text) & "'"
                End If
                If siglas_post.Text = "" Or siglas_post.Text = Nothing Then
                    cod_aux2 = ", ''"
                Else
                    cod_aux2 = ", '" & MySqlHelper.EscapeString(siglas_post.Text) & "'"
                End If
                If descripcion.Text = "" Or descripcion.Text = Nothing Then
                    cod_aux3 = ", ''"
                Else
                    cod_aux3 = ", '" & MySqlHelper.EscapeString(descripcion.Text) & "'"
                End If
                If nombre.Text = "" Or nombre.Text = Nothing Then
                    cod_aux4 = ", ''"
                Else
                    cod_aux4 = ", '" & MySqlHelper.EscapeString(nombre.Text) & "'"
                End If

                ' Example: _id_padre "7", number 3, prefix "AB", suffix "X", with name and
                ' description blank, gives VALUES ('7', 3, '', '', 'AB', 'X').
                Dim sql_crear As String = "INSERT INTO subasuntos (id_asunto, subasunto, nombre_subasunto, descripcion, siglas_prev, siglas_post) VALUES ('" & MySqlHelper.EscapeString(_id_padre) & "'" & cod_aux5 & cod_aux4 & cod_aux3 & cod_aux1 & cod_aux2 & ");"

                db.manipuladorDatos(sql_crear)

                ' This must run after the insert, because the row is found through
                ' db.ultimo_id("subasuntos"). The code is the parent, a dash, the prefix, the
                ' number (left out when 0) and the suffix. For example, "A100" with "AB", 3 and
                ' "X" gives "A100-AB3X", and with all three empty it gives just "A100". If
                ' mtto_cybenor = 1, the hour types are those marked is_permitida_mtto. Otherwise
                ' they are the parent's permitted types, or the generic ones when the parent has
                ' none.
                Dim sql2 = "SELECT 
		                                                s.id_subasunto,
		                                                s.id_asunto As id_asunto_padre,
		                                                a.asunto AS asunto_padre,
		                                                CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                                                CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS subasunto,
		                                                a.estado_asunto_libro,
		                                                a.id_division,
		                                                IF(a.mtto_cybenor = 1,(SELECT
																					GROUP_CONCAT(id_tipo_hora ORDER BY id_tipo_hora ASC) AS ids_tipos_horas_permitidos
																				FROM
																					tipos_horas 
																				WHERE
																					is_permitida_mtto = '1'),IFNULL(GROUP_CONCAT(th.id_tipo_hora ORDER BY id_tipo_hora ASC),(SELECT
																					GROUP_CONCAT(id_tipo_hora ORDER BY id_tipo_hora ASC) AS ids_tipos_horas_permitidos
																				FROM
																					tipos_horas 
																				WHERE
																					is_permitida_generica = '1'))) AS ids_tipos_horas_permitidos,
		                                                d.division
                                                FROM asuntos AS a
                                                LEFT JOIN subasuntos AS s ON s.id_asunto = a.id_asunto
                                                LEFT JOIN asuntos_tipos_horas_permitidas AS hp ON hp.id_asunto = a.id_asunto 
                                                LEFT JOIN tipos_horas As th ON th.id_tipo_hora = hp.id_tipo_hora_permitida OR th.id_agrupacion_tipo_hora = hp.id_agrupacion_hora
                                                LEFT JOIN estados_asuntos AS e_a On e_a.estado_asunto_libro = a.estado_asunto_libro
                                                LEFT JOIN divisiones AS d ON d.id_division = a.id_division
                                                WHERE s.id_subasunto = " & db.ultimo_id("subasuntos") & " GROUP BY s.id_subasunto
                                                ORDER BY a.asunto ASC"

                datos_creado = db.consulta(sql2)

                ' The WHERE on a single id plus GROUP BY should yield at most one row. A second
                ' row would make Add throw on a repeated key. The & "" turns database nulls into
                ' empty strings.
                Dim hash_aux As Hashtable = New Hashtable
                While datos_creado.Read

                    hash_aux.Add("id_subasunto", datos_creado("id_subasunto") & "")
                    hash_aux.Add("id_asunto_padre", datos_creado("id_asunto_padre") & "")
                    hash_aux.Add("asunto_padre", datos_creado("asunto_padre") & "")
                    hash_aux.Add("estado_asunto_libro", datos_creado("estado_asunto_libro") & "")
                    hash_aux.Add("id_division", datos_creado("id_division") & "")
                    hash_aux.Add("ids_tipos_horas_permitidos", datos_creado("ids_tipos_horas_permitidos") & "")
                    hash_aux.Add("subasunto", datos_creado("subasunto") & "")

                End While
                datos_creado.Close()

                ' If the query found no row, the caller receives an empty table rather than
                ' Nothing.
                _datos_creado = hash_aux

                db.cerrarConexion()

                ' This is built from the raw form text, not from the stored code, so it lacks the
                ' parent and the dash. For example, "AB", "03" and "X" give "AB03X", while the
                ' stored number is 3 and the query's subasunto is "A100-AB3X".
                _creado = letra_sub.Text & IIf(subasunto.Text = "" Or subasunto.Text = Nothing, "", subasunto.Text) & siglas_post.Text

                tool.log(_auth_id, "", "Info", "Creado subasunto " & _creado, "", True)

                MsgBox("Creado subasunto " & _creado & " correctamente", vbInformation)
                ' The form closes only after a successful save. On any error, the code below shows
                ' the message and leaves the form open for another attempt.
                Me.Close()

            Catch ex As MySqlException
                ' MySQL errors pass their server error number to getError; other exceptions pass
                ' 0.
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Subasuntos",
                        Nothing, Nothing, ex.Number), vbCritical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Subasuntos",
                    Nothing, Nothing, 0), vbCritical)
            Finally
                ' Covers the case where an exception is thrown while the reader is still open. The
                ' connection is then closed whatever happened.
                If datos_creado IsNot Nothing AndAlso Not datos_creado.IsClosed Then
                    datos_creado.Close()
                End If
                If db IsNot Nothing Then
                    db.cerrarConexion()
                End If
            End Try
        End If

    End Sub

    Private Sub NuevoSubasunto_form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F12 Then
            guardarSubasunto()
        ElseIf e.KeyCode = Keys.Enter Then
            ' Enter is turned into a Tab key press so that focus moves to the next field. The
            ' matching KeyPress handler below swallows the Enter character itself.
            SendKeys.Send("{TAB}")
            e.Handled = False
        ElseIf e.KeyCode = Keys.F1 Then
            ' The help window is not modal, so this form is not blocked. Each press opens a new one.
            lanzarAyuda()
        End If
    End Sub

    Private Sub ayuda_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ayuda.LinkClicked
        lanzarAyuda()
    End Sub

    Private Sub lanzarAyuda()
        Dim ayuda As New VentanaAyuda
        ayuda.indice = 4
        ayuda.Show()
    End Sub

    Private Sub NuevoSubasunto_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Keys.Enter has the value 13, the carriage-return character code, so this catches the
        ' character produced by the Enter key.
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
        End If
    End Sub
End Class
