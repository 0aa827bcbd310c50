' Shows every saved revision of one clock-in record in a grid. On load it queries the archived
' versions and the current record for the id in id_hist_picaje, merges them with UNION and sorts
' by revision descending, so the newest revision appears first. Each row totals the record's hour
' breakdown into one column per hour type. Headers, widths and alignment are then set by column
' position, so the header array must follow the SELECT column order exactly. Database errors and
' other errors are reported in a message box built by ControlErrores.
Imports MySqlConnector
Imports System.Globalization

Public Class HistoricoCambiosPicaje

#Region "Declaraciones"

    ''' <summary>
    ''' Id of the clock-in record whose history is listed. The Load handler reads it, so it must be
    ''' set before the form is shown. As an Integer it only ever adds digits when concatenated into
    ''' the SQL text.
    ''' </summary>
    Public id_hist_picaje As Integer
    Public _id_empresa As String
    ''' <summary>
    ''' Builds the message text for both Catch blocks in the Load handler.
    ''' </summary>
    Dim err As New ControlErrores

#End Region

#Region "Procedimientos Formulario"
    ''' <summary>
    ''' Sizes and centres the form, then runs one query and binds its result to the grid. Finally it
    ''' relabels and formats each generated column according to its 1-based position.
    ''' </summary>
    Private Sub HistoricoCambiosPicaje_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim cn As New Tools

        ' The grid has a fixed size, 18 pixels narrower and 41 pixels shorter than the form,
        ' rather than being docked. If the form size changes, the grid dimensions below must
        ' change with it.
        Me.Size = New Size(1240, 780)
        Me.MaximizeBox = False

        grid_hist_cambios.Width = 1222
        grid_hist_cambios.Height = 739

        cn.CenterForm(Me, Me.ParentForm)
        Me.BringToFront()

        ' Dropping any earlier binding makes the grid regenerate its columns from the new table,
        ' which the positional formatting loop relies on.
        grid_hist_cambios.DataSource = Nothing
        grid_hist_cambios.Refresh()
        Dim cnn As New BBDD

        Try
            If cnn.isOpen = False Then
                cnn.abrirConexion()
            End If
            ' The first half reads archived versions and joins their breakdown rows by version id.
            ' Grouping by that id gives one row per archived revision. The second half reads the
            ' live record; it has no GROUP BY, so its sums collapse into a single row for that id.
            ' Each hour column sums only breakdown rows of one hour type. For example, type-1 rows
            ' of 4.5 and 3.5 hours give 8.00 Normales, while type-2 rows land in Extras. The
            ' subject text is the subject name, followed by '-', the prefix, a non-zero subnumber
            ' and the suffix, but only when one of those parts is set. For example, a subject OBR
            ' with prefix A and subnumber 3 becomes OBR-A3. UNION drops rows that are identical in
            ' every column.
            Dim sql As String = "SELECT 
	                                    s.*
                                    FROM(
                                    SELECT
                                            hv.id_hist_picaje,
		                                    hv.revision,
                                            hv.f_picaje,
		                                    UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS empleado,
		                                    ct.centro_trabajo, 
		                                    CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                                CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto,
		                                    ROUND(SUM(If(dv.id_tipo_hora = 1, dv.horas, 0)), 2) As h_normales,
		                                    ROUND(SUM(if(dv.id_tipo_hora = 2, dv.horas, 0)), 2) AS h_extras,
		                                    ROUND(SUM(if(dv.id_tipo_hora = 4, dv.horas, 0)), 2) AS h_extras_mantenimiento,
		                                    ROUND(SUM(If(dv.id_tipo_hora = 5, dv.horas, 0)), 2) As h_extras_nocturnas,
                                            ROUND(SUM(If(dv.id_tipo_hora = 17, dv.horas, 0)), 2) AS h_extras_noct_mant,
		                                    ROUND(SUM(If(dv.id_tipo_hora = 3, dv.horas, 0)), 2) As h_festivos,
                                            ROUND(SUM(If(dv.id_tipo_hora = 16, dv.horas, 0)), 2) AS h_extras_fest_mantenimiento,
		                                    ROUND(SUM(if(dv.id_tipo_hora = 6, dv.horas, 0)), 2) AS h_nocturnas,
		                                    ROUND(SUM(If(dv.id_tipo_hora = 7, dv.horas, 0)), 2) As h_incapac_temporal,
		                                    ROUND(SUM(if(dv.id_tipo_hora = 8, dv.horas, 0)), 2) AS h_vacaciones,
		                                    ROUND(SUM(If(dv.id_tipo_hora = 9, dv.horas, 0)), 2) As h_desc_compensado,
		                                    ROUND(SUM(if(dv.id_tipo_hora = 10, dv.horas, 0)), 2) AS h_medico, 
		                                    ROUND(SUM(If(dv.id_tipo_hora = 11, dv.horas, 0)), 2) As h_alta_prev, 
		                                    ROUND(SUM(if(dv.id_tipo_hora = 12, dv.horas, 0)), 2) AS h_falta_injustificada,
		                                    ROUND(SUM(If(dv.id_tipo_hora = 13, dv.horas, 0)), 2) As h_sindicales, 
		                                    ROUND(SUM(if(dv.id_tipo_hora = 14, dv.horas, 0)), 2) AS h_permiso_retrib, 
		                                    ROUND(SUM(If(dv.id_tipo_hora = 15, dv.horas, 0)), 2) AS h_permiso_no_retrib,
                                            ROUND(SUM(If(dv.id_tipo_hora = 18, dv.horas, 0)), 2) AS h_huelga,
	                                        ROUND(SUM(If(dv.id_tipo_hora = 19, dv.horas, 0)), 2) AS h_sanciones,
                                            hv.observaciones,
		                                    hv.is_pdte_revisar,
		                                    ec.nombre_completo AS empleado_crea,
		                                    hv.fh_creacion_picaje,
		                                    em.nombre_completo AS empleado_mod,
		                                    hv.fh_mod
                                    FROM historico_picajes_versiones_old AS hv
                                    LEFT JOIN desglose_picaje_versiones_old AS dv ON dv.id_historico_picaje_versiones_old = hv.id_hist_picaje_versiones_old
                                    LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = hv.id_historico_contrato
                                    LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado 
                                    LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                                    LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                    LEFT JOIN subasuntos As s ON s.id_subasunto = hv.id_subasunto
                                    LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto
                                    LEFT JOIN empleados AS ec ON ec.cod_empleado = hv.id_empleado_creacion
                                    LEFT JOIN empleados AS em ON em.cod_empleado = hv.id_empleado_mod
                                    WHERE hv.id_hist_picaje = " & id_hist_picaje & "
                                    GROUP BY hv.id_hist_picaje_versiones_old
                                    UNION
                                    SELECT
                                            h.id_hist_picaje,
		                                    h.revision,
                                            h.f_picaje,
		                                    UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS empleado,
		                                    ct.centro_trabajo, 
		                                    CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                                 CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto, 
		                                    ROUND(SUM(If(d.id_tipo_hora = 1, d.horas, 0)), 2) As h_normales,
		                                    ROUND(SUM(if(d.id_tipo_hora = 2, d.horas, 0)), 2) AS h_extras,
		                                    ROUND(SUM(if(d.id_tipo_hora = 4, d.horas, 0)), 2) AS h_extras_mantenimiento,
		                                    ROUND(SUM(If(d.id_tipo_hora = 5, d.horas, 0)), 2) As h_extras_nocturnas,
                                            ROUND(SUM(If(d.id_tipo_hora = 17, d.horas, 0)), 2) AS h_extras_noct_mant,
		                                    ROUND(SUM(If(d.id_tipo_hora = 3, d.horas, 0)), 2) As h_festivos,
                                            ROUND(SUM(If(d.id_tipo_hora = 16, d.horas, 0)), 2) AS h_extras_fest_mantenimiento,
		                                    ROUND(SUM(if(d.id_tipo_hora = 6, d.horas, 0)), 2) AS h_nocturnas,
		                                    ROUND(SUM(If(d.id_tipo_hora = 7, d.horas, 0)), 2) As h_incapac_temporal,
		                                    ROUND(SUM(if(d.id_tipo_hora = 8, d.horas, 0)), 2) AS h_vacaciones,
		                                    ROUND(SUM(If(d.id_tipo_hora = 9, d.horas, 0)), 2) As h_desc_compensado,
		                                    ROUND(SUM(if(d.id_tipo_hora = 10, d.horas, 0)), 2) AS h_medico, 
		                                    ROUND(SUM(If(d.id_tipo_hora = 11, d.horas, 0)), 2) As h_alta_prev, 
		                                    ROUND(SUM(if(d.id_tipo_hora = 12, d.horas, 0)), 2) AS h_falta_injustificada,
		                                    ROUND(SUM(If(d.id_tipo_hora = 13, d.horas, 0)), 2) As h_sindicales, 
		                                    ROUND(SUM(if(d.id_tipo_hora = 14, d.horas, 0)), 2) AS h_permiso_retrib, 
		                                    ROUND(SUM(If(d.id_tipo_hora = 15, d.horas, 0)), 2) AS h_permiso_no_retrib,
                                            ROUND(SUM(If(d.id_tipo_hora = 18, d.horas, 0)), 2) AS h_huelga,
	                                        ROUND(SUM(If(d.id_tipo_hora = 19, d.horas, 0)), 2) AS h_sanciones,
                                            h.observaciones,
		                                    h.is_pdte_revisar,
		                                    ec.nombre_completo AS empleado_crea,
		                                    h.fh_creacion_picaje,
		                                    em.nombre_completo AS empleado_mod,
		                                    h.fh_mod
                                    FROM historico_picajes AS h
                                    LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = h.id_hist_picaje
                                    LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = h.id_historico_contrato
                                    LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado 
                                    LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                                    LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                    LEFT JOIN subasuntos As s ON s.id_subasunto = h.id_subasunto
                                    LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto
                                    LEFT JOIN empleados AS ec ON ec.cod_empleado = h.id_empleado_creacion
                                    LEFT JOIN empleados AS em ON em.cod_empleado = h.id_empleado_mod
                                    WHERE h.id_hist_picaje = " & id_hist_picaje & ") AS s
                                    ORDER BY s.revision DESC"

            ' The adapter is built from the connection string, so it uses its own connection. Fill
            ' opens that connection and closes it again, which is why closing cnn beforehand does
            ' not affect loading.
            Dim stringConnection As String = cnn.conectionString
            Dim da As New MySqlDataAdapter
            Dim bsource As New BindingSource()
            da = New MySqlDataAdapter(sql, stringConnection)

            Dim mcommand As New MySqlCommandBuilder(da)
            cnn.cerrarConexion()

            Dim t As New DataTable
            ' Invariant culture keeps the table's own comparisons and formatting independent of
            ' the machine's regional settings.
            t.Locale = CultureInfo.InvariantCulture
            da.Fill(t)
            bsource.DataSource = t
            grid_hist_cambios.DataSource = bsource
            ' The 31 headers correspond one to one with the 31 SELECT columns. Adding or
            ' reordering a query column without editing this array shifts every label. An extra
            ' query column makes heads(i - 1) go out of range, and that error ends up in the
            ' generic Catch block.
            Dim heads() As String = {"id_hist_picaje",
                                     "Rev",
                                     "Fecha",
                                     "Empleado",
                                    "Centro",
                                    "Asunto",
                                    "Normales",
                                    "Extras",
                                    "Extras Mant",
                                    "Extras Nocturnas",
                                    "Extras Nocturnas Mant",
                                    "Festivos",
                                    "Extras Festivas Mant",
                                    "Nocturnas",
                                    "Incapacidad Temporal",
                                    "Vacaciones",
                                    "Desc Compensado",
                                    "Médico",
                                    "Alta Previa",
                                    "Falta Injustificada",
                                    "Sindicales",
                                    "Permiso Retribuido",
                                    "Permiso No Retribuido",
                                    "Huelga",
                                    "Sanciones",
                                    "Observaciones",
                                     "Pdte.Rev",
                                     "Empleado Creación",
                                     "Fh Creación",
                                     "Empleado Modifica",
                                     "Fh Modificación"}
            ' i is the 1-based position of the current column and matches the header index plus
            ' one.
            Dim i As Integer = 1
            For Each col As DataGridViewColumn In grid_hist_cambios.Columns
                col.HeaderText = heads(i - 1)
                col.SortMode = DataGridViewColumnSortMode.Automatic

                ' The record id is only needed by the query, so it stays hidden.
                If i = 1 Then col.Visible = False
                If i = 2 Then col.Width = 30
                ' Positions 3, 27, 29 and 31 are the date, the pending-review flag and the two
                ' timestamps.
                If i = 3 Or i = 29 Or i = 31 Or i = 27 Then col.Width = 75
                ' Positions 4, 28 and 30 hold the employee name, the creator and the last
                ' modifier.
                If i = 4 Or i = 28 Or i = 30 Then col.Width = 250
                If i = 5 Then col.Width = 100
                If i = 6 Then col.Width = 85
                ' Positions 7 to 25 are the 19 hour totals. Right alignment lines up their
                ' two-decimal values.
                If i >= 7 And i <= 25 Then
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.Width = 80
                End If
                ' Position 26 is the free-text observations column, so it gets the widest setting.
                If i = 26 Then col.Width = 300

                i = i + 1
            Next

            ' The header font is set to 7 points bold, keeping the long labels such as Extras
            ' Nocturnas Mant readable within the 80-pixel hour columns.
            grid_hist_cambios.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_hist_cambios.ColumnHeadersDefaultCellStyle.Font = New Drawing.Font(grid_hist_cambios.Font.FontFamily, 7, FontStyle.Bold)
        Catch ex As MySqlException
            ' MySQL errors also pass the server error number to the message builder.
            MsgBox(err.getError(,, "MySqlException", ex.Message, "Picajes Modificados", , , ex.Number), vbCritical)
        Catch ex As Exception
            ' Any other failure is reported here, including a header array that is shorter than
            ' the column count.
            MsgBox(err.getError(,, "Exception", ex.Message, "Picajes Modificados"), vbCritical)
        End Try
    End Sub

    ''' <summary>
    ''' Asc of the typed character is compared with the numeric value of Keys.Enter, 13. That is the
    ''' carriage-return code the Enter key produces in KeyPress.
    ''' </summary>
    Private Sub HistoricoCambiosPicaje_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        ' Marking Enter handled stops any further processing of that keystroke.
        If (Asc(e.KeyChar) = Keys.Enter) Then
            e.Handled = True
        End If
    End Sub
#End Region
End Class
