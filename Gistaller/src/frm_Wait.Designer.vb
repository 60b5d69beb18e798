Partial Class frm_Wait
  Inherits System.Windows.Forms.Form

#Region " Codice generato da Progettazione Windows Form "

  'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Richiesto da Progettazione Windows Form
  Private components As System.ComponentModel.IContainer

  'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
  'Può essere modificata in Progettazione Windows Form.  
  'Non modificarla mediante l'editor del codice.
  Friend WithEvents txt_InfoRem As System.Windows.Forms.TextBox


  <System.Diagnostics.DebuggerStepThrough()> Public Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Wait))
    Me.txt_InfoRem = New System.Windows.Forms.TextBox
    Me.SuspendLayout()
    '
    'txt_InfoRem
    '
    Me.txt_InfoRem.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.txt_InfoRem.CausesValidation = False
    Me.txt_InfoRem.Location = New System.Drawing.Point(7, 15)
    Me.txt_InfoRem.MaxLength = 128
    Me.txt_InfoRem.Name = "txt_InfoRem"
    Me.txt_InfoRem.ReadOnly = True
    Me.txt_InfoRem.Size = New System.Drawing.Size(280, 15)
    Me.txt_InfoRem.TabIndex = 0
    Me.txt_InfoRem.TabStop = False
    Me.txt_InfoRem.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'frm_Wait
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
    Me.ClientSize = New System.Drawing.Size(304, 54)
    Me.Controls.Add(Me.txt_InfoRem)
    Me.Font = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frm_Inforem"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "GIS"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

#End Region

End Class
