Partial Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NuevoParte_form))
        Me.TabPicaje = New System.Windows.Forms.TabControl()
        Me.TabPage_datos = New System.Windows.Forms.TabPage()
        Me.bt_renombrar_subasunto = New System.Windows.Forms.Button()
        Me.buscarCerrados = New System.Windows.Forms.CheckBox()
        Me.lista_asuntos = New System.Windows.Forms.ListBox()
        Me.lista_subasuntos = New System.Windows.Forms.ListBox()
        Me.h_huelga = New CampoHoras()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.h_sanciones = New CampoHoras()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.cod_parte = New System.Windows.Forms.ComboBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.responsable = New System.Windows.Forms.TextBox()
        Me.block_responsable = New System.Windows.Forms.Button()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.nuevo_asunto = New System.Windows.Forms.Button()
        Me.porcentaje_jornada = New System.Windows.Forms.TextBox()
        Me.jornada = New System.Windows.Forms.Label()
        Me.desbloquear_horas = New System.Windows.Forms.Button()
        Me.btn_borrar_subasunto = New System.Windows.Forms.Button()
        Me.subasunto = New System.Windows.Forms.TextBox()
        Me.Importar = New System.Windows.Forms.Button()
        Me.festivo = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.guardar = New System.Windows.Forms.Button()
        Me.info_empleados = New System.Windows.Forms.Label()
        Me.cancelar = New System.Windows.Forms.Button()
        Me.info_fechas = New System.Windows.Forms.Label()
        Me.cod_RRHH = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.lock_asunto = New System.Windows.Forms.Button()
        Me.asunto = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.d_i = New System.Windows.Forms.TextBox()
        Me.ver_total = New System.Windows.Forms.Button()
        Me.ano = New System.Windows.Forms.NumericUpDown()
        Me.mes = New System.Windows.Forms.NumericUpDown()
        Me.dia = New System.Windows.Forms.NumericUpDown()
        Me.empleados = New System.Windows.Forms.TextBox()
        Me.lock_empleado = New System.Windows.Forms.Button()
        Me.lock_year = New System.Windows.Forms.Button()
        Me.lock_month = New System.Windows.Forms.Button()
        Me.lock_day = New System.Windows.Forms.Button()
        Me.new_subasunto = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pendiente_rev = New System.Windows.Forms.CheckBox()
        Me.notas = New System.Windows.Forms.RichTextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cc = New System.Windows.Forms.TextBox()
        Me.retribucion = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.h_extra_noct_mant = New CampoHoras()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.h_extra_fest_mant = New CampoHoras()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.h_extras_nocturnas = New CampoHoras()
        Me.h_extras_mantenimiento = New CampoHoras()
        Me.l = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.h_normales = New CampoHoras()
        Me.h_extras = New CampoHoras()
        Me.h_festivos = New CampoHoras()
        Me.h_permNoRet = New CampoHoras()
        Me.h_permRet = New CampoHoras()
        Me.h_sindicales = New CampoHoras()
        Me.h_faltaInjust = New CampoHoras()
        Me.h_altaPrev = New CampoHoras()
        Me.h_medico = New CampoHoras()
        Me.h_compensado = New CampoHoras()
        Me.h_vacaciones = New CampoHoras()
        Me.h_incapac = New CampoHoras()
        Me.h_noct = New CampoHoras()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.estado_asunto = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lista_autocomplete = New System.Windows.Forms.ListBox()
        Me.lista_responsables = New System.Windows.Forms.ListBox()
        Me.TabPage_multiple = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cargar_emple_todos_subasuntos = New System.Windows.Forms.Button()
        Me.cargar_emple_subasunto = New System.Windows.Forms.Button()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.limpiar_empleados = New System.Windows.Forms.Button()
        Me.emple_select = New System.Windows.Forms.ListBox()
        Me.total_empleados = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.empleado_mult = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.cancel_mult = New System.Windows.Forms.Button()
        Me.guardar_mult = New System.Windows.Forms.Button()
        Me.lista_centros = New System.Windows.Forms.ListBox()
        Me.centro = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.listado_empleados = New System.Windows.Forms.CheckedListBox()
        Me.ayuda = New System.Windows.Forms.LinkLabel()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.porcentaje = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar2 = New System.Windows.Forms.ToolStripProgressBar()
        Me.porcentaje2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.total_fechas = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.listado_fechas = New System.Windows.Forms.ListBox()
        Me.ultimo_picaje_worker = New System.ComponentModel.BackgroundWorker()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.grid_picaje_dia = New System.Windows.Forms.DataGridView()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.grupo_informacion = New System.Windows.Forms.GroupBox()
        Me.fecha_contrato = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.tipo_asunto_label = New System.Windows.Forms.Label()
        Me.baja = New System.Windows.Forms.Label()
        Me.email_responsable = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.email_empleado = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.tlf_empleado = New System.Windows.Forms.Label()
        Me.tlf_responsable = New System.Windows.Forms.Label()
        Me.responsable_asunto = New System.Windows.Forms.Label()
        Me.nombre_asunto = New System.Windows.Forms.Label()
        Me.grid_ult_picaje = New System.Windows.Forms.DataGridView()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.calendario = New CustomControls.MonthCalendar()
        Me.eleccion_empleado_worker = New System.ComponentModel.BackgroundWorker()
        Me.festivo_worker = New System.ComponentModel.BackgroundWorker()
        Me.recalcularEmpleados_worker = New System.ComponentModel.BackgroundWorker()
        Me.tipos_horas_worker = New System.ComponentModel.BackgroundWorker()
        Me.cargarPicaje_work = New System.ComponentModel.BackgroundWorker()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.loaderResumen_worker = New System.ComponentModel.BackgroundWorker()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.total_convencionales = New System.Windows.Forms.Label()
        Me.total_otras = New System.Windows.Forms.Label()
        Me.ToolTip_block_dia = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_block_mes = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_block_ano = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_block_empleado = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_block_asunto = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_nuevo_asunto = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_resumen = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_guardar = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_cancelar = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_new_calendario = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_limpiar_lista = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_borrar_subasunto = New System.Windows.Forms.ToolTip(Me.components)
        Me.resumen_worker = New System.ComponentModel.BackgroundWorker()
        Me.calendario_worker = New System.ComponentModel.BackgroundWorker()
        Me.cargaInicial_worker = New System.ComponentModel.BackgroundWorker()
        Me.cargaDatos_worker = New System.ComponentModel.BackgroundWorker()
        Me.pdteError = New System.Windows.Forms.Label()
        Me.new_calendario = New System.Windows.Forms.Button()
        Me.limpiar_horas = New System.Windows.Forms.Button()
        Me.grid_partes = New System.Windows.Forms.DataGridView()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.partes_worker = New System.ComponentModel.BackgroundWorker()
        Me.ToolTip_btn_subasuntoEmpl = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_todosSubasuntosEmpl = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.BackgroundWorkerCola = New System.ComponentModel.BackgroundWorker()
        Me.ToolTip_renombrar_subasunto = New System.Windows.Forms.ToolTip(Me.components)
        Me.bt_asignar_delegacion = New System.Windows.Forms.Button()
        Me.ToolTip1_asignar_delegacion = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabPicaje.SuspendLayout()
        Me.TabPage_datos.SuspendLayout()
        CType(Me.h_huelga, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_sanciones, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.ano, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dia, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.h_extra_noct_mant, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_extra_fest_mant, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_extras_nocturnas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_extras_mantenimiento, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_normales, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_extras, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_festivos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_permNoRet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_permRet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_sindicales, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_faltaInjust, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_altaPrev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_medico, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_compensado, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_vacaciones, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_incapac, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.h_noct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage_multiple.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.grid_picaje_dia, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grupo_informacion.SuspendLayout()
        CType(Me.grid_ult_picaje, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grid_partes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabPicaje
        '
        Me.TabPicaje.Controls.Add(Me.TabPage_datos)
        Me.TabPicaje.Controls.Add(Me.TabPage_multiple)
        Me.TabPicaje.Location = New System.Drawing.Point(-1, 1)
        Me.TabPicaje.Name = "TabPicaje"
        Me.TabPicaje.SelectedIndex = 0
        Me.TabPicaje.Size = New System.Drawing.Size(744, 781)
        Me.TabPicaje.TabIndex = 0
        '
        'TabPage_datos
        '
        Me.TabPage_datos.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage_datos.Controls.Add(Me.bt_asignar_delegacion)
        Me.TabPage_datos.Controls.Add(Me.bt_renombrar_subasunto)
        Me.TabPage_datos.Controls.Add(Me.buscarCerrados)
        Me.TabPage_datos.Controls.Add(Me.lista_asuntos)
        Me.TabPage_datos.Controls.Add(Me.lista_subasuntos)
        Me.TabPage_datos.Controls.Add(Me.h_huelga)
        Me.TabPage_datos.Controls.Add(Me.Label45)
        Me.TabPage_datos.Controls.Add(Me.h_sanciones)
        Me.TabPage_datos.Controls.Add(Me.Label44)
        Me.TabPage_datos.Controls.Add(Me.cod_parte)
        Me.TabPage_datos.Controls.Add(Me.Label42)
        Me.TabPage_datos.Controls.Add(Me.responsable)
        Me.TabPage_datos.Controls.Add(Me.block_responsable)
        Me.TabPage_datos.Controls.Add(Me.Label41)
        Me.TabPage_datos.Controls.Add(Me.nuevo_asunto)
        Me.TabPage_datos.Controls.Add(Me.porcentaje_jornada)
        Me.TabPage_datos.Controls.Add(Me.jornada)
        Me.TabPage_datos.Controls.Add(Me.desbloquear_horas)
        Me.TabPage_datos.Controls.Add(Me.btn_borrar_subasunto)
        Me.TabPage_datos.Controls.Add(Me.subasunto)
        Me.TabPage_datos.Controls.Add(Me.Importar)
        Me.TabPage_datos.Controls.Add(Me.festivo)
        Me.TabPage_datos.Controls.Add(Me.StatusStrip1)
        Me.TabPage_datos.Controls.Add(Me.guardar)
        Me.TabPage_datos.Controls.Add(Me.info_empleados)
        Me.TabPage_datos.Controls.Add(Me.cancelar)
        Me.TabPage_datos.Controls.Add(Me.info_fechas)
        Me.TabPage_datos.Controls.Add(Me.cod_RRHH)
        Me.TabPage_datos.Controls.Add(Me.Label28)
        Me.TabPage_datos.Controls.Add(Me.lock_asunto)
        Me.TabPage_datos.Controls.Add(Me.asunto)
        Me.TabPage_datos.Controls.Add(Me.Label22)
        Me.TabPage_datos.Controls.Add(Me.d_i)
        Me.TabPage_datos.Controls.Add(Me.ver_total)
        Me.TabPage_datos.Controls.Add(Me.ano)
        Me.TabPage_datos.Controls.Add(Me.mes)
        Me.TabPage_datos.Controls.Add(Me.dia)
        Me.TabPage_datos.Controls.Add(Me.empleados)
        Me.TabPage_datos.Controls.Add(Me.lock_empleado)
        Me.TabPage_datos.Controls.Add(Me.lock_year)
        Me.TabPage_datos.Controls.Add(Me.lock_month)
        Me.TabPage_datos.Controls.Add(Me.lock_day)
        Me.TabPage_datos.Controls.Add(Me.new_subasunto)
        Me.TabPage_datos.Controls.Add(Me.GroupBox1)
        Me.TabPage_datos.Controls.Add(Me.Label19)
        Me.TabPage_datos.Controls.Add(Me.cc)
        Me.TabPage_datos.Controls.Add(Me.retribucion)
        Me.TabPage_datos.Controls.Add(Me.Label4)
        Me.TabPage_datos.Controls.Add(Me.Label3)
        Me.TabPage_datos.Controls.Add(Me.Label2)
        Me.TabPage_datos.Controls.Add(Me.Label1)
        Me.TabPage_datos.Controls.Add(Me.h_extra_noct_mant)
        Me.TabPage_datos.Controls.Add(Me.Label35)
        Me.TabPage_datos.Controls.Add(Me.h_extra_fest_mant)
        Me.TabPage_datos.Controls.Add(Me.Label20)
        Me.TabPage_datos.Controls.Add(Me.h_extras_nocturnas)
        Me.TabPage_datos.Controls.Add(Me.h_extras_mantenimiento)
        Me.TabPage_datos.Controls.Add(Me.l)
        Me.TabPage_datos.Controls.Add(Me.Label21)
        Me.TabPage_datos.Controls.Add(Me.Label6)
        Me.TabPage_datos.Controls.Add(Me.Label7)
        Me.TabPage_datos.Controls.Add(Me.Label8)
        Me.TabPage_datos.Controls.Add(Me.h_normales)
        Me.TabPage_datos.Controls.Add(Me.h_extras)
        Me.TabPage_datos.Controls.Add(Me.h_festivos)
        Me.TabPage_datos.Controls.Add(Me.h_permNoRet)
        Me.TabPage_datos.Controls.Add(Me.h_permRet)
        Me.TabPage_datos.Controls.Add(Me.h_sindicales)
        Me.TabPage_datos.Controls.Add(Me.h_faltaInjust)
        Me.TabPage_datos.Controls.Add(Me.h_altaPrev)
        Me.TabPage_datos.Controls.Add(Me.h_medico)
        Me.TabPage_datos.Controls.Add(Me.h_compensado)
        Me.TabPage_datos.Controls.Add(Me.h_vacaciones)
        Me.TabPage_datos.Controls.Add(Me.h_incapac)
        Me.TabPage_datos.Controls.Add(Me.h_noct)
        Me.TabPage_datos.Controls.Add(Me.Label18)
        Me.TabPage_datos.Controls.Add(Me.Label17)
        Me.TabPage_datos.Controls.Add(Me.Label16)
        Me.TabPage_datos.Controls.Add(Me.Label15)
        Me.TabPage_datos.Controls.Add(Me.Label14)
        Me.TabPage_datos.Controls.Add(Me.Label13)
        Me.TabPage_datos.Controls.Add(Me.Label12)
        Me.TabPage_datos.Controls.Add(Me.Label11)
        Me.TabPage_datos.Controls.Add(Me.Label10)
        Me.TabPage_datos.Controls.Add(Me.Label9)
        Me.TabPage_datos.Controls.Add(Me.estado_asunto)
        Me.TabPage_datos.Controls.Add(Me.Label5)
        Me.TabPage_datos.Controls.Add(Me.lista_autocomplete)
        Me.TabPage_datos.Controls.Add(Me.lista_responsables)
        Me.TabPage_datos.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage_datos.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_datos.Name = "TabPage_datos"
        Me.TabPage_datos.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_datos.Size = New System.Drawing.Size(736, 755)
        Me.TabPage_datos.TabIndex = 0
        Me.TabPage_datos.Text = "Inserción Simple"
        '
        'bt_renombrar_subasunto
        '
        Me.bt_renombrar_subasunto.Image = My.Resources.Resources.detalles
        Me.bt_renombrar_subasunto.Location = New System.Drawing.Point(482, 194)
        Me.bt_renombrar_subasunto.Name = "bt_renombrar_subasunto"
        Me.bt_renombrar_subasunto.Size = New System.Drawing.Size(27, 25)
        Me.bt_renombrar_subasunto.TabIndex = 252
        Me.bt_renombrar_subasunto.TabStop = False
        Me.bt_renombrar_subasunto.UseVisualStyleBackColor = True
        '
        'buscarCerrados
        '
        Me.buscarCerrados.Appearance = System.Windows.Forms.Appearance.Button
        Me.buscarCerrados.AutoSize = True
        Me.buscarCerrados.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.buscarCerrados.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.buscarCerrados.Location = New System.Drawing.Point(40, 236)
        Me.buscarCerrados.Name = "buscarCerrados"
        Me.buscarCerrados.Size = New System.Drawing.Size(73, 19)
        Me.buscarCerrados.TabIndex = 251
        Me.buscarCerrados.Text = "Cargar Cerrados"
        Me.buscarCerrados.UseVisualStyleBackColor = True
        '
        'lista_asuntos
        '
        Me.lista_asuntos.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lista_asuntos.FormattingEnabled = True
        Me.lista_asuntos.ItemHeight = 15
        Me.lista_asuntos.Location = New System.Drawing.Point(137, 217)
        Me.lista_asuntos.MaximumSize = New System.Drawing.Size(126, 274)
        Me.lista_asuntos.Name = "lista_asuntos"
        Me.lista_asuntos.Size = New System.Drawing.Size(126, 274)
        Me.lista_asuntos.TabIndex = 5
        '
        'lista_subasuntos
        '
        Me.lista_subasuntos.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lista_subasuntos.FormattingEnabled = True
        Me.lista_subasuntos.ItemHeight = 15
        Me.lista_subasuntos.Location = New System.Drawing.Point(283, 217)
        Me.lista_subasuntos.MaximumSize = New System.Drawing.Size(111, 274)
        Me.lista_subasuntos.Name = "lista_subasuntos"
        Me.lista_subasuntos.Size = New System.Drawing.Size(111, 274)
        Me.lista_subasuntos.TabIndex = 97
        Me.lista_subasuntos.TabStop = False
        '
        'h_huelga
        '
        Me.h_huelga.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_huelga.DecimalPlaces = 2
        Me.h_huelga.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_huelga.Location = New System.Drawing.Point(399, 465)
        Me.h_huelga.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_huelga.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_huelga.Name = "h_huelga"
        Me.h_huelga.Size = New System.Drawing.Size(74, 21)
        Me.h_huelga.TabIndex = 18
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.Location = New System.Drawing.Point(280, 469)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(47, 15)
        Me.Label45.TabIndex = 112
        Me.Label45.Text = "Huelga"
        '
        'h_sanciones
        '
        Me.h_sanciones.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_sanciones.DecimalPlaces = 2
        Me.h_sanciones.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_sanciones.Location = New System.Drawing.Point(635, 431)
        Me.h_sanciones.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_sanciones.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_sanciones.Name = "h_sanciones"
        Me.h_sanciones.Size = New System.Drawing.Size(74, 21)
        Me.h_sanciones.TabIndex = 24
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(495, 435)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(65, 15)
        Me.Label44.TabIndex = 110
        Me.Label44.Text = "Sanciones"
        '
        'cod_parte
        '
        Me.cod_parte.Enabled = False
        Me.cod_parte.ForeColor = System.Drawing.Color.DarkOrange
        Me.cod_parte.FormattingEnabled = True
        Me.cod_parte.Location = New System.Drawing.Point(609, 67)
        Me.cod_parte.Name = "cod_parte"
        Me.cod_parte.Size = New System.Drawing.Size(100, 24)
        Me.cod_parte.TabIndex = 109
        Me.cod_parte.TabStop = False
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(515, 72)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(64, 15)
        Me.Label42.TabIndex = 108
        Me.Label42.Text = "Cod. Parte"
        '
        'responsable
        '
        Me.responsable.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.responsable.Location = New System.Drawing.Point(137, 72)
        Me.responsable.Name = "responsable"
        Me.responsable.Size = New System.Drawing.Size(316, 21)
        Me.responsable.TabIndex = 2
        '
        'block_responsable
        '
        Me.block_responsable.Image = CType(resources.GetObject("block_responsable.Image"), System.Drawing.Image)
        Me.block_responsable.Location = New System.Drawing.Point(454, 70)
        Me.block_responsable.Name = "block_responsable"
        Me.block_responsable.Size = New System.Drawing.Size(27, 25)
        Me.block_responsable.TabIndex = 106
        Me.block_responsable.TabStop = False
        Me.block_responsable.UseVisualStyleBackColor = True
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(40, 76)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(80, 15)
        Me.Label41.TabIndex = 103
        Me.Label41.Text = "Responsable"
        '
        'nuevo_asunto
        '
        Me.nuevo_asunto.Image = My.Resources.Resources.añadir
        Me.nuevo_asunto.Location = New System.Drawing.Point(90, 201)
        Me.nuevo_asunto.Name = "nuevo_asunto"
        Me.nuevo_asunto.Size = New System.Drawing.Size(27, 25)
        Me.nuevo_asunto.TabIndex = 102
        Me.nuevo_asunto.TabStop = False
        Me.nuevo_asunto.UseVisualStyleBackColor = True
        '
        'porcentaje_jornada
        '
        Me.porcentaje_jornada.Enabled = False
        Me.porcentaje_jornada.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.porcentaje_jornada.Location = New System.Drawing.Point(609, 224)
        Me.porcentaje_jornada.Name = "porcentaje_jornada"
        Me.porcentaje_jornada.Size = New System.Drawing.Size(100, 21)
        Me.porcentaje_jornada.TabIndex = 101
        Me.porcentaje_jornada.TabStop = False
        '
        'jornada
        '
        Me.jornada.AutoSize = True
        Me.jornada.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.jornada.Location = New System.Drawing.Point(515, 229)
        Me.jornada.Name = "jornada"
        Me.jornada.Size = New System.Drawing.Size(66, 15)
        Me.jornada.TabIndex = 100
        Me.jornada.Text = "% Jornada"
        '
        'desbloquear_horas
        '
        Me.desbloquear_horas.Location = New System.Drawing.Point(596, 477)
        Me.desbloquear_horas.Name = "desbloquear_horas"
        Me.desbloquear_horas.Size = New System.Drawing.Size(113, 23)
        Me.desbloquear_horas.TabIndex = 99
        Me.desbloquear_horas.TabStop = False
        Me.desbloquear_horas.Text = "Desbloq. Horas"
        Me.desbloquear_horas.UseVisualStyleBackColor = True
        '
        'btn_borrar_subasunto
        '
        Me.btn_borrar_subasunto.Image = My.Resources.Resources.trash
        Me.btn_borrar_subasunto.Location = New System.Drawing.Point(454, 194)
        Me.btn_borrar_subasunto.Name = "btn_borrar_subasunto"
        Me.btn_borrar_subasunto.Size = New System.Drawing.Size(27, 25)
        Me.btn_borrar_subasunto.TabIndex = 98
        Me.btn_borrar_subasunto.TabStop = False
        Me.btn_borrar_subasunto.UseVisualStyleBackColor = True
        '
        'subasunto
        '
        Me.subasunto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.subasunto.Location = New System.Drawing.Point(283, 197)
        Me.subasunto.Name = "subasunto"
        Me.subasunto.Size = New System.Drawing.Size(111, 21)
        Me.subasunto.TabIndex = 96
        Me.subasunto.TabStop = False
        Me.subasunto.Tag = ""
        '
        'Importar
        '
        Me.Importar.Image = My.Resources.Resources.importar
        Me.Importar.Location = New System.Drawing.Point(656, 0)
        Me.Importar.Name = "Importar"
        Me.Importar.Size = New System.Drawing.Size(41, 33)
        Me.Importar.TabIndex = 95
        Me.Importar.TabStop = False
        Me.Importar.UseVisualStyleBackColor = True
        '
        'festivo
        '
        Me.festivo.AutoSize = True
        Me.festivo.ForeColor = System.Drawing.Color.DarkRed
        Me.festivo.Location = New System.Drawing.Point(518, 22)
        Me.festivo.Name = "festivo"
        Me.festivo.Size = New System.Drawing.Size(0, 16)
        Me.festivo.TabIndex = 91
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(3, 730)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(730, 22)
        Me.StatusStrip1.TabIndex = 90
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'guardar
        '
        Me.guardar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.guardar.Image = My.Resources.Resources.save
        Me.guardar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.guardar.Location = New System.Drawing.Point(281, 669)
        Me.guardar.Name = "guardar"
        Me.guardar.Size = New System.Drawing.Size(91, 34)
        Me.guardar.TabIndex = 25
        Me.guardar.Text = "(F12)"
        Me.guardar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.guardar.UseVisualStyleBackColor = True
        '
        'info_empleados
        '
        Me.info_empleados.AutoSize = True
        Me.info_empleados.Location = New System.Drawing.Point(140, 105)
        Me.info_empleados.Name = "info_empleados"
        Me.info_empleados.Size = New System.Drawing.Size(0, 16)
        Me.info_empleados.TabIndex = 88
        '
        'cancelar
        '
        Me.cancelar.Image = My.Resources.Resources.cancel
        Me.cancelar.Location = New System.Drawing.Point(389, 670)
        Me.cancelar.Name = "cancelar"
        Me.cancelar.Size = New System.Drawing.Size(47, 33)
        Me.cancelar.TabIndex = 26
        Me.cancelar.TabStop = False
        Me.cancelar.UseVisualStyleBackColor = True
        '
        'info_fechas
        '
        Me.info_fechas.AutoSize = True
        Me.info_fechas.Location = New System.Drawing.Point(140, 4)
        Me.info_fechas.Name = "info_fechas"
        Me.info_fechas.Size = New System.Drawing.Size(0, 16)
        Me.info_fechas.TabIndex = 87
        '
        'cod_RRHH
        '
        Me.cod_RRHH.Enabled = False
        Me.cod_RRHH.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cod_RRHH.Location = New System.Drawing.Point(609, 168)
        Me.cod_RRHH.Name = "cod_RRHH"
        Me.cod_RRHH.Size = New System.Drawing.Size(100, 21)
        Me.cod_RRHH.TabIndex = 86
        Me.cod_RRHH.TabStop = False
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(515, 173)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(92, 15)
        Me.Label28.TabIndex = 85
        Me.Label28.Text = "Cod. Empleado"
        '
        'lock_asunto
        '
        Me.lock_asunto.Image = CType(resources.GetObject("lock_asunto.Image"), System.Drawing.Image)
        Me.lock_asunto.Location = New System.Drawing.Point(398, 194)
        Me.lock_asunto.Name = "lock_asunto"
        Me.lock_asunto.Size = New System.Drawing.Size(27, 25)
        Me.lock_asunto.TabIndex = 82
        Me.lock_asunto.TabStop = False
        Me.lock_asunto.UseVisualStyleBackColor = True
        '
        'asunto
        '
        Me.asunto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.asunto.Location = New System.Drawing.Point(137, 197)
        Me.asunto.Name = "asunto"
        Me.asunto.Size = New System.Drawing.Size(126, 21)
        Me.asunto.TabIndex = 4
        Me.asunto.Tag = ""
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(515, 118)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(86, 15)
        Me.Label22.TabIndex = 78
        Me.Label22.Text = "Mano de Obra"
        '
        'd_i
        '
        Me.d_i.Enabled = False
        Me.d_i.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.d_i.Location = New System.Drawing.Point(608, 115)
        Me.d_i.Name = "d_i"
        Me.d_i.Size = New System.Drawing.Size(100, 21)
        Me.d_i.TabIndex = 57
        Me.d_i.TabStop = False
        '
        'ver_total
        '
        Me.ver_total.Image = My.Resources.Resources.detalles
        Me.ver_total.Location = New System.Drawing.Point(701, 0)
        Me.ver_total.Name = "ver_total"
        Me.ver_total.Size = New System.Drawing.Size(35, 33)
        Me.ver_total.TabIndex = 60
        Me.ver_total.TabStop = False
        Me.ver_total.UseVisualStyleBackColor = True
        '
        'ano
        '
        Me.ano.Enabled = False
        Me.ano.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ano.Location = New System.Drawing.Point(350, 23)
        Me.ano.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.ano.Name = "ano"
        Me.ano.Size = New System.Drawing.Size(74, 21)
        Me.ano.TabIndex = 53
        '
        'mes
        '
        Me.mes.Enabled = False
        Me.mes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mes.Location = New System.Drawing.Point(244, 23)
        Me.mes.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.mes.Name = "mes"
        Me.mes.Size = New System.Drawing.Size(74, 21)
        Me.mes.TabIndex = 51
        '
        'dia
        '
        Me.dia.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dia.Location = New System.Drawing.Point(137, 23)
        Me.dia.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.dia.Name = "dia"
        Me.dia.Size = New System.Drawing.Size(74, 21)
        Me.dia.TabIndex = 1
        '
        'empleados
        '
        Me.empleados.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.empleados.Location = New System.Drawing.Point(137, 130)
        Me.empleados.Name = "empleados"
        Me.empleados.Size = New System.Drawing.Size(315, 21)
        Me.empleados.TabIndex = 3
        '
        'lock_empleado
        '
        Me.lock_empleado.Image = CType(resources.GetObject("lock_empleado.Image"), System.Drawing.Image)
        Me.lock_empleado.Location = New System.Drawing.Point(454, 128)
        Me.lock_empleado.Name = "lock_empleado"
        Me.lock_empleado.Size = New System.Drawing.Size(27, 25)
        Me.lock_empleado.TabIndex = 55
        Me.lock_empleado.TabStop = False
        Me.lock_empleado.UseVisualStyleBackColor = True
        '
        'lock_year
        '
        Me.lock_year.Image = CType(resources.GetObject("lock_year.Image"), System.Drawing.Image)
        Me.lock_year.Location = New System.Drawing.Point(426, 21)
        Me.lock_year.Name = "lock_year"
        Me.lock_year.Size = New System.Drawing.Size(27, 25)
        Me.lock_year.TabIndex = 54
        Me.lock_year.TabStop = False
        Me.lock_year.UseVisualStyleBackColor = True
        '
        'lock_month
        '
        Me.lock_month.Image = CType(resources.GetObject("lock_month.Image"), System.Drawing.Image)
        Me.lock_month.Location = New System.Drawing.Point(320, 21)
        Me.lock_month.Name = "lock_month"
        Me.lock_month.Size = New System.Drawing.Size(27, 25)
        Me.lock_month.TabIndex = 52
        Me.lock_month.TabStop = False
        Me.lock_month.UseVisualStyleBackColor = True
        '
        'lock_day
        '
        Me.lock_day.Image = CType(resources.GetObject("lock_day.Image"), System.Drawing.Image)
        Me.lock_day.Location = New System.Drawing.Point(213, 21)
        Me.lock_day.Name = "lock_day"
        Me.lock_day.Size = New System.Drawing.Size(27, 25)
        Me.lock_day.TabIndex = 50
        Me.lock_day.TabStop = False
        Me.lock_day.UseVisualStyleBackColor = True
        '
        'new_subasunto
        '
        Me.new_subasunto.Image = My.Resources.Resources.añadir
        Me.new_subasunto.Location = New System.Drawing.Point(426, 194)
        Me.new_subasunto.Name = "new_subasunto"
        Me.new_subasunto.Size = New System.Drawing.Size(27, 25)
        Me.new_subasunto.TabIndex = 61
        Me.new_subasunto.TabStop = False
        Me.new_subasunto.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.pendiente_rev)
        Me.GroupBox1.Controls.Add(Me.notas)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(29, 494)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(680, 143)
        Me.GroupBox1.TabIndex = 250
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Notas"
        '
        'pendiente_rev
        '
        Me.pendiente_rev.AutoSize = True
        Me.pendiente_rev.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pendiente_rev.Location = New System.Drawing.Point(566, 12)
        Me.pendiente_rev.Name = "pendiente_rev"
        Me.pendiente_rev.Size = New System.Drawing.Size(98, 19)
        Me.pendiente_rev.TabIndex = 100
        Me.pendiente_rev.Text = "Pdte. Revisar"
        Me.pendiente_rev.UseVisualStyleBackColor = True
        '
        'notas
        '
        Me.notas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.notas.Location = New System.Drawing.Point(7, 35)
        Me.notas.Name = "notas"
        Me.notas.Size = New System.Drawing.Size(667, 102)
        Me.notas.TabIndex = 200
        Me.notas.Text = ""
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(266, 197)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(15, 22)
        Me.Label19.TabIndex = 24
        Me.Label19.Text = "/"
        '
        'cc
        '
        Me.cc.Enabled = False
        Me.cc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cc.Location = New System.Drawing.Point(137, 164)
        Me.cc.Name = "cc"
        Me.cc.Size = New System.Drawing.Size(316, 21)
        Me.cc.TabIndex = 56
        '
        'retribucion
        '
        Me.retribucion.Enabled = False
        Me.retribucion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.retribucion.Location = New System.Drawing.Point(609, 141)
        Me.retribucion.Name = "retribucion"
        Me.retribucion.Size = New System.Drawing.Size(100, 21)
        Me.retribucion.TabIndex = 58
        Me.retribucion.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(40, 204)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 15)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Asunto"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(40, 169)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Centro Trabajo"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(40, 134)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Empleado"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(40, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Fecha"
        '
        'h_extra_noct_mant
        '
        Me.h_extra_noct_mant.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_extra_noct_mant.DecimalPlaces = 2
        Me.h_extra_noct_mant.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_extra_noct_mant.Location = New System.Drawing.Point(396, 299)
        Me.h_extra_noct_mant.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_extra_noct_mant.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_extra_noct_mant.Name = "h_extra_noct_mant"
        Me.h_extra_noct_mant.Size = New System.Drawing.Size(74, 21)
        Me.h_extra_noct_mant.TabIndex = 13
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(277, 303)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(112, 15)
        Me.Label35.TabIndex = 92
        Me.Label35.Text = "H.Extras Noct.Mant"
        '
        'h_extra_fest_mant
        '
        Me.h_extra_fest_mant.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_extra_fest_mant.DecimalPlaces = 2
        Me.h_extra_fest_mant.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_extra_fest_mant.Location = New System.Drawing.Point(184, 397)
        Me.h_extra_fest_mant.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_extra_fest_mant.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_extra_fest_mant.Name = "h_extra_fest_mant"
        Me.h_extra_fest_mant.Size = New System.Drawing.Size(74, 21)
        Me.h_extra_fest_mant.TabIndex = 10
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(40, 398)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(110, 15)
        Me.Label20.TabIndex = 80
        Me.Label20.Text = "H.Extras Fest.Mant"
        '
        'h_extras_nocturnas
        '
        Me.h_extras_nocturnas.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_extras_nocturnas.DecimalPlaces = 2
        Me.h_extras_nocturnas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_extras_nocturnas.Location = New System.Drawing.Point(184, 433)
        Me.h_extras_nocturnas.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_extras_nocturnas.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_extras_nocturnas.Name = "h_extras_nocturnas"
        Me.h_extras_nocturnas.Size = New System.Drawing.Size(74, 21)
        Me.h_extras_nocturnas.TabIndex = 11
        '
        'h_extras_mantenimiento
        '
        Me.h_extras_mantenimiento.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_extras_mantenimiento.DecimalPlaces = 2
        Me.h_extras_mantenimiento.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_extras_mantenimiento.Location = New System.Drawing.Point(184, 360)
        Me.h_extras_mantenimiento.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_extras_mantenimiento.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_extras_mantenimiento.Name = "h_extras_mantenimiento"
        Me.h_extras_mantenimiento.Size = New System.Drawing.Size(74, 21)
        Me.h_extras_mantenimiento.TabIndex = 9
        '
        'l
        '
        Me.l.AutoSize = True
        Me.l.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.l.Location = New System.Drawing.Point(40, 434)
        Me.l.Name = "l"
        Me.l.Size = New System.Drawing.Size(112, 15)
        Me.l.TabIndex = 71
        Me.l.Text = "H.Extras Nocturnas"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(40, 361)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(139, 15)
        Me.Label21.TabIndex = 70
        Me.Label21.Text = "H.Extras Mantenimiento"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(40, 268)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(73, 15)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "H.Normales"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(40, 298)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 15)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "H.Extras"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(40, 329)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 15)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "H.Festivos"
        '
        'h_normales
        '
        Me.h_normales.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_normales.DecimalPlaces = 2
        Me.h_normales.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_normales.Location = New System.Drawing.Point(184, 264)
        Me.h_normales.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_normales.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_normales.Name = "h_normales"
        Me.h_normales.Size = New System.Drawing.Size(74, 21)
        Me.h_normales.TabIndex = 6
        '
        'h_extras
        '
        Me.h_extras.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_extras.DecimalPlaces = 2
        Me.h_extras.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_extras.Location = New System.Drawing.Point(184, 295)
        Me.h_extras.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_extras.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_extras.Name = "h_extras"
        Me.h_extras.Size = New System.Drawing.Size(74, 21)
        Me.h_extras.TabIndex = 7
        '
        'h_festivos
        '
        Me.h_festivos.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_festivos.DecimalPlaces = 2
        Me.h_festivos.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_festivos.Location = New System.Drawing.Point(184, 325)
        Me.h_festivos.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_festivos.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_festivos.Name = "h_festivos"
        Me.h_festivos.Size = New System.Drawing.Size(74, 21)
        Me.h_festivos.TabIndex = 8
        '
        'h_permNoRet
        '
        Me.h_permNoRet.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_permNoRet.DecimalPlaces = 2
        Me.h_permNoRet.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_permNoRet.Location = New System.Drawing.Point(635, 397)
        Me.h_permNoRet.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_permNoRet.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_permNoRet.Name = "h_permNoRet"
        Me.h_permNoRet.Size = New System.Drawing.Size(74, 21)
        Me.h_permNoRet.TabIndex = 23
        '
        'h_permRet
        '
        Me.h_permRet.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_permRet.DecimalPlaces = 2
        Me.h_permRet.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_permRet.Location = New System.Drawing.Point(635, 361)
        Me.h_permRet.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_permRet.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_permRet.Name = "h_permRet"
        Me.h_permRet.Size = New System.Drawing.Size(74, 21)
        Me.h_permRet.TabIndex = 22
        '
        'h_sindicales
        '
        Me.h_sindicales.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_sindicales.DecimalPlaces = 2
        Me.h_sindicales.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_sindicales.Location = New System.Drawing.Point(635, 329)
        Me.h_sindicales.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_sindicales.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_sindicales.Name = "h_sindicales"
        Me.h_sindicales.Size = New System.Drawing.Size(74, 21)
        Me.h_sindicales.TabIndex = 21
        '
        'h_faltaInjust
        '
        Me.h_faltaInjust.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_faltaInjust.DecimalPlaces = 2
        Me.h_faltaInjust.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_faltaInjust.Location = New System.Drawing.Point(635, 297)
        Me.h_faltaInjust.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_faltaInjust.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_faltaInjust.Name = "h_faltaInjust"
        Me.h_faltaInjust.Size = New System.Drawing.Size(74, 21)
        Me.h_faltaInjust.TabIndex = 20
        '
        'h_altaPrev
        '
        Me.h_altaPrev.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_altaPrev.DecimalPlaces = 2
        Me.h_altaPrev.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_altaPrev.Location = New System.Drawing.Point(635, 264)
        Me.h_altaPrev.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_altaPrev.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_altaPrev.Name = "h_altaPrev"
        Me.h_altaPrev.Size = New System.Drawing.Size(74, 21)
        Me.h_altaPrev.TabIndex = 19
        '
        'h_medico
        '
        Me.h_medico.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_medico.DecimalPlaces = 2
        Me.h_medico.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_medico.Location = New System.Drawing.Point(397, 431)
        Me.h_medico.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_medico.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_medico.Name = "h_medico"
        Me.h_medico.Size = New System.Drawing.Size(74, 21)
        Me.h_medico.TabIndex = 17
        '
        'h_compensado
        '
        Me.h_compensado.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_compensado.DecimalPlaces = 2
        Me.h_compensado.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_compensado.Location = New System.Drawing.Point(397, 396)
        Me.h_compensado.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_compensado.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_compensado.Name = "h_compensado"
        Me.h_compensado.Size = New System.Drawing.Size(74, 21)
        Me.h_compensado.TabIndex = 16
        '
        'h_vacaciones
        '
        Me.h_vacaciones.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_vacaciones.DecimalPlaces = 2
        Me.h_vacaciones.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_vacaciones.Location = New System.Drawing.Point(397, 365)
        Me.h_vacaciones.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_vacaciones.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_vacaciones.Name = "h_vacaciones"
        Me.h_vacaciones.Size = New System.Drawing.Size(74, 21)
        Me.h_vacaciones.TabIndex = 15
        '
        'h_incapac
        '
        Me.h_incapac.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_incapac.DecimalPlaces = 2
        Me.h_incapac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_incapac.Location = New System.Drawing.Point(397, 334)
        Me.h_incapac.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_incapac.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_incapac.Name = "h_incapac"
        Me.h_incapac.Size = New System.Drawing.Size(74, 21)
        Me.h_incapac.TabIndex = 14
        '
        'h_noct
        '
        Me.h_noct.Cursor = System.Windows.Forms.Cursors.Default
        Me.h_noct.DecimalPlaces = 2
        Me.h_noct.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.h_noct.Location = New System.Drawing.Point(397, 267)
        Me.h_noct.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.h_noct.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me.h_noct.Name = "h_noct"
        Me.h_noct.Size = New System.Drawing.Size(74, 21)
        Me.h_noct.TabIndex = 12
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(495, 401)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(132, 15)
        Me.Label18.TabIndex = 17
        Me.Label18.Text = "Permiso No Retribuido"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(495, 366)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(113, 15)
        Me.Label17.TabIndex = 16
        Me.Label17.Text = "Permiso Retribuido"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(495, 334)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(76, 15)
        Me.Label16.TabIndex = 15
        Me.Label16.Text = "H.Sindicales"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(495, 301)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(102, 15)
        Me.Label15.TabIndex = 14
        Me.Label15.Text = "Falta Injustificada"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(495, 271)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 15)
        Me.Label14.TabIndex = 13
        Me.Label14.Text = "Alta Previa"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(278, 435)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(99, 15)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "Consulta Médica"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(278, 400)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(106, 15)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "Des.Compensado"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(278, 370)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(70, 15)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Vacaciones"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(278, 338)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(106, 15)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "Incapac.Temporal"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(278, 269)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(75, 15)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "H.Nocturnas"
        '
        'estado_asunto
        '
        Me.estado_asunto.AutoSize = True
        Me.estado_asunto.ForeColor = System.Drawing.Color.DarkRed
        Me.estado_asunto.Location = New System.Drawing.Point(44, 235)
        Me.estado_asunto.Name = "estado_asunto"
        Me.estado_asunto.Size = New System.Drawing.Size(0, 16)
        Me.estado_asunto.TabIndex = 94
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(518, 145)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 15)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Retribución"
        '
        'lista_autocomplete
        '
        Me.lista_autocomplete.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lista_autocomplete.FormattingEnabled = True
        Me.lista_autocomplete.ItemHeight = 15
        Me.lista_autocomplete.Location = New System.Drawing.Point(138, 151)
        Me.lista_autocomplete.MaximumSize = New System.Drawing.Size(315, 334)
        Me.lista_autocomplete.Name = "lista_autocomplete"
        Me.lista_autocomplete.Size = New System.Drawing.Size(315, 334)
        Me.lista_autocomplete.TabIndex = 3
        '
        'lista_responsables
        '
        Me.lista_responsables.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lista_responsables.FormattingEnabled = True
        Me.lista_responsables.ItemHeight = 15
        Me.lista_responsables.Location = New System.Drawing.Point(137, 90)
        Me.lista_responsables.MaximumSize = New System.Drawing.Size(315, 394)
        Me.lista_responsables.Name = "lista_responsables"
        Me.lista_responsables.Size = New System.Drawing.Size(315, 394)
        Me.lista_responsables.TabIndex = 105
        '
        'TabPage_multiple
        '
        Me.TabPage_multiple.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage_multiple.Controls.Add(Me.GroupBox2)
        Me.TabPage_multiple.Controls.Add(Me.StatusStrip2)
        Me.TabPage_multiple.Controls.Add(Me.Label27)
        Me.TabPage_multiple.Controls.Add(Me.limpiar_empleados)
        Me.TabPage_multiple.Controls.Add(Me.emple_select)
        Me.TabPage_multiple.Controls.Add(Me.total_empleados)
        Me.TabPage_multiple.Controls.Add(Me.Label24)
        Me.TabPage_multiple.Controls.Add(Me.empleado_mult)
        Me.TabPage_multiple.Controls.Add(Me.Label29)
        Me.TabPage_multiple.Controls.Add(Me.cancel_mult)
        Me.TabPage_multiple.Controls.Add(Me.guardar_mult)
        Me.TabPage_multiple.Controls.Add(Me.lista_centros)
        Me.TabPage_multiple.Controls.Add(Me.centro)
        Me.TabPage_multiple.Controls.Add(Me.Label23)
        Me.TabPage_multiple.Controls.Add(Me.listado_empleados)
        Me.TabPage_multiple.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_multiple.Name = "TabPage_multiple"
        Me.TabPage_multiple.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_multiple.Size = New System.Drawing.Size(736, 755)
        Me.TabPage_multiple.TabIndex = 2
        Me.TabPage_multiple.Text = "Inserción Multiple"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cargar_emple_todos_subasuntos)
        Me.GroupBox2.Controls.Add(Me.cargar_emple_subasunto)
        Me.GroupBox2.Location = New System.Drawing.Point(483, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(243, 92)
        Me.GroupBox2.TabIndex = 94
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Carga Empleados"
        '
        'cargar_emple_todos_subasuntos
        '
        Me.cargar_emple_todos_subasuntos.BackColor = System.Drawing.Color.Gainsboro
        Me.cargar_emple_todos_subasuntos.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cargar_emple_todos_subasuntos.FlatAppearance.BorderSize = 2
        Me.cargar_emple_todos_subasuntos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cargar_emple_todos_subasuntos.Location = New System.Drawing.Point(135, 26)
        Me.cargar_emple_todos_subasuntos.Name = "cargar_emple_todos_subasuntos"
        Me.cargar_emple_todos_subasuntos.Size = New System.Drawing.Size(97, 41)
        Me.cargar_emple_todos_subasuntos.TabIndex = 93
        Me.cargar_emple_todos_subasuntos.Text = "Asunto Padre"
        Me.cargar_emple_todos_subasuntos.UseVisualStyleBackColor = False
        '
        'cargar_emple_subasunto
        '
        Me.cargar_emple_subasunto.BackColor = System.Drawing.Color.Gainsboro
        Me.cargar_emple_subasunto.FlatAppearance.BorderColor = System.Drawing.Color.Lime
        Me.cargar_emple_subasunto.FlatAppearance.BorderSize = 2
        Me.cargar_emple_subasunto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cargar_emple_subasunto.Location = New System.Drawing.Point(19, 26)
        Me.cargar_emple_subasunto.Name = "cargar_emple_subasunto"
        Me.cargar_emple_subasunto.Size = New System.Drawing.Size(97, 41)
        Me.cargar_emple_subasunto.TabIndex = 92
        Me.cargar_emple_subasunto.Text = "Subasunto"
        Me.cargar_emple_subasunto.UseVisualStyleBackColor = False
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Location = New System.Drawing.Point(3, 730)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(730, 22)
        Me.StatusStrip2.TabIndex = 91
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(508, 115)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(217, 20)
        Me.Label27.TabIndex = 3
        Me.Label27.Text = "Empleados seleccionados"
        '
        'limpiar_empleados
        '
        Me.limpiar_empleados.Image = CType(resources.GetObject("limpiar_empleados.Image"), System.Drawing.Image)
        Me.limpiar_empleados.Location = New System.Drawing.Point(694, 647)
        Me.limpiar_empleados.Name = "limpiar_empleados"
        Me.limpiar_empleados.Size = New System.Drawing.Size(31, 23)
        Me.limpiar_empleados.TabIndex = 55
        Me.limpiar_empleados.TabStop = False
        Me.limpiar_empleados.UseVisualStyleBackColor = True
        '
        'emple_select
        '
        Me.emple_select.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.emple_select.FormattingEnabled = True
        Me.emple_select.ItemHeight = 15
        Me.emple_select.Location = New System.Drawing.Point(509, 142)
        Me.emple_select.Name = "emple_select"
        Me.emple_select.Size = New System.Drawing.Size(217, 499)
        Me.emple_select.TabIndex = 5
        '
        'total_empleados
        '
        Me.total_empleados.Enabled = False
        Me.total_empleados.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.total_empleados.Location = New System.Drawing.Point(628, 648)
        Me.total_empleados.Name = "total_empleados"
        Me.total_empleados.Size = New System.Drawing.Size(66, 21)
        Me.total_empleados.TabIndex = 56
        Me.total_empleados.TabStop = False
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(507, 651)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(118, 15)
        Me.Label24.TabIndex = 55
        Me.Label24.Text = "Total Seleccionados"
        '
        'empleado_mult
        '
        Me.empleado_mult.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.empleado_mult.Location = New System.Drawing.Point(114, 55)
        Me.empleado_mult.Name = "empleado_mult"
        Me.empleado_mult.Size = New System.Drawing.Size(278, 21)
        Me.empleado_mult.TabIndex = 3
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(15, 57)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(64, 15)
        Me.Label29.TabIndex = 54
        Me.Label29.Text = "Empleado"
        '
        'cancel_mult
        '
        Me.cancel_mult.Image = My.Resources.Resources.cancel
        Me.cancel_mult.Location = New System.Drawing.Point(382, 675)
        Me.cancel_mult.Name = "cancel_mult"
        Me.cancel_mult.Size = New System.Drawing.Size(51, 35)
        Me.cancel_mult.TabIndex = 7
        Me.cancel_mult.TabStop = False
        Me.cancel_mult.UseVisualStyleBackColor = True
        '
        'guardar_mult
        '
        Me.guardar_mult.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.guardar_mult.Image = My.Resources.Resources.save
        Me.guardar_mult.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.guardar_mult.Location = New System.Drawing.Point(296, 675)
        Me.guardar_mult.Name = "guardar_mult"
        Me.guardar_mult.Size = New System.Drawing.Size(76, 35)
        Me.guardar_mult.TabIndex = 6
        Me.guardar_mult.Text = "(F12)"
        Me.guardar_mult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.guardar_mult.UseVisualStyleBackColor = True
        '
        'lista_centros
        '
        Me.lista_centros.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lista_centros.FormattingEnabled = True
        Me.lista_centros.ItemHeight = 15
        Me.lista_centros.Location = New System.Drawing.Point(114, 48)
        Me.lista_centros.Name = "lista_centros"
        Me.lista_centros.Size = New System.Drawing.Size(278, 139)
        Me.lista_centros.TabIndex = 2
        '
        'centro
        '
        Me.centro.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.centro.Location = New System.Drawing.Point(114, 26)
        Me.centro.Name = "centro"
        Me.centro.Size = New System.Drawing.Size(278, 21)
        Me.centro.TabIndex = 1
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(14, 29)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(88, 15)
        Me.Label23.TabIndex = 2
        Me.Label23.Text = "Centro Trabajo"
        '
        'listado_empleados
        '
        Me.listado_empleados.CheckOnClick = True
        Me.listado_empleados.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listado_empleados.FormattingEnabled = True
        Me.listado_empleados.Location = New System.Drawing.Point(19, 142)
        Me.listado_empleados.Name = "listado_empleados"
        Me.listado_empleados.Size = New System.Drawing.Size(481, 500)
        Me.listado_empleados.TabIndex = 4
        '
        'ayuda
        '
        Me.ayuda.AutoSize = True
        Me.ayuda.Location = New System.Drawing.Point(1315, 4)
        Me.ayuda.Name = "ayuda"
        Me.ayuda.Size = New System.Drawing.Size(58, 13)
        Me.ayuda.TabIndex = 96
        Me.ayuda.TabStop = True
        Me.ayuda.Text = "Ayuda (F1)"
        '
        'ProgressBar
        '
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(660, 16)
        '
        'porcentaje
        '
        Me.porcentaje.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.porcentaje.Name = "porcentaje"
        Me.porcentaje.Size = New System.Drawing.Size(27, 17)
        Me.porcentaje.Text = "0 %"
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(660, 16)
        '
        'porcentaje2
        '
        Me.porcentaje2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.porcentaje2.Name = "porcentaje2"
        Me.porcentaje2.Size = New System.Drawing.Size(27, 17)
        Me.porcentaje2.Text = "0 %"
        '
        'total_fechas
        '
        Me.total_fechas.Enabled = False
        Me.total_fechas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.total_fechas.Location = New System.Drawing.Point(870, 450)
        Me.total_fechas.Name = "total_fechas"
        Me.total_fechas.Size = New System.Drawing.Size(52, 21)
        Me.total_fechas.TabIndex = 52
        Me.total_fechas.TabStop = False
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(749, 453)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(118, 15)
        Me.Label25.TabIndex = 8
        Me.Label25.Text = "Total Seleccionados"
        '
        'listado_fechas
        '
        Me.listado_fechas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.listado_fechas.FormattingEnabled = True
        Me.listado_fechas.ItemHeight = 15
        Me.listado_fechas.Location = New System.Drawing.Point(6, -215)
        Me.listado_fechas.Name = "listado_fechas"
        Me.listado_fechas.Size = New System.Drawing.Size(206, 214)
        Me.listado_fechas.Sorted = True
        Me.listado_fechas.TabIndex = 8
        '
        'ultimo_picaje_worker
        '
        Me.ultimo_picaje_worker.WorkerSupportsCancellation = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(747, 23)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(433, 20)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "Picajes del mismo día para el empleado seleccionado"
        '
        'grid_picaje_dia
        '
        Me.grid_picaje_dia.AllowUserToAddRows = False
        Me.grid_picaje_dia.AllowUserToDeleteRows = False
        Me.grid_picaje_dia.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_picaje_dia.Location = New System.Drawing.Point(747, 48)
        Me.grid_picaje_dia.Name = "grid_picaje_dia"
        Me.grid_picaje_dia.ReadOnly = True
        Me.grid_picaje_dia.Size = New System.Drawing.Size(620, 182)
        Me.grid_picaje_dia.TabIndex = 2
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(0, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 782)
        Me.Splitter1.TabIndex = 57
        Me.Splitter1.TabStop = False
        '
        'grupo_informacion
        '
        Me.grupo_informacion.Controls.Add(Me.fecha_contrato)
        Me.grupo_informacion.Controls.Add(Me.Label38)
        Me.grupo_informacion.Controls.Add(Me.Label37)
        Me.grupo_informacion.Controls.Add(Me.tipo_asunto_label)
        Me.grupo_informacion.Controls.Add(Me.baja)
        Me.grupo_informacion.Controls.Add(Me.email_responsable)
        Me.grupo_informacion.Controls.Add(Me.Label36)
        Me.grupo_informacion.Controls.Add(Me.email_empleado)
        Me.grupo_informacion.Controls.Add(Me.Label34)
        Me.grupo_informacion.Controls.Add(Me.Label32)
        Me.grupo_informacion.Controls.Add(Me.Label31)
        Me.grupo_informacion.Controls.Add(Me.Label30)
        Me.grupo_informacion.Controls.Add(Me.tlf_empleado)
        Me.grupo_informacion.Controls.Add(Me.tlf_responsable)
        Me.grupo_informacion.Controls.Add(Me.responsable_asunto)
        Me.grupo_informacion.Controls.Add(Me.nombre_asunto)
        Me.grupo_informacion.Controls.Add(Me.listado_fechas)
        Me.grupo_informacion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grupo_informacion.Location = New System.Drawing.Point(742, 556)
        Me.grupo_informacion.Name = "grupo_informacion"
        Me.grupo_informacion.Size = New System.Drawing.Size(625, 224)
        Me.grupo_informacion.TabIndex = 58
        Me.grupo_informacion.TabStop = False
        Me.grupo_informacion.Text = "Información del Asunto y Empleado"
        '
        'fecha_contrato
        '
        Me.fecha_contrato.AutoSize = True
        Me.fecha_contrato.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fecha_contrato.Location = New System.Drawing.Point(382, 147)
        Me.fecha_contrato.Name = "fecha_contrato"
        Me.fecha_contrato.Size = New System.Drawing.Size(11, 15)
        Me.fecha_contrato.TabIndex = 95
        Me.fecha_contrato.Text = "-"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(374, 123)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(157, 15)
        Me.Label38.TabIndex = 94
        Me.Label38.Text = "F.Inicio - F.Fin Contrato"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(7, 77)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(82, 15)
        Me.Label37.TabIndex = 93
        Me.Label37.Text = "Tipo Asunto"
        '
        'tipo_asunto_label
        '
        Me.tipo_asunto_label.AutoSize = True
        Me.tipo_asunto_label.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tipo_asunto_label.Location = New System.Drawing.Point(15, 100)
        Me.tipo_asunto_label.Name = "tipo_asunto_label"
        Me.tipo_asunto_label.Size = New System.Drawing.Size(11, 15)
        Me.tipo_asunto_label.TabIndex = 92
        Me.tipo_asunto_label.Text = "-"
        '
        'baja
        '
        Me.baja.AutoSize = True
        Me.baja.ForeColor = System.Drawing.Color.DarkRed
        Me.baja.Location = New System.Drawing.Point(383, 188)
        Me.baja.Name = "baja"
        Me.baja.Size = New System.Drawing.Size(0, 20)
        Me.baja.TabIndex = 91
        '
        'email_responsable
        '
        Me.email_responsable.AutoSize = True
        Me.email_responsable.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.email_responsable.Location = New System.Drawing.Point(13, 188)
        Me.email_responsable.Name = "email_responsable"
        Me.email_responsable.Size = New System.Drawing.Size(11, 15)
        Me.email_responsable.TabIndex = 10
        Me.email_responsable.Text = "-"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(6, 168)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(132, 15)
        Me.Label36.TabIndex = 9
        Me.Label36.Text = "Email Responsable"
        '
        'email_empleado
        '
        Me.email_empleado.AutoSize = True
        Me.email_empleado.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.email_empleado.Location = New System.Drawing.Point(382, 100)
        Me.email_empleado.Name = "email_empleado"
        Me.email_empleado.Size = New System.Drawing.Size(11, 15)
        Me.email_empleado.TabIndex = 8
        Me.email_empleado.Text = "-"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(372, 77)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(113, 15)
        Me.Label34.TabIndex = 7
        Me.Label34.Text = "Email Empleado"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(372, 36)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(96, 15)
        Me.Label32.TabIndex = 6
        Me.Label32.Text = "Tlf. Empleado"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(6, 124)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(91, 15)
        Me.Label31.TabIndex = 5
        Me.Label31.Text = "Responsable"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(6, 36)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(105, 15)
        Me.Label30.TabIndex = 4
        Me.Label30.Text = "Nombre asunto"
        '
        'tlf_empleado
        '
        Me.tlf_empleado.AutoSize = True
        Me.tlf_empleado.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlf_empleado.Location = New System.Drawing.Point(382, 55)
        Me.tlf_empleado.Name = "tlf_empleado"
        Me.tlf_empleado.Size = New System.Drawing.Size(11, 15)
        Me.tlf_empleado.TabIndex = 3
        Me.tlf_empleado.Text = "-"
        '
        'tlf_responsable
        '
        Me.tlf_responsable.AutoSize = True
        Me.tlf_responsable.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlf_responsable.Location = New System.Drawing.Point(222, 147)
        Me.tlf_responsable.Name = "tlf_responsable"
        Me.tlf_responsable.Size = New System.Drawing.Size(11, 15)
        Me.tlf_responsable.TabIndex = 2
        Me.tlf_responsable.Text = "-"
        '
        'responsable_asunto
        '
        Me.responsable_asunto.AutoSize = True
        Me.responsable_asunto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.responsable_asunto.Location = New System.Drawing.Point(14, 147)
        Me.responsable_asunto.Name = "responsable_asunto"
        Me.responsable_asunto.Size = New System.Drawing.Size(11, 15)
        Me.responsable_asunto.TabIndex = 1
        Me.responsable_asunto.Text = "-"
        '
        'nombre_asunto
        '
        Me.nombre_asunto.AutoSize = True
        Me.nombre_asunto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nombre_asunto.Location = New System.Drawing.Point(14, 55)
        Me.nombre_asunto.Name = "nombre_asunto"
        Me.nombre_asunto.Size = New System.Drawing.Size(11, 15)
        Me.nombre_asunto.TabIndex = 0
        Me.nombre_asunto.Text = "-"
        '
        'grid_ult_picaje
        '
        Me.grid_ult_picaje.AllowUserToAddRows = False
        Me.grid_ult_picaje.AllowUserToDeleteRows = False
        Me.grid_ult_picaje.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_ult_picaje.Location = New System.Drawing.Point(747, 293)
        Me.grid_ult_picaje.Name = "grid_ult_picaje"
        Me.grid_ult_picaje.ReadOnly = True
        Me.grid_ult_picaje.Size = New System.Drawing.Size(620, 91)
        Me.grid_ult_picaje.TabIndex = 59
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(745, 270)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(132, 20)
        Me.Label33.TabIndex = 60
        Me.Label33.Text = "Mi último picaje"
        '
        'calendario
        '
        Me.calendario.CalendarDimensions = New System.Drawing.Size(4, 3)
        Me.calendario.ColorTable.Border = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(217, Byte), Integer))
        Me.calendario.ColorTable.DayActiveGradientBegin = System.Drawing.Color.SeaShell
        Me.calendario.ColorTable.DayActiveText = System.Drawing.Color.SteelBlue
        Me.calendario.ColorTable.DayActiveTodayCircleBorder = System.Drawing.Color.White
        Me.calendario.ColorTable.DaySelectedText = System.Drawing.Color.SteelBlue
        Me.calendario.ColorTable.DayText = System.Drawing.Color.DimGray
        Me.calendario.ColorTable.DayTextBold = System.Drawing.Color.Red
        Me.calendario.ColorTable.DayTodayCircleBorder = System.Drawing.Color.Transparent
        Me.calendario.HeaderFont = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.calendario.Location = New System.Drawing.Point(747, 23)
        Me.calendario.Name = "calendario"
        Me.calendario.ScrollChange = 12
        Me.calendario.SelectionRange = New System.Windows.Forms.SelectionRange(New Date(2021, 4, 8, 0, 0, 0, 0), New Date(2021, 4, 8, 0, 0, 0, 0))
        Me.calendario.ShowFooter = False
        Me.calendario.ShowWeekHeader = False
        Me.calendario.TabIndex = 7
        Me.calendario.ViewStart = New Date(2021, 1, 1, 0, 0, 0, 0)
        '
        'eleccion_empleado_worker
        '
        Me.eleccion_empleado_worker.WorkerSupportsCancellation = True
        '
        'festivo_worker
        '
        Me.festivo_worker.WorkerSupportsCancellation = True
        '
        'recalcularEmpleados_worker
        '
        Me.recalcularEmpleados_worker.WorkerSupportsCancellation = True
        '
        'tipos_horas_worker
        '
        Me.tipos_horas_worker.WorkerSupportsCancellation = True
        '
        'cargarPicaje_work
        '
        Me.cargarPicaje_work.WorkerSupportsCancellation = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog"
        '
        'loaderResumen_worker
        '
        Me.loaderResumen_worker.WorkerSupportsCancellation = True
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(751, 238)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(186, 15)
        Me.Label39.TabIndex = 96
        Me.Label39.Text = "Total horas convencionales:"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(1039, 236)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(81, 15)
        Me.Label40.TabIndex = 97
        Me.Label40.Text = "Total Otras:"
        '
        'total_convencionales
        '
        Me.total_convencionales.AutoSize = True
        Me.total_convencionales.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.total_convencionales.Location = New System.Drawing.Point(942, 238)
        Me.total_convencionales.Name = "total_convencionales"
        Me.total_convencionales.Size = New System.Drawing.Size(11, 15)
        Me.total_convencionales.TabIndex = 98
        Me.total_convencionales.Text = "-"
        '
        'total_otras
        '
        Me.total_otras.AutoSize = True
        Me.total_otras.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.total_otras.Location = New System.Drawing.Point(1126, 238)
        Me.total_otras.Name = "total_otras"
        Me.total_otras.Size = New System.Drawing.Size(11, 15)
        Me.total_otras.TabIndex = 99
        Me.total_otras.Text = "-"
        '
        'ToolTip_block_dia
        '
        Me.ToolTip_block_dia.ShowAlways = True
        '
        'ToolTip_block_mes
        '
        Me.ToolTip_block_mes.ShowAlways = True
        '
        'ToolTip_block_ano
        '
        Me.ToolTip_block_ano.ShowAlways = True
        '
        'ToolTip_block_empleado
        '
        Me.ToolTip_block_empleado.ShowAlways = True
        '
        'ToolTip_block_asunto
        '
        Me.ToolTip_block_asunto.ShowAlways = True
        '
        'ToolTip_nuevo_asunto
        '
        Me.ToolTip_nuevo_asunto.ShowAlways = True
        '
        'ToolTip_resumen
        '
        Me.ToolTip_resumen.ShowAlways = True
        '
        'ToolTip_guardar
        '
        Me.ToolTip_guardar.ShowAlways = True
        '
        'ToolTip_cancelar
        '
        Me.ToolTip_cancelar.ShowAlways = True
        '
        'ToolTip_new_calendario
        '
        Me.ToolTip_new_calendario.ShowAlways = True
        '
        'ToolTip_limpiar_lista
        '
        Me.ToolTip_limpiar_lista.ShowAlways = True
        '
        'resumen_worker
        '
        Me.resumen_worker.WorkerSupportsCancellation = True
        '
        'calendario_worker
        '
        Me.calendario_worker.WorkerSupportsCancellation = True
        '
        'cargaInicial_worker
        '
        Me.cargaInicial_worker.WorkerSupportsCancellation = True
        '
        'cargaDatos_worker
        '
        Me.cargaDatos_worker.WorkerSupportsCancellation = True
        '
        'pdteError
        '
        Me.pdteError.AutoSize = True
        Me.pdteError.Location = New System.Drawing.Point(1227, 4)
        Me.pdteError.Name = "pdteError"
        Me.pdteError.Size = New System.Drawing.Size(72, 13)
        Me.pdteError.TabIndex = 100
        Me.pdteError.Text = "Pendientes: 0"
        '
        'new_calendario
        '
        Me.new_calendario.Image = My.Resources.Resources.new_calendar
        Me.new_calendario.Location = New System.Drawing.Point(1322, 433)
        Me.new_calendario.Name = "new_calendario"
        Me.new_calendario.Size = New System.Drawing.Size(45, 45)
        Me.new_calendario.TabIndex = 62
        Me.new_calendario.UseVisualStyleBackColor = True
        Me.new_calendario.Visible = False
        '
        'limpiar_horas
        '
        Me.limpiar_horas.Image = CType(resources.GetObject("limpiar_horas.Image"), System.Drawing.Image)
        Me.limpiar_horas.Location = New System.Drawing.Point(922, 449)
        Me.limpiar_horas.Name = "limpiar_horas"
        Me.limpiar_horas.Size = New System.Drawing.Size(31, 23)
        Me.limpiar_horas.TabIndex = 53
        Me.limpiar_horas.TabStop = False
        Me.limpiar_horas.UseVisualStyleBackColor = True
        '
        'grid_partes
        '
        Me.grid_partes.AllowUserToAddRows = False
        Me.grid_partes.AllowUserToDeleteRows = False
        Me.grid_partes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_partes.Location = New System.Drawing.Point(747, 377)
        Me.grid_partes.Name = "grid_partes"
        Me.grid_partes.ReadOnly = True
        Me.grid_partes.Size = New System.Drawing.Size(620, 172)
        Me.grid_partes.TabIndex = 102
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(747, 352)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(142, 20)
        Me.Label43.TabIndex = 101
        Me.Label43.Text = "Picajes del parte"
        '
        'partes_worker
        '
        Me.partes_worker.WorkerSupportsCancellation = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'BackgroundWorkerCola
        '
        Me.BackgroundWorkerCola.WorkerSupportsCancellation = True
        '
        'bt_asignar_delegacion
        '
        Me.bt_asignar_delegacion.Image = My.Resources.Resources.user
        Me.bt_asignar_delegacion.Location = New System.Drawing.Point(511, 194)
        Me.bt_asignar_delegacion.Name = "bt_asignar_delegacion"
        Me.bt_asignar_delegacion.Size = New System.Drawing.Size(27, 25)
        Me.bt_asignar_delegacion.TabIndex = 253
        Me.bt_asignar_delegacion.TabStop = False
        Me.bt_asignar_delegacion.UseVisualStyleBackColor = True
        '
        'NuevoParte_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1374, 782)
        Me.Controls.Add(Me.calendario)
        Me.Controls.Add(Me.grid_partes)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.pdteError)
        Me.Controls.Add(Me.ayuda)
        Me.Controls.Add(Me.total_otras)
        Me.Controls.Add(Me.total_convencionales)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.grid_ult_picaje)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.grid_picaje_dia)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.TabPicaje)
        Me.Controls.Add(Me.new_calendario)
        Me.Controls.Add(Me.limpiar_horas)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.total_fechas)
        Me.Controls.Add(Me.grupo_informacion)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "NuevoParte_form"
        Me.Text = "Nuevo parte empleado"
        Me.TabPicaje.ResumeLayout(False)
        Me.TabPage_datos.ResumeLayout(False)
        Me.TabPage_datos.PerformLayout()
        CType(Me.h_huelga, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_sanciones, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.ano, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dia, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.h_extra_noct_mant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_extra_fest_mant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_extras_nocturnas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_extras_mantenimiento, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_normales, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_extras, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_festivos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_permNoRet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_permRet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_sindicales, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_faltaInjust, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_altaPrev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_medico, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_compensado, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_vacaciones, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_incapac, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.h_noct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage_multiple.ResumeLayout(False)
        Me.TabPage_multiple.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.grid_picaje_dia, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grupo_informacion.ResumeLayout(False)
        Me.grupo_informacion.PerformLayout()
        CType(Me.grid_ult_picaje, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid_partes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
