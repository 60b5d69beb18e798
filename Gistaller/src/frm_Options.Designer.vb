Option Explicit On
Option Strict On


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Options
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents but_OK As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbx_EnableWizard As System.Windows.Forms.ComboBox
    Friend WithEvents cbx_NuovaSigla As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbx_UserSettings As System.Windows.Forms.ComboBox
    Friend WithEvents cbx_SelezioneSigle As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Options))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.but_OK = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cbx_SelezioneSigle = New System.Windows.Forms.ComboBox
        Me.cbx_EnableWizard = New System.Windows.Forms.ComboBox
        Me.cbx_NuovaSigla = New System.Windows.Forms.ComboBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbx_UserSettings = New System.Windows.Forms.ComboBox
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(-3, 286)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(341, 8)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'but_OK
        '
        Me.but_OK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.but_OK.Location = New System.Drawing.Point(259, 302)
        Me.but_OK.Name = "but_OK"
        Me.but_OK.Size = New System.Drawing.Size(64, 24)
        Me.but_OK.TabIndex = 3
        Me.but_OK.Text = "Ok"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbx_SelezioneSigle)
        Me.GroupBox2.Controls.Add(Me.cbx_EnableWizard)
        Me.GroupBox2.Controls.Add(Me.cbx_NuovaSigla)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(314, 171)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Installatore"
        '
        'cbx_SelezioneSigle
        '
        Me.cbx_SelezioneSigle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbx_SelezioneSigle.Items.AddRange(New Object() {"Disabilita selezione multipla sigle", "Abilita selezione multipla sigle"})
        Me.cbx_SelezioneSigle.Location = New System.Drawing.Point(16, 123)
        Me.cbx_SelezioneSigle.Name = "cbx_SelezioneSigle"
        Me.cbx_SelezioneSigle.Size = New System.Drawing.Size(280, 22)
        Me.cbx_SelezioneSigle.TabIndex = 3
        '
        'cbx_EnableWizard
        '
        Me.cbx_EnableWizard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbx_EnableWizard.Items.AddRange(New Object() {"Abilita modo Wizard", "Disabilita modo Wizard"})
        Me.cbx_EnableWizard.Location = New System.Drawing.Point(16, 33)
        Me.cbx_EnableWizard.Name = "cbx_EnableWizard"
        Me.cbx_EnableWizard.Size = New System.Drawing.Size(280, 22)
        Me.cbx_EnableWizard.TabIndex = 0
        '
        'cbx_NuovaSigla
        '
        Me.cbx_NuovaSigla.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbx_NuovaSigla.Items.AddRange(New Object() {"Abilita sempre 'Crea Nuova Sigla'", "Usa wizard per 'Crea  Nuova Sigla'"})
        Me.cbx_NuovaSigla.Location = New System.Drawing.Point(16, 78)
        Me.cbx_NuovaSigla.Name = "cbx_NuovaSigla"
        Me.cbx_NuovaSigla.Size = New System.Drawing.Size(280, 22)
        Me.cbx_NuovaSigla.TabIndex = 1
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.cbx_UserSettings)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 202)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(314, 73)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Applicativo"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Accesso per"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbx_UserSettings
        '
        Me.cbx_UserSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbx_UserSettings.Items.AddRange(New Object() {"Questo Utente", "Tutti gli Utenti"})
        Me.cbx_UserSettings.Location = New System.Drawing.Point(104, 27)
        Me.cbx_UserSettings.Name = "cbx_UserSettings"
        Me.cbx_UserSettings.Size = New System.Drawing.Size(192, 22)
        Me.cbx_UserSettings.Sorted = True
        Me.cbx_UserSettings.TabIndex = 1
        '
        'frm_Options
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(335, 335)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.but_OK)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Options"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opzioni"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
