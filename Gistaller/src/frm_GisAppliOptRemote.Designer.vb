Partial Public Class frm_GisAppliOptRemote
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents txt_Comment As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Sigla As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txt_AcuPortNo As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_NomeIPServer As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txt_gisRootPath As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents imgl_Remote As System.Windows.Forms.ImageList
    Friend WithEvents but_Backward As System.Windows.Forms.Button
    Friend WithEvents but_Forward As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_GisAppliOptRemote))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txt_Comment = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txt_Sigla = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txt_AcuPortNo = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt_NomeIPServer = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txt_gisRootPath = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.imgl_Remote = New System.Windows.Forms.ImageList(Me.components)
        Me.but_Backward = New System.Windows.Forms.Button()
        Me.but_Forward = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        'Panel1
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.txt_Comment)
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(400, 48)
        Me.Panel1.TabIndex = 11
        'txt_Comment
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
        Me.txt_Comment.Text = "Configurazione installazione remota"
        'GroupBox2
        Me.GroupBox2.Controls.Add(Me.txt_Sigla)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(400, 55)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Sigla di Installazione"
        'txt_Sigla
        Me.txt_Sigla.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Sigla.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Sigla.Location = New System.Drawing.Point(144, 24)
        Me.txt_Sigla.MaxLength = 20
        Me.txt_Sigla.Name = "txt_Sigla"
        Me.txt_Sigla.Size = New System.Drawing.Size(248, 20)
        Me.txt_Sigla.TabIndex = 1
        Me.txt_Sigla.Text = "<Indicare il nome della nuova sigla>"
        'Label1
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nome"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GroupBox3
        Me.GroupBox3.Controls.Add(Me.txt_AcuPortNo)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.txt_NomeIPServer)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(8, 128)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(400, 88)
        Me.GroupBox3.TabIndex = 13
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "AcuConnect"
        'txt_AcuPortNo
        Me.txt_AcuPortNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_AcuPortNo.Location = New System.Drawing.Point(144, 56)
        Me.txt_AcuPortNo.MaxLength = 5
        Me.txt_AcuPortNo.Name = "txt_AcuPortNo"
        Me.txt_AcuPortNo.Size = New System.Drawing.Size(248, 22)
        Me.txt_AcuPortNo.TabIndex = 3
        'Label3
        Me.Label3.Location = New System.Drawing.Point(8, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 24)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Porta TCP"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'txt_NomeIPServer
        Me.txt_NomeIPServer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_NomeIPServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_NomeIPServer.Location = New System.Drawing.Point(144, 24)
        Me.txt_NomeIPServer.MaxLength = 255
        Me.txt_NomeIPServer.Name = "txt_NomeIPServer"
        Me.txt_NomeIPServer.Size = New System.Drawing.Size(248, 20)
        Me.txt_NomeIPServer.TabIndex = 1
        Me.txt_NomeIPServer.Text = "<Indicare il nome o l'IP del server>"
        'Label2
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 24)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Nome / IP del server"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GroupBox4
        Me.GroupBox4.Controls.Add(Me.txt_gisRootPath)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox4.Location = New System.Drawing.Point(8, 224)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(400, 48)
        Me.GroupBox4.TabIndex = 14
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Applicativo"
        'txt_gisRootPath
        Me.txt_gisRootPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_gisRootPath.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_gisRootPath.Location = New System.Drawing.Point(144, 16)
        Me.txt_gisRootPath.MaxLength = 256
        Me.txt_gisRootPath.Name = "txt_gisRootPath"
        Me.txt_gisRootPath.ReadOnly = True
        Me.txt_gisRootPath.Size = New System.Drawing.Size(248, 22)
        Me.txt_gisRootPath.TabIndex = 1
        Me.txt_gisRootPath.TabStop = False
        'Label4
        Me.Label4.Location = New System.Drawing.Point(8, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 24)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Directory "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'imgl_Remote
        Me.imgl_Remote.ImageStream = CType(resources.GetObject("imgl_Remote.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgl_Remote.TransparentColor = System.Drawing.Color.Transparent
        Me.imgl_Remote.Images.SetKeyName(0, "")
        Me.imgl_Remote.Images.SetKeyName(1, "")
        Me.imgl_Remote.Images.SetKeyName(2, "")
        Me.imgl_Remote.Images.SetKeyName(3, "")
        'but_Backward
        Me.but_Backward.CausesValidation = False
        Me.but_Backward.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.but_Backward.Location = New System.Drawing.Point(8, 280)
        Me.but_Backward.Name = "but_Backward"
        Me.but_Backward.Size = New System.Drawing.Size(72, 24)
        Me.but_Backward.TabIndex = 17
        Me.but_Backward.Text = "< &Dietro"
        'but_Forward
        Me.but_Forward.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.but_Forward.Location = New System.Drawing.Point(336, 280)
        Me.but_Forward.Name = "but_Forward"
        Me.but_Forward.Size = New System.Drawing.Size(72, 24)
        Me.but_Forward.TabIndex = 16
        Me.but_Forward.Text = "&Installa >"
        'frm_GisAppliOptRemote
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(418, 315)
        Me.Controls.Add(Me.but_Backward)
        Me.Controls.Add(Me.but_Forward)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_GisAppliOptRemote"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GIS"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
