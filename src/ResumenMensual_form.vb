Imports MySqlConnector
Imports System.Globalization

''' <summary>
''' Resumen Picajes: the entries that match the filters of the Partes window, with their hours per
''' type and a totals row last. The ticked entries can be modified or deleted; the deleted ones, the
''' changes of an entry (double click) and the export are opened from here.
''' </summary>
Public Class ResumenMensual_form
    ''' <summary>
    ''' Handed on as _miCnf to the Partes window opened by modificar_Click; nothing in this form
    ''' reads it.
    ''' </summary>
    Public miCnf As Hashtable
    ''' <summary>
    ''' The query lists entries whose delegación belongs to this company or to a company whose
    ''' id_empresa_padre is this one, plus entries with no delegación at all; it is also passed to
    ''' every window opened from here.
    ''' </summary>
    Public _id_empresa As String
    ' "0" means no filter at that level.
    Public _ano, _mes, _dia As String
    ' 0 means no filter; otherwise cod_empleado, id_subasunto and cod_empleado of the responsable.
    Public _emple, _asuntoV, _responsable As Object
    ''' <summary>
    ''' Sent to the query as 1 or 0; with 1 only entries marked is_pdte_revisar = 1 are listed.
    ''' </summary>
    Public _pdte As Boolean
    ''' <summary>
    ''' The code of the logged-in employee: stored as id_empleado_borra when deleting, and passed to
    ''' logging, error reporting and the windows opened from here.
    ''' </summary>
    Public _auth As Long
    ' The day control of the Partes window, which is recalculated on closing after any change.
    Public _diaObj As NumericUpDown
    Private tool As New Tools
    Private err As New ControlErrores
    ''' <summary>
    ''' Both stay "0" unless Load is given a year; exportar_Click passes them to VentanaExportar as
    ''' the period.
    ''' </summary>
    Private f_ini As String = "0"
    Private f_fin As String = "0"
    ''' <summary>
    ''' Set by modificar_Click as soon as the Partes window opens, whether or not it saves, and by
    ''' eliminar_Click after a commit; read on closing.
    ''' </summary>
    Private hayCambios As Boolean = False

    Private Sub ResumenMensual_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' This is a shared property, so it turns off the cross-thread check for every control in
        ' the application, not only for this form.
        CheckForIllegalCrossThreadCalls = False
        tool.CenterForm(Me, Me.ParentForm)
        ' The period shown in the export titles (yyyy-MM-dd, as the reports); with no year it stays "0".
        If _ano <> "0" Then
            ' _ano, _mes and _dia must form a real date or New Date throws, for example day 31
            ' with month 4; a month given with no day starts on the 1st.
            Dim fi As New Date(CInt(_ano), If(_mes = "0", 1, CInt(_mes)), If(_dia = "0", 1, CInt(_dia)))
            ' The AddDays(-1) applies only to the month or year result: _ano 2024, _mes 3, _dia 0
            ' gives 2024-03-01 to 2024-03-31; _mes 0 gives 2024-01-01 to 2024-12-31; a given day
            ' gives the same date for both ends.
            Dim ff As Date = If(_dia <> "0", fi, If(_mes <> "0", fi.AddMonths(1), fi.AddYears(1)).AddDays(-1))
            f_ini = fi.ToString("yyyy-MM-dd")
            f_fin = ff.ToString("yyyy-MM-dd")
        End If
        cargarResumen()
        Me.BringToFront()
        tool.cerrarLoad()
    End Sub

    ''' <summary>
    ''' Fills the grid: column 0 is the tick, 1 the hidden id and 2 Rev, then the columns of
    ''' GenerarInforme.exportarTablaResumen; the export leaves out the first three.
    ''' </summary>
    Public Sub cargarResumen()
        Try
            ' The LEFT JOIN to desglose_picaje yields one row per hour line, grouped back to one
            ' row per entry; each SUM(IF(...)) keeps one id_tipo_hora, so an entry with no hour
            ' lines shows 0 in every hour column. The name comes from the contract's employee,
            ' falling back to hp.id_empleado. Asunto gets "-" and the subasunto parts only when
            ' one is set (asunto A1, siglas_prev X, subasunto 3 gives A1-X3). Each filter
            ' parameter at 0 disables its condition; emp2 holds the child companies as a comma
            ' list for FIND_IN_SET.
            Dim sql As String = "SELECT hp.id_hist_picaje, hp.revision AS Rev, hp.f_picaje AS Fecha,
                    IFNULL(UPPER(CONCAT(e_hist.apellidos, ', ', e_hist.nombre)), UPPER(CONCAT(e_empl.apellidos, ', ', e_empl.nombre))) AS Empleado,
                    IF(ct.centro_trabajo IS NOT NULL, CONCAT(ct.centro_trabajo, ' (', emp.empresa, ')'), NULL) AS Centro,
                    CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '',
                        CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS Asunto,
                    ROUND(SUM(IF(dp.id_tipo_hora = 1, dp.horas, 0)), 2) AS Normales,
                    ROUND(SUM(IF(dp.id_tipo_hora = 2, dp.horas, 0)), 2) AS Extras,
                    ROUND(SUM(IF(dp.id_tipo_hora = 4, dp.horas, 0)), 2) AS `Extras Mant`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 5, dp.horas, 0)), 2) AS `Extras Nocturnas`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 17, dp.horas, 0)), 2) AS `Extras Nocturnas Mant`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 3, dp.horas, 0)), 2) AS `Festivos`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 16, dp.horas, 0)), 2) AS `Extras Festivas Mant`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 6, dp.horas, 0)), 2) AS `Nocturnas`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 7, dp.horas, 0)), 2) AS `Incapacidad Temporal`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 8, dp.horas, 0)), 2) AS `Vacaciones`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 9, dp.horas, 0)), 2) AS `Desc Compensado`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 10, dp.horas, 0)), 2) AS `Médico`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 11, dp.horas, 0)), 2) AS `Alta Previa`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 12, dp.horas, 0)), 2) AS `Falta Injustificada`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 13, dp.horas, 0)), 2) AS `Sindicales`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 14, dp.horas, 0)), 2) AS `Permiso Retribuido`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 15, dp.horas, 0)), 2) AS `Permiso No Retribuido`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 18, dp.horas, 0)), 2) AS `Huelga`,
                    ROUND(SUM(IF(dp.id_tipo_hora = 19, dp.horas, 0)), 2) AS `Sanciones`,
                    hp.observaciones AS Observaciones, hp.is_pdte_revisar AS `Pdte.Rev`, ph.id_parte_hora AS `Cod.Parte`,
                    UPPER(CONCAT(eph.apellidos, ', ', eph.nombre)) AS `Responsable`,
                    UPPER(CONCAT(ec.apellidos, ', ', ec.nombre)) AS `Empleado Creación`, hp.fh_creacion_picaje AS `Fh Creación`,
                    UPPER(CONCAT(em.apellidos, ', ', em.nombre)) AS `Empleado Modifica`, hp.fh_mod AS `Fh Modificación`
                FROM historico_picajes AS hp
                LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = hp.id_historico_contrato
                LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje
                LEFT JOIN empleados AS e_hist ON e_hist.cod_empleado = hc.cod_empleado
                LEFT JOIN empleados AS e_empl ON e_empl.cod_empleado = hp.id_empleado
                LEFT JOIN contratos_centros_trabajo AS cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                LEFT JOIN centros_trabajo AS ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                LEFT JOIN subasuntos AS s ON s.id_subasunto = hp.id_subasunto
                LEFT JOIN asuntos AS a ON a.id_asunto = s.id_asunto
                LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                LEFT JOIN empresas AS emp ON emp.id_empresa = dlg.id_empresa
                LEFT JOIN empleados AS ec ON ec.cod_empleado = hp.id_empleado_creacion
                LEFT JOIN empleados AS em ON em.cod_empleado = hp.id_empleado_mod
                LEFT JOIN partes_horas AS ph ON ph.id_parte_hora = hp.id_parte_hora
                LEFT JOIN empleados AS eph ON eph.cod_empleado = ph.id_empleado_parte
                LEFT JOIN (SELECT e2.id_empresa_padre, IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                           FROM empresas AS e2 WHERE e2.id_empresa_padre = @id_empresa GROUP BY e2.id_empresa_padre
                          ) AS emp2 ON emp2.id_empresa_padre = @id_empresa
                WHERE (dlg.id_empresa = @id_empresa OR FIND_IN_SET(dlg.id_empresa, emp2.ids_empresa) > 0 OR dlg.id_empresa IS NULL)
                    AND (@ano = 0 OR YEAR(hp.f_picaje) = @ano) AND (@mes = 0 OR MONTH(hp.f_picaje) = @mes) AND (@dia = 0 OR DAY(hp.f_picaje) = @dia)
                    AND (@emple = 0 OR IFNULL(hc.cod_empleado, hp.id_empleado) = @emple) AND (@asunto = 0 OR hp.id_subasunto = @asunto)
                    AND (@responsable = 0 OR ph.id_empleado_parte = @responsable) AND (@pdte = 0 OR hp.is_pdte_revisar = 1)
                GROUP BY hp.id_hist_picaje
                ORDER BY Empleado ASC, Fecha ASC"

            ' The adapter is given a connection string, not a connection, so Fill opens and closes
            ' its own connection.
            Dim da As New MySqlDataAdapter(sql, New BBDD().conectionString)
            da.SelectCommand.Parameters.AddWithValue("@id_empresa", _id_empresa)
            da.SelectCommand.Parameters.AddWithValue("@ano", CInt(_ano))
            da.SelectCommand.Parameters.AddWithValue("@mes", CInt(_mes))
            da.SelectCommand.Parameters.AddWithValue("@dia", CInt(_dia))
            ' CLng of Nothing is 0 in Visual Basic, so an unset _emple, _asuntoV or _responsable
            ' also means no filter.
            da.SelectCommand.Parameters.AddWithValue("@emple", CLng(_emple))
            da.SelectCommand.Parameters.AddWithValue("@asunto", CLng(_asuntoV))
            da.SelectCommand.Parameters.AddWithValue("@responsable", CLng(_responsable))
            da.SelectCommand.Parameters.AddWithValue("@pdte", If(_pdte, 1, 0))

            Dim dt As New DataTable
            dt.Locale = CultureInfo.InvariantCulture
            ' Column order follows the SELECT: 0 id_hist_picaje, 1 Rev, 2 Fecha, 3 Empleado, 4
            ' Centro, 5 Asunto, 6 to 24 the nineteen hour types from Normales to Sanciones, then
            ' Observaciones onwards.
            da.Fill(dt)
            ' Totals row: the hours of every entry shown, with no id, so it can't be ticked for changes.
            If dt.Rows.Count > 0 Then
                ' NewRow does not put the row in the table, so each Compute below sums only the
                ' entries; the row is added after the loop and, the ORDER BY having already run,
                ' stays last. Its id_hist_picaje stays DBNull, which idsSeleccionados and the
                ' double click both test.
                Dim total As DataRow = dt.NewRow()
                total("Empleado") = "TOTAL"
                For c As Integer = 6 To 24
                    ' The brackets let Compute take names with spaces such as [Extras Mant]; the
                    ' empty filter means every row.
                    total(c) = dt.Compute("SUM([" & dt.Columns(c).ColumnName & "])", "")
                Next
                dt.Rows.Add(total)
            End If

            grid_resumen.DataSource = Nothing
            grid_resumen.DataSource = dt
            For Each col As DataGridViewColumn In grid_resumen.Columns
                ' Only column 0, the tick box, stays editable.
                col.ReadOnly = col.Index > 0
                ' Sorting is off so that the query's order (Empleado, then Fecha) holds and the
                ' totals row stays at the bottom.
                col.SortMode = DataGridViewColumnSortMode.NotSortable
                ' The tick column shifts every table column by one, so the table's hour columns 6
                ' to 24 are 7 to 25 in the grid.
                If col.Index >= 7 And col.Index <= 25 Then col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next
            ' Hidden, but idsSeleccionados and the double click still read it by name.
            grid_resumen.Columns("id_hist_picaje").Visible = False
            grid_resumen.ColumnHeadersDefaultCellStyle.Font = New Font(grid_resumen.Font.FontFamily, 7, FontStyle.Bold)
        Catch ex As MySqlException
            ' Errors are only reported; a failure in Fill leaves the grid with the list it already
            ' showed.
            MsgBox(err.getError(_auth, Nothing, "MySqlException", ex.Message, "Resumen Picajes", Nothing, Nothing, ex.Number), vbCritical)
        Catch ex As Exception
            MsgBox(err.getError(_auth, Nothing, "Exception", ex.Message, "Resumen Picajes", Nothing, Nothing, 0), vbCritical)
        End Try
    End Sub

    ''' <summary>The ids of the ticked entries, or of every entry listed (todos); never the totals row.</summary>
    Private Function idsSeleccionados(Optional todos As Boolean = False) As List(Of String)
        Dim ids As New List(Of String)
        For Each fila As DataGridViewRow In grid_resumen.Rows
            ' A tick cell that was never set holds Nothing, which compares as False, so that row
            ' is skipped; the DBNull test drops the totals row.
            If (todos OrElse fila.Cells("sel").Value = True) AndAlso Not IsDBNull(fila.Cells("id_hist_picaje").Value) Then
                ' Ids stay strings: eliminar_Click converts each with CLng and exportar_Click
                ' joins them into SQL text.
                ids.Add(fila.Cells("id_hist_picaje").Value.ToString())
            End If
        Next
        Return ids
    End Function

    ''' <summary>
    ''' Opens the Partes window on the ticked entries; with several it is a bulk edit. It reloads
    ''' this list through formResumen after saving.
    ''' </summary>
    Private Sub modificar_Click(sender As Object, e As EventArgs) Handles modificar.Click
        Dim ids As List(Of String) = idsSeleccionados()
        If ids.Count = 0 Then
            MsgBox("Selecciona los picajes a modificar", MsgBoxStyle.Exclamation)
            Return
        End If
        ' Set before the dialog opens, so the Partes window recalculates its day on closing even
        ' if nothing was saved.
        hayCambios = True
        With New NuevoParte_form
            ._idsModificar = ids
            ._auth_id = _auth
            ._miCnf = miCnf
            ._id_empresa = _id_empresa
            ' Lets the Partes window call cargarResumen on this form after saving.
            .formResumen = Me
            .ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, hence the explicit
            ' Dispose.
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Moves the ticked entries, their hours and their old versions into the *_borrados tables
    ''' that HistoricoBorrados_form reads, and removes them from the live tables.
    ''' </summary>
    Private Sub eliminar_Click(sender As Object, e As EventArgs) Handles eliminar.Click
        Dim ids As List(Of String) = idsSeleccionados()
        If ids.Count = 0 Then
            MsgBox("Selecciona los picajes a eliminar", MsgBoxStyle.Exclamation)
            Return
        End If
        ' Any answer but Yes cancels the deletion.
        If MsgBox("¿Eliminar los " & ids.Count & " picajes seleccionados?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Return

        ' The same columns, in the same order, on both sides of the first INSERT ... SELECT.
        Dim campos As String = "id_hist_picaje, id_historico_contrato, id_empleado, revision, id_subasunto, f_picaje, observaciones, id_empleado_creacion, fh_creacion_picaje, id_empleado_mod, fh_mod, is_pdte_revisar, origen_picaje, id_parte_hora"
        ' For each id the batch copies before it deletes, and deletes the old-version hour lines
        ' while their historico_picajes_versiones_old rows still exist, since that DELETE finds
        ' them through the join; hour lines also go before the entry itself. The SELECT * copies
        ' need each *_borradas table to match its source's column order.
        Dim sql As String = "INSERT INTO historico_picajes_borrados (" & campos & ", id_empleado_borra, fh_borrado) SELECT " & campos & ", @auth, NOW() FROM historico_picajes WHERE id_hist_picaje = @id;
            INSERT INTO desglose_picaje_borrado (id_desglose_picaje, id_historico_picaje, id_tipo_hora, horas) SELECT id_desglose_picaje, id_historico_picaje, id_tipo_hora, horas FROM desglose_picaje WHERE id_historico_picaje = @id;
            INSERT INTO historico_picajes_versiones_old_borradas SELECT * FROM historico_picajes_versiones_old WHERE id_hist_picaje = @id;
            INSERT INTO desglose_picaje_versiones_old_borradas SELECT dv.* FROM desglose_picaje_versiones_old AS dv JOIN historico_picajes_versiones_old AS hv ON hv.id_hist_picaje_versiones_old = dv.id_historico_picaje_versiones_old WHERE hv.id_hist_picaje = @id;
            DELETE dv FROM desglose_picaje_versiones_old AS dv JOIN historico_picajes_versiones_old AS hv ON hv.id_hist_picaje_versiones_old = dv.id_historico_picaje_versiones_old WHERE hv.id_hist_picaje = @id;
            DELETE FROM historico_picajes_versiones_old WHERE id_hist_picaje = @id;
            DELETE FROM desglose_picaje WHERE id_historico_picaje = @id;
            DELETE FROM historico_picajes WHERE id_hist_picaje = @id;"

        Dim B As New BBDD
        Try
            ' One transaction covers all ids: if any id fails, the Rollback in the Catch undoes
            ' those already moved.
            If B.isOpen = False Then B.abrirConexion()
            B.myTrans = B.conexion.BeginTransaction
            For Each id In ids
                Dim cmd As New MySqlCommand(sql, B.conexion, B.myTrans)
                cmd.Parameters.AddWithValue("@id", CLng(id))
                ' @auth fills id_empleado_borra, with NOW() as fh_borrado; only the first INSERT
                ' uses it.
                cmd.Parameters.AddWithValue("@auth", _auth)
                cmd.ExecuteNonQuery()
            Next
            ' The log and the reload run only after the commit.
            B.myTrans.Commit()
            B.cerrarConexion()
            tool.log(_auth, "", "Info", "Eliminados picajes " & String.Join(",", ids), "", True)
            hayCambios = True
            ' The reload drops the deleted rows and rebuilds the totals row.
            cargarResumen()
        Catch ex As Exception
            If B.myTrans IsNot Nothing Then B.myTrans.Rollback()
            B.cerrarConexion()
            MsgBox(err.getError(_auth, Nothing, "Exception", ex.Message, "Eliminar Picajes", Nothing, Nothing, 0), vbCritical)
        End Try
    End Sub

    Private Sub ver_borrados_Click(sender As Object, e As EventArgs) Handles ver_borrados.Click
        With New HistoricoBorrados_form
            ._id_empresa = _id_empresa
            .id_empleado = _auth
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub grid_resumen_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_resumen.CellDoubleClick
        ' RowIndex -1 is the header row; column 0 is the tick box and opens nothing; a DBNull id
        ' is the totals row.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex > 0 AndAlso Not IsDBNull(grid_resumen.Rows(e.RowIndex).Cells("id_hist_picaje").Value) Then
            With New HistoricoCambiosPicaje
                .id_hist_picaje = CInt(grid_resumen.Rows(e.RowIndex).Cells("id_hist_picaje").Value)
                ._id_empresa = _id_empresa
                .ShowDialog()
                .Dispose()
            End With
        End If
    End Sub

    ''' <summary>
    ''' PDF prints the grid; Excel runs exportarTablaResumen over the entries listed here (outer
    ''' filter) within the period (inner filter, which it applies only when f_ini is not "0").
    ''' </summary>
    Private Sub exportar_Click(sender As Object, e As EventArgs) Handles exportar.Click
        ' "0" keeps the IN list valid when nothing is listed.
        Dim ids As List(Of String) = idsSeleccionados(True)
        ids.Insert(0, "0")
        With New VentanaExportar
            .grid = grid_resumen
            .f_ini = f_ini
            .f_fin = f_fin
            ._auth_id = CStr(_auth)
            ._id_empresa = _id_empresa
            ' With entries 12 and 15 listed this gives s.id_hist_picaje IN (0,12,15), with none IN
            ' (0); every listed row counts, ticked or not.
            .filtros1 = "s.id_hist_picaje IN (" & String.Join(",", ids) & ")"
            ' With no year given this reads BETWEEN '0' AND '0'.
            .filtros2 = "hp.f_picaje BETWEEN '" & f_ini & "' AND '" & f_fin & "'"
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub ResumenMensual_form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' A form's KeyDown sees F1 only when KeyPreview is on or the form itself has the focus.
        If e.KeyCode = Keys.F1 Then
            lanzarAyuda()
        End If
    End Sub

    Private Sub lanzarAyuda()
        Dim ayuda As New VentanaAyuda
        ayuda.indice = 5
        ' Shown modeless, so the list stays usable while help is open.
        ayuda.Show()
    End Sub

    ''' <summary>
    ''' _diaObj must be set whenever a change can happen. BeginInvoke needs a created handle, hence
    ''' the IsHandleCreated test; the call runs on the Partes window's thread once this close
    ''' completes, and FindForm must return a NuevoParte_form or the CType throws.
    ''' </summary>
    Private Sub ResumenMensual_form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' After a change the Partes window recalculates its day, as when its day control moves.
        If hayCambios AndAlso _diaObj.IsHandleCreated Then _diaObj.BeginInvoke(Sub() CType(_diaObj.FindForm(), NuevoParte_form).dia_ValueChanged(_diaObj, EventArgs.Empty))
    End Sub
End Class
