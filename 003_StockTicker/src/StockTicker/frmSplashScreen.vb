' Shows the splash form for about two seconds: on load it starts a Windows Forms timer with a 2000
' ms interval, and the timer's first tick hides and closes the form.
Namespace Stockticker
Public NotInheritable Class frmSplashScreen

    Private WithEvents m_timer As Timer

    Private Sub frmSplashScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_timer = New Timer()
        m_timer.Interval = 2000
        m_timer.Start()

    End Sub

    Private Sub m_timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_timer.Tick
        Me.Hide()
        Me.Close()
        m_timer.Stop()
    End Sub

End Class
End Namespace
