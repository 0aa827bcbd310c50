Imports WinFormAnimation
Imports Org.BouncyCastle.Crypto.Tls

Partial Public Class GenerarInforme

    Private loader As New ventanaLoad
    Private fecha_inicio As String

    Private fecha_fin As String
    Private centros_id As ArrayList
    Private cc_id As ArrayList
    Private empleados_id As ArrayList
    Private asuntos_id As ArrayList
    Private opciones As ArrayList
    Private nombreFichero As String

    Private tool As New Tools
    Private _auth_id As String
    Private _id_empresa As String

    Private err As New ControlErrores
    Private f_fin_OLD As Double = 0
    Private f_alta_OLD As String = ""

    ''' <summary>
    ''' Cost centres (ccA) come before centres in the parameter list, the reverse of the field
    ''' order, so callers must pass them in this order.
    ''' </summary>
    Public Sub New(fecha_inicio As String, fecha_fin As String, ccA As ArrayList, centros_id As ArrayList, empleados_id As ArrayList, asuntos_id As ArrayList, opciones As ArrayList, nombreFichero As String, _auth_id As String, _id_empresa As String)
        Me.fecha_inicio = fecha_inicio
        Me.fecha_fin = fecha_fin
        ' The lists are stored by reference, not copied, so later changes made by the caller show
        ' up here.
        Me.centros_id = centros_id
        Me.cc_id = ccA
        Me.empleados_id = empleados_id
        Me.asuntos_id = asuntos_id
        Me.opciones = opciones
        Me.nombreFichero = nombreFichero
        Me._id_empresa = _id_empresa
        Me._auth_id = _auth_id
    End Sub

    ''' <summary>
    ''' Asks for the report's file name. Returns "" when ruta already holds that .xlsx, so the caller
    ''' asks again; "-1" on cancel, an empty name or a name that can't be a file name; otherwise the name.
    ''' </summary>
    Private Function comprobarNombre(ruta As String, nombre As String, texto As String) As String
        Dim nuevoNombre As String = Trim(InputBox(texto, "Guardar informe", nombre))
        If nuevoNombre = "" OrElse nuevoNombre.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) >= 0 Then
            Return "-1"
        End If
        If System.IO.File.Exists(ruta & "\" & nuevoNombre & ".xlsx") Then
            Return ""
        End If
        Return nuevoNombre
    End Function

    ''' <summary>
    ''' Opens the folder of a saved report. With no program to open folders (Mono without xdg-open)
    ''' Process.Start throws Win32Exception; the report is saved by then, so that is ignored.
    ''' </summary>
    Private Sub abrirCarpeta(carpeta As String)
        Try
            Process.Start(carpeta)
        Catch ex As System.ComponentModel.Win32Exception
        End Try
    End Sub

    ''' <summary>
    ''' Says whether the book has a sheet of that name, as Excel compares them (ignoring case),
    ''' without activating any sheet.
    ''' </summary>
    Function BuscarHoja(libro As Microsoft.Office.Interop.Excel.Workbook, nombre As String) As Boolean
        For i As Integer = 1 To libro.Worksheets.Count
            If String.Equals(libro.Worksheets(i).Name, nombre, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Gives a new sheet the style of the report headers (title in B1, centre in B3) and leaves it
    ''' active.
    ''' </summary>
    Sub formato_hoja(libro As Microsoft.Office.Interop.Excel.Workbook, nombreHoja As String)
        With libro.Worksheets(nombreHoja)
            .Range("b1:b3").Font.Name = "SansSerif"
            .Range("b1:b3").Font.Size = 12
            .Range("b1:b3").Font.Bold = True
            .Select()
        End With
    End Sub

End Class
