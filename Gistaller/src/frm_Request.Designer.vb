Partial Public Class frm_Request
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents but_Valdate As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_Cod As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Public Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Request))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.but_Valdate = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_Cod = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(-8, 46)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(253, 13)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'but_Valdate
        '
        Me.but_Valdate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.but_Valdate.Location = New System.Drawing.Point(73, 65)
        Me.but_Valdate.Name = "but_Valdate"
        Me.but_Valdate.Size = New System.Drawing.Size(136, 24)
        Me.but_Valdate.TabIndex = 2
        Me.but_Valdate.Text = "&Conferma"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Codice"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Cod
        '
        Me.txt_Cod.BackColor = System.Drawing.Color.Red
        Me.txt_Cod.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Cod.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_Cod.Font = New System.Drawing.Font("Segoe UI Emoji", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Cod.ForeColor = System.Drawing.Color.White
        Me.txt_Cod.Location = New System.Drawing.Point(74, 18)
        Me.txt_Cod.MaxLength = 12
        Me.txt_Cod.Name = "txt_Cod"
        Me.txt_Cod.Size = New System.Drawing.Size(135, 25)
        Me.txt_Cod.TabIndex = 1
        Me.txt_Cod.Text = "1234567890"
        Me.txt_Cod.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txt_Cod.WordWrap = False
        '
        'frm_Request
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(221, 98)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txt_Cod)
        Me.Controls.Add(Me.but_Valdate)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Request"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Validazione operazione"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
