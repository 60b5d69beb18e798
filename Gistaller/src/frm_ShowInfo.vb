''' <summary>
''' Form whose constructor runs InitializeComponent and whose but_Ok click simply closes it.
''' </summary>
Public Class frm_ShowInfo

  Public Sub New()
    MyBase.New()

    InitializeComponent()

  End Sub

  Private Sub but_Ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles but_Ok.Click
    Me.Close()
  End Sub

End Class
