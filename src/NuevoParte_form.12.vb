Imports System.Data.SqlClient

Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports System.Globalization.CultureInfo
Imports MySqlConnector
Imports iTextSharp.text.pdf
Imports System.Security.Policy
Imports iTextSharp.text

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies an edit to one or more clock-in records in historico_picajes inside a single
    ''' transaction. Only fields that differ from the stored values are written. When anything
    ''' changes, the record's previous values are copied into the *_versiones_old tables and its
    ''' revision is incremented. With segundoPlano set, all form controls and message boxes are
    ''' skipped so the method can run without the UI.
    ''' </summary>
    Public Sub modificarPicaje(_idsModificar As List(Of String), horas As Hashtable, dia As String, mes As String, ano As String, empleados As String, asunto As String, subasunto As String, asuntoS As String,
                               notas As String, marcado As Integer, empleados_ids As Hashtable, asuntos_ids As Hashtable, auth As String, segundoPlano As Boolean, responsableSelect As String, codParteSelect As String)
        ' These per-record change flags are reset at the start of every loop pass. Together they
        ' decide whether a pre-edit snapshot is stored and the revision bumped for that record.
        Dim mod_contrato As Boolean = False
        Dim mod_asunto As Boolean = False
        Dim mod_empleado As Boolean = False
        Dim mod_horas As Boolean = False
        Dim mod_observaciones As Boolean = False
        Dim mod_pdteRevisar As Boolean = False
        Dim mod_responsable As Boolean = False
        Dim mod_fecha As Boolean = False

        Dim B As New BBDD
        ' Joining and re-splitting on commas flattens entries that themselves hold several ids.
        ' For example, the list "5","7,9" becomes the three ids 5, 7 and 9. This count also drives
        ' the progress bars.
        Dim ids As String() = String.Join(",", _idsModificar).Split(",")
        Dim contador As Integer = 0
        ' The progress bars are only touched when running in the foreground, since a background
        ' run must not depend on the form's controls.
        If segundoPlano = False Then
            Me.ProgressBar.Maximum = ids.Count
            Me.ProgressBar2.Maximum = ids.Count
        End If


        If B.isOpen = False Then B.abrirConexion()
        ' One transaction spans every id. A failure on any record rolls back the changes already
        ' made to the earlier ones.
        B.myTrans = B.conexion.BeginTransaction

        Try
            For Each id In ids
                mod_contrato = False : mod_asunto = False : mod_empleado = False : mod_horas = False
                mod_observaciones = False : mod_pdteRevisar = False : mod_responsable = False : mod_fecha = False
                If B.isOpen = False Then B.abrirConexion()
                ' The query returns one row per hour-type line in desglose_picaje for the record.
                ' Because every join is a LEFT JOIN, a record with no breakdown still yields one
                ' row, with a null hour type and hours forced to 0. The employee code comes from
                ' the linked contract and falls back to the record's direct id_empleado.
                Dim reader As MySqlDataReader = B.consulta("SELECT 
                                                            hc.id_historico_contrato AS id_historico_contrato_old,
                                                            h.id_empleado AS empleado_old,
                                                            h.revision AS revision_old,
                                                            h.id_subasunto AS id_subasunto_old,
                                                            a.asunto AS asunto_old,
                                                            su.subasunto AS subasunto_old_num,
                                                            su.siglas_prev AS subasunto_old_letra_prev,
                                                            su.siglas_post AS subasunto_old_letra_post,
                                                            h.f_picaje As f_picaje_old,
                                                            h.observaciones AS observaciones_old,
                                                            h.is_pdte_revisar AS is_pdte_revisar_old,
                                                            h.id_empleado_creacion AS id_empleado_creacion_old,
                                                            h.fh_creacion_picaje AS fh_creacion_picaje_old,
                                                            h.id_empleado_mod AS id_empleado_mod_old,
                                                            h.fh_mod AS fh_mod_old,
                                                            th.id_tipo_hora AS id_tipo_hora_old,
                                                            IFNULL(d.horas, 0) AS horas_old,
		                                                    IFNULL(hc.cod_empleado, h.id_empleado) AS cod_empleado,
                                                            UPPER(CONCAT(em.apellidos, ', ', em.nombre)) AS empleado_picaje,
                                                            h.origen_picaje,
                                                            h.id_parte_hora,
                                                            ph.id_empleado_parte,
                                                            em.cod_RRHH
                                                        FROM historico_picajes AS h
                                                        LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = h.id_historico_contrato
                                                        LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = h.id_hist_picaje
                                                        LEFT JOIN tipos_horas AS th ON th.id_tipo_hora = d.id_tipo_hora
                                                        LEFT JOIN empleados As em ON em.cod_empleado = IFNULL(hc.cod_empleado, h.id_empleado)
                                                        LEFT JOIN subasuntos AS su On su.id_subasunto = h.id_subasunto
                                                        LEFT JOIN asuntos AS a ON a.id_asunto = su.id_asunto
                                                        LEFT JOIN partes_horas AS ph On ph.id_parte_hora = h.id_parte_hora
                                                        WHERE h.id_hist_picaje = " & id)

                Dim cod_empleado As Long = 0
                Dim empleado_picaje As String = ""
                Dim empleado_old As String = ""
                Dim f_picaje_old As String = ""
                Dim f_picaje_old_consulta As String = ""
                Dim id_historico_contrato_old As String = ""
                Dim revision_old As String = ""
                Dim id_subasunto_old As String = ""
                Dim id_subasunto_old_num As Long = 0
                Dim asunto_old As String = ""
                Dim subasunto_old_num As String = ""
                Dim subasunto_old_letra_prev As String = ""
                Dim subasunto_old_letra_post As String = ""
                Dim observaciones_old As String = ""
                Dim is_pdte_revisar_old As String = ""
                Dim id_empleado_creacion_old As String = ""
                Dim fh_creacion_picaje_old As String = ""
                Dim id_empleado_mod_old As String = ""
                Dim fh_mod_old As String = ""
                Dim horas_old_aux As New Hashtable
                Dim origen_picaje As String = ""
                Dim id_parte_hora As String = ""
                Dim id_empelado_parte As String = ""

                ' Every row repeats the same record-level columns, so those variables simply end
                ' up holding the last row's values. The hours are accumulated instead, keyed by
                ' hour-type id. A record without a breakdown therefore stores a single DBNull key.
                While reader.Read
                    ' When there is no employee code, 0 is used so that the contract lookups
                    ' further down receive a number.
                    cod_empleado = IIf(reader("cod_empleado") & "" = "", 0, Long.Parse(reader("cod_empleado")))
                    ' This builds the same "(HR code) SURNAME, NAME" label the caller passes in
                    ' empleados, so the employee block can detect a change by plain string
                    ' comparison.
                    empleado_picaje = IIf(reader("empleado_picaje") & "" = "", "N/A", "(" & reader("cod_RRHH") & ") " & reader("empleado_picaje"))

                    empleado_old = IIf(reader("empleado_old") & "" = "", "Null", reader("empleado_old") & "")
                    f_picaje_old = reader("f_picaje_old") & ""
                    ' The day/month/year text is reordered into year-month-day for SQL. For
                    ' example, a value read as 07/03/2024 becomes 2024-03-07.
                    f_picaje_old = f_picaje_old.Split("/")(2) & "-" & f_picaje_old.Split("/")(1) & "-" & f_picaje_old.Split("/")(0)
                    ' The original date is kept separately because f_picaje_old is overwritten
                    ' when the date changes. The part-sheet lookup and the snapshot must still use
                    ' the pre-edit date.
                    f_picaje_old_consulta = f_picaje_old
                    id_historico_contrato_old = IIf(reader("id_historico_contrato_old") & "" = "", "Null", reader("id_historico_contrato_old") & "")
                    revision_old = reader("revision_old") & ""
                    id_subasunto_old = reader("id_subasunto_old") & ""
                    id_subasunto_old_num = IIf(id_subasunto_old = "", 0, Long.Parse(id_subasunto_old))
                    observaciones_old = reader("observaciones_old") & ""
                    is_pdte_revisar_old = reader("is_pdte_revisar_old") & ""
                    id_empleado_creacion_old = reader("id_empleado_creacion_old") & ""
                    fh_creacion_picaje_old = reader("fh_creacion_picaje_old") & ""
                    ' The creation timestamp gets the same reordering with its time kept, so
                    ' 07/03/2024 14:05:00 becomes 2024-03-07 14:05:00.
                    fh_creacion_picaje_old = fh_creacion_picaje_old.Split("/")(2).Split(" ")(0) & "-" & fh_creacion_picaje_old.Split("/")(1) & "-" & fh_creacion_picaje_old.Split("/")(0) & " " & fh_creacion_picaje_old.Split("/")(2).Split(" ")(1)
                    id_empleado_mod_old = reader("id_empleado_mod_old") & ""
                    fh_mod_old = reader("fh_mod_old") & ""
                    ' The modification timestamp can be empty for a never-edited record, so it is
                    ' only reformatted when present. The snapshot then writes NULL for it.
                    If fh_mod_old <> "" Then fh_mod_old = fh_mod_old.Split("/")(2).Split(" ")(0) & "-" & fh_mod_old.Split("/")(1) & "-" & fh_mod_old.Split("/")(0) & " " & fh_mod_old.Split("/")(2).Split(" ")(1)
                    asunto_old = reader("asunto_old") & ""
                    subasunto_old_num = reader("subasunto_old_num") & ""
                    subasunto_old_letra_prev = reader("subasunto_old_letra_prev") & ""
                    subasunto_old_letra_post = reader("subasunto_old_letra_post") & ""
                    ' Hashtable.Add throws on a repeated hour type. Such an exception lands in the
                    ' Catch block and rolls back the whole batch.
                    horas_old_aux.Add(reader("id_tipo_hora_old"), reader("horas_old"))
                    origen_picaje = reader("origen_picaje") & ""
                    id_parte_hora = reader("id_parte_hora") & ""
                    id_empelado_parte = reader("id_empleado_parte") & ""

                End While
                reader.Close()

                ' For a single record the hours are reconciled per hour type. For a bulk edit the
                ' whole breakdown is replaced instead, and only when some hours were supplied.
                If ids.Length = 1 Then
                    For Each hora As DictionaryEntry In horas
                        ' An hour type that the record does not yet have is inserted only when the
                        ' entered value is non-zero. Empty text counts as 0.
                        If horas_old_aux.ContainsKey(hora.Key) = False Then
                            If Double.Parse(IIf(hora.Value("valor") = "", 0, hora.Value("valor"))) <> 0 Then
                                B.manipuladorDatos("UPDATE historico_picajes Set id_empleado_mod = " & auth & ", fh_mod = Now() WHERE id_hist_picaje = " & id)
                                ' Decimal commas are turned into dots before storing, so "7,5" is
                                ' saved as 7.5.
                                B.manipuladorDatos("INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (" & id & ", " & hora.Key & ", '" & MySqlHelper.EscapeString(hora.Value("valor").Replace(",", ".")) & "')")
                                mod_horas = True
                            End If
                        Else
                            ' For an existing hour type, the entered text is compared with the
                            ' stored value, where a stored 0 is treated as "". The row is updated
                            ' only when the text differs and parses to a non-zero number. For
                            ' example, stored 8 and entered "6,5" updates the row to 6.5.
                            If hora.Value("valor") <> IIf(horas_old_aux(hora.Key) = 0, "", horas_old_aux(hora.Key).ToString()) And Not Double.Parse(IIf(hora.Value("valor") = "", 0, hora.Value("valor"))) = Nothing Then
                                B.manipuladorDatos("UPDATE historico_picajes Set id_empleado_mod = " & auth & ", fh_mod = Now() WHERE id_hist_picaje = " & id)
                                B.manipuladorDatos("UPDATE desglose_picaje Set horas = '" & MySqlHelper.EscapeString(hora.Value("valor").Replace(",", ".")) & "' WHERE id_historico_picaje = " & id & " And id_tipo_hora = " & hora.Key)
                                mod_horas = True
                            ElseIf Double.Parse(IIf(hora.Value("valor") = "", -1, hora.Value("valor"))) = Nothing Then
                                B.manipuladorDatos("DELETE FROM desglose_picaje WHERE id_historico_picaje = " & id & " AND id_tipo_hora = " & hora.Key)
                            End If
                        End If
                    Next
                ElseIf horas.Count > 0 Then
                    ' In bulk mode every selected record ends up with exactly the supplied hour
                    ' types: the old lines are deleted and each entry is inserted again.
                    B.manipuladorDatos("DELETE FROM desglose_picaje WHERE id_historico_picaje = " & id)
                    B.manipuladorDatos("UPDATE historico_picajes Set id_empleado_mod = " & auth & ", fh_mod = Now() WHERE id_hist_picaje = " & id)
                    For Each hora As DictionaryEntry In horas
                        B.manipuladorDatos("INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (" & id & ", " & hora.Key & ", '" & MySqlHelper.EscapeString(hora.Value("valor").Replace(",", ".")) & "')")
                        mod_horas = True
                    Next
                End If

                'FECHA ///////////////
                ' A cleared date (bulk edit) reads "0" under Mono, not "": neither changes the date.
                If Val(dia) > 0 And Val(mes) > 0 And Val(ano) > 0 Then
                    ' Each date part is compared as an integer against the stored year-month-day
                    ' parts, so "07" and "7" count as the same day.
                    If Not (Convert.ToInt32(dia) = Convert.ToInt32(f_picaje_old.Split("-")(2))) Or Not (Convert.ToInt32(mes) = Convert.ToInt32(f_picaje_old.Split("-")(1))) Or Not (Convert.ToInt32(ano) = Convert.ToInt32(f_picaje_old.Split("-")(0))) And empleados = "" Then

                        ' From here on f_picaje_old holds the new date. The employee block's
                        ' contract lookup and any new part sheet therefore use the new date, which
                        ' is why this block must run before those.
                        f_picaje_old = ano & "-" & mes & "-" & dia

                        ' A positive result is taken to be the id of the employee's contract in
                        ' force on the new date.
                        Dim _cont_activo As Integer = getContrato(f_picaje_old, cod_empleado)


                        If _cont_activo > 0 Then

                            ' With a contract, the record is linked to it, the direct employee id
                            ' is cleared and the pending-review flag is reset.
                            B.manipuladorDatos("UPDATE historico_picajes SET f_picaje = '" & f_picaje_old & "', id_historico_contrato = " & _cont_activo & ", id_empleado = Null, is_pdte_revisar = 0, id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE id_hist_picaje IN (" & id & ")")
                            mod_fecha = True
                            mod_contrato = True
                        Else
                            ' When the configured alert state is 4, a date with no active contract
                            ' is refused and the record's date is left as it was. Otherwise the
                            ' record is kept under the bare employee code and flagged pending
                            ' review.
                            If _miCnf("E")("id_estado_alerta") = 4 Then
                                If segundoPlano = False Then MsgBox("No tiene el empleado ningún contrato activo en esa fecha", MsgBoxStyle.Exclamation)

                            Else
                                B.manipuladorDatos("UPDATE historico_picajes SET f_picaje = '" & f_picaje_old & "', id_historico_contrato = Null, id_empleado = " & cod_empleado & ", is_pdte_revisar = 1, id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE id_hist_picaje IN (" & id & ")")
                                mod_fecha = True
                                mod_contrato = True

                            End If
                        End If

                    End If

                End If

                'EMPLEADO //////////////////////////
                If empleados <> empleado_picaje And empleados <> "" Then

                    ' cod_empleado is replaced so that the no-contract branch below stores the new
                    ' employee rather than the old one.
                    cod_empleado = CType(empleados_ids(empleados)("cod_empleado"), Long)

                    ' The contract is looked up for the new employee on f_picaje_old, which
                    ' already holds the new date if the date block changed it.
                    Dim _cont_activo As Integer = getContrato(f_picaje_old, CType(empleados_ids(empleados)("cod_empleado"), Integer))
                    If _cont_activo > 0 Then

                        B.manipuladorDatos("UPDATE historico_picajes SET id_historico_contrato = " & _cont_activo & ", id_empleado = NULL, is_pdte_revisar = 0, id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE id_hist_picaje IN (" & id & ")")
                        mod_empleado = True
                        mod_contrato = True
                    Else

                        ' This uses the same rule as for a date change: alert state 4 rejects the
                        ' reassignment, and any other state stores it flagged pending review.
                        If _miCnf("E")("id_estado_alerta") = 4 Then
                            If segundoPlano = False Then MsgBox("No tiene el empleado ningún contrato activo en esa fecha", MsgBoxStyle.Exclamation)

                        Else
                            B.manipuladorDatos("UPDATE historico_picajes SET f_picaje = '" & f_picaje_old & "', id_historico_contrato = Null, id_empleado = " & cod_empleado & ", is_pdte_revisar = 1, id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE id_hist_picaje IN (" & id & ")")
                            mod_empleado = True
                            mod_contrato = True
                        End If

                    End If
                End If

                'ASUNTO //////////////////////////////
                If asunto <> "" And asunto & "-" & subasunto <> asunto_old & "-" & subasunto_old_letra_prev & subasunto_old_num & subasunto_old_letra_post Then

                    ' The new sub-matter id is looked up with asuntoS, not with the
                    ' asunto/subasunto pair used in the comparison above.
                    Dim Id_subasunto_new = asuntos_ids(asuntoS)("id_subasunto")

                    B.manipuladorDatos("UPDATE historico_picajes SET id_subasunto = " & Id_subasunto_new & ", id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE id_hist_picaje = " & id)
                    Dim Id_subasunto_new_num As Long = Id_subasunto_new
                    mod_asunto = True
                End If


                '/////Observaciones//////////////////
                If notas <> observaciones_old And notas <> "" Then
                    B.manipuladorDatos("UPDATE historico_picajes SET observaciones = '" & MySqlHelper.EscapeString(notas) & "', id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE id_hist_picaje = " & id)
                    mod_observaciones = True
                ElseIf notas = "" And observaciones_old <> "" Then
                    B.manipuladorDatos("UPDATE historico_picajes SET observaciones = null, id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE id_hist_picaje = " & id)
                    mod_observaciones = True
                End If

                ' The review flag from the form is only applied when no contract change happened,
                ' because the contract branches have already set is_pdte_revisar themselves, to 0
                ' with a contract and 1 without.
                If Not mod_contrato Then
                    If marcado <> is_pdte_revisar_old Then
                        If marcado = 1 Then
                            B.manipuladorDatos("UPDATE historico_picajes SET is_pdte_revisar = 1, id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE id_hist_picaje = " & id)
                            mod_pdteRevisar = True
                        Else
                            B.manipuladorDatos("UPDATE historico_picajes SET is_pdte_revisar = 0, id_empleado_mod = " & auth & ", fh_mod = NOW() WHERE id_hist_picaje = " & id)
                            mod_pdteRevisar = True
                        End If
                    End If
                End If

                Dim cod_parte_horas_nuevo As Integer = 0
                ' The part sheet is reassigned when a responsible person other than the current
                ' sheet's owner is chosen, or when a specific sheet code different from the
                ' current one is given. -1 means "no sheet chosen, find one".
                If responsableSelect <> "" And responsableSelect <> id_empelado_parte _
                    Or codParteSelect <> id_parte_hora And id_parte_hora <> "" And Not codParteSelect = -1 Then
                    If codParteSelect = -1 Then
                        ' This looks for an existing sheet of the chosen responsible person on the
                        ' record's original date. If several match, the loop keeps the last one;
                        ' if none match, codParteSelect stays 0.
                        Dim _query = "SELECT DISTINCT CONCAT(ph.id_parte_hora) AS id_parte_hora FROM partes_horas AS ph" +
                                " WHERE ph.id_empleado_parte = '" + MySqlHelper.EscapeString(responsableSelect) + "' AND ph.fh_parte_hora = '" + MySqlHelper.EscapeString(f_picaje_old_consulta) + "'"

                        Dim responsable_reader As MySqlDataReader = B.consulta(_query)
                        codParteSelect = 0
                        While responsable_reader.Read
                            codParteSelect = responsable_reader("id_parte_hora")
                        End While

                        responsable_reader.Close()
                    End If


                    ' With no matching sheet, a new one is created for the record's date and the
                    ' responsible person, and its id is read back with ultimo_id.
                    If codParteSelect = 0 Then
                        Dim _query = "INSERT INTO partes_horas (fh_parte_hora, id_empleado_parte) VALUES ('" + MySqlHelper.EscapeString(f_picaje_old) + "', '" + MySqlHelper.EscapeString(responsableSelect) + "');"
                        B.manipuladorDatos(_query)
                        cod_parte_horas_nuevo = B.ultimo_id("partes_horas")

                    Else
                        cod_parte_horas_nuevo = codParteSelect
                    End If

                    B.manipuladorDatos("UPDATE historico_picajes SET id_parte_hora = " + cod_parte_horas_nuevo.ToString() + " WHERE id_hist_picaje = " + id)
                    mod_responsable = True
                ElseIf id_parte_hora <> "" Then
                    cod_parte_horas_nuevo = id_parte_hora
                End If

                ' The sheet code is reset to -1 after each record, so the next record gets its own
                ' lookup by date. Otherwise it would reuse the sheet found for a different day.
                If _idsModificar.Count > 0 Then codParteSelect = -1

                ' A snapshot is only written when some field changed. The values written are the
                ' ones read before any update in this pass, including the original date, so the
                ' version row describes the record as it was.
                If mod_asunto Or mod_empleado Or mod_fecha Or mod_horas Or mod_observaciones Or mod_pdteRevisar Or mod_responsable Then
                    'inserta el historico antes de modificar////////////////////////////////////////////////////////////////////////////////////////////////
                    B.manipuladorDatos("INSERT INTO historico_picajes_versiones_old (id_hist_picaje, revision, id_historico_contrato, id_empleado, id_subasunto, f_picaje, observaciones, is_pdte_revisar, id_empleado_creacion, fh_creacion_picaje, id_empleado_mod, fh_mod, origen_picaje, id_parte_hora) VALUES (" & id & ", " & revision_old & ", " & id_historico_contrato_old & ", " & empleado_old & ", " & IIf(id_subasunto_old = "", "NULL", id_subasunto_old) & ", '" & f_picaje_old_consulta & "', " & IIf(observaciones_old = "", "NULL", "'" & MySqlHelper.EscapeString(observaciones_old) & "'") & ", " & is_pdte_revisar_old & ", " & id_empleado_creacion_old & ", '" & fh_creacion_picaje_old & "', " & IIf(id_empleado_mod_old = "", "NULL", id_empleado_mod_old) & ", " & IIf(fh_mod_old = "", "NULL", "'" & fh_mod_old & "'") & ", '" & origen_picaje & "', " & IIf(id_parte_hora = "", "NULL", id_parte_hora) & ");")
                    'inserta detp tp////////////////////////////////////////////////////////////////////////////////////////////////////
                    Dim id_historico_picaje_versiones_old As Long = B.ultimo_id("historico_picajes_versiones_old")

                    ' The old hour breakdown is copied under the new version id. The DBNull key
                    ' that stands for "no breakdown" is skipped.
                    For Each hora As DictionaryEntry In horas_old_aux
                        If Not IsDBNull(hora.Key) Then
                            B.manipuladorDatos("INSERT INTO desglose_picaje_versiones_old (id_historico_picaje_versiones_old, id_tipo_hora, horas) VALUES (" & id_historico_picaje_versiones_old & ", " & hora.Key & ", " & hora.Value.ToString().Replace(",", ".") & ")")
                        End If
                    Next
                    'SE SUMA UNO A LA VERSION DEL PICAJE PARA NO DUPLICAR REVISIONES/////////////////////////////////////////////////////////////////////////////
                    B.manipuladorDatos("UPDATE historico_picajes Set revision = " & Integer.Parse(revision_old) + 1 & " WHERE id_hist_picaje = " & id)
                End If

                contador += 1

                If Not segundoPlano Then
                    ProgressBar.Value = contador
                    ProgressBar2.Value = contador
                    ' The percentage is rounded by CLng, so 3 of 8 records, which is 37.5, shows
                    ' as 38 %.
                    porcentaje.Text = CLng(ProgressBar.Value * 100 / ProgressBar.Maximum) & " %"
                    porcentaje2.Text = CLng(ProgressBar.Value * 100 / ProgressBar.Maximum) & " %" 'PROGRESSBAR2 ES EL QUE SIGUE A LOS BOTONES REVIEW Y SAVE CUANDO PASAS EL RATON POR ENCIMA
                    ' DoEvents lets the form repaint the progress bars while the loop keeps
                    ' running on the UI thread.
                    System.Windows.Forms.Application.DoEvents()
                End If
            Next
            ' The commit happens once, after every record has been processed, so the batch is
            ' saved as a whole or not at all.
            B.myTrans.Commit()
            tool.log(auth, "", "Info", "Modificados picajes " & String.Join(",", _idsModificar), "", True)

            B.cerrarConexion()

            ' In the foreground, the form is cleared, the summary window is reloaded if one is
            ' open, and this form closes.
            If Not segundoPlano Then
                limpiarCampos()
                If formResumen IsNot Nothing Then formResumen.cargarResumen()
                Me.Close()
            End If
        Catch ex As Exception
            ' On any error, everything done for every record in this call is rolled back. The
            ' error is then logged with the full id list and, when running in the foreground,
            ' shown to the user.
            B.myTrans.Rollback()
            B.cerrarConexion()
            tool.log(auth, "", "Error", "Error modificando picajes " & String.Join(",", _idsModificar) & ": " & ex.Message, "", True)
            If segundoPlano = False Then MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub
End Class
