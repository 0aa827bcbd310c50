<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NuevoSubasunto_form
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NuevoSubasunto_form))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.asunto_lb = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.subasunto = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.nombre = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.descripcion = New System.Windows.Forms.RichTextBox()
        Me.crear = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.letra_sub = New System.Windows.Forms.TextBox()
        Me.siglas_post = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ayuda = New System.Windows.Forms.LinkLabel()
        CType(Me.subasunto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(153, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(278, 25)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nuevo Subasunto para el"
        '
        'asunto_lb
        '
        Me.asunto_lb.AutoSize = True
        Me.asunto_lb.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.asunto_lb.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.asunto_lb.Location = New System.Drawing.Point(427, 24)
        Me.asunto_lb.Name = "asunto_lb"
        Me.asunto_lb.Size = New System.Drawing.Size(83, 25)
        Me.asunto_lb.TabIndex = 1
        Me.asunto_lb.Text = "Label2"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(250, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Nº Subasunto"
        '
        'subasunto
        '
        Me.subasunto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.subasunto.Location = New System.Drawing.Point(342, 76)
        Me.subasunto.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.subasunto.Name = "subasunto"
        Me.subasunto.Size = New System.Drawing.Size(65, 21)
        Me.subasunto.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(62, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 15)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Nombre"
        '
        'nombre
        '
        Me.nombre.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nombre.Location = New System.Drawing.Point(155, 109)
        Me.nombre.Name = "nombre"
        Me.nombre.Size = New System.Drawing.Size(282, 21)
        Me.nombre.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(62, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 15)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Descripción"
        '
        'descripcion
        '
        Me.descripcion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.descripcion.Location = New System.Drawing.Point(154, 137)
        Me.descripcion.Name = "descripcion"
        Me.descripcion.Size = New System.Drawing.Size(463, 64)
        Me.descripcion.TabIndex = 4
        Me.descripcion.Text = ""
        '
        'crear
        '
        Me.crear.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.crear.Image = My.Resources.Resources.save
        Me.crear.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.crear.Location = New System.Drawing.Point(331, 220)
        Me.crear.Name = "crear"
        Me.crear.Size = New System.Drawing.Size(75, 42)
        Me.crear.TabIndex = 5
        Me.crear.Text = "(F12)"
        Me.crear.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.crear.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(99, 79)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 15)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Siglas Prev"
        '
        'letra_sub
        '
        Me.letra_sub.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.letra_sub.Location = New System.Drawing.Point(173, 76)
        Me.letra_sub.Name = "letra_sub"
        Me.letra_sub.Size = New System.Drawing.Size(71, 21)
        Me.letra_sub.TabIndex = 2
        '
        'siglas_post
        '
        Me.siglas_post.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.siglas_post.Location = New System.Drawing.Point(487, 75)
        Me.siglas_post.Name = "siglas_post"
        Me.siglas_post.Size = New System.Drawing.Size(71, 21)
        Me.siglas_post.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(413, 78)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 15)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Siglas Post"
        '
        'ayuda
        '
        Me.ayuda.AutoSize = True
        Me.ayuda.Location = New System.Drawing.Point(617, 1)
        Me.ayuda.Name = "ayuda"
        Me.ayuda.Size = New System.Drawing.Size(58, 13)
        Me.ayuda.TabIndex = 97
        Me.ayuda.TabStop = True
        Me.ayuda.Text = "Ayuda (F1)"
        '
        'NuevoSubasunto_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(675, 284)
        Me.Controls.Add(Me.ayuda)
        Me.Controls.Add(Me.siglas_post)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.letra_sub)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.crear)
        Me.Controls.Add(Me.descripcion)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.nombre)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.subasunto)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.asunto_lb)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "NuevoSubasunto_form"
        Me.Text = "Nuevo Subasunto"
        CType(Me.subasunto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents asunto_lb As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents subasunto As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents nombre As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents descripcion As RichTextBox
    Friend WithEvents crear As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents letra_sub As TextBox
    Friend WithEvents siglas_post As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents ayuda As LinkLabel
End Class
