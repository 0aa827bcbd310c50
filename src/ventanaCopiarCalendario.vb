Imports MySqlConnector

''' <summary>
''' Windows form that copies one source record's yearly hour rows and holiday rows onto each target
''' the user checks in a list. On load it shows the source title and fills the checklist by calling
''' getCentros. Pressing accept parses each checked entry's id and text and runs copiarCalendario
''' once per target, which advances the progress bar after each successful copy. The public fields
''' must be set before the form is shown, since the load handler and every query read them.
''' </summary>
Public Class ventanaCopiarcalendario
    Public _auth_id As String
    Public _id_empresa As String
    Public _centro_sel_title As String
    Public _id_centro_trabajo As String
    Public _anyo_sel As String
    Dim err As ControlErrores = New ControlErrores()
    Private Sub ventanaCopiarcalendario_Load(sender As Object, e As EventArgs) Handles Me.Load
        centro_base.Text = _centro_sel_title
        getCentros()
    End Sub

    Private Sub cancelar_Click(sender As Object, e As EventArgs) Handles cancelar.Click
        Close()
    End Sub

    Private Sub aceptar_Click(sender As Object, e As EventArgs) Handles aceptar.Click
        ProgressBar1.Visible = True
        ' Maximum equals the number of checked entries, so one increment per successful copy fills
        ' the bar; a failed copy skips its increment.
        ProgressBar1.Maximum = centros_list.CheckedItems.Count
        For Each item In centros_list.CheckedItems
            ' An entry such as "(12) - Name" splits on " - " into "(12)" and "Name", and trimming
            ' the parentheses leaves "12" as the target id; the name part is only used in the log
            ' text.
            copiarCalendario(_id_centro_trabajo, Split(item, " - ")(0).TrimEnd(")").TrimStart("("), Split(item, " - ")(1))
        Next
        Close()
    End Sub
    ''' <summary>
    ''' Works on the target in a fixed order: close its open-ended rows, delete rows starting in the
    ''' selected year together with their day links, copy the source's rows, then replace the year's
    ''' holidays. Three connections are used because reading the source rows on bd stays open while
    ''' inserts run on bd2 and overlap checks on bd3.
    ''' </summary>
    Private Sub copiarCalendario(ByVal fromC As String, ByVal toC As String, ByVal cd As String)
        Dim bd As BBDD = New BBDD()
        Dim bd2 As BBDD = New BBDD()
        Dim bd3 As BBDD = New BBDD()
        Dim sql As String = ""
        Dim sqli As String = ""
        Dim t As Tools = New Tools()

        Try
            'BORRAR LOS EXISTENTES
            If Not bd.isOpen() Then bd.abrirConexion()

            Dim q1 As String = ""

            ' Picks target rows that began in or before the selected year and have no end date,
            ' since YEAR of a null date is null.
            sql = "SELECT 
		                    h.*,
                            GROUP_CONCAT(hcd.id_hora_convenio_dia) AS dias
                    FROM horas_convenio AS h 
                    LEFT JOIN horas_convenio_dias AS hcd ON hcd.id_hora_conv = h.id_hora_conv
                    WHERE h.id_centro_trabajo = " & toC & " AND YEAR(h.f_ini) <= " & _anyo_sel & " AND YEAR(h.f_fin) IS NULL
                    GROUP BY h.id_hora_conv"

            Dim rs As MySqlDataReader = bd.consulta(sql)
            While rs.Read
                ' Collects the ids as a comma list such as "5,9,", and the trailing comma is
                ' trimmed before the IN clause.
                If IsDBNull(rs("f_fin")) Then _
                    q1 &= rs("id_hora_conv") & ","
            End While
            rs.Close()

            If q1 <> "" Then
                ' Open rows are closed on 31 December of the previous year, so for a selected year
                ' of 2024 the end date becomes '2023-12-31'.
                sql = "UPDATE horas_convenio SET f_fin = '" & Integer.Parse(_anyo_sel) - 1 & "-12-31', cod_empleado_mod = " & _auth_id & ", fh_mod = NOW() WHERE id_hora_conv IN (" & q1.TrimEnd(",") & ")"
                bd.manipuladorDatos(sql)
            End If

            'BORRAR LOS EXISTENTES DONDE UNO TENGA ID DEL OTRO 

            sql = "DELETE FROM horas_convenio_dias WHERE id_hora_conv IN (SELECT id_hora_conv FROM horas_convenio WHERE id_centro_trabajo = " & toC & " AND YEAR(f_ini) = " & _anyo_sel & ")"
            bd.manipuladorDatos(sql)

            sql = "DELETE FROM horas_convenio WHERE id_centro_trabajo = " & toC & " AND YEAR(f_ini) = " & _anyo_sel
            bd.manipuladorDatos(sql)

            'CREAR LOS NUEVOS 
            sql = "SELECT 
		                    h.*,
                            GROUP_CONCAT(hcd.id_dia_semana) AS dias
                    FROM horas_convenio AS h 
                    LEFT JOIN horas_convenio_dias AS hcd ON hcd.id_hora_conv = h.id_hora_conv
                    WHERE h.id_centro_trabajo = " & fromC & " AND (YEAR(h.f_ini) = " & _anyo_sel & " OR YEAR(h.f_fin) = " & _anyo_sel & " OR h.f_fin IS NULL)
                    GROUP BY h.id_hora_conv"

            ' Source rows that start or end in the selected year or have no end date are copied.
            ' With the LEFT JOIN, dias holds that row's weekday ids, or null when it has none.
            rs = bd.consulta(sql)
            If Not bd2.isOpen() Then bd2.abrirConexion()
            While rs.Read
                Dim f_fin As String = "null"
                If Not IsDBNull(rs("f_fin")) Then
                    ' The date's text is split on "/" and reassembled in reverse order, so
                    ' "15/03/2024" becomes '2024-03-15'. The literal "null" is kept when the
                    ' column is empty.
                    f_fin = "'" & Split(rs("f_fin"), "/")(2) & "-" & Split(rs("f_fin"), "/")(1) & "-" & Split(rs("f_fin"), "/")(0) & "'"
                End If
                Dim f_ini As String = "null"
                If Not IsDBNull(rs("f_ini")) Then
                    f_ini = "'" & Split(rs("f_ini"), "/")(2) & "-" & Split(rs("f_ini"), "/")(1) & "-" & Split(rs("f_ini"), "/")(0) & "'"
                End If

                ' Backslashes are doubled before quotes so that the new backslashes are not
                ' escaped a second time. The value can then sit inside a quoted SQL literal.
                Dim tipoAgrupacion As String = Replace(Replace(rs("tipo_agrupacion").ToString(), "\", "\\"), "'", "''")

                If Not bd3.isOpen() Then bd3.abrirConexion()

                ' Looks for a target row with the same day type and grouping whose date range
                ' contains the new start date. A null start makes the comparison null, so nothing
                ' matches.
                sql = "SELECT 
		                    h.*
                    FROM horas_convenio AS h 
                    WHERE h.id_centro_trabajo = " & toC & " AND " & f_ini & " >= h.f_ini AND " & f_ini & " <= h.f_fin AND h.id_tipo_dia = " & rs("id_tipo_dia") & " AND h.tipo_agrupacion = '" & tipoAgrupacion & "'"
                Dim solapados As MySqlDataReader = bd3.consulta(sql)

                Dim haySolape As Boolean = False
                While solapados.Read
                    haySolape = True
                End While

                ' If such a row exists, the copy starts on 1 January of the selected year instead.
                If haySolape Then
                    f_ini = "'" & _anyo_sel & "-01-01'"
                End If

                solapados.Close()
                ' bd3 is closed on every pass and reopened at the top of the next one.
                bd3.cerrarConexion()

                ' Hour values are turned to text and any comma becomes a dot, so "7,5" goes into
                ' the SQL as 7.5.
                sqli = "INSERT INTO horas_convenio (id_centro_trabajo, id_tipo_dia, tipo_agrupacion, hora_min, hora_max, f_ini, f_fin, cod_empleado_creacion, fh_creacion) VALUES(" & toC & "," & rs("id_tipo_dia") & ",'" & tipoAgrupacion & "'," & Replace(rs("hora_min"), ",", ".") & "," & Replace(rs("hora_max"), ",", ".") & "," & f_ini & "," & f_fin & "," & _auth_id & ",NOW())"

                bd2.manipuladorDatos(sqli)

                ' The new id is read from bd2, the connection that ran the insert, so the day rows
                ' link to the row just created.
                Dim ultimoID As Integer = CInt(bd2.ultimo_id("horas_convenio"))
                If Not IsDBNull(rs("dias")) Then
                    ' A list of "1,3,5" inserts three day rows for the new id.
                    For Each id_dia_semana As String In Split(rs("dias"), ",")
                        sqli = "INSERT INTO horas_convenio_dias (id_hora_conv, id_dia_semana) VALUES(" & ultimoID & "," & id_dia_semana & ")"
                        bd2.manipuladorDatos(sqli)
                    Next
                End If
            End While
            rs.Close()
            bd2.cerrarConexion()

            'CALENDARIO
            sql = "DELETE FROM festivos_convenio WHERE id_centro_trabajo = " & toC & " AND YEAR(fecha) = " & _anyo_sel
            ' The target's holidays for the year are deleted and then rebuilt with a single
            ' INSERT…SELECT from the source rows. Each copied row gets the target id, the current
            ' user and the current time.
            bd.manipuladorDatos(sql)
            sql = "INSERT INTO festivos_convenio (fecha, id_centro_trabajo, id_calendario_base, id_tipo_festivo, cod_empleado_creacion, fh_creacion)
                SELECT f.fecha, " & toC & " AS id_centro_trabajo, f.id_calendario_base, f.id_tipo_festivo, " & _auth_id & " AS cod_empleado_creacion, NOW() AS fh_creacion FROM festivos_convenio AS f
                WHERE f.id_centro_trabajo = " & fromC & " AND YEAR(f.fecha) = " & _anyo_sel
            bd.manipuladorDatos(sql)

            t.log(_auth_id, "", "Info", "Copiar calendario " & _centro_sel_title & " al centro " & cd & ".", "Modificación Calendario", True)
            bd.cerrarConexion()
            ' This point is reached only when every statement above has succeeded.
            ProgressBar1.Value = ProgressBar1.Value + 1
        Catch ex As MySqlException
            ' The error is caught here, so the loop in aceptar_Click goes on to the next checked
            ' target.
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Copiar calendario.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Copiar calendario.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        Finally
            ' All three connections are closed even when the method stops partway.
            bd.cerrarConexion()
            bd2.cerrarConexion()
            bd3.cerrarConexion()
        End Try
    End Sub
    Private Sub getCentros()
        Dim bd As BBDD = New BBDD
        Dim sql As String = ""

        Try
            If Not bd.isOpen Then _
            bd.abrirConexion()

            ' Lists records of the same company through their delegacion, leaving out the source.
            ' It also leaves out any record that has a validation row for the year with no
            ' fh_desvalida, because that join then finds a match.
            sql = "SELECT
	                            ct.id_centro_trabajo,
	                            ct.centro_trabajo
                            FROM centros_trabajo AS ct 
                            LEFT JOIN delegaciones As dlg On dlg.id_delegacion = ct.id_delegacion
                            LEFT JOIN calendarios_validaciones AS v On v.id_centro_trabajo = ct.id_centro_trabajo AND v.anyo = " & _anyo_sel & " AND v.fh_desvalida IS NULL 
                            WHERE dlg.id_empresa = " & _id_empresa & " AND ct.id_centro_trabajo <> " & _id_centro_trabajo & " AND v.id_calendario_validacion IS NULL
                            ORDER BY dlg.delegacion ASC"

            Dim rs As MySqlDataReader = bd.consulta(sql)
            Dim lista As ArrayList = New ArrayList()

            While rs.Read
                ' This "(id) - name" format is the one that aceptar_Click splits apart again.
                Dim centro As String = "(" & rs("id_centro_trabajo") & ") - " & rs("centro_trabajo")
                lista.Add(centro)
            End While

            ' The list is cleared first so that loading it again does not add duplicate entries.
            centros_list.Items.Clear()
            centros_list.Items.AddRange(lista.ToArray)

            rs.Close()
            bd.cerrarConexion()
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar centros.", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar centros.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
