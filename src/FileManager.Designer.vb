<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileManager
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lista_informes = New System.Windows.Forms.ListBox()
        Me.abrir = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lista_informes
        '
        Me.lista_informes.Location = New System.Drawing.Point(12, 12)
        Me.lista_informes.Name = "lista_informes"
        Me.lista_informes.Size = New System.Drawing.Size(560, 290)
        '
        'abrir
        '
        Me.abrir.Location = New System.Drawing.Point(497, 310)
        Me.abrir.Name = "abrir"
        Me.abrir.Size = New System.Drawing.Size(75, 23)
        Me.abrir.Text = "Abrir"
        '
        'FileManager
        '
        Me.ClientSize = New System.Drawing.Size(584, 345)
        Me.Controls.Add(Me.lista_informes)
        Me.Controls.Add(Me.abrir)
        Me.Name = "FileManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Informes autogenerados"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lista_informes As ListBox
    Friend WithEvents abrir As Button
End Class
