Partial Class frm_Starting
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
  Friend WithEvents lbl_Infos As System.Windows.Forms.Label
  <System.Diagnostics.DebuggerStepThrough()> Public Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Starting))
    Me.lbl_Infos = New System.Windows.Forms.Label
    Me.SuspendLayout()
    '
    'lbl_Infos
    '
    Me.lbl_Infos.Location = New System.Drawing.Point(12, 19)
    Me.lbl_Infos.Name = "lbl_Infos"
    Me.lbl_Infos.Size = New System.Drawing.Size(280, 16)
    Me.lbl_Infos.TabIndex = 0
    Me.lbl_Infos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'frm_Starting
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
    Me.ClientSize = New System.Drawing.Size(304, 54)
    Me.Controls.Add(Me.lbl_Infos)
    Me.Font = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frm_Starting"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "GIS"
    Me.TopMost = True
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
