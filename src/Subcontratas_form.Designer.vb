Partial Class Subcontratas_form
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Subcontratas_form))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage_subcontratas = New System.Windows.Forms.TabPage()
        Me.tb_HorasPrevistas = New System.Windows.Forms.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.DateTimePicker6 = New System.Windows.Forms.DateTimePicker()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.cb_Solvirel = New System.Windows.Forms.ComboBox()
        Me.Lista_centrocotizacion = New System.Windows.Forms.ListBox()
        Me.centro_cotizacion = New System.Windows.Forms.TextBox()
        Me.Guardar_contrato = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.dtp_inicio_condiciones_ett = New System.Windows.Forms.DateTimePicker()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.pedido = New System.Windows.Forms.TextBox()
        Me.Lista_pedido = New System.Windows.Forms.ListBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Condiciones_etts_comision_ett = New System.Windows.Forms.Button()
        Me.tb_porc_incidencia = New System.Windows.Forms.TextBox()
        Me.tb_porc_dieta = New System.Windows.Forms.TextBox()
        Me.tb_porc_desplazamiento = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.tb_hora_mas14 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.tb_hora_hasta14 = New System.Windows.Forms.TextBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Lista_categorias = New System.Windows.Forms.ListBox()
        Me.tb_categorias = New System.Windows.Forms.TextBox()
        Me.lb_categoria_empleado = New System.Windows.Forms.Label()
        Me.tb_coste_h_normal = New System.Windows.Forms.TextBox()
        Me.tb_incr_Festivo = New System.Windows.Forms.TextBox()
        Me.tb_incr_Nocturna = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Condiciones_etts_por_categoria = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ccc = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dtp_F_pedido_ett = New System.Windows.Forms.DateTimePicker()
        Me.subcontrata = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.info_empleados = New System.Windows.Forms.Label()
        Me.lista_subcontratas = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.dtg_pedidos_cybenor = New System.Windows.Forms.DataGridView()
        Me.Panel_Documentos_Ett = New System.Windows.Forms.Panel()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Importar = New System.Windows.Forms.Button()
        Me.DateTimePicker3 = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker5 = New System.Windows.Forms.DateTimePicker()
        Me.TextBox21 = New System.Windows.Forms.TextBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.DateTimePicker_fin = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePicker_inicio = New System.Windows.Forms.DateTimePicker()
        Me.Numero_document = New System.Windows.Forms.TextBox()
        Me.ChB_Document = New System.Windows.Forms.CheckBox()
        Me.Button_Modificar = New System.Windows.Forms.Button()
        Me.Button_Anadir = New System.Windows.Forms.Button()
        Me.TabPage_empl_subc = New System.Windows.Forms.TabPage()
        Me.lock_ett = New System.Windows.Forms.Button()
        Me.lock_empresa = New System.Windows.Forms.Button()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.tb_idSubcontrato = New System.Windows.Forms.TextBox()
        Me.cb_empresa = New System.Windows.Forms.ComboBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.tb_idContrato = New System.Windows.Forms.TextBox()
        Me.tb_ObjetoContrato = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.f_baja = New System.Windows.Forms.DateTimePicker()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.tb_categorias_portugal = New System.Windows.Forms.TextBox()
        Me.bt_nuevo_contrato = New System.Windows.Forms.Button()
        Me.Lista_categorias_portugal = New System.Windows.Forms.ListBox()
        Me.f_alta = New System.Windows.Forms.DateTimePicker()
        Me.tb_DirectoIndirecto = New System.Windows.Forms.ComboBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.lock_f_baja = New System.Windows.Forms.Button()
        Me.lock_f_alta = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.tb_porcentajeJornada = New System.Windows.Forms.TextBox()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.bt_incidencias_personal = New System.Windows.Forms.Button()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.bt_preciohora_personal = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Coste_hora_empleado = New System.Windows.Forms.TextBox()
        Me.grid_contratos_ett = New System.Windows.Forms.DataGridView()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Añadir_contrato_empleado = New System.Windows.Forms.Button()
        Me.Empleado = New System.Windows.Forms.TextBox()
        Me.tb_codSSContrato = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Lista_empleados = New System.Windows.Forms.ListBox()
        Me.Pedido_empleados = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Lista_pedidos_empleados = New System.Windows.Forms.ListBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.TextBox20 = New System.Windows.Forms.TextBox()
        Me.TextBox19 = New System.Windows.Forms.TextBox()
        Me.TextBox18 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Etts = New System.Windows.Forms.TextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Lista_etts = New System.Windows.Forms.ListBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabPage_certificar = New System.Windows.Forms.TabPage()
        Me.tlp_certificar = New System.Windows.Forms.TableLayoutPanel()
        Me.BackgroundWorker_cargarDatos = New System.ComponentModel.BackgroundWorker()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1.SuspendLayout()
        Me.TabPage_subcontratas.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.dtg_pedidos_cybenor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Documentos_Ett.SuspendLayout()
        Me.TabPage_empl_subc.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        CType(Me.grid_contratos_ett, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.TabPage_certificar.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage_subcontratas)
        Me.TabControl1.Controls.Add(Me.TabPage_empl_subc)
        Me.TabControl1.Controls.Add(Me.TabPage_certificar)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1341, 633)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage_subcontratas
        '
        Me.TabPage_subcontratas.Controls.Add(Me.tb_HorasPrevistas)
        Me.TabPage_subcontratas.Controls.Add(Me.Label57)
        Me.TabPage_subcontratas.Controls.Add(Me.DateTimePicker6)
        Me.TabPage_subcontratas.Controls.Add(Me.Label56)
        Me.TabPage_subcontratas.Controls.Add(Me.Label54)
        Me.TabPage_subcontratas.Controls.Add(Me.TextBox1)
        Me.TabPage_subcontratas.Controls.Add(Me.Label53)
        Me.TabPage_subcontratas.Controls.Add(Me.cb_Solvirel)
        Me.TabPage_subcontratas.Controls.Add(Me.Lista_centrocotizacion)
        Me.TabPage_subcontratas.Controls.Add(Me.centro_cotizacion)
        Me.TabPage_subcontratas.Controls.Add(Me.Guardar_contrato)
        Me.TabPage_subcontratas.Controls.Add(Me.Label14)
        Me.TabPage_subcontratas.Controls.Add(Me.dtp_inicio_condiciones_ett)
        Me.TabPage_subcontratas.Controls.Add(Me.Panel4)
        Me.TabPage_subcontratas.Controls.Add(Me.pedido)
        Me.TabPage_subcontratas.Controls.Add(Me.Lista_pedido)
        Me.TabPage_subcontratas.Controls.Add(Me.Label9)
        Me.TabPage_subcontratas.Controls.Add(Me.Panel6)
        Me.TabPage_subcontratas.Controls.Add(Me.Panel5)
        Me.TabPage_subcontratas.Controls.Add(Me.Button7)
        Me.TabPage_subcontratas.Controls.Add(Me.Label8)
        Me.TabPage_subcontratas.Controls.Add(Me.Label6)
        Me.TabPage_subcontratas.Controls.Add(Me.Label5)
        Me.TabPage_subcontratas.Controls.Add(Me.Label2)
        Me.TabPage_subcontratas.Controls.Add(Me.Label4)
        Me.TabPage_subcontratas.Controls.Add(Me.ccc)
        Me.TabPage_subcontratas.Controls.Add(Me.Label42)
        Me.TabPage_subcontratas.Controls.Add(Me.Label3)
        Me.TabPage_subcontratas.Controls.Add(Me.dtp_F_pedido_ett)
        Me.TabPage_subcontratas.Controls.Add(Me.subcontrata)
        Me.TabPage_subcontratas.Controls.Add(Me.Label41)
        Me.TabPage_subcontratas.Controls.Add(Me.info_empleados)
        Me.TabPage_subcontratas.Controls.Add(Me.lista_subcontratas)
        Me.TabPage_subcontratas.Controls.Add(Me.Label1)
        Me.TabPage_subcontratas.Controls.Add(Me.Label7)
        Me.TabPage_subcontratas.Controls.Add(Me.Panel1)
        Me.TabPage_subcontratas.Controls.Add(Me.Panel_Documentos_Ett)
        Me.TabPage_subcontratas.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_subcontratas.Name = "TabPage_subcontratas"
        Me.TabPage_subcontratas.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_subcontratas.Size = New System.Drawing.Size(1333, 607)
        Me.TabPage_subcontratas.TabIndex = 0
        Me.TabPage_subcontratas.Text = "Subcontratas"
        Me.TabPage_subcontratas.UseVisualStyleBackColor = True
        '
        'tb_HorasPrevistas
        '
        Me.tb_HorasPrevistas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_HorasPrevistas.Location = New System.Drawing.Point(1266, 86)
        Me.tb_HorasPrevistas.Name = "tb_HorasPrevistas"
        Me.tb_HorasPrevistas.Size = New System.Drawing.Size(61, 21)
        Me.tb_HorasPrevistas.TabIndex = 138
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.Location = New System.Drawing.Point(1153, 89)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(107, 15)
        Me.Label57.TabIndex = 168
        Me.Label57.Text = "Horas Previstas"
        '
        'DateTimePicker6
        '
        Me.DateTimePicker6.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker6.Location = New System.Drawing.Point(1017, 89)
        Me.DateTimePicker6.Name = "DateTimePicker6"
        Me.DateTimePicker6.Size = New System.Drawing.Size(121, 20)
        Me.DateTimePicker6.TabIndex = 167
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.Location = New System.Drawing.Point(878, 90)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(125, 15)
        Me.Label56.TabIndex = 166
        Me.Label56.Text = "Fecha Fin Prevista"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.Location = New System.Drawing.Point(20, 59)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(83, 15)
        Me.Label54.TabIndex = 165
        Me.Label54.Text = "Descripción"
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(109, 55)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(381, 49)
        Me.TextBox1.TabIndex = 164
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(242, 27)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(64, 15)
        Me.Label53.TabIndex = 163
        Me.Label53.Text = "Empresa"
        '
        'cb_Solvirel
        '
        Me.cb_Solvirel.FormattingEnabled = True
        Me.cb_Solvirel.Location = New System.Drawing.Point(312, 24)
        Me.cb_Solvirel.Name = "cb_Solvirel"
        Me.cb_Solvirel.Size = New System.Drawing.Size(177, 21)
        Me.cb_Solvirel.TabIndex = 162
        '
        'Lista_centrocotizacion
        '
        Me.Lista_centrocotizacion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lista_centrocotizacion.FormattingEnabled = True
        Me.Lista_centrocotizacion.ItemHeight = 15
        Me.Lista_centrocotizacion.Location = New System.Drawing.Point(551, 46)
        Me.Lista_centrocotizacion.MaximumSize = New System.Drawing.Size(315, 394)
        Me.Lista_centrocotizacion.Name = "Lista_centrocotizacion"
        Me.Lista_centrocotizacion.Size = New System.Drawing.Size(248, 184)
        Me.Lista_centrocotizacion.TabIndex = 161
        '
        'centro_cotizacion
        '
        Me.centro_cotizacion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.centro_cotizacion.Location = New System.Drawing.Point(551, 22)
        Me.centro_cotizacion.Name = "centro_cotizacion"
        Me.centro_cotizacion.Size = New System.Drawing.Size(248, 21)
        Me.centro_cotizacion.TabIndex = 115
        '
        'Guardar_contrato
        '
        Me.Guardar_contrato.Image = My.Resources.Resources.save
        Me.Guardar_contrato.Location = New System.Drawing.Point(1266, 24)
        Me.Guardar_contrato.Name = "Guardar_contrato"
        Me.Guardar_contrato.Size = New System.Drawing.Size(57, 53)
        Me.Guardar_contrato.TabIndex = 129
        Me.Guardar_contrato.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(1109, 486)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 24)
        Me.Label14.TabIndex = 158
        Me.Label14.Text = "Inicio"
        '
        'dtp_inicio_condiciones_ett
        '
        Me.dtp_inicio_condiciones_ett.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_inicio_condiciones_ett.Location = New System.Drawing.Point(1175, 490)
        Me.dtp_inicio_condiciones_ett.Name = "dtp_inicio_condiciones_ett"
        Me.dtp_inicio_condiciones_ett.Size = New System.Drawing.Size(101, 20)
        Me.dtp_inicio_condiciones_ett.TabIndex = 156
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.DataGridView2)
        Me.Panel4.Controls.Add(Me.Button6)
        Me.Panel4.Controls.Add(Me.Label29)
        Me.Panel4.Controls.Add(Me.Button5)
        Me.Panel4.Location = New System.Drawing.Point(791, 317)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(532, 158)
        Me.Panel4.TabIndex = 130
        '
        'DataGridView2
        '
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Location = New System.Drawing.Point(7, 24)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.Size = New System.Drawing.Size(419, 128)
        Me.DataGridView2.TabIndex = 134
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(432, 24)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(93, 53)
        Me.Button6.TabIndex = 131
        Me.Button6.Text = "Comunicar Inicio Servicios"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(5, 6)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(137, 15)
        Me.Label29.TabIndex = 131
        Me.Label29.Text = "Empleados Contrato"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(432, 99)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(93, 53)
        Me.Button5.TabIndex = 129
        Me.Button5.Text = "Comunicar Fin Servicios"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'pedido
        '
        Me.pedido.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pedido.Location = New System.Drawing.Point(1049, 58)
        Me.pedido.Name = "pedido"
        Me.pedido.Size = New System.Drawing.Size(188, 21)
        Me.pedido.TabIndex = 152
        '
        'Lista_pedido
        '
        Me.Lista_pedido.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lista_pedido.FormattingEnabled = True
        Me.Lista_pedido.ItemHeight = 15
        Me.Lista_pedido.Location = New System.Drawing.Point(1049, 80)
        Me.Lista_pedido.MaximumSize = New System.Drawing.Size(315, 394)
        Me.Lista_pedido.Name = "Lista_pedido"
        Me.Lista_pedido.Size = New System.Drawing.Size(188, 184)
        Me.Lista_pedido.TabIndex = 154
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(938, 61)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(89, 15)
        Me.Label9.TabIndex = 153
        Me.Label9.Text = "Pedido Sage"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Condiciones_etts_comision_ett)
        Me.Panel6.Controls.Add(Me.tb_porc_incidencia)
        Me.Panel6.Controls.Add(Me.tb_porc_dieta)
        Me.Panel6.Controls.Add(Me.tb_porc_desplazamiento)
        Me.Panel6.Controls.Add(Me.Label43)
        Me.Panel6.Controls.Add(Me.Label40)
        Me.Panel6.Controls.Add(Me.Label36)
        Me.Panel6.Controls.Add(Me.Label37)
        Me.Panel6.Controls.Add(Me.tb_hora_mas14)
        Me.Panel6.Controls.Add(Me.Label25)
        Me.Panel6.Controls.Add(Me.Label39)
        Me.Panel6.Controls.Add(Me.tb_hora_hasta14)
        Me.Panel6.Location = New System.Drawing.Point(6, 481)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(538, 120)
        Me.Panel6.TabIndex = 133
        '
        'Condiciones_etts_comision_ett
        '
        Me.Condiciones_etts_comision_ett.Image = My.Resources.Resources.save
        Me.Condiciones_etts_comision_ett.Location = New System.Drawing.Point(493, 71)
        Me.Condiciones_etts_comision_ett.Name = "Condiciones_etts_comision_ett"
        Me.Condiciones_etts_comision_ett.Size = New System.Drawing.Size(40, 40)
        Me.Condiciones_etts_comision_ett.TabIndex = 152
        Me.Condiciones_etts_comision_ett.UseVisualStyleBackColor = True
        '
        'tb_porc_incidencia
        '
        Me.tb_porc_incidencia.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_porc_incidencia.Location = New System.Drawing.Point(411, 90)
        Me.tb_porc_incidencia.Name = "tb_porc_incidencia"
        Me.tb_porc_incidencia.Size = New System.Drawing.Size(59, 21)
        Me.tb_porc_incidencia.TabIndex = 150
        '
        'tb_porc_dieta
        '
        Me.tb_porc_dieta.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_porc_dieta.Location = New System.Drawing.Point(411, 62)
        Me.tb_porc_dieta.Name = "tb_porc_dieta"
        Me.tb_porc_dieta.Size = New System.Drawing.Size(59, 21)
        Me.tb_porc_dieta.TabIndex = 149
        '
        'tb_porc_desplazamiento
        '
        Me.tb_porc_desplazamiento.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_porc_desplazamiento.Location = New System.Drawing.Point(411, 35)
        Me.tb_porc_desplazamiento.Name = "tb_porc_desplazamiento"
        Me.tb_porc_desplazamiento.Size = New System.Drawing.Size(59, 21)
        Me.tb_porc_desplazamiento.TabIndex = 145
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(287, 38)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(119, 15)
        Me.Label43.TabIndex = 144
        Me.Label43.Text = "Desplazamiento (%)"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(3, 65)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(181, 15)
        Me.Label40.TabIndex = 143
        Me.Label40.Text = "Coste Hora Facturada (> 14 €/h)"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(320, 93)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(85, 15)
        Me.Label36.TabIndex = 140
        Me.Label36.Text = "Incidencia (%)"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(347, 65)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(58, 15)
        Me.Label37.TabIndex = 137
        Me.Label37.Text = "Dieta (%)"
        '
        'tb_hora_mas14
        '
        Me.tb_hora_mas14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_hora_mas14.Location = New System.Drawing.Point(198, 62)
        Me.tb_hora_mas14.Name = "tb_hora_mas14"
        Me.tb_hora_mas14.Size = New System.Drawing.Size(59, 21)
        Me.tb_hora_mas14.TabIndex = 138
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(20, 7)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(207, 15)
        Me.Label25.TabIndex = 109
        Me.Label25.Text = "Datos Económicos Subcontrata"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(3, 38)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(188, 15)
        Me.Label39.TabIndex = 142
        Me.Label39.Text = "Coste Hora Facturada (<= 14 €/h)"
        '
        'tb_hora_hasta14
        '
        Me.tb_hora_hasta14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_hora_hasta14.Location = New System.Drawing.Point(198, 35)
        Me.tb_hora_hasta14.Name = "tb_hora_hasta14"
        Me.tb_hora_hasta14.Size = New System.Drawing.Size(59, 21)
        Me.tb_hora_hasta14.TabIndex = 139
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Lista_categorias)
        Me.Panel5.Controls.Add(Me.tb_categorias)
        Me.Panel5.Controls.Add(Me.lb_categoria_empleado)
        Me.Panel5.Controls.Add(Me.tb_coste_h_normal)
        Me.Panel5.Controls.Add(Me.tb_incr_Festivo)
        Me.Panel5.Controls.Add(Me.tb_incr_Nocturna)
        Me.Panel5.Controls.Add(Me.Label30)
        Me.Panel5.Controls.Add(Me.Label28)
        Me.Panel5.Controls.Add(Me.Label10)
        Me.Panel5.Controls.Add(Me.Label38)
        Me.Panel5.Controls.Add(Me.Condiciones_etts_por_categoria)
        Me.Panel5.Location = New System.Drawing.Point(550, 481)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(547, 120)
        Me.Panel5.TabIndex = 132
        '
        'Lista_categorias
        '
        Me.Lista_categorias.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lista_categorias.FormattingEnabled = True
        Me.Lista_categorias.ItemHeight = 15
        Me.Lista_categorias.Location = New System.Drawing.Point(312, 34)
        Me.Lista_categorias.MaximumSize = New System.Drawing.Size(315, 394)
        Me.Lista_categorias.Name = "Lista_categorias"
        Me.Lista_categorias.Size = New System.Drawing.Size(168, 79)
        Me.Lista_categorias.TabIndex = 162
        '
        'tb_categorias
        '
        Me.tb_categorias.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_categorias.Location = New System.Drawing.Point(312, 7)
        Me.tb_categorias.Name = "tb_categorias"
        Me.tb_categorias.Size = New System.Drawing.Size(168, 21)
        Me.tb_categorias.TabIndex = 143
        '
        'lb_categoria_empleado
        '
        Me.lb_categoria_empleado.AutoSize = True
        Me.lb_categoria_empleado.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_categoria_empleado.Location = New System.Drawing.Point(246, 10)
        Me.lb_categoria_empleado.Name = "lb_categoria_empleado"
        Me.lb_categoria_empleado.Size = New System.Drawing.Size(60, 15)
        Me.lb_categoria_empleado.TabIndex = 142
        Me.lb_categoria_empleado.Text = "Categoria"
        '
        'tb_coste_h_normal
        '
        Me.tb_coste_h_normal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_coste_h_normal.Location = New System.Drawing.Point(183, 35)
        Me.tb_coste_h_normal.Name = "tb_coste_h_normal"
        Me.tb_coste_h_normal.Size = New System.Drawing.Size(59, 21)
        Me.tb_coste_h_normal.TabIndex = 141
        '
        'tb_incr_Festivo
        '
        Me.tb_incr_Festivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_incr_Festivo.Location = New System.Drawing.Point(183, 89)
        Me.tb_incr_Festivo.Name = "tb_incr_Festivo"
        Me.tb_incr_Festivo.Size = New System.Drawing.Size(59, 21)
        Me.tb_incr_Festivo.TabIndex = 127
        '
        'tb_incr_Nocturna
        '
        Me.tb_incr_Nocturna.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_incr_Nocturna.Location = New System.Drawing.Point(183, 62)
        Me.tb_incr_Nocturna.Name = "tb_incr_Nocturna"
        Me.tb_incr_Nocturna.Size = New System.Drawing.Size(59, 21)
        Me.tb_incr_Nocturna.TabIndex = 126
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(3, 92)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(177, 15)
        Me.Label30.TabIndex = 111
        Me.Label30.Text = "Incremento Hora Dom/Fest (%)"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(3, 65)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(174, 15)
        Me.Label28.TabIndex = 110
        Me.Label28.Text = "Incremento Hora Nocturna (%)"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(14, 7)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(202, 15)
        Me.Label10.TabIndex = 109
        Me.Label10.Text = "Datos Económicos Empleados"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(3, 38)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(140, 15)
        Me.Label38.TabIndex = 136
        Me.Label38.Text = "Coste Hora Normal (€/h)"
        '
        'Condiciones_etts_por_categoria
        '
        Me.Condiciones_etts_por_categoria.Image = My.Resources.Resources.save
        Me.Condiciones_etts_por_categoria.Location = New System.Drawing.Point(499, 74)
        Me.Condiciones_etts_por_categoria.Name = "Condiciones_etts_por_categoria"
        Me.Condiciones_etts_por_categoria.Size = New System.Drawing.Size(40, 40)
        Me.Condiciones_etts_por_categoria.TabIndex = 151
        Me.Condiciones_etts_por_categoria.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Image = My.Resources.Resources.añadir
        Me.Button7.Location = New System.Drawing.Point(811, 19)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(38, 28)
        Me.Button7.TabIndex = 129
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(231, 107)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(135, 15)
        Me.Label8.TabIndex = 127
        Me.Label8.Text = "Número Documento"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(396, 107)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 15)
        Me.Label6.TabIndex = 121
        Me.Label6.Text = "Inicio Validez"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(35, 107)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(188, 15)
        Me.Label5.TabIndex = 120
        Me.Label5.Text = "Documentación Subcontrata"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(512, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 15)
        Me.Label2.TabIndex = 117
        Me.Label2.Text = "ETT"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(563, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(0, 13)
        Me.Label4.TabIndex = 116
        '
        'ccc
        '
        Me.ccc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ccc.Location = New System.Drawing.Point(550, 59)
        Me.ccc.Name = "ccc"
        Me.ccc.ReadOnly = True
        Me.ccc.Size = New System.Drawing.Size(248, 21)
        Me.ccc.TabIndex = 111
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(504, 62)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(46, 15)
        Me.Label42.TabIndex = 113
        Me.Label42.Text = "C.C.C."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(496, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 13)
        Me.Label3.TabIndex = 112
        '
        'dtp_F_pedido_ett
        '
        Me.dtp_F_pedido_ett.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_F_pedido_ett.Location = New System.Drawing.Point(99, 23)
        Me.dtp_F_pedido_ett.Name = "dtp_F_pedido_ett"
        Me.dtp_F_pedido_ett.Size = New System.Drawing.Size(121, 20)
        Me.dtp_F_pedido_ett.TabIndex = 110
        '
        'subcontrata
        '
        Me.subcontrata.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.subcontrata.Location = New System.Drawing.Point(964, 24)
        Me.subcontrata.Name = "subcontrata"
        Me.subcontrata.Size = New System.Drawing.Size(297, 21)
        Me.subcontrata.TabIndex = 106
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(878, 27)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(84, 15)
        Me.Label41.TabIndex = 108
        Me.Label41.Text = "Subcontrata"
        '
        'info_empleados
        '
        Me.info_empleados.AutoSize = True
        Me.info_empleados.Location = New System.Drawing.Point(960, 57)
        Me.info_empleados.Name = "info_empleados"
        Me.info_empleados.Size = New System.Drawing.Size(0, 13)
        Me.info_empleados.TabIndex = 107
        '
        'lista_subcontratas
        '
        Me.lista_subcontratas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lista_subcontratas.FormattingEnabled = True
        Me.lista_subcontratas.ItemHeight = 15
        Me.lista_subcontratas.Location = New System.Drawing.Point(964, 46)
        Me.lista_subcontratas.MaximumSize = New System.Drawing.Size(315, 394)
        Me.lista_subcontratas.Name = "lista_subcontratas"
        Me.lista_subcontratas.Size = New System.Drawing.Size(296, 394)
        Me.lista_subcontratas.TabIndex = 109
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(20, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 15)
        Me.Label1.TabIndex = 55
        Me.Label1.Text = "Fecha"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(502, 107)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(78, 15)
        Me.Label7.TabIndex = 122
        Me.Label7.Text = "Fin Validez"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.dtg_pedidos_cybenor)
        Me.Panel1.Location = New System.Drawing.Point(791, 125)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(532, 186)
        Me.Panel1.TabIndex = 128
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(3, 6)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(115, 15)
        Me.Label12.TabIndex = 132
        Me.Label12.Text = "Pedidos Abiertos"
        '
        'dtg_pedidos_cybenor
        '
        Me.dtg_pedidos_cybenor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dtg_pedidos_cybenor.Location = New System.Drawing.Point(6, 24)
        Me.dtg_pedidos_cybenor.Name = "dtg_pedidos_cybenor"
        Me.dtg_pedidos_cybenor.Size = New System.Drawing.Size(519, 149)
        Me.dtg_pedidos_cybenor.TabIndex = 133
        '
        'Panel_Documentos_Ett
        '
        Me.Panel_Documentos_Ett.Controls.Add(Me.Button8)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Importar)
        Me.Panel_Documentos_Ett.Controls.Add(Me.DateTimePicker3)
        Me.Panel_Documentos_Ett.Controls.Add(Me.DateTimePicker5)
        Me.Panel_Documentos_Ett.Controls.Add(Me.TextBox21)
        Me.Panel_Documentos_Ett.Controls.Add(Me.CheckBox5)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Button3)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Button11)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Label11)
        Me.Panel_Documentos_Ett.Controls.Add(Me.DateTimePicker_fin)
        Me.Panel_Documentos_Ett.Controls.Add(Me.DateTimePicker_inicio)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Numero_document)
        Me.Panel_Documentos_Ett.Controls.Add(Me.ChB_Document)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Button_Modificar)
        Me.Panel_Documentos_Ett.Controls.Add(Me.Button_Anadir)
        Me.Panel_Documentos_Ett.Location = New System.Drawing.Point(6, 125)
        Me.Panel_Documentos_Ett.Name = "Panel_Documentos_Ett"
        Me.Panel_Documentos_Ett.Size = New System.Drawing.Size(779, 350)
        Me.Panel_Documentos_Ett.TabIndex = 119
        '
        'Button8
        '
        Me.Button8.Image = My.Resources.Resources.importar
        Me.Button8.Location = New System.Drawing.Point(699, 60)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(41, 33)
        Me.Button8.TabIndex = 137
        Me.Button8.TabStop = False
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Importar
        '
        Me.Importar.Image = My.Resources.Resources.importar
        Me.Importar.Location = New System.Drawing.Point(699, 15)
        Me.Importar.Name = "Importar"
        Me.Importar.Size = New System.Drawing.Size(41, 33)
        Me.Importar.TabIndex = 136
        Me.Importar.TabStop = False
        Me.Importar.UseVisualStyleBackColor = True
        '
        'DateTimePicker3
        '
        Me.DateTimePicker3.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker3.Location = New System.Drawing.Point(499, 66)
        Me.DateTimePicker3.Name = "DateTimePicker3"
        Me.DateTimePicker3.Size = New System.Drawing.Size(97, 20)
        Me.DateTimePicker3.TabIndex = 135
        '
        'DateTimePicker5
        '
        Me.DateTimePicker5.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker5.Location = New System.Drawing.Point(393, 66)
        Me.DateTimePicker5.Name = "DateTimePicker5"
        Me.DateTimePicker5.Size = New System.Drawing.Size(97, 20)
        Me.DateTimePicker5.TabIndex = 129
        '
        'TextBox21
        '
        Me.TextBox21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox21.Location = New System.Drawing.Point(228, 65)
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(156, 21)
        Me.TextBox21.TabIndex = 134
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(17, 69)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(81, 17)
        Me.CheckBox5.TabIndex = 133
        Me.CheckBox5.Text = "CheckBox5"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Image = My.Resources.Resources.folder
        Me.Button3.Location = New System.Drawing.Point(653, 56)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 40)
        Me.Button3.TabIndex = 131
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Image = My.Resources.Resources.añadir
        Me.Button11.Location = New System.Drawing.Point(607, 56)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(40, 40)
        Me.Button11.TabIndex = 130
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(514, 175)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(0, 13)
        Me.Label11.TabIndex = 128
        '
        'DateTimePicker_fin
        '
        Me.DateTimePicker_fin.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker_fin.Location = New System.Drawing.Point(499, 21)
        Me.DateTimePicker_fin.Name = "DateTimePicker_fin"
        Me.DateTimePicker_fin.Size = New System.Drawing.Size(97, 20)
        Me.DateTimePicker_fin.TabIndex = 126
        '
        'DateTimePicker_inicio
        '
        Me.DateTimePicker_inicio.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker_inicio.Location = New System.Drawing.Point(393, 21)
        Me.DateTimePicker_inicio.Name = "DateTimePicker_inicio"
        Me.DateTimePicker_inicio.Size = New System.Drawing.Size(97, 20)
        Me.DateTimePicker_inicio.TabIndex = 121
        '
        'Numero_document
        '
        Me.Numero_document.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Numero_document.Location = New System.Drawing.Point(228, 20)
        Me.Numero_document.Name = "Numero_document"
        Me.Numero_document.Size = New System.Drawing.Size(156, 21)
        Me.Numero_document.TabIndex = 125
        '
        'ChB_Document
        '
        Me.ChB_Document.AutoSize = True
        Me.ChB_Document.Location = New System.Drawing.Point(15, 20)
        Me.ChB_Document.Name = "ChB_Document"
        Me.ChB_Document.Size = New System.Drawing.Size(101, 17)
        Me.ChB_Document.TabIndex = 124
        Me.ChB_Document.Text = "ChB_Document"
        Me.ChB_Document.UseVisualStyleBackColor = True
        '
        'Button_Modificar
        '
        Me.Button_Modificar.Image = My.Resources.Resources.folder
        Me.Button_Modificar.Location = New System.Drawing.Point(653, 11)
        Me.Button_Modificar.Name = "Button_Modificar"
        Me.Button_Modificar.Size = New System.Drawing.Size(40, 40)
        Me.Button_Modificar.TabIndex = 122
        Me.Button_Modificar.UseVisualStyleBackColor = True
        '
        'Button_Anadir
        '
        Me.Button_Anadir.Image = My.Resources.Resources.añadir
        Me.Button_Anadir.Location = New System.Drawing.Point(607, 11)
        Me.Button_Anadir.Name = "Button_Anadir"
        Me.Button_Anadir.Size = New System.Drawing.Size(40, 40)
        Me.Button_Anadir.TabIndex = 121
        Me.Button_Anadir.UseVisualStyleBackColor = True
        '
        'TabPage_empl_subc
        '
        Me.TabPage_empl_subc.Controls.Add(Me.lock_ett)
        Me.TabPage_empl_subc.Controls.Add(Me.lock_empresa)
        Me.TabPage_empl_subc.Controls.Add(Me.Label58)
        Me.TabPage_empl_subc.Controls.Add(Me.tb_idSubcontrato)
        Me.TabPage_empl_subc.Controls.Add(Me.cb_empresa)
        Me.TabPage_empl_subc.Controls.Add(Me.Label55)
        Me.TabPage_empl_subc.Controls.Add(Me.Label31)
        Me.TabPage_empl_subc.Controls.Add(Me.TextBox4)
        Me.TabPage_empl_subc.Controls.Add(Me.tb_idContrato)
        Me.TabPage_empl_subc.Controls.Add(Me.tb_ObjetoContrato)
        Me.TabPage_empl_subc.Controls.Add(Me.Label17)
        Me.TabPage_empl_subc.Controls.Add(Me.CheckBox1)
        Me.TabPage_empl_subc.Controls.Add(Me.Label46)
        Me.TabPage_empl_subc.Controls.Add(Me.Label19)
        Me.TabPage_empl_subc.Controls.Add(Me.Panel3)
        Me.TabPage_empl_subc.Controls.Add(Me.Button2)
        Me.TabPage_empl_subc.Controls.Add(Me.Añadir_contrato_empleado)
        Me.TabPage_empl_subc.Controls.Add(Me.Empleado)
        Me.TabPage_empl_subc.Controls.Add(Me.tb_codSSContrato)
        Me.TabPage_empl_subc.Controls.Add(Me.Label45)
        Me.TabPage_empl_subc.Controls.Add(Me.Label18)
        Me.TabPage_empl_subc.Controls.Add(Me.Label26)
        Me.TabPage_empl_subc.Controls.Add(Me.Lista_empleados)
        Me.TabPage_empl_subc.Controls.Add(Me.Pedido_empleados)
        Me.TabPage_empl_subc.Controls.Add(Me.Label21)
        Me.TabPage_empl_subc.Controls.Add(Me.Label22)
        Me.TabPage_empl_subc.Controls.Add(Me.Lista_pedidos_empleados)
        Me.TabPage_empl_subc.Controls.Add(Me.CheckBox4)
        Me.TabPage_empl_subc.Controls.Add(Me.Label20)
        Me.TabPage_empl_subc.Controls.Add(Me.CheckBox3)
        Me.TabPage_empl_subc.Controls.Add(Me.Panel2)
        Me.TabPage_empl_subc.Controls.Add(Me.Etts)
        Me.TabPage_empl_subc.Controls.Add(Me.CheckBox2)
        Me.TabPage_empl_subc.Controls.Add(Me.Label23)
        Me.TabPage_empl_subc.Controls.Add(Me.Label24)
        Me.TabPage_empl_subc.Controls.Add(Me.Lista_etts)
        Me.TabPage_empl_subc.Controls.Add(Me.Button1)
        Me.TabPage_empl_subc.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_empl_subc.Name = "TabPage_empl_subc"
        Me.TabPage_empl_subc.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_empl_subc.Size = New System.Drawing.Size(1333, 607)
        Me.TabPage_empl_subc.TabIndex = 1
        Me.TabPage_empl_subc.Text = "Empleados Subcontratas"
        Me.TabPage_empl_subc.UseVisualStyleBackColor = True
        '
        'lock_ett
        '
        Me.lock_ett.Image = CType(resources.GetObject("lock_ett.Image"), System.Drawing.Image)
        Me.lock_ett.Location = New System.Drawing.Point(544, 18)
        Me.lock_ett.Name = "lock_ett"
        Me.lock_ett.Size = New System.Drawing.Size(27, 25)
        Me.lock_ett.TabIndex = 171
        Me.lock_ett.TabStop = False
        Me.lock_ett.UseVisualStyleBackColor = True
        '
        'lock_empresa
        '
        Me.lock_empresa.Image = CType(resources.GetObject("lock_empresa.Image"), System.Drawing.Image)
        Me.lock_empresa.Location = New System.Drawing.Point(263, 19)
        Me.lock_empresa.Name = "lock_empresa"
        Me.lock_empresa.Size = New System.Drawing.Size(27, 25)
        Me.lock_empresa.TabIndex = 170
        Me.lock_empresa.TabStop = False
        Me.lock_empresa.UseVisualStyleBackColor = True
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label58.Location = New System.Drawing.Point(44, 23)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(64, 15)
        Me.Label58.TabIndex = 169
        Me.Label58.Text = "Empresa"
        '
        'tb_idSubcontrato
        '
        Me.tb_idSubcontrato.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_idSubcontrato.Location = New System.Drawing.Point(519, 569)
        Me.tb_idSubcontrato.MaxLength = 2
        Me.tb_idSubcontrato.Name = "tb_idSubcontrato"
        Me.tb_idSubcontrato.ReadOnly = True
        Me.tb_idSubcontrato.Size = New System.Drawing.Size(119, 21)
        Me.tb_idSubcontrato.TabIndex = 158
        Me.tb_idSubcontrato.Text = "21"
        Me.tb_idSubcontrato.Visible = False
        '
        'cb_empresa
        '
        Me.cb_empresa.FormattingEnabled = True
        Me.cb_empresa.Location = New System.Drawing.Point(114, 20)
        Me.cb_empresa.Name = "cb_empresa"
        Me.cb_empresa.Size = New System.Drawing.Size(143, 21)
        Me.cb_empresa.TabIndex = 168
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.Location = New System.Drawing.Point(1087, 185)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(83, 15)
        Me.Label55.TabIndex = 167
        Me.Label55.Text = "Descripción"
        Me.Label55.Visible = False
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(427, 572)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(86, 15)
        Me.Label31.TabIndex = 157
        Me.Label31.Text = "Id Subcontrato"
        Me.Label31.Visible = False
        '
        'TextBox4
        '
        Me.TextBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox4.Location = New System.Drawing.Point(1176, 182)
        Me.TextBox4.Multiline = True
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(117, 19)
        Me.TextBox4.TabIndex = 166
        Me.TextBox4.Visible = False
        '
        'tb_idContrato
        '
        Me.tb_idContrato.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_idContrato.Location = New System.Drawing.Point(296, 569)
        Me.tb_idContrato.MaxLength = 3
        Me.tb_idContrato.Name = "tb_idContrato"
        Me.tb_idContrato.ReadOnly = True
        Me.tb_idContrato.Size = New System.Drawing.Size(105, 21)
        Me.tb_idContrato.TabIndex = 154
        Me.tb_idContrato.Text = "402"
        Me.tb_idContrato.Visible = False
        '
        'tb_ObjetoContrato
        '
        Me.tb_ObjetoContrato.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_ObjetoContrato.Location = New System.Drawing.Point(956, 569)
        Me.tb_ObjetoContrato.Name = "tb_ObjetoContrato"
        Me.tb_ObjetoContrato.Size = New System.Drawing.Size(119, 21)
        Me.tb_ObjetoContrato.TabIndex = 164
        Me.tb_ObjetoContrato.Visible = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(224, 572)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(66, 15)
        Me.Label17.TabIndex = 153
        Me.Label17.Text = "Id Contrato"
        Me.Label17.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(1128, 142)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(72, 17)
        Me.CheckBox1.TabIndex = 146
        Me.CheckBox1.Text = "Dar Alta"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.Location = New System.Drawing.Point(844, 572)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(92, 15)
        Me.Label46.TabIndex = 163
        Me.Label46.Text = "Objeto Contrato"
        Me.Label46.Visible = False
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(44, 98)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(155, 15)
        Me.Label19.TabIndex = 145
        Me.Label19.Text = "Condiciones Empleado"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel9)
        Me.Panel3.Controls.Add(Me.Panel8)
        Me.Panel3.Controls.Add(Me.Panel7)
        Me.Panel3.Controls.Add(Me.grid_contratos_ett)
        Me.Panel3.Location = New System.Drawing.Point(47, 116)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(943, 430)
        Me.Panel3.TabIndex = 144
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.f_baja)
        Me.Panel9.Controls.Add(Me.Label15)
        Me.Panel9.Controls.Add(Me.Label27)
        Me.Panel9.Controls.Add(Me.tb_categorias_portugal)
        Me.Panel9.Controls.Add(Me.bt_nuevo_contrato)
        Me.Panel9.Controls.Add(Me.Lista_categorias_portugal)
        Me.Panel9.Controls.Add(Me.f_alta)
        Me.Panel9.Controls.Add(Me.tb_DirectoIndirecto)
        Me.Panel9.Controls.Add(Me.CheckBox6)
        Me.Panel9.Controls.Add(Me.lock_f_baja)
        Me.Panel9.Controls.Add(Me.lock_f_alta)
        Me.Panel9.Controls.Add(Me.Label16)
        Me.Panel9.Controls.Add(Me.Label44)
        Me.Panel9.Controls.Add(Me.Label32)
        Me.Panel9.Controls.Add(Me.tb_porcentajeJornada)
        Me.Panel9.Location = New System.Drawing.Point(10, 4)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(611, 168)
        Me.Panel9.TabIndex = 185
        '
        'f_baja
        '
        Me.f_baja.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.f_baja.Location = New System.Drawing.Point(92, 49)
        Me.f_baja.Name = "f_baja"
        Me.f_baja.Size = New System.Drawing.Size(124, 20)
        Me.f_baja.TabIndex = 126
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(12, 50)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(69, 15)
        Me.Label15.TabIndex = 142
        Me.Label15.Text = "Fecha Baja"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(12, 17)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(74, 15)
        Me.Label27.TabIndex = 130
        Me.Label27.Text = "Fecha Alta"
        '
        'tb_categorias_portugal
        '
        Me.tb_categorias_portugal.Enabled = False
        Me.tb_categorias_portugal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_categorias_portugal.Location = New System.Drawing.Point(399, 8)
        Me.tb_categorias_portugal.Name = "tb_categorias_portugal"
        Me.tb_categorias_portugal.Size = New System.Drawing.Size(201, 21)
        Me.tb_categorias_portugal.TabIndex = 181
        '
        'bt_nuevo_contrato
        '
        Me.bt_nuevo_contrato.Image = My.Resources.Resources.añadir
        Me.bt_nuevo_contrato.Location = New System.Drawing.Point(357, 118)
        Me.bt_nuevo_contrato.Name = "bt_nuevo_contrato"
        Me.bt_nuevo_contrato.Size = New System.Drawing.Size(36, 40)
        Me.bt_nuevo_contrato.TabIndex = 143
        Me.bt_nuevo_contrato.UseVisualStyleBackColor = True
        '
        'Lista_categorias_portugal
        '
        Me.Lista_categorias_portugal.Enabled = False
        Me.Lista_categorias_portugal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lista_categorias_portugal.FormattingEnabled = True
        Me.Lista_categorias_portugal.ItemHeight = 15
        Me.Lista_categorias_portugal.Location = New System.Drawing.Point(399, 34)
        Me.Lista_categorias_portugal.MaximumSize = New System.Drawing.Size(315, 394)
        Me.Lista_categorias_portugal.Name = "Lista_categorias_portugal"
        Me.Lista_categorias_portugal.Size = New System.Drawing.Size(200, 124)
        Me.Lista_categorias_portugal.TabIndex = 182
        '
        'f_alta
        '
        Me.f_alta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.f_alta.Location = New System.Drawing.Point(92, 14)
        Me.f_alta.Name = "f_alta"
        Me.f_alta.Size = New System.Drawing.Size(124, 20)
        Me.f_alta.TabIndex = 135
        '
        'tb_DirectoIndirecto
        '
        Me.tb_DirectoIndirecto.FormattingEnabled = True
        Me.tb_DirectoIndirecto.Items.AddRange(New Object() {"D", "I"})
        Me.tb_DirectoIndirecto.Location = New System.Drawing.Point(156, 121)
        Me.tb_DirectoIndirecto.Name = "tb_DirectoIndirecto"
        Me.tb_DirectoIndirecto.Size = New System.Drawing.Size(59, 21)
        Me.tb_DirectoIndirecto.TabIndex = 173
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(221, 50)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(98, 17)
        Me.CheckBox6.TabIndex = 172
        Me.CheckBox6.Text = "Periodo Abierto"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'lock_f_baja
        '
        Me.lock_f_baja.Image = CType(resources.GetObject("lock_f_baja.Image"), System.Drawing.Image)
        Me.lock_f_baja.Location = New System.Drawing.Point(324, 47)
        Me.lock_f_baja.Name = "lock_f_baja"
        Me.lock_f_baja.Size = New System.Drawing.Size(27, 25)
        Me.lock_f_baja.TabIndex = 174
        Me.lock_f_baja.TabStop = False
        Me.lock_f_baja.UseVisualStyleBackColor = True
        '
        'lock_f_alta
        '
        Me.lock_f_alta.Image = CType(resources.GetObject("lock_f_alta.Image"), System.Drawing.Image)
        Me.lock_f_alta.Location = New System.Drawing.Point(221, 9)
        Me.lock_f_alta.Name = "lock_f_alta"
        Me.lock_f_alta.Size = New System.Drawing.Size(27, 25)
        Me.lock_f_alta.TabIndex = 172
        Me.lock_f_alta.TabStop = False
        Me.lock_f_alta.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(19, 89)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(66, 15)
        Me.Label16.TabIndex = 151
        Me.Label16.Text = "% Jornada"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(321, 8)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(60, 15)
        Me.Label44.TabIndex = 165
        Me.Label44.Text = "Categoría"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(19, 122)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(122, 15)
        Me.Label32.TabIndex = 159
        Me.Label32.Text = "Directo/Indirecto (D/I)"
        '
        'tb_porcentajeJornada
        '
        Me.tb_porcentajeJornada.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_porcentajeJornada.Location = New System.Drawing.Point(91, 86)
        Me.tb_porcentajeJornada.MaxLength = 3
        Me.tb_porcentajeJornada.Name = "tb_porcentajeJornada"
        Me.tb_porcentajeJornada.Size = New System.Drawing.Size(59, 21)
        Me.tb_porcentajeJornada.TabIndex = 152
        Me.tb_porcentajeJornada.Text = "100"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.bt_incidencias_personal)
        Me.Panel8.Controls.Add(Me.TextBox9)
        Me.Panel8.Controls.Add(Me.Label33)
        Me.Panel8.Controls.Add(Me.Label34)
        Me.Panel8.Controls.Add(Me.TextBox10)
        Me.Panel8.Controls.Add(Me.TextBox11)
        Me.Panel8.Controls.Add(Me.Label35)
        Me.Panel8.Enabled = False
        Me.Panel8.Location = New System.Drawing.Point(627, 88)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(302, 83)
        Me.Panel8.TabIndex = 184
        '
        'bt_incidencias_personal
        '
        Me.bt_incidencias_personal.Image = My.Resources.Resources.añadir
        Me.bt_incidencias_personal.Location = New System.Drawing.Point(263, 42)
        Me.bt_incidencias_personal.Name = "bt_incidencias_personal"
        Me.bt_incidencias_personal.Size = New System.Drawing.Size(25, 27)
        Me.bt_incidencias_personal.TabIndex = 181
        Me.bt_incidencias_personal.UseVisualStyleBackColor = True
        '
        'TextBox9
        '
        Me.TextBox9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox9.Location = New System.Drawing.Point(67, 17)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(59, 21)
        Me.TextBox9.TabIndex = 176
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(8, 20)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(54, 15)
        Me.Label33.TabIndex = 175
        Me.Label33.Text = "Dieta (€)"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(132, 20)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(92, 15)
        Me.Label34.TabIndex = 177
        Me.Label34.Text = "Media Dieta (€)"
        '
        'TextBox10
        '
        Me.TextBox10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox10.Location = New System.Drawing.Point(229, 17)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(59, 21)
        Me.TextBox10.TabIndex = 178
        '
        'TextBox11
        '
        Me.TextBox11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox11.Location = New System.Drawing.Point(95, 44)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(59, 21)
        Me.TextBox11.TabIndex = 180
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(8, 47)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(81, 15)
        Me.Label35.TabIndex = 179
        Me.Label35.Text = "Incidencia (€)"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.bt_preciohora_personal)
        Me.Panel7.Controls.Add(Me.Label13)
        Me.Panel7.Controls.Add(Me.Coste_hora_empleado)
        Me.Panel7.Location = New System.Drawing.Point(627, 40)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(302, 42)
        Me.Panel7.TabIndex = 183
        '
        'bt_preciohora_personal
        '
        Me.bt_preciohora_personal.Enabled = False
        Me.bt_preciohora_personal.Image = My.Resources.Resources.añadir
        Me.bt_preciohora_personal.Location = New System.Drawing.Point(263, 8)
        Me.bt_preciohora_personal.Name = "bt_preciohora_personal"
        Me.bt_preciohora_personal.Size = New System.Drawing.Size(25, 25)
        Me.bt_preciohora_personal.TabIndex = 144
        Me.bt_preciohora_personal.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(15, 11)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(140, 15)
        Me.Label13.TabIndex = 139
        Me.Label13.Text = "Coste Hora Normal (€/h)"
        '
        'Coste_hora_empleado
        '
        Me.Coste_hora_empleado.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Coste_hora_empleado.Location = New System.Drawing.Point(159, 8)
        Me.Coste_hora_empleado.Name = "Coste_hora_empleado"
        Me.Coste_hora_empleado.Size = New System.Drawing.Size(59, 21)
        Me.Coste_hora_empleado.TabIndex = 140
        '
        'grid_contratos_ett
        '
        Me.grid_contratos_ett.AllowUserToAddRows = False
        Me.grid_contratos_ett.AllowUserToDeleteRows = False
        Me.grid_contratos_ett.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_contratos_ett.Location = New System.Drawing.Point(10, 178)
        Me.grid_contratos_ett.Name = "grid_contratos_ett"
        Me.grid_contratos_ett.ReadOnly = True
        Me.grid_contratos_ett.Size = New System.Drawing.Size(919, 233)
        Me.grid_contratos_ett.TabIndex = 171
        '
        'Button2
        '
        Me.Button2.Image = My.Resources.Resources.folder
        Me.Button2.Location = New System.Drawing.Point(1252, 129)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 40)
        Me.Button2.TabIndex = 122
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Añadir_contrato_empleado
        '
        Me.Añadir_contrato_empleado.Image = My.Resources.Resources.añadir
        Me.Añadir_contrato_empleado.Location = New System.Drawing.Point(1206, 129)
        Me.Añadir_contrato_empleado.Name = "Añadir_contrato_empleado"
        Me.Añadir_contrato_empleado.Size = New System.Drawing.Size(40, 40)
        Me.Añadir_contrato_empleado.TabIndex = 121
        Me.Añadir_contrato_empleado.UseVisualStyleBackColor = True
        Me.Añadir_contrato_empleado.Visible = False
        '
        'Empleado
        '
        Me.Empleado.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Empleado.Location = New System.Drawing.Point(674, 17)
        Me.Empleado.Name = "Empleado"
        Me.Empleado.Size = New System.Drawing.Size(316, 21)
        Me.Empleado.TabIndex = 131
        '
        'tb_codSSContrato
        '
        Me.tb_codSSContrato.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_codSSContrato.Location = New System.Drawing.Point(1198, 569)
        Me.tb_codSSContrato.Name = "tb_codSSContrato"
        Me.tb_codSSContrato.Size = New System.Drawing.Size(119, 21)
        Me.tb_codSSContrato.TabIndex = 156
        Me.tb_codSSContrato.Visible = False
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.Location = New System.Drawing.Point(589, 20)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(72, 15)
        Me.Label45.TabIndex = 133
        Me.Label45.Text = "Empleado"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(1086, 572)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(97, 15)
        Me.Label18.TabIndex = 155
        Me.Label18.Text = "Cod SS Contrato"
        Me.Label18.Visible = False
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(671, 50)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(0, 13)
        Me.Label26.TabIndex = 132
        '
        'Lista_empleados
        '
        Me.Lista_empleados.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lista_empleados.FormattingEnabled = True
        Me.Lista_empleados.ItemHeight = 15
        Me.Lista_empleados.Location = New System.Drawing.Point(674, 39)
        Me.Lista_empleados.MaximumSize = New System.Drawing.Size(315, 394)
        Me.Lista_empleados.Name = "Lista_empleados"
        Me.Lista_empleados.Size = New System.Drawing.Size(315, 394)
        Me.Lista_empleados.TabIndex = 134
        '
        'Pedido_empleados
        '
        Me.Pedido_empleados.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Pedido_empleados.Location = New System.Drawing.Point(1111, 17)
        Me.Pedido_empleados.Name = "Pedido_empleados"
        Me.Pedido_empleados.Size = New System.Drawing.Size(182, 21)
        Me.Pedido_empleados.TabIndex = 140
        Me.Pedido_empleados.Visible = False
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(303, 22)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(32, 15)
        Me.Label21.TabIndex = 142
        Me.Label21.Text = "ETT"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(1109, 50)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(0, 13)
        Me.Label22.TabIndex = 141
        Me.Label22.Visible = False
        '
        'Lista_pedidos_empleados
        '
        Me.Lista_pedidos_empleados.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lista_pedidos_empleados.FormattingEnabled = True
        Me.Lista_pedidos_empleados.ItemHeight = 15
        Me.Lista_pedidos_empleados.Location = New System.Drawing.Point(1111, 39)
        Me.Lista_pedidos_empleados.MaximumSize = New System.Drawing.Size(315, 394)
        Me.Lista_pedidos_empleados.Name = "Lista_pedidos_empleados"
        Me.Lista_pedidos_empleados.Size = New System.Drawing.Size(181, 79)
        Me.Lista_pedidos_empleados.TabIndex = 143
        Me.Lista_pedidos_empleados.Visible = False
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(1206, 215)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(75, 17)
        Me.CheckBox4.TabIndex = 150
        Me.CheckBox4.Text = "Incidencia"
        Me.CheckBox4.UseVisualStyleBackColor = True
        Me.CheckBox4.Visible = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(1027, 283)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(266, 15)
        Me.Label20.TabIndex = 146
        Me.Label20.Text = "Datos Contrato Vigente / Último Contrato"
        Me.Label20.Visible = False
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(1149, 215)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(51, 17)
        Me.CheckBox3.TabIndex = 149
        Me.CheckBox3.Text = "Dieta"
        Me.CheckBox3.UseVisualStyleBackColor = True
        Me.CheckBox3.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TextBox6)
        Me.Panel2.Controls.Add(Me.Label60)
        Me.Panel2.Controls.Add(Me.TextBox5)
        Me.Panel2.Controls.Add(Me.Label59)
        Me.Panel2.Controls.Add(Me.TextBox20)
        Me.Panel2.Controls.Add(Me.TextBox19)
        Me.Panel2.Controls.Add(Me.TextBox18)
        Me.Panel2.Controls.Add(Me.TextBox3)
        Me.Panel2.Controls.Add(Me.TextBox2)
        Me.Panel2.Controls.Add(Me.Label52)
        Me.Panel2.Controls.Add(Me.Label51)
        Me.Panel2.Controls.Add(Me.Label50)
        Me.Panel2.Controls.Add(Me.Label49)
        Me.Panel2.Controls.Add(Me.Label48)
        Me.Panel2.Location = New System.Drawing.Point(1030, 301)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(286, 245)
        Me.Panel2.TabIndex = 145
        Me.Panel2.Visible = False
        '
        'TextBox6
        '
        Me.TextBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox6.Location = New System.Drawing.Point(123, 173)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(59, 21)
        Me.TextBox6.TabIndex = 156
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label60.Location = New System.Drawing.Point(11, 176)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(70, 15)
        Me.Label60.TabIndex = 155
        Me.Label60.Text = "Horas Falta"
        '
        'TextBox5
        '
        Me.TextBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox5.Location = New System.Drawing.Point(123, 141)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(59, 21)
        Me.TextBox5.TabIndex = 154
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.Location = New System.Drawing.Point(11, 144)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(96, 15)
        Me.Label59.TabIndex = 153
        Me.Label59.Text = "Horas Dom Fest"
        '
        'TextBox20
        '
        Me.TextBox20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox20.Location = New System.Drawing.Point(123, 205)
        Me.TextBox20.Name = "TextBox20"
        Me.TextBox20.Size = New System.Drawing.Size(59, 21)
        Me.TextBox20.TabIndex = 152
        '
        'TextBox19
        '
        Me.TextBox19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox19.Location = New System.Drawing.Point(123, 109)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(59, 21)
        Me.TextBox19.TabIndex = 151
        '
        'TextBox18
        '
        Me.TextBox18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox18.Location = New System.Drawing.Point(123, 77)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(59, 21)
        Me.TextBox18.TabIndex = 150
        '
        'TextBox3
        '
        Me.TextBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox3.Location = New System.Drawing.Point(123, 45)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(59, 21)
        Me.TextBox3.TabIndex = 149
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(123, 13)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(59, 21)
        Me.TextBox2.TabIndex = 148
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.Location = New System.Drawing.Point(11, 208)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(70, 15)
        Me.Label52.TabIndex = 147
        Me.Label52.Text = "Total Horas"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.Location = New System.Drawing.Point(11, 112)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(112, 15)
        Me.Label51.TabIndex = 146
        Me.Label51.Text = "Horas Sabado Fest"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.Location = New System.Drawing.Point(11, 80)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(77, 15)
        Me.Label50.TabIndex = 145
        Me.Label50.Text = "Horas Extras"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(11, 48)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(97, 15)
        Me.Label49.TabIndex = 144
        Me.Label49.Text = "Horas Normales"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(11, 16)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(93, 15)
        Me.Label48.TabIndex = 143
        Me.Label48.Text = "Días trabajados"
        '
        'Etts
        '
        Me.Etts.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Etts.Location = New System.Drawing.Point(341, 19)
        Me.Etts.Name = "Etts"
        Me.Etts.Size = New System.Drawing.Size(201, 21)
        Me.Etts.TabIndex = 136
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(1145, 238)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(101, 17)
        Me.CheckBox2.TabIndex = 148
        Me.CheckBox2.Text = "Desplazamiento"
        Me.CheckBox2.UseVisualStyleBackColor = True
        Me.CheckBox2.Visible = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(996, 20)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(110, 15)
        Me.Label23.TabIndex = 138
        Me.Label23.Text = "Contrato/Pedido"
        Me.Label23.Visible = False
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(348, 52)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(0, 13)
        Me.Label24.TabIndex = 137
        '
        'Lista_etts
        '
        Me.Lista_etts.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lista_etts.FormattingEnabled = True
        Me.Lista_etts.ItemHeight = 15
        Me.Lista_etts.Location = New System.Drawing.Point(341, 41)
        Me.Lista_etts.MaximumSize = New System.Drawing.Size(315, 394)
        Me.Lista_etts.Name = "Lista_etts"
        Me.Lista_etts.Size = New System.Drawing.Size(200, 394)
        Me.Lista_etts.TabIndex = 139
        '
        'Button1
        '
        Me.Button1.Image = My.Resources.Resources.folder
        Me.Button1.Location = New System.Drawing.Point(1090, 215)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 40)
        Me.Button1.TabIndex = 144
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'TabPage_certificar
        '
        Me.TabPage_certificar.Controls.Add(Me.tlp_certificar)
        Me.TabPage_certificar.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_certificar.Name = "TabPage_certificar"
        Me.TabPage_certificar.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_certificar.Size = New System.Drawing.Size(1333, 607)
        Me.TabPage_certificar.TabIndex = 2
        Me.TabPage_certificar.Text = "Certificar"
        Me.TabPage_certificar.UseVisualStyleBackColor = True
        '
        'tlp_certificar
        '
        Me.tlp_certificar.ColumnCount = 15
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.666667!))
        Me.tlp_certificar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp_certificar.Location = New System.Drawing.Point(3, 3)
        Me.tlp_certificar.Name = "tlp_certificar"
        Me.tlp_certificar.RowCount = 15
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 7.692308!))
        Me.tlp_certificar.Size = New System.Drawing.Size(1327, 601)
        Me.tlp_certificar.TabIndex = 0
        '
        'BackgroundWorker_cargarDatos
        '
        Me.BackgroundWorker_cargarDatos.WorkerSupportsCancellation = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Subcontratas_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1365, 659)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "Subcontratas_form"
        Me.Text = "Subcontratas"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage_subcontratas.ResumeLayout(False)
        Me.TabPage_subcontratas.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.dtg_pedidos_cybenor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Documentos_Ett.ResumeLayout(False)
        Me.Panel_Documentos_Ett.PerformLayout()
        Me.TabPage_empl_subc.ResumeLayout(False)
        Me.TabPage_empl_subc.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        CType(Me.grid_contratos_ett, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TabPage_certificar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
