''' <summary>
''' Lists the reports generated under the user's Documents (Nobita\Informes and Cybenor\Informes)
''' and opens the chosen one.
''' </summary>
Public Class FileManager
    Private Sub FileManager_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For Each carpeta As String In {"\Nobita\Informes", "\Cybenor\Informes"}
            Dim ruta As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & carpeta
            If System.IO.Directory.Exists(ruta) Then
                For Each fichero As String In System.IO.Directory.GetFiles(ruta, "*.xlsx")
                    lista_informes.Items.Add(fichero)
                Next
            End If
        Next
    End Sub

    Private Sub abrir_Click(sender As Object, e As EventArgs) Handles abrir.Click, lista_informes.DoubleClick
        If lista_informes.SelectedItem IsNot Nothing Then
            Process.Start(lista_informes.SelectedItem.ToString)
        End If
    End Sub
End Class
