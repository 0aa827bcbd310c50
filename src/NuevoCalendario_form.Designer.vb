<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class NuevoCalendario_form
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim r_horas_convenio As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim r_horas_convenio1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim r_horas_convenio2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NuevoCalendario_form))
        Me.new_calendario = New CustomControls.MonthCalendar()
        Me.lista_centros = New System.Windows.Forms.ListBox()
        Me.centro = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.grid_horas_convenio = New System.Windows.Forms.DataGridView()
        Me.tipo_dia = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.tipo_hora = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.hora_max = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.hora_min = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.f_ini = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.f_fin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lista_calendarios = New System.Windows.Forms.ListBox()
        Me.clonar = New System.Windows.Forms.Button()
        Me.cancel_calendario = New System.Windows.Forms.Button()
        Me.guardar_calendario = New System.Windows.Forms.Button()
        Me.BackgroundWorkerCargarCal = New System.ComponentModel.BackgroundWorker()
        Me.ayuda = New System.Windows.Forms.LinkLabel()
        CType(Me.grid_horas_convenio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'new_calendario
        '
        Me.new_calendario.CalendarDimensions = New System.Drawing.Size(4, 3)
        Me.new_calendario.ColorTable.Border = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(217, Byte), Integer))
        Me.new_calendario.ColorTable.DayActiveGradientBegin = System.Drawing.Color.SeaShell
        Me.new_calendario.ColorTable.DayActiveText = System.Drawing.Color.SteelBlue
        Me.new_calendario.ColorTable.DayActiveTodayCircleBorder = System.Drawing.Color.White
        Me.new_calendario.ColorTable.DaySelectedText = System.Drawing.Color.SteelBlue
        Me.new_calendario.ColorTable.DayText = System.Drawing.Color.DimGray
        Me.new_calendario.ColorTable.DayTextBold = System.Drawing.Color.Red
        Me.new_calendario.ColorTable.DayTodayCircleBorder = System.Drawing.Color.Transparent
        Me.new_calendario.HeaderFont = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.new_calendario.Location = New System.Drawing.Point(10, 23)
        Me.new_calendario.Name = "new_calendario"
        Me.new_calendario.SelectionMode = CustomControls.MonthCalendarSelectionMode.Manual
        Me.new_calendario.ShowFooter = False
        Me.new_calendario.ShowWeekHeader = False
        Me.new_calendario.TabIndex = 62
        '
        'lista_centros
        '
        Me.lista_centros.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lista_centros.FormattingEnabled = True
        Me.lista_centros.ItemHeight = 15
        Me.lista_centros.Location = New System.Drawing.Point(63, 459)
        Me.lista_centros.Name = "lista_centros"
        Me.lista_centros.Size = New System.Drawing.Size(278, 139)
        Me.lista_centros.TabIndex = 65
        '
        'centro
        '
        Me.centro.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.centro.Location = New System.Drawing.Point(63, 437)
        Me.centro.Name = "centro"
        Me.centro.Size = New System.Drawing.Size(278, 21)
        Me.centro.TabIndex = 64
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(15, 425)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(43, 15)
        Me.Label23.TabIndex = 66
        Me.Label23.Text = "Centro"
        '
        'grid_horas_convenio
        '
        r_horas_convenio.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        r_horas_convenio.BackColor = System.Drawing.SystemColors.Control
        r_horas_convenio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        r_horas_convenio.ForeColor = System.Drawing.SystemColors.WindowText
        r_horas_convenio.SelectionBackColor = System.Drawing.SystemColors.Highlight
        r_horas_convenio.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        r_horas_convenio.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grid_horas_convenio.ColumnHeadersDefaultCellStyle = r_horas_convenio
        Me.grid_horas_convenio.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_horas_convenio.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.tipo_dia, Me.tipo_hora, Me.hora_max, Me.hora_min, Me.f_ini, Me.f_fin})
        r_horas_convenio1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        r_horas_convenio1.BackColor = System.Drawing.SystemColors.Window
        r_horas_convenio1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        r_horas_convenio1.ForeColor = System.Drawing.SystemColors.ControlText
        r_horas_convenio1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        r_horas_convenio1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        r_horas_convenio1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grid_horas_convenio.DefaultCellStyle = r_horas_convenio1
        Me.grid_horas_convenio.Location = New System.Drawing.Point(10, 473)
        Me.grid_horas_convenio.Name = "grid_horas_convenio"
        r_horas_convenio2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        r_horas_convenio2.BackColor = System.Drawing.SystemColors.Control
        r_horas_convenio2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        r_horas_convenio2.ForeColor = System.Drawing.SystemColors.WindowText
        r_horas_convenio2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        r_horas_convenio2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        r_horas_convenio2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grid_horas_convenio.RowHeadersDefaultCellStyle = r_horas_convenio2
        Me.grid_horas_convenio.Size = New System.Drawing.Size(718, 157)
        Me.grid_horas_convenio.TabIndex = 67
        '
        'tipo_dia
        '
        Me.tipo_dia.HeaderText = "Tipo Día"
        Me.tipo_dia.Name = "tipo_dia"
        '
        'tipo_hora
        '
        Me.tipo_hora.HeaderText = "Tipo Hora"
        Me.tipo_hora.Name = "tipo_hora"
        Me.tipo_hora.Width = 150
        '
        'hora_max
        '
        Me.hora_max.HeaderText = "Max Horas"
        Me.hora_max.Name = "hora_max"
        '
        'hora_min
        '
        Me.hora_min.HeaderText = "Min Horas"
        Me.hora_min.Name = "hora_min"
        '
        'f_ini
        '
        Me.f_ini.HeaderText = "Fecha Inicio"
        Me.f_ini.Name = "f_ini"
        Me.f_ini.Width = 112
        '
        'f_fin
        '
        Me.f_fin.HeaderText = "Fecha Fin"
        Me.f_fin.Name = "f_fin"
        Me.f_fin.Width = 112
        '
        'lista_calendarios
        '
        Me.lista_calendarios.FormattingEnabled = True
        Me.lista_calendarios.Location = New System.Drawing.Point(636, 23)
        Me.lista_calendarios.Name = "lista_calendarios"
        Me.lista_calendarios.Size = New System.Drawing.Size(320, 407)
        Me.lista_calendarios.TabIndex = 72
        '
        'clonar
        '
        Me.clonar.Image = My.Resources.Resources.copiar
        Me.clonar.Location = New System.Drawing.Point(924, 432)
        Me.clonar.Name = "clonar"
        Me.clonar.Size = New System.Drawing.Size(32, 32)
        Me.clonar.TabIndex = 71
        Me.clonar.UseVisualStyleBackColor = True
        '
        'cancel_calendario
        '
        Me.cancel_calendario.Image = My.Resources.Resources.cancel
        Me.cancel_calendario.Location = New System.Drawing.Point(853, 515)
        Me.cancel_calendario.Name = "cancel_calendario"
        Me.cancel_calendario.Size = New System.Drawing.Size(51, 35)
        Me.cancel_calendario.TabIndex = 69
        Me.cancel_calendario.UseVisualStyleBackColor = True
        '
        'guardar_calendario
        '
        Me.guardar_calendario.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.guardar_calendario.Image = My.Resources.Resources.save
        Me.guardar_calendario.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.guardar_calendario.Location = New System.Drawing.Point(767, 515)
        Me.guardar_calendario.Name = "guardar_calendario"
        Me.guardar_calendario.Size = New System.Drawing.Size(76, 35)
        Me.guardar_calendario.TabIndex = 68
        Me.guardar_calendario.Text = "(F12)"
        Me.guardar_calendario.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.guardar_calendario.UseVisualStyleBackColor = True
        '
        'BackgroundWorkerCargarCal
        '
        '
        'ayuda
        '
        Me.ayuda.AutoSize = True
        Me.ayuda.Location = New System.Drawing.Point(906, 2)
        Me.ayuda.Name = "ayuda"
        Me.ayuda.Size = New System.Drawing.Size(58, 13)
        Me.ayuda.TabIndex = 98
        Me.ayuda.TabStop = True
        Me.ayuda.Text = "Ayuda (F1)"
        '
        'NuevoCalendario_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(966, 638)
        Me.Controls.Add(Me.ayuda)
        Me.Controls.Add(Me.lista_calendarios)
        Me.Controls.Add(Me.clonar)
        Me.Controls.Add(Me.cancel_calendario)
        Me.Controls.Add(Me.guardar_calendario)
        Me.Controls.Add(Me.grid_horas_convenio)
        Me.Controls.Add(Me.lista_centros)
        Me.Controls.Add(Me.centro)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.new_calendario)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "NuevoCalendario_form"
        Me.Text = "Calendario"
        CType(Me.grid_horas_convenio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents new_calendario As CustomControls.MonthCalendar
    Friend WithEvents lista_centros As ListBox
    Friend WithEvents centro As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents grid_horas_convenio As DataGridView
    Friend WithEvents cancel_calendario As Button
    Friend WithEvents guardar_calendario As Button
    Friend WithEvents clonar As Button
    Friend WithEvents lista_calendarios As ListBox
    Friend WithEvents tipo_dia As DataGridViewComboBoxColumn
    Friend WithEvents tipo_hora As DataGridViewComboBoxColumn
    Friend WithEvents hora_max As DataGridViewTextBoxColumn
    Friend WithEvents hora_min As DataGridViewTextBoxColumn
    Friend WithEvents f_ini As DataGridViewTextBoxColumn
    Friend WithEvents f_fin As DataGridViewTextBoxColumn
    Friend WithEvents BackgroundWorkerCargarCal As System.ComponentModel.BackgroundWorker
    Friend WithEvents ayuda As LinkLabel
End Class
