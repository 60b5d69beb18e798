Imports GistCore
Imports GistCore.NOTIFY

Public Class frm_About
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        'The Me.InitializeComponent call is required for the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

    Public Sub frm_About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Logging.PushLog()
            ' The text is assigned, not appended, so the header is always the first line of the
            ' box.
            rtf_infos.Text = "Versioni Assembly" & vbCrLf

            lbl_about_1.Text = "(C) 2005 - 2017 Contoso Software"
            lbl_About_2.Text = GistCore.GistCoreGlobal.GistallerTitle
            lbl_About_3.Text = GistCore.GistCoreGlobal.GistallerVersion

            ' Gets all the assemblies loaded in this application and
            ' displays their names and versions.
            Dim listOfReferencedAssemblies() As [Reflection].Assembly
            Dim index As Integer

            ' Gets all the assemblies/dlls loaded in this application.    
            listOfReferencedAssemblies = System.Threading.Thread.GetDomain.GetAssemblies()

            ' Lists every assembly loaded in the current application domain when the box opens.
            ' Each name is padded with dots to 28 characters and followed by its version.
            For index = 0 To listOfReferencedAssemblies.Length - 1
                rtf_infos.Text &= listOfReferencedAssemblies(index).GetName.Name.PadRight(28, "."c) & listOfReferencedAssemblies(index).GetName.Version.ToString & vbCrLf
            Next
        Catch ex As Exception
            ' Errors here only show a message and do not go through Terminate.AbEnd, so the box
            ' still opens.
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub but_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Ok.Click
        Me.Close()
    End Sub

End Class
