<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResumenMensual_form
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
        Me.grid_resumen = New System.Windows.Forms.DataGridView()
        Me.sel = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.modificar = New System.Windows.Forms.Button()
        Me.eliminar = New System.Windows.Forms.Button()
        Me.ver_borrados = New System.Windows.Forms.Button()
        Me.exportar = New System.Windows.Forms.Button()
        CType(Me.grid_resumen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grid_resumen
        '
        Me.grid_resumen.AllowUserToAddRows = False
        Me.grid_resumen.AllowUserToDeleteRows = False
        Me.grid_resumen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_resumen.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.sel})
        Me.grid_resumen.Location = New System.Drawing.Point(1, 40)
        Me.grid_resumen.Name = "grid_resumen"
        Me.grid_resumen.Size = New System.Drawing.Size(1222, 700)
        Me.grid_resumen.TabIndex = 4
        '
        'sel
        '
        Me.sel.HeaderText = ""
        Me.sel.Name = "sel"
        Me.sel.Width = 30
        '
        'modificar
        '
        Me.modificar.Location = New System.Drawing.Point(8, 8)
        Me.modificar.Name = "modificar"
        Me.modificar.Size = New System.Drawing.Size(110, 25)
        Me.modificar.TabIndex = 0
        Me.modificar.Text = "Modificar"
        Me.modificar.UseVisualStyleBackColor = True
        '
        'eliminar
        '
        Me.eliminar.Location = New System.Drawing.Point(124, 8)
        Me.eliminar.Name = "eliminar"
        Me.eliminar.Size = New System.Drawing.Size(110, 25)
        Me.eliminar.TabIndex = 1
        Me.eliminar.Text = "Eliminar"
        Me.eliminar.UseVisualStyleBackColor = True
        '
        'ver_borrados
        '
        Me.ver_borrados.Location = New System.Drawing.Point(240, 8)
        Me.ver_borrados.Name = "ver_borrados"
        Me.ver_borrados.Size = New System.Drawing.Size(110, 25)
        Me.ver_borrados.TabIndex = 2
        Me.ver_borrados.Text = "Ver borrados"
        Me.ver_borrados.UseVisualStyleBackColor = True
        '
        'exportar
        '
        Me.exportar.Location = New System.Drawing.Point(356, 8)
        Me.exportar.Name = "exportar"
        Me.exportar.Size = New System.Drawing.Size(110, 25)
        Me.exportar.TabIndex = 3
        Me.exportar.Text = "Exportar"
        Me.exportar.UseVisualStyleBackColor = True
        '
        'ResumenMensual_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1224, 741)
        Me.Controls.Add(Me.exportar)
        Me.Controls.Add(Me.ver_borrados)
        Me.Controls.Add(Me.eliminar)
        Me.Controls.Add(Me.modificar)
        Me.Controls.Add(Me.grid_resumen)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "ResumenMensual_form"
        Me.Text = "Resumen Picajes"
        CType(Me.grid_resumen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents grid_resumen As System.Windows.Forms.DataGridView
    Friend WithEvents sel As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents modificar As System.Windows.Forms.Button
    Friend WithEvents eliminar As System.Windows.Forms.Button
    Friend WithEvents ver_borrados As System.Windows.Forms.Button
    Friend WithEvents exportar As System.Windows.Forms.Button
End Class
