<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_About
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lbl_about_1 As System.Windows.Forms.Label
    Friend WithEvents lbl_About_2 As System.Windows.Forms.Label
    Friend WithEvents lbl_About_3 As System.Windows.Forms.Label
    Friend WithEvents but_Ok As System.Windows.Forms.Button
    Friend WithEvents rtf_infos As System.Windows.Forms.RichTextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata utilizzando Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_About))
        Me.lbl_about_1 = New System.Windows.Forms.Label
        Me.lbl_About_2 = New System.Windows.Forms.Label
        Me.lbl_About_3 = New System.Windows.Forms.Label
        Me.but_Ok = New System.Windows.Forms.Button
        Me.rtf_infos = New System.Windows.Forms.RichTextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SuspendLayout()
        '
        'lbl_about_1
        '
        Me.lbl_about_1.Location = New System.Drawing.Point(10, 8)
        Me.lbl_about_1.Name = "lbl_about_1"
        Me.lbl_about_1.Size = New System.Drawing.Size(401, 16)
        Me.lbl_about_1.TabIndex = 0
        Me.lbl_about_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_About_2
        '
        Me.lbl_About_2.Location = New System.Drawing.Point(10, 24)
        Me.lbl_About_2.Name = "lbl_About_2"
        Me.lbl_About_2.Size = New System.Drawing.Size(401, 16)
        Me.lbl_About_2.TabIndex = 1
        Me.lbl_About_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_About_3
        '
        Me.lbl_About_3.Location = New System.Drawing.Point(10, 40)
        Me.lbl_About_3.Name = "lbl_About_3"
        Me.lbl_About_3.Size = New System.Drawing.Size(401, 16)
        Me.lbl_About_3.TabIndex = 2
        Me.lbl_About_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'but_Ok
        '
        Me.but_Ok.Location = New System.Drawing.Point(346, 222)
        Me.but_Ok.Name = "but_Ok"
        Me.but_Ok.Size = New System.Drawing.Size(64, 24)
        Me.but_Ok.TabIndex = 5
        Me.but_Ok.Text = "&Ok"
        '
        'rtf_infos
        '
        Me.rtf_infos.BackColor = System.Drawing.Color.DarkSlateGray
        Me.rtf_infos.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtf_infos.DetectUrls = False
        Me.rtf_infos.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtf_infos.ForeColor = System.Drawing.Color.White
        Me.rtf_infos.HideSelection = False
        Me.rtf_infos.Location = New System.Drawing.Point(12, 64)
        Me.rtf_infos.MaxLength = 128000
        Me.rtf_infos.Name = "rtf_infos"
        Me.rtf_infos.ReadOnly = True
        Me.rtf_infos.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtf_infos.ShortcutsEnabled = False
        Me.rtf_infos.Size = New System.Drawing.Size(401, 136)
        Me.rtf_infos.TabIndex = 3
        Me.rtf_infos.TabStop = False
        Me.rtf_infos.Text = ""
        Me.rtf_infos.WordWrap = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 208)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(425, 8)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'frm_About
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(422, 253)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.rtf_infos)
        Me.Controls.Add(Me.but_Ok)
        Me.Controls.Add(Me.lbl_About_3)
        Me.Controls.Add(Me.lbl_About_2)
        Me.Controls.Add(Me.lbl_about_1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_About"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "GIS"
        Me.ResumeLayout(False)

    End Sub

End Class
