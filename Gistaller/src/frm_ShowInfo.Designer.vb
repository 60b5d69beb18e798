Partial Class frm_ShowInfo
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
  Friend WithEvents rtb_Text As System.Windows.Forms.RichTextBox
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_ShowInfo))
    Me.rtb_Text = New System.Windows.Forms.RichTextBox
    Me.but_Ok = New System.Windows.Forms.Button
    Me.SuspendLayout()
    '
    'rtb_Text
    '
    Me.rtb_Text.BackColor = System.Drawing.Color.PaleGoldenrod
    Me.rtb_Text.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.rtb_Text.DetectUrls = False
    Me.rtb_Text.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rtb_Text.HideSelection = False
    Me.rtb_Text.Location = New System.Drawing.Point(10, 8)
    Me.rtb_Text.Name = "rtb_Text"
    Me.rtb_Text.ReadOnly = True
    Me.rtb_Text.ShortcutsEnabled = False
    Me.rtb_Text.Size = New System.Drawing.Size(588, 202)
    Me.rtb_Text.TabIndex = 0
    Me.rtb_Text.TabStop = False
    Me.rtb_Text.Text = ""
    Me.rtb_Text.WordWrap = False
    '
    'but_Ok
    '
    Me.but_Ok.Location = New System.Drawing.Point(532, 216)
    Me.but_Ok.Name = "but_Ok"
    Me.but_Ok.Size = New System.Drawing.Size(64, 24)
    Me.but_Ok.TabIndex = 1
    Me.but_Ok.Text = "&Ok"
    '
    'frm_ShowInfo
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(608, 252)
    Me.Controls.Add(Me.but_Ok)
    Me.Controls.Add(Me.rtb_Text)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frm_ShowInfo"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Informazioni installazione per Assistenza"
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents but_Ok As System.Windows.Forms.Button

#End Region

End Class
