Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the program's windows on one UI thread of their own, as the program does, and drives them
''' from the test's thread as a user does: acts on that thread, waits for its windows and workers, and
''' answers the message and input boxes that the program shows (Mono shows MsgBox as a MessageBox form
''' and InputBox as a plain form with a TextBox).
''' </summary>
Public Module Ui
    ''' <summary>Texts of the message boxes answered, in order.</summary>
    Public Mensajes As New List(Of String)
    ''' <summary>Answers for the next boxes: a button text for a message box ("Sí", "No"...), or the
    ''' text for an input box (Nothing cancels it). With none queued, the first button is pressed.</summary>
    Public Respuestas As New Queue(Of String)
    ''' <summary>A control of the UI thread, through which actions are run there.</summary>
    Private hilo As Control
    ''' <summary>Exceptions that reached the UI thread's message loop (a window's event or paint) since the last check.</summary>
    Private fallos As New List(Of Exception)

    Public Sub Empezar()
        SyncLock Mensajes
            Mensajes.Clear()
            Respuestas.Clear()
        End SyncLock
        fallos.Clear()
        If hilo IsNot Nothing Then Return
        Dim listo As New ManualResetEvent(False)
        Dim t As New Thread(Sub()
                                hilo = New Control()
                                hilo.CreateControl()
                                AddHandler Application.ThreadException, Sub(o, e) fallos.Add(e.Exception)
                                Dim vigilante As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                                AddHandler vigilante.Tick, Sub() Vigilar()
                                listo.Set()
                                ' Salir ends the message loop with Application.ExitThread; the next test needs it again.
                                Do
                                    Application.Run()
                                Loop
                            End Sub) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        listo.WaitOne()
    End Sub

    Private Sub Vigilar()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If f.Visible AndAlso f.GetType().Name = "MessageBoxForm" AndAlso f.Tag Is Nothing Then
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

    ''' <summary>Runs the action on the UI thread and waits for it (not for one that opens a modal window:
    ''' see Lanzar).</summary>
    Public Sub En(accion As Action)
        hilo.Invoke(accion)
    End Sub

    Public Function En(Of T)(funcion As Func(Of T)) As T
        Return hilo.Invoke(funcion)
    End Function

    ''' <summary>Starts the action on the UI thread without waiting for it: it may open a modal window.</summary>
    Public Function Lanzar(accion As Action) As IAsyncResult
        Return hilo.BeginInvoke(accion)
    End Function

    ''' <summary>Runs the action on the UI thread, then waits for what it started (see Listo).</summary>
    Public Sub Hacer(accion As Action)
        En(accion)
        Listo()
    End Sub

    ''' <summary>Runs a protected member of a control (OnKeyDown, OnCellClick...) as its own events do; call it on the
    ''' UI thread.</summary>
    Public Sub Llamar(c As Control, metodo As String, e As EventArgs)
        c.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>A click of the left button at (x, y) of the control, handed over as Mono's X11 driver does (call it on
    ''' the UI thread).</summary>
    Public Sub Raton(c As Control, x As Integer, y As Integer)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
        Llamar(c, "OnMouseDown", e)
        If GetType(Control).GetMethod("GetStyle", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {ControlStyles.StandardClick}) Then
            Llamar(c, "OnClick", e)
            Llamar(c, "OnMouseClick", e)
        End If
        Llamar(c, "OnMouseUp", e)
    End Sub

    ''' <summary>A click in the middle of a grid's cell (call it on the UI thread).</summary>
    Public Sub RatonCelda(g As DataGridView, columna As Integer, fila As Integer)
        Dim r As Rectangle = g.GetCellDisplayRectangle(columna, fila, False)
        Raton(g, r.X + r.Width \ 2, r.Y + r.Height \ 2)
    End Sub

    ''' <summary>Drags the mouse with the left button down over the control, from (x1, y1) to (x2, y2), with real X
    ''' events (xdotool); then waits for what that started.</summary>
    Public Sub Arrastrar(c As Control, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim desde As Point = En(Function() c.PointToScreen(New Point(x1, y1)))
        Dim hasta As Point = En(Function() c.PointToScreen(New Point(x2, y2)))
        Xdotool($"mousemove {desde.X} {desde.Y}", "mousedown 1", $"mousemove {(desde.X + hasta.X) \ 2} {hasta.Y}", $"mousemove {hasta.X} {hasta.Y}", "mouseup 1")
    End Sub

    ''' <summary>Types the text in a box as the user does, with real X events (xdotool): a click in it, Ctrl+A, the
    ''' keys and Tab to leave it; then waits for what that started.</summary>
    Public Sub Teclear(c As Control, texto As String)
        Dim punto As Point = En(Function() c.PointToScreen(New Point(c.Width \ 4, c.Height \ 2)))
        Xdotool($"mousemove {punto.X} {punto.Y}", "click 1", "key ctrl+a", $"type {texto}", "key Tab")
    End Sub

    ''' <summary>Runs each xdotool command in turn (real X events), then waits for what they started.</summary>
    Public Sub Xdotool(ParamArray pasos() As String)
        For Each paso As String In pasos
            Process.Start(New ProcessStartInfo("xdotool", paso) With {.UseShellExecute = False}).WaitForExit()
            Thread.Sleep(100)
        Next
        Listo()
    End Sub

    ''' <summary>Waits until the condition, checked on the UI thread, holds; fails after the timeout.</summary>
    Public Sub EsperarA(condicion As Func(Of Boolean), Optional segundos As Integer = 30)
        Dim fin As DateTime = DateTime.Now.AddSeconds(segundos)
        Do Until En(condicion)
            If DateTime.Now > fin Then Throw New TimeoutException("La condición no se cumplió a tiempo")
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Waits until a window of that type (and condition) is shown, its Load over (Mono's Form raises Shown once,
    ''' after Load), and its workers have finished; returns it.</summary>
    Public Function Esperar(Of T As Form)(Optional condicion As Func(Of T, Boolean) = Nothing, Optional segundos As Integer = 30) As T
        Dim encontrado As T = Nothing
        Dim mostrado As FieldInfo = GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance)
        EsperarA(Function()
                     encontrado = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso CBool(mostrado.GetValue(f)) AndAlso (condicion Is Nothing OrElse condicion(f)))
                     Return encontrado IsNot Nothing
                 End Function, segundos)
        Listo()
        Return encontrado
    End Function

    ''' <summary>Fails with the first exception that reached the UI thread's message loop; then waits until no worker
    ''' of an open window runs (but the connection status one of Partes, which runs every second), so that what they
    ''' read is on the controls, no message box waits for its answer, and the UI thread is
    ''' not inside a handler that pumps messages with DoEvents while it waits for one.</summary>
    Public Sub Listo(Optional segundos As Integer = 60)
        Dim fallo As Exception = En(Function() fallos.FirstOrDefault())
        If fallo IsNot Nothing Then Throw New Exception("Excepción en la ventana", fallo)
        EsperarA(Function() Not New StackTrace().GetFrames().Any(Function(m) {"DoEvents", "InputBox"}.Contains(m.GetMethod().Name) OrElse m.GetMethod().DeclaringType Is GetType(MessageBox)) AndAlso
                     Not Application.OpenForms.Cast(Of Form)().Any(
                     Function(f) f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Any(
                         Function(c) c.FieldType Is GetType(ComponentModel.BackgroundWorker) AndAlso c.Name <> "_BackgroundWorkerCola" AndAlso
                                     CType(c.GetValue(f), ComponentModel.BackgroundWorker)?.IsBusy)), segundos)
    End Sub

    ''' <summary>Shows Inicio_form for the user, as the login does, and waits until its menu can be used.</summary>
    Public Function Inicio(usuario As Long) As Inicio_form
        Dim f As Inicio_form = En(Function() New Inicio_form With {._auth_id = usuario, ._idsModificar = New List(Of String)})
        En(Sub() f.Show())
        Dim cargado As FieldInfo = GetType(Inicio_form).GetField("cargaCompletada", BindingFlags.NonPublic Or BindingFlags.Instance)
        EsperarA(Function() CBool(cargado.GetValue(f)))
        Return f
    End Function

    ''' <summary>Clicks a menu button that opens a window (behind the loading window) and returns that window once loaded.</summary>
    Public Function Abrir(Of T As Form)(boton As Button) As T
        Lanzar(Sub() boton.PerformClick())
        Return Esperar(Of T)()
    End Function

    ''' <summary>Closes every open window, the innermost first (a modal one returns to the code that opened it), so
    ''' each test starts clean.</summary>
    Public Sub CerrarTodo()
        For intento As Integer = 1 To 50
            Dim f As Form = En(Function() Application.OpenForms.Cast(Of Form)().LastOrDefault())
            If f Is Nothing Then Return
            Lanzar(Sub()
                       f.Enabled = True
                       f.Close()
                       If Not f.IsDisposed AndAlso Not f.Modal Then f.Dispose()
                   End Sub)
            Try
                EsperarA(Function() Not Application.OpenForms.Cast(Of Form)().Contains(f), 10)
            Catch ex As TimeoutException
            End Try
        Next
    End Sub
End Module
