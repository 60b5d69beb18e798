''' <summary>
''' Form that adds no behaviour beyond calling InitializeComponent when constructed.
''' </summary>
Public Class frm_Wait

  Public Sub New()
    MyBase.New()

    InitializeComponent()

  End Sub

End Class
