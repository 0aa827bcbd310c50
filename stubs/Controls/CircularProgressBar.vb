' Stand-in for the CircularProgressBar control (ventanaLoad.loader): a ProgressBar that draws
' itself as a ring with the progress arc and its Text in the middle. It keeps the properties
' the ventanaLoad designer sets; in Marquee style a short arc turns round.

Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace CircularProgressBar

    Public Class CircularProgressBar
        Inherits ProgressBar

        Private WithEvents marqueeTimer As New Timer()
        Private marqueeAngle As Integer = 0
        Private paintedValue As Integer = -1

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
            marqueeTimer.Interval = 50
        End Sub

        ''' <summary>
        ''' AnimationFunction and AnimationSpeed are only stored in this stub, so the arc jumps to a
        ''' new Value at the next timer tick, whereas the library's control animates the change over
        ''' AnimationSpeed milliseconds with the chosen function.
        ''' </summary>
        Public Property AnimationFunction As WinFormAnimation.KnownAnimationFunctions = WinFormAnimation.KnownAnimationFunctions.Liner
        Public Property AnimationSpeed As Integer = 500
        Public Property InnerColor As Color = Color.Transparent
        Public Property InnerMargin As Integer = 2
        Public Property InnerWidth As Integer = -1
        Public Property OuterColor As Color = Color.Gray
        Public Property OuterMargin As Integer = -25
        Public Property OuterWidth As Integer = 26
        Public Property ProgressColor As Color = Color.Green
        Public Property ProgressWidth As Integer = 25
        Public Property SecondaryFont As Font = Control.DefaultFont
        Public Property StartAngle As Integer = 270
        Public Property SubscriptColor As Color = Color.Gray
        Public Property SubscriptMargin As Padding
        ''' <summary>
        ''' SubscriptText and SuperscriptText, with their colours, margins and SecondaryFont, are
        ''' never drawn in this stub, unlike the library, which draws them beside the main Text.
        ''' </summary>
        Public Property SubscriptText As String = ""
        Public Property SuperscriptColor As Color = Color.Gray
        Public Property SuperscriptMargin As Padding
        Public Property SuperscriptText As String = ""
        Public Property TextMargin As Padding

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            marqueeTimer.Start()
        End Sub

        Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
            marqueeTimer.Stop()
            MyBase.OnHandleDestroyed(e)
        End Sub

        Private Sub marqueeTimer_Tick(sender As Object, e As EventArgs) Handles marqueeTimer.Tick
            ' The timer also repaints after Value changes, since ProgressBar.Value cannot be overridden.
            If Style = ProgressBarStyle.Marquee AndAlso Visible Then
                marqueeAngle = (marqueeAngle + 15) Mod 360
                Invalidate()
            ElseIf Value <> paintedValue Then
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                marqueeTimer.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            ClearBackground(e.Graphics)
        End Sub

        ' A transparent bar shows its parent's colour.
        Private Sub ClearBackground(g As Graphics)
            If BackColor.A < 255 AndAlso Parent IsNot Nothing Then
                g.Clear(Parent.BackColor)
            Else
                g.Clear(BackColor)
            End If
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            paintedValue = Value
            ' Mono's ProgressBar draws its own bar before OnPaint; it is painted over here.
            ClearBackground(g)
            g.SmoothingMode = SmoothingMode.AntiAlias

            ' The ring is the largest centred square, less the pen half-width.
            Dim side As Integer = Math.Min(ClientSize.Width, ClientSize.Height)
            Dim penWidth As Integer = Math.Max(1, Math.Max(OuterWidth, ProgressWidth))
            Dim inset As Single = penWidth / 2.0F + 1
            Dim ring As New RectangleF((ClientSize.Width - side) / 2.0F + inset, (ClientSize.Height - side) / 2.0F + inset,
                                       side - 2 * inset, side - 2 * inset)
            If ring.Width <= 0 OrElse ring.Height <= 0 Then Return

            If InnerColor.A > 0 Then
                Using b As New SolidBrush(InnerColor)
                    g.FillEllipse(b, ring)
                End Using
            End If
            Using p As New Pen(OuterColor, Math.Max(1, OuterWidth))
                g.DrawEllipse(p, ring)
            End Using

            Using p As New Pen(ProgressColor, Math.Max(1, ProgressWidth))
                If Style = ProgressBarStyle.Marquee Then
                    g.DrawArc(p, ring, StartAngle + marqueeAngle, 60)
                ElseIf Value > Minimum AndAlso Maximum > Minimum Then
                    Dim sweep As Single = 360.0F * (Value - Minimum) / (Maximum - Minimum)
                    g.DrawArc(p, ring, StartAngle, sweep)
                End If
            End Using

            Dim textArea As New Rectangle(TextMargin.Left - TextMargin.Right, TextMargin.Top - TextMargin.Bottom,
                                          ClientSize.Width, ClientSize.Height)
            Using b As New SolidBrush(ForeColor)
                Using sf As New StringFormat()
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Center
                    g.DrawString(Text, Font, b, textArea, sf)
                End Using
            End Using
        End Sub

    End Class

End Namespace
