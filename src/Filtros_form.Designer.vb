<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Filtros_form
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Filtros_form))
        Me.grupo_empleados = New System.Windows.Forms.GroupBox()
        Me.aviso_empleado = New System.Windows.Forms.Label()
        Me.empleado = New System.Windows.Forms.TextBox()
        Me.lista_empleados = New System.Windows.Forms.ListBox()
        Me.limpiar_empleados = New System.Windows.Forms.Button()
        Me.listado_empleados_filtrado = New System.Windows.Forms.CheckedListBox()
        Me.grupo_centro = New System.Windows.Forms.GroupBox()
        Me.aviso_centro = New System.Windows.Forms.Label()
        Me.centro = New System.Windows.Forms.TextBox()
        Me.lista_centros = New System.Windows.Forms.ListBox()
        Me.limpiar_centros = New System.Windows.Forms.Button()
        Me.listado_centros_filtrado = New System.Windows.Forms.CheckedListBox()
        Me.grupo_fechas = New System.Windows.Forms.GroupBox()
        Me.aviso_fechas = New System.Windows.Forms.Label()
        Me.f_inicio_informe = New System.Windows.Forms.DateTimePicker()
        Me.f_fin_informe = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cancelar_informe = New System.Windows.Forms.Button()
        Me.generar_informe = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBoxTiposInformes = New System.Windows.Forms.GroupBox()
        Me.grupo_asuntos = New System.Windows.Forms.GroupBox()
        Me.aviso_asuntos = New System.Windows.Forms.Label()
        Me.asunto = New System.Windows.Forms.TextBox()
        Me.lista_asuntos = New System.Windows.Forms.ListBox()
        Me.limpiar_asuntos = New System.Windows.Forms.Button()
        Me.listado_asuntos_filtrado = New System.Windows.Forms.CheckedListBox()
        Me.grupo_opciones = New System.Windows.Forms.GroupBox()
        Me.BackgroundWorker_getDatos = New System.ComponentModel.BackgroundWorker()
        Me.ayuda = New System.Windows.Forms.LinkLabel()
        Me.informes_worker = New System.ComponentModel.BackgroundWorker()
        Me.open_generados = New System.Windows.Forms.Button()
        Me.ToolTipFolder = New System.Windows.Forms.ToolTip(Me.components)
        Me.grupo_cc = New System.Windows.Forms.GroupBox()
        Me.aviso_cc = New System.Windows.Forms.Label()
        Me.cuenta_cotizacion = New System.Windows.Forms.TextBox()
        Me.lista_cc = New System.Windows.Forms.ListBox()
        Me.limpiar_cc = New System.Windows.Forms.Button()
        Me.listado_cc_filtrado = New System.Windows.Forms.CheckedListBox()
        Me.grupo_empleados.SuspendLayout()
        Me.grupo_centro.SuspendLayout()
        Me.grupo_fechas.SuspendLayout()
        Me.grupo_asuntos.SuspendLayout()
        Me.grupo_cc.SuspendLayout()
        Me.SuspendLayout()
        '
        'grupo_empleados
        '
        Me.grupo_empleados.Controls.Add(Me.aviso_empleado)
        Me.grupo_empleados.Controls.Add(Me.empleado)
        Me.grupo_empleados.Controls.Add(Me.lista_empleados)
        Me.grupo_empleados.Controls.Add(Me.limpiar_empleados)
        Me.grupo_empleados.Controls.Add(Me.listado_empleados_filtrado)
        Me.grupo_empleados.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grupo_empleados.Location = New System.Drawing.Point(232, 359)
        Me.grupo_empleados.Name = "grupo_empleados"
        Me.grupo_empleados.Size = New System.Drawing.Size(502, 217)
        Me.grupo_empleados.TabIndex = 4
        Me.grupo_empleados.TabStop = False
        Me.grupo_empleados.Text = "Selección de Empleado"
        '
        'aviso_empleado
        '
        Me.aviso_empleado.AutoSize = True
        Me.aviso_empleado.BackColor = System.Drawing.Color.Transparent
        Me.aviso_empleado.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.aviso_empleado.ForeColor = System.Drawing.Color.Firebrick
        Me.aviso_empleado.Location = New System.Drawing.Point(61, 189)
        Me.aviso_empleado.Name = "aviso_empleado"
        Me.aviso_empleado.Size = New System.Drawing.Size(316, 20)
        Me.aviso_empleado.TabIndex = 58
        Me.aviso_empleado.Text = "No permitido para este tipo de informe"
        '
        'empleado
        '
        Me.empleado.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.empleado.Location = New System.Drawing.Point(8, 19)
        Me.empleado.Name = "empleado"
        Me.empleado.Size = New System.Drawing.Size(245, 21)
        Me.empleado.TabIndex = 6
        '
        'lista_empleados
        '
        Me.lista_empleados.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lista_empleados.FormattingEnabled = True
        Me.lista_empleados.ItemHeight = 15
        Me.lista_empleados.Location = New System.Drawing.Point(259, 19)
        Me.lista_empleados.Name = "lista_empleados"
        Me.lista_empleados.Size = New System.Drawing.Size(236, 169)
        Me.lista_empleados.TabIndex = 13
        Me.lista_empleados.TabStop = False
        '
        'limpiar_empleados
        '
        Me.limpiar_empleados.Image = CType(resources.GetObject("limpiar_empleados.Image"), System.Drawing.Image)
        Me.limpiar_empleados.Location = New System.Drawing.Point(464, 191)
        Me.limpiar_empleados.Name = "limpiar_empleados"
        Me.limpiar_empleados.Size = New System.Drawing.Size(31, 23)
        Me.limpiar_empleados.TabIndex = 57
        Me.limpiar_empleados.TabStop = False
        Me.limpiar_empleados.UseVisualStyleBackColor = True
        '
        'listado_empleados_filtrado
        '
        Me.listado_empleados_filtrado.FormattingEnabled = True
        Me.listado_empleados_filtrado.Location = New System.Drawing.Point(8, 46)
        Me.listado_empleados_filtrado.Name = "listado_empleados_filtrado"
        Me.listado_empleados_filtrado.Size = New System.Drawing.Size(245, 139)
        Me.listado_empleados_filtrado.TabIndex = 7
        '
        'grupo_centro
        '
        Me.grupo_centro.Controls.Add(Me.aviso_centro)
        Me.grupo_centro.Controls.Add(Me.centro)
        Me.grupo_centro.Controls.Add(Me.lista_centros)
        Me.grupo_centro.Controls.Add(Me.limpiar_centros)
        Me.grupo_centro.Controls.Add(Me.listado_centros_filtrado)
        Me.grupo_centro.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grupo_centro.Location = New System.Drawing.Point(747, 150)
        Me.grupo_centro.Name = "grupo_centro"
        Me.grupo_centro.Size = New System.Drawing.Size(502, 203)
        Me.grupo_centro.TabIndex = 3
        Me.grupo_centro.TabStop = False
        Me.grupo_centro.Text = "Selección de Centro Trabajo"
        '
        'aviso_centro
        '
        Me.aviso_centro.AutoSize = True
        Me.aviso_centro.BackColor = System.Drawing.Color.Transparent
        Me.aviso_centro.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.aviso_centro.ForeColor = System.Drawing.Color.Firebrick
        Me.aviso_centro.Location = New System.Drawing.Point(76, 175)
        Me.aviso_centro.Name = "aviso_centro"
        Me.aviso_centro.Size = New System.Drawing.Size(316, 20)
        Me.aviso_centro.TabIndex = 57
        Me.aviso_centro.Text = "No permitido para este tipo de informe"
        '
        'centro
        '
        Me.centro.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.centro.Location = New System.Drawing.Point(8, 19)
        Me.centro.Name = "centro"
        Me.centro.Size = New System.Drawing.Size(245, 21)
        Me.centro.TabIndex = 4
        '
        'lista_centros
        '
        Me.lista_centros.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lista_centros.FormattingEnabled = True
        Me.lista_centros.ItemHeight = 15
        Me.lista_centros.Location = New System.Drawing.Point(259, 20)
        Me.lista_centros.Name = "lista_centros"
        Me.lista_centros.Size = New System.Drawing.Size(237, 154)
        Me.lista_centros.TabIndex = 9
        Me.lista_centros.TabStop = False
        '
        'limpiar_centros
        '
        Me.limpiar_centros.Image = CType(resources.GetObject("limpiar_centros.Image"), System.Drawing.Image)
        Me.limpiar_centros.Location = New System.Drawing.Point(466, 176)
        Me.limpiar_centros.Name = "limpiar_centros"
        Me.limpiar_centros.Size = New System.Drawing.Size(31, 23)
        Me.limpiar_centros.TabIndex = 56
        Me.limpiar_centros.TabStop = False
        Me.limpiar_centros.UseVisualStyleBackColor = True
        '
        'listado_centros_filtrado
        '
        Me.listado_centros_filtrado.FormattingEnabled = True
        Me.listado_centros_filtrado.Location = New System.Drawing.Point(8, 46)
        Me.listado_centros_filtrado.Name = "listado_centros_filtrado"
        Me.listado_centros_filtrado.Size = New System.Drawing.Size(245, 124)
        Me.listado_centros_filtrado.TabIndex = 5
        '
        'grupo_fechas
        '
        Me.grupo_fechas.Controls.Add(Me.aviso_fechas)
        Me.grupo_fechas.Controls.Add(Me.f_inicio_informe)
        Me.grupo_fechas.Controls.Add(Me.f_fin_informe)
        Me.grupo_fechas.Controls.Add(Me.Label3)
        Me.grupo_fechas.Controls.Add(Me.Label4)
        Me.grupo_fechas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grupo_fechas.Location = New System.Drawing.Point(232, 19)
        Me.grupo_fechas.Name = "grupo_fechas"
        Me.grupo_fechas.Size = New System.Drawing.Size(502, 128)
        Me.grupo_fechas.TabIndex = 2
        Me.grupo_fechas.TabStop = False
        Me.grupo_fechas.Text = "Selección de fechas"
        '
        'aviso_fechas
        '
        Me.aviso_fechas.AutoSize = True
        Me.aviso_fechas.BackColor = System.Drawing.Color.Transparent
        Me.aviso_fechas.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.aviso_fechas.ForeColor = System.Drawing.Color.Firebrick
        Me.aviso_fechas.Location = New System.Drawing.Point(77, 73)
        Me.aviso_fechas.Name = "aviso_fechas"
        Me.aviso_fechas.Size = New System.Drawing.Size(316, 20)
        Me.aviso_fechas.TabIndex = 78
        Me.aviso_fechas.Text = "No permitido para este tipo de informe"
        '
        'f_inicio_informe
        '
        Me.f_inicio_informe.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.f_inicio_informe.Location = New System.Drawing.Point(141, 45)
        Me.f_inicio_informe.Name = "f_inicio_informe"
        Me.f_inicio_informe.Size = New System.Drawing.Size(104, 20)
        Me.f_inicio_informe.TabIndex = 2
        '
        'f_fin_informe
        '
        Me.f_fin_informe.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.f_fin_informe.Location = New System.Drawing.Point(309, 45)
        Me.f_fin_informe.Name = "f_fin_informe"
        Me.f_fin_informe.Size = New System.Drawing.Size(104, 20)
        Me.f_fin_informe.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(97, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Desde"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(268, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Hasta"
        '
        'cancelar_informe
        '
        Me.cancelar_informe.Location = New System.Drawing.Point(720, 596)
        Me.cancelar_informe.Name = "cancelar_informe"
        Me.cancelar_informe.Size = New System.Drawing.Size(75, 23)
        Me.cancelar_informe.TabIndex = 8
        Me.cancelar_informe.Text = "Cancelar"
        Me.cancelar_informe.UseVisualStyleBackColor = True
        '
        'generar_informe
        '
        Me.generar_informe.Location = New System.Drawing.Point(594, 596)
        Me.generar_informe.Name = "generar_informe"
        Me.generar_informe.Size = New System.Drawing.Size(75, 23)
        Me.generar_informe.TabIndex = 7
        Me.generar_informe.Text = "Generar"
        Me.generar_informe.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 20)
        Me.Label1.TabIndex = 72
        Me.Label1.Text = "Tipos de informes"
        '
        'GroupBoxTiposInformes
        '
        Me.GroupBoxTiposInformes.Location = New System.Drawing.Point(12, 41)
        Me.GroupBoxTiposInformes.Name = "GroupBoxTiposInformes"
        Me.GroupBoxTiposInformes.Size = New System.Drawing.Size(214, 535)
        Me.GroupBoxTiposInformes.TabIndex = 1
        Me.GroupBoxTiposInformes.TabStop = False
        '
        'grupo_asuntos
        '
        Me.grupo_asuntos.Controls.Add(Me.aviso_asuntos)
        Me.grupo_asuntos.Controls.Add(Me.asunto)
        Me.grupo_asuntos.Controls.Add(Me.lista_asuntos)
        Me.grupo_asuntos.Controls.Add(Me.limpiar_asuntos)
        Me.grupo_asuntos.Controls.Add(Me.listado_asuntos_filtrado)
        Me.grupo_asuntos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grupo_asuntos.Location = New System.Drawing.Point(747, 358)
        Me.grupo_asuntos.Name = "grupo_asuntos"
        Me.grupo_asuntos.Size = New System.Drawing.Size(505, 217)
        Me.grupo_asuntos.TabIndex = 5
        Me.grupo_asuntos.TabStop = False
        Me.grupo_asuntos.Text = "Selección de Asuntos"
        '
        'aviso_asuntos
        '
        Me.aviso_asuntos.AutoSize = True
        Me.aviso_asuntos.BackColor = System.Drawing.Color.Transparent
        Me.aviso_asuntos.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.aviso_asuntos.ForeColor = System.Drawing.Color.Firebrick
        Me.aviso_asuntos.Location = New System.Drawing.Point(78, 189)
        Me.aviso_asuntos.Name = "aviso_asuntos"
        Me.aviso_asuntos.Size = New System.Drawing.Size(316, 20)
        Me.aviso_asuntos.TabIndex = 59
        Me.aviso_asuntos.Text = "No permitido para este tipo de informe"
        '
        'asunto
        '
        Me.asunto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.asunto.Location = New System.Drawing.Point(10, 19)
        Me.asunto.Name = "asunto"
        Me.asunto.Size = New System.Drawing.Size(245, 21)
        Me.asunto.TabIndex = 4
        '
        'lista_asuntos
        '
        Me.lista_asuntos.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lista_asuntos.FormattingEnabled = True
        Me.lista_asuntos.ItemHeight = 15
        Me.lista_asuntos.Location = New System.Drawing.Point(261, 20)
        Me.lista_asuntos.Name = "lista_asuntos"
        Me.lista_asuntos.Size = New System.Drawing.Size(237, 169)
        Me.lista_asuntos.TabIndex = 9
        Me.lista_asuntos.TabStop = False
        '
        'limpiar_asuntos
        '
        Me.limpiar_asuntos.Image = CType(resources.GetObject("limpiar_asuntos.Image"), System.Drawing.Image)
        Me.limpiar_asuntos.Location = New System.Drawing.Point(467, 189)
        Me.limpiar_asuntos.Name = "limpiar_asuntos"
        Me.limpiar_asuntos.Size = New System.Drawing.Size(31, 23)
        Me.limpiar_asuntos.TabIndex = 56
        Me.limpiar_asuntos.TabStop = False
        Me.limpiar_asuntos.UseVisualStyleBackColor = True
        '
        'listado_asuntos_filtrado
        '
        Me.listado_asuntos_filtrado.FormattingEnabled = True
        Me.listado_asuntos_filtrado.Location = New System.Drawing.Point(10, 46)
        Me.listado_asuntos_filtrado.Name = "listado_asuntos_filtrado"
        Me.listado_asuntos_filtrado.Size = New System.Drawing.Size(245, 139)
        Me.listado_asuntos_filtrado.TabIndex = 5
        '
        'grupo_opciones
        '
        Me.grupo_opciones.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grupo_opciones.Location = New System.Drawing.Point(747, 19)
        Me.grupo_opciones.Name = "grupo_opciones"
        Me.grupo_opciones.Size = New System.Drawing.Size(505, 128)
        Me.grupo_opciones.TabIndex = 6
        Me.grupo_opciones.TabStop = False
        Me.grupo_opciones.Text = "Selección de opciones"
        '
        'ayuda
        '
        Me.ayuda.AutoSize = True
        Me.ayuda.Location = New System.Drawing.Point(1193, 2)
        Me.ayuda.Name = "ayuda"
        Me.ayuda.Size = New System.Drawing.Size(58, 13)
        Me.ayuda.TabIndex = 73
        Me.ayuda.TabStop = True
        Me.ayuda.Text = "Ayuda (F1)"
        '
        'open_generados
        '
        Me.open_generados.AccessibleDescription = "Informes Autogenerados"
        Me.open_generados.Image = My.Resources.Resources.folder
        Me.open_generados.Location = New System.Drawing.Point(16, 587)
        Me.open_generados.Name = "open_generados"
        Me.open_generados.Size = New System.Drawing.Size(55, 38)
        Me.open_generados.TabIndex = 74
        Me.open_generados.UseVisualStyleBackColor = True
        '
        'grupo_cc
        '
        Me.grupo_cc.Controls.Add(Me.aviso_cc)
        Me.grupo_cc.Controls.Add(Me.cuenta_cotizacion)
        Me.grupo_cc.Controls.Add(Me.lista_cc)
        Me.grupo_cc.Controls.Add(Me.limpiar_cc)
        Me.grupo_cc.Controls.Add(Me.listado_cc_filtrado)
        Me.grupo_cc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grupo_cc.Location = New System.Drawing.Point(232, 150)
        Me.grupo_cc.Name = "grupo_cc"
        Me.grupo_cc.Size = New System.Drawing.Size(505, 203)
        Me.grupo_cc.TabIndex = 58
        Me.grupo_cc.TabStop = False
        Me.grupo_cc.Text = "Selección de Cuenta Cotización"
        '
        'aviso_cc
        '
        Me.aviso_cc.AutoSize = True
        Me.aviso_cc.BackColor = System.Drawing.Color.Transparent
        Me.aviso_cc.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.aviso_cc.ForeColor = System.Drawing.Color.Firebrick
        Me.aviso_cc.Location = New System.Drawing.Point(76, 175)
        Me.aviso_cc.Name = "aviso_cc"
        Me.aviso_cc.Size = New System.Drawing.Size(316, 20)
        Me.aviso_cc.TabIndex = 57
        Me.aviso_cc.Text = "No permitido para este tipo de informe"
        '
        'cuenta_cotizacion
        '
        Me.cuenta_cotizacion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cuenta_cotizacion.Location = New System.Drawing.Point(10, 19)
        Me.cuenta_cotizacion.Name = "cuenta_cotizacion"
        Me.cuenta_cotizacion.Size = New System.Drawing.Size(245, 21)
        Me.cuenta_cotizacion.TabIndex = 4
        '
        'lista_cc
        '
        Me.lista_cc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lista_cc.FormattingEnabled = True
        Me.lista_cc.ItemHeight = 15
        Me.lista_cc.Location = New System.Drawing.Point(261, 20)
        Me.lista_cc.Name = "lista_cc"
        Me.lista_cc.Size = New System.Drawing.Size(237, 154)
        Me.lista_cc.TabIndex = 9
        Me.lista_cc.TabStop = False
        '
        'limpiar_cc
        '
        Me.limpiar_cc.Image = CType(resources.GetObject("limpiar_cc.Image"), System.Drawing.Image)
        Me.limpiar_cc.Location = New System.Drawing.Point(468, 175)
        Me.limpiar_cc.Name = "limpiar_cc"
        Me.limpiar_cc.Size = New System.Drawing.Size(31, 23)
        Me.limpiar_cc.TabIndex = 56
        Me.limpiar_cc.TabStop = False
        Me.limpiar_cc.UseVisualStyleBackColor = True
        '
        'listado_cc_filtrado
        '
        Me.listado_cc_filtrado.FormattingEnabled = True
        Me.listado_cc_filtrado.Location = New System.Drawing.Point(10, 46)
        Me.listado_cc_filtrado.Name = "listado_cc_filtrado"
        Me.listado_cc_filtrado.Size = New System.Drawing.Size(245, 124)
        Me.listado_cc_filtrado.TabIndex = 5
        '
        'Filtros_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1263, 645)
        Me.Controls.Add(Me.grupo_cc)
        Me.Controls.Add(Me.open_generados)
        Me.Controls.Add(Me.ayuda)
        Me.Controls.Add(Me.grupo_opciones)
        Me.Controls.Add(Me.grupo_asuntos)
        Me.Controls.Add(Me.GroupBoxTiposInformes)
        Me.Controls.Add(Me.grupo_empleados)
        Me.Controls.Add(Me.grupo_centro)
        Me.Controls.Add(Me.grupo_fechas)
        Me.Controls.Add(Me.cancelar_informe)
        Me.Controls.Add(Me.generar_informe)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Filtros_form"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Informes"
        Me.grupo_empleados.ResumeLayout(False)
        Me.grupo_empleados.PerformLayout()
        Me.grupo_centro.ResumeLayout(False)
        Me.grupo_centro.PerformLayout()
        Me.grupo_fechas.ResumeLayout(False)
        Me.grupo_fechas.PerformLayout()
        Me.grupo_asuntos.ResumeLayout(False)
        Me.grupo_asuntos.PerformLayout()
        Me.grupo_cc.ResumeLayout(False)
        Me.grupo_cc.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents grupo_empleados As GroupBox
    Friend WithEvents empleado As TextBox
    Friend WithEvents lista_empleados As ListBox
    Friend WithEvents limpiar_empleados As Button
    Friend WithEvents listado_empleados_filtrado As CheckedListBox
    Friend WithEvents grupo_centro As GroupBox
    Friend WithEvents centro As TextBox
    Friend WithEvents lista_centros As ListBox
    Friend WithEvents limpiar_centros As Button
    Friend WithEvents listado_centros_filtrado As CheckedListBox
    Friend WithEvents grupo_fechas As GroupBox
    Friend WithEvents f_inicio_informe As DateTimePicker
    Friend WithEvents f_fin_informe As DateTimePicker
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents cancelar_informe As Button
    Friend WithEvents generar_informe As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBoxTiposInformes As GroupBox
    Friend WithEvents grupo_asuntos As GroupBox
    Friend WithEvents asunto As TextBox
    Friend WithEvents lista_asuntos As ListBox
    Friend WithEvents limpiar_asuntos As Button
    Friend WithEvents listado_asuntos_filtrado As CheckedListBox
    Friend WithEvents grupo_opciones As GroupBox
    Friend WithEvents aviso_empleado As Label
    Friend WithEvents aviso_centro As Label
    Friend WithEvents aviso_fechas As Label
    Friend WithEvents aviso_asuntos As Label
    Friend WithEvents BackgroundWorker_getDatos As System.ComponentModel.BackgroundWorker
    Friend WithEvents ayuda As LinkLabel
    Friend WithEvents informes_worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents open_generados As Button
    Friend WithEvents ToolTipFolder As ToolTip
    Friend WithEvents grupo_cc As GroupBox
    Friend WithEvents aviso_cc As Label
    Friend WithEvents cuenta_cotizacion As TextBox
    Friend WithEvents lista_cc As ListBox
    Friend WithEvents limpiar_cc As Button
    Friend WithEvents listado_cc_filtrado As CheckedListBox
End Class
