''' <summary>
''' Form that adds no behaviour beyond calling InitializeComponent when constructed.
''' </summary>
Public Class frm_Starting

  Public Sub New()
    MyBase.New()

    InitializeComponent()

  End Sub

End Class
