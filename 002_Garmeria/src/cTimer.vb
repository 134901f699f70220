''' <summary>
''' Counts elapsed seconds in iElapsed with a one-second timer started on construction; Start resets
''' the count and resumes ticking, StopNow pauses it.
''' </summary>
Public Class cTimer
    Private WithEvents T As Timer
    Public iElapsed As Integer

    Public Sub New()
        T = New Timer
        T.Interval = 1000
        T.Start()
    End Sub

    Private Sub T_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T.Tick
        iElapsed += 1
    End Sub

    Public Sub StopNow()
        T.Enabled = False
    End Sub
    Public Sub Start()
        iElapsed = 0
        T.Enabled = True
    End Sub

End Class
