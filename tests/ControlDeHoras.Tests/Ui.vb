Imports System.Reflection
Imports System.Threading

''' <summary>
''' Drives the program's windows as a user does: pumps messages, waits for a window, and answers
''' the message and input boxes that the program shows (Mono shows MsgBox as a MessageBox form and
''' InputBox as a plain form with a TextBox).
''' </summary>
Public Module Ui
    ''' <summary>Texts of the message boxes answered, in order.</summary>
    Public Mensajes As New List(Of String)
    ''' <summary>Answers for the next boxes: a button text for a message box ("Sí", "No"...), or the
    ''' text for an input box (Nothing cancels it). With none queued, the first button is pressed.</summary>
    Public Respuestas As New Queue(Of String)
    Private vigilante As Timer

    Public Sub Empezar()
        SyncLock Mensajes
            Mensajes.Clear()
            Respuestas.Clear()
        End SyncLock
        If vigilante Is Nothing Then vigilante = New Timer(AddressOf Vigilar, Nothing, 100, 100)
    End Sub

    Private Sub Vigilar(estado As Object)
        Dim formularios As Form()
        Try
            formularios = Application.OpenForms.Cast(Of Form)().ToArray()
        Catch ex As InvalidOperationException
            Return
        End Try
        For Each f As Form In formularios
            ' The loading window's animation draws its text at every tick; libgdiplus (pango) corrupts its memory when
            ' another thread's window draws at the same time, so it is stopped.
            If TypeOf f Is ventanaLoad AndAlso f.Tag Is Nothing AndAlso f.IsHandleCreated Then
                f.Tag = "quieto"
                f.BeginInvoke(Sub() CType(f, ventanaLoad).Timer1.Enabled = False)
            ElseIf f.Visible AndAlso f.GetType().Name = "MessageBoxForm" AndAlso f.Tag Is Nothing Then
                f.Tag = "respondido"
                Dim texto As String = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                Dim botones As Button() = f.GetType().GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                Dim respuesta As String = Nothing
                SyncLock Mensajes
                    Mensajes.Add(texto)
                    If Respuestas.Count > 0 Then respuesta = Respuestas.Dequeue()
                End SyncLock
                Dim boton As Button = botones.FirstOrDefault(Function(b) b IsNot Nothing AndAlso (respuesta Is Nothing OrElse b.Text.Replace("&", "") = respuesta))
                f.BeginInvoke(Sub() boton.PerformClick())
            ElseIf f.Visible AndAlso f.GetType() Is GetType(Form) AndAlso f.Tag Is Nothing AndAlso f.Controls.OfType(Of TextBox)().Any() Then
                f.Tag = "respondido"
                Dim respuesta As String = Nothing
                SyncLock Mensajes
                    If Respuestas.Count > 0 Then respuesta = Respuestas.Dequeue()
                End SyncLock
                f.BeginInvoke(Sub()
                                  If respuesta Is Nothing Then
                                      f.CancelButton.PerformClick()
                                  Else
                                      f.Controls.OfType(Of TextBox)().First().Text = respuesta
                                      f.AcceptButton.PerformClick()
                                  End If
                              End Sub)
            End If
        Next
    End Sub

    ''' <summary>Processes window messages for the given time.</summary>
    Public Sub Bombear(Optional ms As Integer = 300)
        Dim fin As DateTime = DateTime.Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While DateTime.Now < fin
    End Sub

    ''' <summary>Pumps messages until the condition holds; fails after the timeout.</summary>
    Public Sub EsperarA(condicion As Func(Of Boolean), Optional segundos As Integer = 20)
        Dim fin As DateTime = DateTime.Now.AddSeconds(segundos)
        Do Until condicion()
            If DateTime.Now > fin Then Throw New TimeoutException("La condición no se cumplió a tiempo")
            Bombear(50)
        Loop
    End Sub

    ''' <summary>Waits until a window of that type is open and visible, and returns it.</summary>
    Public Function Esperar(Of T As Form)(Optional segundos As Integer = 20) As T
        Dim encontrado As T = Nothing
        EsperarA(Function()
                     encontrado = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                     Return encontrado IsNot Nothing
                 End Function, segundos)
        Return encontrado
    End Function

    ''' <summary>Closes every open window but the test host's, so each test starts clean.</summary>
    Public Sub CerrarTodo()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            Try
                f.BeginInvoke(Sub() f.Close())
            Catch ex As Exception
            End Try
        Next
        Bombear(200)
    End Sub
End Module
