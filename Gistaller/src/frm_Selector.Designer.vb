Partial Class frm_Selector
  Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

  Public Sub New()
    MyBase.New()

    InitializeComponent()

  End Sub

  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  Private components As System.ComponentModel.IContainer

  Friend WithEvents but_Forward As System.Windows.Forms.Button
  Friend WithEvents but_About As System.Windows.Forms.Button
  Friend WithEvents but_Esci As System.Windows.Forms.Button
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents lvw_Products As System.Windows.Forms.ListView
  Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
  Friend WithEvents cbx_Computer As System.Windows.Forms.ComboBox
  Friend WithEvents but_Seleziona As System.Windows.Forms.Button
  Friend WithEvents tvw_Sigle As System.Windows.Forms.TreeView
  Friend WithEvents cbx_Prodotto As System.Windows.Forms.ComboBox
  Friend WithEvents but_Opzioni As System.Windows.Forms.Button
  Friend WithEvents chd_Data As System.Windows.Forms.ColumnHeader
  Friend WithEvents chd_Release As System.Windows.Forms.ColumnHeader
  Friend WithEvents chd_Minima As System.Windows.Forms.ColumnHeader
  Friend WithEvents but_NetBrowser As System.Windows.Forms.Button
  Friend WithEvents stb_Infos As System.Windows.Forms.StatusBar
  Friend WithEvents sbp_info As System.Windows.Forms.StatusBarPanel
  Friend WithEvents chd_Name As System.Windows.Forms.ColumnHeader
  Friend WithEvents but_ShowSignal As System.Windows.Forms.Button

  <System.Diagnostics.DebuggerStepThrough()> Public Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Selector))
    Me.but_Forward = New System.Windows.Forms.Button()
    Me.but_About = New System.Windows.Forms.Button()
    Me.but_Esci = New System.Windows.Forms.Button()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.Splitter1 = New System.Windows.Forms.Splitter()
    Me.tvw_Sigle = New System.Windows.Forms.TreeView()
    Me.lvw_Products = New System.Windows.Forms.ListView()
    Me.chd_Name = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.chd_Release = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.chd_Minima = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.chd_Data = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.GroupBox3 = New System.Windows.Forms.GroupBox()
    Me.but_NetBrowser = New System.Windows.Forms.Button()
    Me.cbx_Prodotto = New System.Windows.Forms.ComboBox()
    Me.but_Seleziona = New System.Windows.Forms.Button()
    Me.cbx_Computer = New System.Windows.Forms.ComboBox()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.but_Opzioni = New System.Windows.Forms.Button()
    Me.stb_Infos = New System.Windows.Forms.StatusBar()
    Me.sbp_info = New System.Windows.Forms.StatusBarPanel()
    Me.but_ShowSignal = New System.Windows.Forms.Button()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    CType(Me.sbp_info, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'but_Forward
    '
    Me.but_Forward.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.but_Forward.Location = New System.Drawing.Point(559, 310)
    Me.but_Forward.Name = "but_Forward"
    Me.but_Forward.Size = New System.Drawing.Size(64, 24)
    Me.but_Forward.TabIndex = 7
    Me.but_Forward.Text = "&Installa >"
    '
    'but_About
    '
    Me.but_About.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.but_About.Location = New System.Drawing.Point(70, 310)
    Me.but_About.Name = "but_About"
    Me.but_About.Size = New System.Drawing.Size(56, 24)
    Me.but_About.TabIndex = 4
    Me.but_About.Text = "&About"
    '
    'but_Esci
    '
    Me.but_Esci.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.but_Esci.Location = New System.Drawing.Point(9, 310)
    Me.but_Esci.Name = "but_Esci"
    Me.but_Esci.Size = New System.Drawing.Size(56, 24)
    Me.but_Esci.TabIndex = 3
    Me.but_Esci.Text = "&Esci"
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.Splitter1)
    Me.GroupBox2.Controls.Add(Me.tvw_Sigle)
    Me.GroupBox2.Controls.Add(Me.lvw_Products)
    Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.GroupBox2.Location = New System.Drawing.Point(10, 56)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(617, 240)
    Me.GroupBox2.TabIndex = 1
    Me.GroupBox2.TabStop = False
    '
    'Splitter1
    '
    Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
    Me.Splitter1.Location = New System.Drawing.Point(240, 18)
    Me.Splitter1.Name = "Splitter1"
    Me.Splitter1.Size = New System.Drawing.Size(2, 219)
    Me.Splitter1.TabIndex = 1
    Me.Splitter1.TabStop = False
    '
    'tvw_Sigle
    '
    Me.tvw_Sigle.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.tvw_Sigle.Dock = System.Windows.Forms.DockStyle.Fill
    Me.tvw_Sigle.FullRowSelect = True
    Me.tvw_Sigle.HideSelection = False
    Me.tvw_Sigle.HotTracking = True
    Me.tvw_Sigle.Location = New System.Drawing.Point(3, 18)
    Me.tvw_Sigle.Name = "tvw_Sigle"
    Me.tvw_Sigle.Size = New System.Drawing.Size(239, 219)
    Me.tvw_Sigle.TabIndex = 0
    '
    'lvw_Products
    '
    Me.lvw_Products.AllowColumnReorder = True
    Me.lvw_Products.BackColor = System.Drawing.SystemColors.Info
    Me.lvw_Products.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.lvw_Products.CheckBoxes = True
    Me.lvw_Products.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chd_Name, Me.chd_Release, Me.chd_Minima, Me.chd_Data})
    Me.lvw_Products.Dock = System.Windows.Forms.DockStyle.Right
    Me.lvw_Products.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lvw_Products.Location = New System.Drawing.Point(242, 18)
    Me.lvw_Products.MultiSelect = False
    Me.lvw_Products.Name = "lvw_Products"
    Me.lvw_Products.Size = New System.Drawing.Size(372, 219)
    Me.lvw_Products.Sorting = System.Windows.Forms.SortOrder.Ascending
    Me.lvw_Products.TabIndex = 1
    Me.lvw_Products.UseCompatibleStateImageBehavior = False
    '
    'chd_Name
    '
    Me.chd_Name.Text = "Nome"
    Me.chd_Name.Width = 120
    '
    'chd_Release
    '
    Me.chd_Release.Text = "Release"
    Me.chd_Release.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.chd_Release.Width = 100
    '
    'chd_Minima
    '
    Me.chd_Minima.Text = "Minima"
    Me.chd_Minima.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.chd_Minima.Width = 80
    '
    'chd_Data
    '
    Me.chd_Data.Text = "Data"
    Me.chd_Data.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.chd_Data.Width = 80
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.but_NetBrowser)
    Me.GroupBox3.Controls.Add(Me.cbx_Prodotto)
    Me.GroupBox3.Controls.Add(Me.but_Seleziona)
    Me.GroupBox3.Controls.Add(Me.cbx_Computer)
    Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.GroupBox3.Location = New System.Drawing.Point(11, 8)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(617, 48)
    Me.GroupBox3.TabIndex = 0
    Me.GroupBox3.TabStop = False
    '
    'but_NetBrowser
    '
    Me.but_NetBrowser.Image = CType(resources.GetObject("but_NetBrowser.Image"), System.Drawing.Image)
    Me.but_NetBrowser.Location = New System.Drawing.Point(509, 15)
    Me.but_NetBrowser.Name = "but_NetBrowser"
    Me.but_NetBrowser.Size = New System.Drawing.Size(32, 24)
    Me.but_NetBrowser.TabIndex = 2
    '
    'cbx_Prodotto
    '
    Me.cbx_Prodotto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbx_Prodotto.DropDownWidth = 300
    Me.cbx_Prodotto.Location = New System.Drawing.Point(6, 15)
    Me.cbx_Prodotto.Name = "cbx_Prodotto"
    Me.cbx_Prodotto.Size = New System.Drawing.Size(233, 22)
    Me.cbx_Prodotto.TabIndex = 0
    '
    'but_Seleziona
    '
    Me.but_Seleziona.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.but_Seleziona.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.but_Seleziona.Location = New System.Drawing.Point(549, 15)
    Me.but_Seleziona.Name = "but_Seleziona"
    Me.but_Seleziona.Size = New System.Drawing.Size(64, 24)
    Me.but_Seleziona.TabIndex = 3
    Me.but_Seleziona.Text = "&Seleziona"
    '
    'cbx_Computer
    '
    Me.cbx_Computer.Location = New System.Drawing.Point(245, 16)
    Me.cbx_Computer.MaxDropDownItems = 16
    Me.cbx_Computer.Name = "cbx_Computer"
    Me.cbx_Computer.Size = New System.Drawing.Size(262, 22)
    Me.cbx_Computer.TabIndex = 1
    '
    'GroupBox1
    '
    Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox1.Location = New System.Drawing.Point(0, 296)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(768, 8)
    Me.GroupBox1.TabIndex = 2
    Me.GroupBox1.TabStop = False
    '
    'but_Opzioni
    '
    Me.but_Opzioni.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.but_Opzioni.Location = New System.Drawing.Point(194, 310)
    Me.but_Opzioni.Name = "but_Opzioni"
    Me.but_Opzioni.Size = New System.Drawing.Size(56, 24)
    Me.but_Opzioni.TabIndex = 6
    Me.but_Opzioni.Text = "&Opzioni"
    '
    'stb_Infos
    '
    Me.stb_Infos.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.stb_Infos.Location = New System.Drawing.Point(0, 343)
    Me.stb_Infos.Name = "stb_Infos"
    Me.stb_Infos.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbp_info})
    Me.stb_Infos.ShowPanels = True
    Me.stb_Infos.Size = New System.Drawing.Size(637, 24)
    Me.stb_Infos.SizingGrip = False
    Me.stb_Infos.TabIndex = 8
    '
    'sbp_info
    '
    Me.sbp_info.Name = "sbp_info"
    Me.sbp_info.Width = 1024
    '
    'but_ShowSignal
    '
    Me.but_ShowSignal.Location = New System.Drawing.Point(132, 310)
    Me.but_ShowSignal.Name = "but_ShowSignal"
    Me.but_ShowSignal.Size = New System.Drawing.Size(56, 24)
    Me.but_ShowSignal.TabIndex = 5
    Me.but_ShowSignal.Text = "In&fo"
    '
    'frm_Selector
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
    Me.ClientSize = New System.Drawing.Size(637, 367)
    Me.Controls.Add(Me.but_ShowSignal)
    Me.Controls.Add(Me.stb_Infos)
    Me.Controls.Add(Me.but_Opzioni)
    Me.Controls.Add(Me.GroupBox3)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.but_Esci)
    Me.Controls.Add(Me.but_About)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.but_Forward)
    Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.KeyPreview = True
    Me.MaximizeBox = False
    Me.Name = "frm_Selector"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "GIS"
    Me.TopMost = True
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox3.ResumeLayout(False)
    CType(Me.sbp_info, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
