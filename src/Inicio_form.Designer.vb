<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Inicio_form
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Inicio_form))
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.partes_worker = New System.ComponentModel.BackgroundWorker()
        Me.informes_worker = New System.ComponentModel.BackgroundWorker()
        Me.ficha_worker = New System.ComponentModel.BackgroundWorker()
        Me.configuracion_worker = New System.ComponentModel.BackgroundWorker()
        Me.salir = New System.Windows.Forms.Button()
        Me.configuracion = New System.Windows.Forms.Button()
        Me.ficha_empleado = New System.Windows.Forms.Button()
        Me.informes = New System.Windows.Forms.Button()
        Me.partes = New System.Windows.Forms.Button()
        Me.ayuda = New System.Windows.Forms.LinkLabel()
        Me.Subcontratas = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        '
        'salir
        '
        Me.salir.BackColor = System.Drawing.SystemColors.ControlLight
        Me.salir.ForeColor = System.Drawing.Color.DarkRed
        Me.salir.Image = Global.ControlDeHoras.My.Resources.Resources.salir
        Me.salir.Location = New System.Drawing.Point(509, 1)
        Me.salir.Name = "salir"
        Me.salir.Size = New System.Drawing.Size(64, 37)
        Me.salir.TabIndex = 4
        Me.salir.UseVisualStyleBackColor = False
        '
        'configuracion
        '
        Me.configuracion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.configuracion.Image = Global.ControlDeHoras.My.Resources.Resources.config
        Me.configuracion.Location = New System.Drawing.Point(299, 169)
        Me.configuracion.Name = "configuracion"
        Me.configuracion.Size = New System.Drawing.Size(178, 87)
        Me.configuracion.TabIndex = 3
        Me.configuracion.Text = "Configuración"
        Me.configuracion.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.configuracion.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.configuracion.UseVisualStyleBackColor = True
        '
        'ficha_empleado
        '
        Me.ficha_empleado.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ficha_empleado.Image = Global.ControlDeHoras.My.Resources.Resources.ficha_empleado
        Me.ficha_empleado.Location = New System.Drawing.Point(70, 169)
        Me.ficha_empleado.Name = "ficha_empleado"
        Me.ficha_empleado.Size = New System.Drawing.Size(178, 87)
        Me.ficha_empleado.TabIndex = 2
        Me.ficha_empleado.Text = "Historico Contratos"
        Me.ficha_empleado.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ficha_empleado.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ficha_empleado.UseVisualStyleBackColor = True
        '
        'informes
        '
        Me.informes.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.informes.Image = Global.ControlDeHoras.My.Resources.Resources.informes
        Me.informes.Location = New System.Drawing.Point(299, 58)
        Me.informes.Name = "informes"
        Me.informes.Size = New System.Drawing.Size(178, 87)
        Me.informes.TabIndex = 1
        Me.informes.Text = "Informes"
        Me.informes.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.informes.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.informes.UseVisualStyleBackColor = True
        '
        'partes
        '
        Me.partes.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.partes.Image = Global.ControlDeHoras.My.Resources.Resources.picaje_horas
        Me.partes.Location = New System.Drawing.Point(70, 58)
        Me.partes.Name = "partes"
        Me.partes.Size = New System.Drawing.Size(178, 87)
        Me.partes.TabIndex = 0
        Me.partes.Text = "Partes"
        Me.partes.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.partes.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.partes.UseVisualStyleBackColor = True
        '
        'ayuda
        '
        Me.ayuda.AutoSize = True
        Me.ayuda.Location = New System.Drawing.Point(515, 52)
        Me.ayuda.Name = "ayuda"
        Me.ayuda.Size = New System.Drawing.Size(58, 13)
        Me.ayuda.TabIndex = 5
        Me.ayuda.TabStop = True
        Me.ayuda.Text = "Ayuda (F1)"
        '
        'Subcontratas
        '
        Me.Subcontratas.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Subcontratas.Image = Global.ControlDeHoras.My.Resources.Resources.ficha_empleado
        Me.Subcontratas.Location = New System.Drawing.Point(70, 282)
        Me.Subcontratas.Name = "Subcontratas"
        Me.Subcontratas.Size = New System.Drawing.Size(178, 87)
        Me.Subcontratas.TabIndex = 6
        Me.Subcontratas.Text = "Subcontratas"
        Me.Subcontratas.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Subcontratas.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Subcontratas.UseVisualStyleBackColor = True
        '
        'Inicio_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(574, 426)
        Me.ControlBox = False
        Me.Controls.Add(Me.Subcontratas)
        Me.Controls.Add(Me.ayuda)
        Me.Controls.Add(Me.salir)
        Me.Controls.Add(Me.configuracion)
        Me.Controls.Add(Me.ficha_empleado)
        Me.Controls.Add(Me.informes)
        Me.Controls.Add(Me.partes)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Inicio_form"
        Me.Text = "Inicio"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents partes As Button
    Friend WithEvents informes As Button
    Friend WithEvents ficha_empleado As Button
    Friend WithEvents configuracion As Button
    Friend WithEvents salir As Button
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents partes_worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents informes_worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ficha_worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents configuracion_worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ayuda As LinkLabel
    Friend WithEvents Subcontratas As Button
End Class
