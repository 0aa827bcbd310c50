''' <summary>
''' Shows a looping progress bar: each Timer1 tick moves loader forward by 5 while timer_act is
''' True.
''' </summary>
Public Class ventanaLoad
    Public timer_act As Boolean
    Private Sub ventanaLoad_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BringToFront()
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        If timer_act = True Then
            ' From 0 it climbs 5, 10 … 95, then wraps to 0.
            If loader.Value >= 95 Then
                loader.Value = 0
            Else
                loader.Value += 5
            End If
        End If

    End Sub
End Class
