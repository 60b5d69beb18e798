<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_COBOLselector
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_COBOLselector))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdb_9232 = New System.Windows.Forms.RadioButton()
        Me.rdb_9032 = New System.Windows.Forms.RadioButton()
        Me.rdb_8032 = New System.Windows.Forms.RadioButton()
        Me.rdb_7032 = New System.Windows.Forms.RadioButton()
        Me.but_OK = New System.Windows.Forms.Button()
        Me.rdb_1032 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdb_1032)
        Me.GroupBox1.Controls.Add(Me.rdb_9232)
        Me.GroupBox1.Controls.Add(Me.rdb_9032)
        Me.GroupBox1.Controls.Add(Me.rdb_8032)
        Me.GroupBox1.Controls.Add(Me.rdb_7032)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(250, 236)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'rdb_9232
        '
        Me.rdb_9232.AutoSize = True
        Me.rdb_9232.Location = New System.Drawing.Point(49, 153)
        Me.rdb_9232.Name = "rdb_9232"
        Me.rdb_9232.Size = New System.Drawing.Size(154, 18)
        Me.rdb_9232.TabIndex = 3
        Me.rdb_9232.TabStop = True
        Me.rdb_9232.Text = "Micro Focus 9.2 - 32 bit"
        Me.rdb_9232.UseVisualStyleBackColor = True
        '
        'rdb_9032
        '
        Me.rdb_9032.AutoSize = True
        Me.rdb_9032.Location = New System.Drawing.Point(49, 109)
        Me.rdb_9032.Name = "rdb_9032"
        Me.rdb_9032.Size = New System.Drawing.Size(154, 18)
        Me.rdb_9032.TabIndex = 2
        Me.rdb_9032.TabStop = True
        Me.rdb_9032.Text = "Micro Focus 9.1 - 32 bit"
        Me.rdb_9032.UseVisualStyleBackColor = True
        '
        'rdb_8032
        '
        Me.rdb_8032.AutoSize = True
        Me.rdb_8032.Location = New System.Drawing.Point(49, 65)
        Me.rdb_8032.Name = "rdb_8032"
        Me.rdb_8032.Size = New System.Drawing.Size(153, 18)
        Me.rdb_8032.TabIndex = 1
        Me.rdb_8032.TabStop = True
        Me.rdb_8032.Text = "Micro Focus 8.x - 32 bit"
        Me.rdb_8032.UseVisualStyleBackColor = True
        '
        'rdb_7032
        '
        Me.rdb_7032.AutoSize = True
        Me.rdb_7032.Location = New System.Drawing.Point(47, 21)
        Me.rdb_7032.Name = "rdb_7032"
        Me.rdb_7032.Size = New System.Drawing.Size(149, 18)
        Me.rdb_7032.TabIndex = 0
        Me.rdb_7032.TabStop = True
        Me.rdb_7032.Text = "Micro Focus 7.x - 32bit"
        Me.rdb_7032.UseVisualStyleBackColor = True
        '
        'but_OK
        '
        Me.but_OK.Location = New System.Drawing.Point(99, 268)
        Me.but_OK.Name = "but_OK"
        Me.but_OK.Size = New System.Drawing.Size(87, 25)
        Me.but_OK.TabIndex = 1
        Me.but_OK.Text = "&Ok"
        Me.but_OK.UseVisualStyleBackColor = True
        '
        'rdb_1032
        '
        Me.rdb_1032.AutoSize = True
        Me.rdb_1032.Location = New System.Drawing.Point(48, 196)
        Me.rdb_1032.Name = "rdb_1032"
        Me.rdb_1032.Size = New System.Drawing.Size(161, 18)
        Me.rdb_1032.TabIndex = 4
        Me.rdb_1032.TabStop = True
        Me.rdb_1032.Text = "Micro Focus 10.0 - 32 bit"
        Me.rdb_1032.UseVisualStyleBackColor = True
        '
        'frm_RequestCOBOL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 311)
        Me.Controls.Add(Me.but_OK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_RequestCOBOL"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Selezione piattaforma COBOL"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents but_OK As System.Windows.Forms.Button
    Friend WithEvents rdb_8032 As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_7032 As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_9032 As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_9232 As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_1032 As System.Windows.Forms.RadioButton

End Class
