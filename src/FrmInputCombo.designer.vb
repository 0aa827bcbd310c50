<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmInputCombo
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
        Me.lb_texto_linea1 = New System.Windows.Forms.Label()
        Me.cmbValores = New System.Windows.Forms.ComboBox()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.lb_texto_linea2 = New System.Windows.Forms.Label()
        Me.lb_delegacion = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lb_texto_linea1
        '
        Me.lb_texto_linea1.AutoSize = True
        Me.lb_texto_linea1.Location = New System.Drawing.Point(12, 18)
        Me.lb_texto_linea1.Name = "lb_texto_linea1"
        Me.lb_texto_linea1.Size = New System.Drawing.Size(340, 13)
        Me.lb_texto_linea1.TabIndex = 0
        Me.lb_texto_linea1.Text = "Puedes seleccionar una delegación diferencte a la principal del asunto"
        '
        'cmbValores
        '
        Me.cmbValores.FormattingEnabled = True
        Me.cmbValores.Location = New System.Drawing.Point(79, 63)
        Me.cmbValores.Name = "cmbValores"
        Me.cmbValores.Size = New System.Drawing.Size(202, 21)
        Me.cmbValores.TabIndex = 1
        '
        'btnAceptar
        '
        Me.btnAceptar.Location = New System.Drawing.Point(15, 114)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(75, 23)
        Me.btnAceptar.TabIndex = 2
        Me.btnAceptar.Text = "Aceptar"
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.Location = New System.Drawing.Point(277, 114)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 3
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'lb_texto_linea2
        '
        Me.lb_texto_linea2.AutoSize = True
        Me.lb_texto_linea2.Location = New System.Drawing.Point(12, 38)
        Me.lb_texto_linea2.Name = "lb_texto_linea2"
        Me.lb_texto_linea2.Size = New System.Drawing.Size(269, 13)
        Me.lb_texto_linea2.TabIndex = 4
        Me.lb_texto_linea2.Text = "desde donde pueden picar horas al subasunto indicado"
        '
        'lb_delegacion
        '
        Me.lb_delegacion.AutoSize = True
        Me.lb_delegacion.Location = New System.Drawing.Point(12, 66)
        Me.lb_delegacion.Name = "lb_delegacion"
        Me.lb_delegacion.Size = New System.Drawing.Size(61, 13)
        Me.lb_delegacion.TabIndex = 5
        Me.lb_delegacion.Text = "Delegación"
        '
        'FrmInputCombo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 170)
        Me.Controls.Add(Me.lb_delegacion)
        Me.Controls.Add(Me.lb_texto_linea2)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnAceptar)
        Me.Controls.Add(Me.cmbValores)
        Me.Controls.Add(Me.lb_texto_linea1)
        Me.Name = "FrmInputCombo"
        Me.Text = "FrmInputCombo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lb_texto_linea1 As Label
    Friend WithEvents cmbValores As ComboBox
    Friend WithEvents btnAceptar As Button
    Friend WithEvents btnCancelar As Button
    Friend WithEvents lb_texto_linea2 As Label
    Friend WithEvents lb_delegacion As Label
End Class
