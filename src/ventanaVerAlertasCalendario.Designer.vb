<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ventanaVerAlertasCalendario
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ventanaVerAlertasCalendario))
        Me.grid_alertas = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.calendario_text = New System.Windows.Forms.Label()
        CType(Me.grid_alertas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grid_alertas
        '
        Me.grid_alertas.AllowUserToAddRows = False
        Me.grid_alertas.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_alertas.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.grid_alertas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_alertas.Location = New System.Drawing.Point(12, 84)
        Me.grid_alertas.Name = "grid_alertas"
        Me.grid_alertas.RowHeadersVisible = False
        Me.grid_alertas.Size = New System.Drawing.Size(658, 296)
        Me.grid_alertas.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(161, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Alertas del calendario"
        '
        'calendario_text
        '
        Me.calendario_text.AutoSize = True
        Me.calendario_text.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.calendario_text.Location = New System.Drawing.Point(173, 30)
        Me.calendario_text.Name = "calendario_text"
        Me.calendario_text.Size = New System.Drawing.Size(55, 16)
        Me.calendario_text.TabIndex = 4
        Me.calendario_text.Text = "Label2"
        '
        'ventanaVerAlertasCalendario
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(679, 389)
        Me.Controls.Add(Me.calendario_text)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.grid_alertas)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ventanaVerAlertasCalendario"
        Me.Text = "ventanaVerAlertasCalendario"
        CType(Me.grid_alertas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents grid_alertas As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents calendario_text As Label
End Class
