<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HistoricoBorrados_form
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HistoricoBorrados_form))
        Me.grid_borrados = New System.Windows.Forms.DataGridView()
        CType(Me.grid_borrados, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grid_borrados
        '
        Me.grid_borrados.AllowUserToAddRows = False
        Me.grid_borrados.AllowUserToDeleteRows = False
        Me.grid_borrados.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_borrados.Location = New System.Drawing.Point(1, 1)
        Me.grid_borrados.Name = "grid_borrados"
        Me.grid_borrados.ReadOnly = True
        Me.grid_borrados.Size = New System.Drawing.Size(1283, 641)
        Me.grid_borrados.TabIndex = 0
        '
        'HistoricoBorrados_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1284, 643)
        Me.Controls.Add(Me.grid_borrados)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "HistoricoBorrados_form"
        Me.Text = "Historico Borrados"
        CType(Me.grid_borrados, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents grid_borrados As Windows.Forms.DataGridView
End Class
