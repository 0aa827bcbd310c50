<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NuevoAsunto_form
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.asunto = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cliente = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cod_oferta = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.num_pedido_contrato = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.observaciones = New System.Windows.Forms.RichTextBox()
        Me.nombre_asunto = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.delegacion = New System.Windows.Forms.ComboBox()
        Me.cn = New System.Windows.Forms.ComboBox()
        Me.div = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.act = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.estado = New System.Windows.Forms.ComboBox()
        Me.crearAsunto = New System.Windows.Forms.Button()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.Bt_CambiarEstadoAsunto = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Asunto"
        '
        'asunto
        '
        Me.asunto.Location = New System.Drawing.Point(69, 26)
        Me.asunto.Name = "asunto"
        Me.asunto.Size = New System.Drawing.Size(115, 20)
        Me.asunto.TabIndex = 1
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(23, 69)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(61, 13)
        Me.label2.TabIndex = 2
        Me.label2.Text = "Delegación"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 107)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(22, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "CN"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(265, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Estado"
        '
        'cliente
        '
        Me.cliente.Location = New System.Drawing.Point(68, 139)
        Me.cliente.Name = "cliente"
        Me.cliente.Size = New System.Drawing.Size(191, 20)
        Me.cliente.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(23, 142)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Cliente"
        '
        'cod_oferta
        '
        Me.cod_oferta.Location = New System.Drawing.Point(336, 139)
        Me.cod_oferta.Name = "cod_oferta"
        Me.cod_oferta.Size = New System.Drawing.Size(101, 20)
        Me.cod_oferta.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(269, 142)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Cod. Oferta"
        '
        'num_pedido_contrato
        '
        Me.num_pedido_contrato.Location = New System.Drawing.Point(511, 139)
        Me.num_pedido_contrato.Name = "num_pedido_contrato"
        Me.num_pedido_contrato.Size = New System.Drawing.Size(120, 20)
        Me.num_pedido_contrato.TabIndex = 13
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(443, 142)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Nº Contrato"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(23, 178)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(78, 13)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Observaciones"
        '
        'observaciones
        '
        Me.observaciones.Location = New System.Drawing.Point(26, 194)
        Me.observaciones.Name = "observaciones"
        Me.observaciones.Size = New System.Drawing.Size(605, 116)
        Me.observaciones.TabIndex = 19
        Me.observaciones.Text = ""
        '
        'nombre_asunto
        '
        Me.nombre_asunto.Location = New System.Drawing.Point(252, 26)
        Me.nombre_asunto.Name = "nombre_asunto"
        Me.nombre_asunto.Size = New System.Drawing.Size(314, 20)
        Me.nombre_asunto.TabIndex = 21
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(202, 29)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(44, 13)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Nombre"
        '
        'delegacion
        '
        Me.delegacion.FormattingEnabled = True
        Me.delegacion.Location = New System.Drawing.Point(90, 66)
        Me.delegacion.Name = "delegacion"
        Me.delegacion.Size = New System.Drawing.Size(156, 21)
        Me.delegacion.TabIndex = 22
        '
        'cn
        '
        Me.cn.FormattingEnabled = True
        Me.cn.Location = New System.Drawing.Point(51, 104)
        Me.cn.Name = "cn"
        Me.cn.Size = New System.Drawing.Size(62, 21)
        Me.cn.TabIndex = 23
        '
        'div
        '
        Me.div.FormattingEnabled = True
        Me.div.Location = New System.Drawing.Point(157, 104)
        Me.div.Name = "div"
        Me.div.Size = New System.Drawing.Size(62, 21)
        Me.div.TabIndex = 25
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(128, 107)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(23, 13)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "Div"
        '
        'act
        '
        Me.act.FormattingEnabled = True
        Me.act.Location = New System.Drawing.Point(268, 104)
        Me.act.Name = "act"
        Me.act.Size = New System.Drawing.Size(62, 21)
        Me.act.TabIndex = 27
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(236, 107)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(23, 13)
        Me.Label13.TabIndex = 26
        Me.Label13.Text = "Act"
        '
        'estado
        '
        Me.estado.FormattingEnabled = True
        Me.estado.Location = New System.Drawing.Point(311, 66)
        Me.estado.Name = "estado"
        Me.estado.Size = New System.Drawing.Size(143, 21)
        Me.estado.TabIndex = 28
        '
        'crearAsunto
        '
        Me.crearAsunto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.crearAsunto.Image = My.Resources.Resources.save
        Me.crearAsunto.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.crearAsunto.Location = New System.Drawing.Point(290, 322)
        Me.crearAsunto.Name = "crearAsunto"
        Me.crearAsunto.Size = New System.Drawing.Size(75, 42)
        Me.crearAsunto.TabIndex = 29
        Me.crearAsunto.Text = "(F12)"
        Me.crearAsunto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.crearAsunto.UseVisualStyleBackColor = True
        '
        'BackgroundWorker1
        '
        '
        'Bt_CambiarEstadoAsunto
        '
        Me.Bt_CambiarEstadoAsunto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bt_CambiarEstadoAsunto.Image = My.Resources.Resources.save
        Me.Bt_CambiarEstadoAsunto.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Bt_CambiarEstadoAsunto.Location = New System.Drawing.Point(460, 62)
        Me.Bt_CambiarEstadoAsunto.Name = "Bt_CambiarEstadoAsunto"
        Me.Bt_CambiarEstadoAsunto.Size = New System.Drawing.Size(70, 30)
        Me.Bt_CambiarEstadoAsunto.TabIndex = 30
        Me.Bt_CambiarEstadoAsunto.Text = "(F12)"
        Me.Bt_CambiarEstadoAsunto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Bt_CambiarEstadoAsunto.UseVisualStyleBackColor = True
        '
        'NuevoAsunto_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(653, 376)
        Me.Controls.Add(Me.Bt_CambiarEstadoAsunto)
        Me.Controls.Add(Me.crearAsunto)
        Me.Controls.Add(Me.estado)
        Me.Controls.Add(Me.act)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.div)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.cn)
        Me.Controls.Add(Me.delegacion)
        Me.Controls.Add(Me.nombre_asunto)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.observaciones)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.num_pedido_contrato)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cod_oferta)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cliente)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.asunto)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NuevoAsunto_form"
        Me.Text = "Nuevo Asunto"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents asunto As TextBox
    Friend WithEvents label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents cliente As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents cod_oferta As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents num_pedido_contrato As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents observaciones As RichTextBox
    Friend WithEvents nombre_asunto As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents delegacion As ComboBox
    Friend WithEvents cn As ComboBox
    Friend WithEvents div As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents act As ComboBox
    Friend WithEvents Label13 As Label
    Friend WithEvents estado As ComboBox
    Friend WithEvents crearAsunto As Button
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Bt_CambiarEstadoAsunto As Button
End Class
