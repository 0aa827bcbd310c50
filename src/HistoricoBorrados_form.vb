' Shows a grid that merges rows from two history tables: whole time punches from
' historico_picajes_borrados and old punch versions from historico_picajes_versiones_old_borradas.
' Only rows that belong to one company, set in _id_empresa, are shown. The Load handler runs one
' query, fills a DataTable through a MySqlDataAdapter, binds it, and then labels, sizes and aligns
' the columns by their position. CellFormatting reads the hidden last column, which the query sets
' to 1 only for rows from the first table, and bolds those rows with one cached font. KeyPress
' swallows the Enter key.
Imports MySqlConnector
Imports System.Deployment.Application
Imports System.Globalization


Public Class HistoricoBorrados_form
    Public id_empleado As Integer
    Public _id_empresa As String
    ''' <summary>
    ''' Builds the message text that the Load handler's two Catch blocks show.
    ''' </summary>
    Dim err As New ControlErrores
    ''' <summary>
    ''' Stays Nothing until the first cell of a row with pintada = 1 is formatted, and is then
    ''' reused for every later bold cell.
    ''' </summary>
    Dim negrita As Font

    ''' <summary>
    ''' Fixes the window and grid size, centers the form, runs the history query and binds the
    ''' result. Column setup depends on the exact order of the query's 33 output columns.
    ''' </summary>
    Private Sub HistoricoBorrados_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim cn As New Tools
        Dim SQL As String, connStr As String
        Me.Size = New Size(1240, 780)
        Me.MaximizeBox = False
        grid_borrados.Width = 1222
        grid_borrados.Height = 739

        cn.CenterForm(Me, Me.ParentForm)

        Me.BringToFront()
        ' Clearing the binding first means the grid's columns come only from the table bound
        ' below.
        grid_borrados.DataSource = Nothing
        grid_borrados.Refresh()

        Try

            Dim con As New BBDD

            ' The connection is opened only if it is not already open. The adapter does not use
            ' this object, only its connection string, so closing it below does not affect Fill.
            If Not con.isOpen Then
                con.abrirConexion()
            End If

            ' The inner UNION reads each table and groups the result by id_hist_picaje. It pivots
            ' the breakdown rows into one rounded sum per id_tipo_hora. For example, breakdown
            ' rows (1, 6.5) and (2, 1.25) give h_normales 6.5, h_extras 1.25 and 0 in every other
            ' hour column. The asunto column is the subject plus a dash, siglas_prev, subasunto
            ' (only if it is nonzero) and siglas_post. The first half fills in the deleting
            ' employee and time and sets pintada to 1. The second half sets those fields to null
            ' and pintada to 0. Sorting by id_hist_picaje keeps the rows of one punch together.
            SQL = "SELECT	
	                                s.revision,
	                                s.f_picaje,
	                                s.empleado,
	                                s.centro_trabajo, 
	                                s.asunto,
	                                s.h_normales,
	                                s.h_extras,
	                                s.h_extras_mantenimiento,
	                                s.h_extras_nocturnas,
                                    s.h_extras_noct_mantenimiento,
	                                s.h_festivos,
                                    s.h_extras_fest_mantenimiento,
	                                s.h_nocturnas,
	                                s.h_incapac_temporal,
	                                s.h_vacaciones,
	                                s.h_desc_compensado,
	                                s.h_medico, 
	                                s.h_alta_prev, 
	                                s.h_falta_injustificada,
	                                s.h_sindicales, 
	                                s.h_permiso_retrib, 
	                                s.h_permiso_no_retrib,
                                    s.h_huelga,
                                    s.h_sanciones,
	                                s.observaciones,
	                                s.is_pdte_revisar,
	                                s.empleado_crea,
	                                s.fh_creacion_picaje,
	                                s.empleado_mod,
	                                s.fh_mod,
	                                s.nombre_completo,
	                                s.fh_borrado,
		                            s.pintada
                                FROM
                                (SELECT
	                                hb.id_hist_picaje,
	                                hb.revision,
	                                hb.f_picaje,
	                                UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS empleado,
	                                ct.centro_trabajo, 
	                                CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                        CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto,
	                                ROUND(SUM(If(db.id_tipo_hora = 1, db.horas, 0)), 2) As h_normales,
	                                ROUND(SUM(if(db.id_tipo_hora = 2, db.horas, 0)), 2) AS h_extras,
	                                ROUND(SUM(if(db.id_tipo_hora = 4, db.horas, 0)), 2) AS h_extras_mantenimiento,
	                                ROUND(SUM(If(db.id_tipo_hora = 5, db.horas, 0)), 2) As h_extras_nocturnas,
                                    ROUND(SUM(If(db.id_tipo_hora = 17, db.horas, 0)), 2) AS h_extras_noct_mantenimiento,
	                                ROUND(SUM(If(db.id_tipo_hora = 3, db.horas, 0)), 2) As h_festivos,
                                    ROUND(SUM(If(db.id_tipo_hora = 16, db.horas, 0)), 2) AS h_extras_fest_mantenimiento,
	                                ROUND(SUM(if(db.id_tipo_hora = 6, db.horas, 0)), 2) AS h_nocturnas,
	                                ROUND(SUM(If(db.id_tipo_hora = 7, db.horas, 0)), 2) As h_incapac_temporal,
	                                ROUND(SUM(if(db.id_tipo_hora = 8, db.horas, 0)), 2) AS h_vacaciones,
	                                ROUND(SUM(If(db.id_tipo_hora = 9, db.horas, 0)), 2) As h_desc_compensado,
	                                ROUND(SUM(if(db.id_tipo_hora = 10, db.horas, 0)), 2) AS h_medico, 
	                                ROUND(SUM(If(db.id_tipo_hora = 11, db.horas, 0)), 2) As h_alta_prev, 
	                                ROUND(SUM(if(db.id_tipo_hora = 12, db.horas, 0)), 2) AS h_falta_injustificada,
	                                ROUND(SUM(If(db.id_tipo_hora = 13, db.horas, 0)), 2) As h_sindicales, 
	                                ROUND(SUM(if(db.id_tipo_hora = 14, db.horas, 0)), 2) AS h_permiso_retrib, 
	                                ROUND(SUM(If(db.id_tipo_hora = 15, db.horas, 0)), 2) AS h_permiso_no_retrib,
	                                ROUND(SUM(If(db.id_tipo_hora = 18, db.horas, 0)), 2) AS h_huelga,
	                                ROUND(SUM(If(db.id_tipo_hora = 19, db.horas, 0)), 2) AS h_sanciones,
	                                hb.observaciones,
	                                hb.is_pdte_revisar,
	                                ec.nombre_completo AS empleado_crea,
	                                hb.fh_creacion_picaje,
	                                em.nombre_completo AS empleado_mod,
	                                hb.fh_mod,
	                                eb.nombre_completo,
	                                hb.fh_borrado,
		                                1 As pintada
                                FROM historico_picajes_borrados AS hb
                                LEFT JOIN desglose_picaje_borrado AS db ON db.id_historico_picaje = hb.id_hist_picaje
                                LEFT JOIN historico_contratos AS hc On hc.id_historico_contrato = hb.id_historico_contrato 
                                LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado
                                LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                LEFT JOIN subasuntos As s ON s.id_subasunto = hb.id_subasunto
                                LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto
                                LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                                LEFT JOIN empleados AS ec ON ec.cod_empleado = hb.id_empleado_creacion
                                LEFT JOIN empleados AS em ON em.cod_empleado = hb.id_empleado_mod
                                LEFT JOIN empleados AS eb ON eb.cod_empleado = hb.id_empleado_borra
                                LEFT JOIN (
                                                    SELECT 
                                                        e2.id_empresa_padre,
                                                        IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                                    FROM empresas AS e2
                                                    WHERE e2.id_empresa_padre = @id_empresa
                                                    GROUP BY e2.id_empresa_padre
                                                ) AS emp ON emp.id_empresa_padre = @id_empresa
                                WHERE (dlg.id_empresa = @id_empresa OR FIND_IN_SET(dlg.id_empresa, emp.ids_empresa) > 0 OR dlg.id_empresa IS NULL)  GROUP BY hb.id_hist_picaje
                                UNION
                                SELECT
	                                hvb.id_hist_picaje,
	                                hvb.revision,
	                                hvb.f_picaje,
	                                UPPER(CONCAT(e.apellidos, ', ', e.nombre)) AS empleado,
	                                ct.centro_trabajo, 
	                                CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                         CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 1, dvb.horas, 0)), 2) As h_normales,
	                                ROUND(SUM(if(dvb.id_tipo_hora = 2, dvb.horas, 0)), 2) AS h_extras,
	                                ROUND(SUM(if(dvb.id_tipo_hora = 4, dvb.horas, 0)), 2) AS h_extras_mantenimiento,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 5, dvb.horas, 0)), 2) As h_extras_nocturnas,
                                    ROUND(SUM(If(dvb.id_tipo_hora = 17, dvb.horas, 0)), 2) AS h_extras_noct_mantenimiento,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 3, dvb.horas, 0)), 2) As h_festivos,
                                    ROUND(SUM(If(dvb.id_tipo_hora = 16, dvb.horas, 0)), 2) AS h_extras_fest_mantenimiento,
	                                ROUND(SUM(if(dvb.id_tipo_hora = 6, dvb.horas, 0)), 2) AS h_nocturnas,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 7, dvb.horas, 0)), 2) As h_incapac_temporal,
	                                ROUND(SUM(if(dvb.id_tipo_hora = 8, dvb.horas, 0)), 2) AS h_vacaciones,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 9, dvb.horas, 0)), 2) As h_desc_compensado,
	                                ROUND(SUM(if(dvb.id_tipo_hora = 10, dvb.horas, 0)), 2) AS h_medico, 
	                                ROUND(SUM(If(dvb.id_tipo_hora = 11, dvb.horas, 0)), 2) As h_alta_prev, 
	                                ROUND(SUM(if(dvb.id_tipo_hora = 12, dvb.horas, 0)), 2) AS h_falta_injustificada,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 13, dvb.horas, 0)), 2) As h_sindicales, 
	                                ROUND(SUM(if(dvb.id_tipo_hora = 14, dvb.horas, 0)), 2) AS h_permiso_retrib, 
	                                ROUND(SUM(If(dvb.id_tipo_hora = 15, dvb.horas, 0)), 2) AS h_permiso_no_retrib,
                                    ROUND(SUM(If(dvb.id_tipo_hora = 18, dvb.horas, 0)), 2) AS h_huelga,
	                                ROUND(SUM(If(dvb.id_tipo_hora = 19, dvb.horas, 0)), 2) AS h_sanciones,
	                                hvb.observaciones,
	                                hvb.is_pdte_revisar,
	                                ec.nombre_completo AS empleado_crea,
	                                hvb.fh_creacion_picaje,
	                                em.nombre_completo AS empleado_mod,
	                                hvb.fh_mod,
	                                null AS nombre_completo,
	                                null AS fh_borrado,
		                                0 As pintada
                                FROM historico_picajes_versiones_old_borradas AS hvb
                                LEFT JOIN historico_contratos AS hc On hc.id_historico_contrato = hvb.id_historico_contrato 
                                LEFT JOIN desglose_picaje_versiones_old_borradas AS dvb ON dvb.id_historico_picaje_versiones_old = hvb.id_hist_picaje_versiones_old
                                LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado
                                LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                                LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                LEFT JOIN subasuntos As s ON s.id_subasunto = hvb.id_subasunto
                                LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto
                                LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = a.id_delegacion_libro_asuntos
                                LEFT JOIN empleados AS ec ON ec.cod_empleado = hvb.id_empleado_creacion
                                LEFT JOIN empleados AS em ON em.cod_empleado = hvb.id_empleado_mod
                                LEFT JOIN (
                                                SELECT 
                                                    e2.id_empresa_padre,
                                                    IFNULL(GROUP_CONCAT(e2.id_empresa), 0) AS ids_empresa
                                                FROM empresas AS e2
                                                WHERE e2.id_empresa_padre = @id_empresa
                                                GROUP BY e2.id_empresa_padre
                                            ) AS emp ON emp.id_empresa_padre = @id_empresa
                                WHERE (dlg.id_empresa = @id_empresa OR FIND_IN_SET(dlg.id_empresa, emp.ids_empresa) > 0 OR dlg.id_empresa IS NULL) GROUP BY hvb.id_hist_picaje) AS s
                                ORDER BY s.id_hist_picaje, s.f_picaje"

            connStr = con.conectionString
            Dim sqlAdapter As New MySqlDataAdapter()
            Dim bSource As New BindingSource()
            ' Fill opens and closes its own connection built from connStr, so the query does not
            ' need the BBDD connection to stay open.
            sqlAdapter = New MySqlDataAdapter(SQL, connStr)
            ' The same value feeds all four @id_empresa uses. In the emp subquery, GROUP_CONCAT
            ' lists the child company ids of this company as a comma-separated list, and
            ' FIND_IN_SET matches a delegation's company against it. If there are no children, the
            ' subquery returns no row, so emp.ids_empresa is NULL. FIND_IN_SET then matches
            ' nothing, which leaves only a direct match or a NULL delegation.
            sqlAdapter.SelectCommand.Parameters.AddWithValue("@id_empresa", _id_empresa)
            Dim sqlBuilder As MySqlCommandBuilder = New MySqlCommandBuilder(sqlAdapter)
            con.cerrarConexion()

            Dim dTable As New DataTable()
            ' Table comparisons and sorting use the invariant culture instead of the machine's
            ' culture.
            dTable.Locale = CultureInfo.InvariantCulture
            sqlAdapter.Fill(dTable)
            bSource.DataSource = dTable
            grid_borrados.DataSource = bSource
            ' The headers map by position onto the 33 outer SELECT columns, from revision to
            ' pintada. If a column is added to the query without a header here, the loop throws
            ' IndexOutOfRangeException, and the general Exception handler reports it.
            Dim ColumnHeadersHead() As String = {"Rev", "Fecha", "Empleado", "Centro", "Asunto", "Normales", "Extras", "Extras Mant", "Extras Nocturnas",
                                                   "Extras Nocturnas Mant", "Festivos", "Extras Festivas Mant", "Nocturnas", "Incapacidad Temporal",
                                                   "Vacaciones", "Desc Compensado", "Médico", "Alta Previa", "Falta Injustificada", "Sindicales", "Permiso Retribuido",
                                                   "Permiso No Retribuido", "Huelga", "Sanciones", "Observaciones", "Pdte.Rev", "Empleado Creación",
                                                   "Fh Creación", "Empleado Modifica", "Fh Modificación", "Empleado Borra", "Fh Borrado", "pintada"}

            Dim columnIndex = 0

            ' Assumes the grid generated its columns from the DataTable in query order, so
            ' columnIndex equals the query column position.
            For Each column As DataGridViewColumn In grid_borrados.Columns
                column.HeaderText = ColumnHeadersHead(columnIndex)
                column.SortMode = DataGridViewColumnSortMode.Automatic

                ' The last column, index 32 (pintada), is tested first, so it is hidden before any
                ' width rule applies. CellFormatting still reads its value.
                If columnIndex = grid_borrados.Columns.Count - 1 Then
                    column.Visible = False
                ElseIf columnIndex = 0 Then
                    column.Width = 30
                ElseIf columnIndex = 1 Or columnIndex = 27 Or columnIndex = 29 Or columnIndex = 25 Or columnIndex = 31 Then
                    column.Width = 75
                ElseIf columnIndex = 2 Or columnIndex = 26 Or columnIndex = 28 Or columnIndex = 30 Then
                    column.Width = 250
                ElseIf columnIndex = 3 Then
                    column.Width = 100
                ElseIf columnIndex = 4 Then
                    column.Width = 85
                ElseIf columnIndex >= 5 And columnIndex <= 23 Then
                    column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    column.Width = 80
                ElseIf columnIndex = 24 Then
                    column.Width = 300
                End If
                columnIndex += 1

            Next

            grid_borrados.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter


            ' The header font uses the grid's own font family at 7 points, bold.
            grid_borrados.ColumnHeadersDefaultCellStyle.Font = New Font(grid_borrados.Font.FontFamily, 7, FontStyle.Bold)
        Catch ex As MySqlException
            ' Passes the server error number to the message builder. The general handler below
            ' passes 0 because it has no number to give.
            MsgBox(err.getError(, , "MySqlException", ex.Message, "Picajes Borrados", , , ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(, , "Exception", ex.Message, "Picajes Borrados", , , 0), MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' Runs for each cell as it is painted. It bolds every cell of a row whose hidden column 32
    ''' holds 1, which the query gives only to rows from historico_picajes_borrados.
    ''' </summary>
    Private Sub grid_borrados_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grid_borrados.CellFormatting
        Try
            ' The value is compared as text, so it matches whatever integer type the provider
            ' returns for the literal 1. Rows from the other table hold 0 and keep the normal
            ' font.
            If grid_borrados.Rows(e.RowIndex).Cells(32).Value.ToString = "1" Then
                ' One bold font for every cell: a new Font per painted cell is left to the finalizer,
                ' which under Mono frees fonts while the windows of other threads draw (native crash).
                If negrita Is Nothing Then negrita = New Font(grid_borrados.Font, FontStyle.Bold)
                e.CellStyle.Font = negrita
            End If
        Catch ex As Exception
            ' A failure here shows a message box for each cell that fails, because the handler
            ' runs once per painted cell.
            MessageBox.Show(ex.Message, "vb.net", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Marking Enter handled stops the key from being processed further on this form.
    ''' </summary>
    Private Sub HistoricoBorrados_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Enter arrives as the carriage-return character, code 13. Keys.Enter also has the value
        ' 13, so comparing a character code with a key value still detects it.
        If (Asc(e.KeyChar) = Keys.Enter) Then
            e.Handled = True
        End If
    End Sub
End Class
