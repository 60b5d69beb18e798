''' <summary>
''' When the splash form loads, it starts a one-second refresh timer and ignores any exception while
''' doing so. The timer's Tick handler does nothing, and GoInstall_OneSig turns the timer off during
''' the server install. NullWindow is an IWin32Window whose Handle is always a zero pointer.
''' </summary>
Public Class SplashScreen

    Private Sub SplashScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.tmr_Refresh.Interval = 1000
            Me.tmr_Refresh.Enabled = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub tmr_Refresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr_Refresh.Tick
    End Sub

End Class


Public Class NullWindow
    Implements System.Windows.Forms.IWin32Window
    Public Overridable ReadOnly Property Window() As System.Windows.Forms.IWin32Window
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return New IntPtr(0)
        End Get
    End Property
End Class
