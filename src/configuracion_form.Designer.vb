<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class configuracion_form
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(configuracion_form))
        Me.grid_alertas = New System.Windows.Forms.DataGridView()
        Me.id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Alerta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cnf_actual = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cnf_nueva = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.cod_alerta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.id_cnf_actual = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.guardar_conf = New System.Windows.Forms.Button()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ayuda = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.empresa_combo = New System.Windows.Forms.ComboBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.buscador = New System.Windows.Forms.TextBox()
        Me.asuntos_mtto = New System.Windows.Forms.DataGridView()
        Me.mtto = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.asunto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.estado = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.nombre_asunto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.id_asunto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ir_calendarios = New System.Windows.Forms.Button()
        CType(Me.grid_alertas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.asuntos_mtto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grid_alertas
        '
        Me.grid_alertas.AllowUserToAddRows = False
        Me.grid_alertas.AllowUserToDeleteRows = False
        Me.grid_alertas.AllowUserToOrderColumns = True
        Me.grid_alertas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_alertas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.id, Me.Alerta, Me.cnf_actual, Me.cnf_nueva, Me.cod_alerta, Me.id_cnf_actual})
        Me.grid_alertas.Location = New System.Drawing.Point(8, 56)
        Me.grid_alertas.Name = "grid_alertas"
        Me.grid_alertas.Size = New System.Drawing.Size(726, 264)
        Me.grid_alertas.TabIndex = 0
        '
        'id
        '
        Me.id.DataPropertyName = "id"
        Me.id.HeaderText = "id"
        Me.id.Name = "id"
        Me.id.Visible = False
        '
        'Alerta
        '
        Me.Alerta.DataPropertyName = "alerta"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.Alerta.DefaultCellStyle = DataGridViewCellStyle18
        Me.Alerta.HeaderText = "Alerta"
        Me.Alerta.Name = "Alerta"
        Me.Alerta.Width = 350
        '
        'cnf_actual
        '
        Me.cnf_actual.DataPropertyName = "cnf_actual"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.cnf_actual.DefaultCellStyle = DataGridViewCellStyle19
        Me.cnf_actual.HeaderText = "Cnf. Actual"
        Me.cnf_actual.Name = "cnf_actual"
        Me.cnf_actual.Width = 165
        '
        'cnf_nueva
        '
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.cnf_nueva.DefaultCellStyle = DataGridViewCellStyle20
        Me.cnf_nueva.HeaderText = "Cnf. Nueva"
        Me.cnf_nueva.Name = "cnf_nueva"
        Me.cnf_nueva.Width = 165
        '
        'cod_alerta
        '
        Me.cod_alerta.DataPropertyName = "cod_alerta"
        Me.cod_alerta.HeaderText = "cod_alerta"
        Me.cod_alerta.Name = "cod_alerta"
        Me.cod_alerta.Visible = False
        '
        'id_cnf_actual
        '
        Me.id_cnf_actual.DataPropertyName = "id_cnf_actual"
        Me.id_cnf_actual.HeaderText = "id_cnf_actual"
        Me.id_cnf_actual.Name = "id_cnf_actual"
        Me.id_cnf_actual.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(294, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Configuración"
        '
        'guardar_conf
        '
        Me.guardar_conf.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.guardar_conf.Image = My.Resources.Resources.save
        Me.guardar_conf.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.guardar_conf.Location = New System.Drawing.Point(327, 334)
        Me.guardar_conf.Name = "guardar_conf"
        Me.guardar_conf.Size = New System.Drawing.Size(73, 33)
        Me.guardar_conf.TabIndex = 2
        Me.guardar_conf.Text = "(F12)"
        Me.guardar_conf.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.guardar_conf.UseVisualStyleBackColor = True
        '
        'BackgroundWorker1
        '
        '
        'ayuda
        '
        Me.ayuda.AutoSize = True
        Me.ayuda.Location = New System.Drawing.Point(662, 14)
        Me.ayuda.Name = "ayuda"
        Me.ayuda.Size = New System.Drawing.Size(58, 13)
        Me.ayuda.TabIndex = 6
        Me.ayuda.TabStop = True
        Me.ayuda.Text = "Ayuda (F1)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Empresa"
        '
        'empresa_combo
        '
        Me.empresa_combo.FormattingEnabled = True
        Me.empresa_combo.Location = New System.Drawing.Point(84, 17)
        Me.empresa_combo.Name = "empresa_combo"
        Me.empresa_combo.Size = New System.Drawing.Size(154, 21)
        Me.empresa_combo.TabIndex = 8
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(1, 32)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(747, 422)
        Me.TabControl1.TabIndex = 9
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage1.Controls.Add(Me.ir_calendarios)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.empresa_combo)
        Me.TabPage1.Controls.Add(Me.grid_alertas)
        Me.TabPage1.Controls.Add(Me.guardar_conf)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(739, 396)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Generales"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.buscador)
        Me.TabPage2.Controls.Add(Me.asuntos_mtto)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(739, 396)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Asuntos Mtto"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(498, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Buscar"
        '
        'buscador
        '
        Me.buscador.Location = New System.Drawing.Point(543, 7)
        Me.buscador.Name = "buscador"
        Me.buscador.Size = New System.Drawing.Size(172, 20)
        Me.buscador.TabIndex = 1
        '
        'asuntos_mtto
        '
        Me.asuntos_mtto.AllowUserToAddRows = False
        Me.asuntos_mtto.AllowUserToDeleteRows = False
        Me.asuntos_mtto.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.asuntos_mtto.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.mtto, Me.asunto, Me.estado, Me.nombre_asunto, Me.id_asunto})
        Me.asuntos_mtto.Location = New System.Drawing.Point(0, 41)
        Me.asuntos_mtto.Name = "asuntos_mtto"
        Me.asuntos_mtto.Size = New System.Drawing.Size(739, 355)
        Me.asuntos_mtto.TabIndex = 0
        '
        'mtto
        '
        Me.mtto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.mtto.HeaderText = "Mtto"
        Me.mtto.Name = "mtto"
        Me.mtto.Width = 50
        '
        'asunto
        '
        Me.asunto.HeaderText = "Asunto"
        Me.asunto.Name = "asunto"
        Me.asunto.ReadOnly = True
        Me.asunto.Width = 150
        '
        'estado
        '
        Me.estado.HeaderText = "Estado"
        Me.estado.Name = "estado"
        Me.estado.ReadOnly = True
        Me.estado.Width = 150
        '
        'nombre_asunto
        '
        Me.nombre_asunto.HeaderText = "Nombre Asunto"
        Me.nombre_asunto.Name = "nombre_asunto"
        Me.nombre_asunto.ReadOnly = True
        Me.nombre_asunto.Width = 325
        '
        'id_asunto
        '
        Me.id_asunto.HeaderText = "id_asunto"
        Me.id_asunto.Name = "id_asunto"
        Me.id_asunto.Visible = False
        '
        'ir_calendarios
        '
        Me.ir_calendarios.Image = My.Resources.Resources.new_calendar
        Me.ir_calendarios.Location = New System.Drawing.Point(696, 9)
        Me.ir_calendarios.Name = "ir_calendarios"
        Me.ir_calendarios.Size = New System.Drawing.Size(34, 35)
        Me.ir_calendarios.TabIndex = 63
        Me.ir_calendarios.UseVisualStyleBackColor = True
        '
        'configuracion_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(747, 452)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ayuda)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "configuracion_form"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Configuracion"
        CType(Me.grid_alertas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.asuntos_mtto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grid_alertas As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents guardar_conf As Button
    Friend WithEvents id As DataGridViewTextBoxColumn
    Friend WithEvents Alerta As DataGridViewTextBoxColumn
    Friend WithEvents cnf_actual As DataGridViewTextBoxColumn
    Friend WithEvents cnf_nueva As DataGridViewComboBoxColumn
    Friend WithEvents cod_alerta As DataGridViewTextBoxColumn
    Friend WithEvents id_cnf_actual As DataGridViewTextBoxColumn
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ayuda As LinkLabel
    Friend WithEvents Label2 As Label
    Friend WithEvents empresa_combo As ComboBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents asuntos_mtto As DataGridView
    Friend WithEvents Label3 As Label
    Friend WithEvents buscador As TextBox
    Friend WithEvents mtto As DataGridViewCheckBoxColumn
    Friend WithEvents asunto As DataGridViewTextBoxColumn
    Friend WithEvents estado As DataGridViewTextBoxColumn
    Friend WithEvents nombre_asunto As DataGridViewTextBoxColumn
    Friend WithEvents id_asunto As DataGridViewTextBoxColumn
    Friend WithEvents ir_calendarios As Button
End Class
