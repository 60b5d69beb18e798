Partial Class frm_GisAppliOptLocal
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents fbd_Directory As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents but_Backward As System.Windows.Forms.Button
    Friend WithEvents but_Avanti As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txt_Comment As System.Windows.Forms.TextBox
    Friend WithEvents txt_AppDirectory As System.Windows.Forms.TextBox
    Friend WithEvents but_FolderBrowser As System.Windows.Forms.Button
    Friend WithEvents txt_SiglaInstallazione As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_GisAppliOptLocal))
        Me.fbd_Directory = New System.Windows.Forms.FolderBrowserDialog
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txt_AppDirectory = New System.Windows.Forms.TextBox
        Me.but_FolderBrowser = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txt_SiglaInstallazione = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.but_Backward = New System.Windows.Forms.Button
        Me.but_Avanti = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txt_Comment = New System.Windows.Forms.TextBox
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txt_AppDirectory)
        Me.GroupBox3.Controls.Add(Me.but_FolderBrowser)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(8, 123)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(336, 59)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Applicativo"
        '
        'txt_AppDirectory
        '
        Me.txt_AppDirectory.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_AppDirectory.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_AppDirectory.Location = New System.Drawing.Point(72, 24)
        Me.txt_AppDirectory.MaxLength = 256
        Me.txt_AppDirectory.Name = "txt_AppDirectory"
        Me.txt_AppDirectory.Size = New System.Drawing.Size(224, 20)
        Me.txt_AppDirectory.TabIndex = 3
        '
        'but_FolderBrowser
        '
        Me.but_FolderBrowser.Image = CType(resources.GetObject("but_FolderBrowser.Image"), System.Drawing.Image)
        Me.but_FolderBrowser.Location = New System.Drawing.Point(299, 22)
        Me.but_FolderBrowser.Name = "but_FolderBrowser"
        Me.but_FolderBrowser.Size = New System.Drawing.Size(32, 24)
        Me.but_FolderBrowser.TabIndex = 2
        Me.but_FolderBrowser.TabStop = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 24)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Directory "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txt_SiglaInstallazione)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(8, 60)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(338, 55)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Sigla di Installazione"
        '
        'txt_SiglaInstallazione
        '
        Me.txt_SiglaInstallazione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_SiglaInstallazione.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SiglaInstallazione.Location = New System.Drawing.Point(72, 24)
        Me.txt_SiglaInstallazione.MaxLength = 20
        Me.txt_SiglaInstallazione.Name = "txt_SiglaInstallazione"
        Me.txt_SiglaInstallazione.Size = New System.Drawing.Size(256, 20)
        Me.txt_SiglaInstallazione.TabIndex = 1
        Me.txt_SiglaInstallazione.Text = "<Indicare il nome della nuova sigla>"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nome"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'but_Backward
        '
        Me.but_Backward.CausesValidation = False
        Me.but_Backward.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.but_Backward.Location = New System.Drawing.Point(8, 206)
        Me.but_Backward.Name = "but_Backward"
        Me.but_Backward.Size = New System.Drawing.Size(72, 24)
        Me.but_Backward.TabIndex = 11
        Me.but_Backward.Text = "< &Dietro"
        '
        'but_Avanti
        '
        Me.but_Avanti.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.but_Avanti.Location = New System.Drawing.Point(272, 206)
        Me.but_Avanti.Name = "but_Avanti"
        Me.but_Avanti.Size = New System.Drawing.Size(72, 24)
        Me.but_Avanti.TabIndex = 10
        Me.but_Avanti.Text = "&Installa >"
        '
        'GroupBox1
        '
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(0, 190)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(392, 8)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.txt_Comment)
        Me.Panel1.Location = New System.Drawing.Point(8, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(338, 48)
        Me.Panel1.TabIndex = 6
        '
        'txt_Comment
        '
        Me.txt_Comment.BackColor = System.Drawing.SystemColors.Control
        Me.txt_Comment.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_Comment.CausesValidation = False
        Me.txt_Comment.Location = New System.Drawing.Point(8, 16)
        Me.txt_Comment.MaxLength = 512
        Me.txt_Comment.Name = "txt_Comment"
        Me.txt_Comment.ReadOnly = True
        Me.txt_Comment.Size = New System.Drawing.Size(344, 15)
        Me.txt_Comment.TabIndex = 0
        Me.txt_Comment.TabStop = False
        Me.txt_Comment.Text = "Configurazione installazione locale"
        '
        'frm_GisAppliOptLocal
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(352, 235)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.but_Backward)
        Me.Controls.Add(Me.but_Avanti)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_GisAppliOptLocal"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GIS"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
