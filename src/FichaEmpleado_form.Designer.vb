<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FichaEmpleado_form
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FichaEmpleado_form))
        Me.empleado_lbl = New System.Windows.Forms.Label()
        Me.lista_empleados = New System.Windows.Forms.ListBox()
        Me.empleados = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cod_RRHH = New System.Windows.Forms.TextBox()
        Me.grid_contratos = New System.Windows.Forms.DataGridView()
        Me.ayuda = New System.Windows.Forms.LinkLabel()
        CType(Me.grid_contratos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'empleado_lbl
        '
        Me.empleado_lbl.AutoSize = True
        Me.empleado_lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.empleado_lbl.Location = New System.Drawing.Point(28, 34)
        Me.empleado_lbl.Name = "empleado_lbl"
        Me.empleado_lbl.Size = New System.Drawing.Size(64, 15)
        Me.empleado_lbl.TabIndex = 0
        Me.empleado_lbl.Text = "Empleado"
        '
        'lista_empleados
        '
        Me.lista_empleados.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lista_empleados.FormattingEnabled = True
        Me.lista_empleados.ItemHeight = 15
        Me.lista_empleados.Location = New System.Drawing.Point(97, 51)
        Me.lista_empleados.Name = "lista_empleados"
        Me.lista_empleados.Size = New System.Drawing.Size(278, 124)
        Me.lista_empleados.TabIndex = 2
        '
        'empleados
        '
        Me.empleados.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.empleados.Location = New System.Drawing.Point(97, 32)
        Me.empleados.Name = "empleados"
        Me.empleados.Size = New System.Drawing.Size(278, 21)
        Me.empleados.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(466, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 15)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Cod.Empleado"
        '
        'cod_RRHH
        '
        Me.cod_RRHH.Enabled = False
        Me.cod_RRHH.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cod_RRHH.Location = New System.Drawing.Point(559, 28)
        Me.cod_RRHH.Name = "cod_RRHH"
        Me.cod_RRHH.Size = New System.Drawing.Size(100, 21)
        Me.cod_RRHH.TabIndex = 4
        '
        'grid_contratos
        '
        Me.grid_contratos.AllowUserToAddRows = False
        Me.grid_contratos.AllowUserToDeleteRows = False
        Me.grid_contratos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_contratos.Location = New System.Drawing.Point(17, 72)
        Me.grid_contratos.Name = "grid_contratos"
        Me.grid_contratos.ReadOnly = True
        Me.grid_contratos.Size = New System.Drawing.Size(1057, 416)
        Me.grid_contratos.TabIndex = 3
        '
        'ayuda
        '
        Me.ayuda.AutoSize = True
        Me.ayuda.Location = New System.Drawing.Point(1022, 11)
        Me.ayuda.Name = "ayuda"
        Me.ayuda.Size = New System.Drawing.Size(58, 13)
        Me.ayuda.TabIndex = 7
        Me.ayuda.TabStop = True
        Me.ayuda.Text = "Ayuda (F1)"
        '
        'FichaEmpleado_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1086, 500)
        Me.Controls.Add(Me.ayuda)
        Me.Controls.Add(Me.grid_contratos)
        Me.Controls.Add(Me.cod_RRHH)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lista_empleados)
        Me.Controls.Add(Me.empleados)
        Me.Controls.Add(Me.empleado_lbl)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FichaEmpleado_form"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Ficha Empleado"
        CType(Me.grid_contratos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents empleado_lbl As Label
    Friend WithEvents lista_empleados As ListBox
    Friend WithEvents empleados As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cod_RRHH As TextBox
    Friend WithEvents grid_contratos As DataGridView
    Friend WithEvents ayuda As LinkLabel
End Class
