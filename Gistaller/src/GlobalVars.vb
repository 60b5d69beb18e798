''' <summary>
''' Creates one shared instance of several forms and of a GistCore.GlobalData object when the module
''' is first used, so any code reaches the same objects.
''' </summary>
Public Module GlobalVars
	Public gv_SplashScreen As New SplashScreen
	Public gv_frmStarting As New frm_Starting
	Public gv_frmSelector As New frm_Selector
	Public gv_frmGisAppliOptRemote As New frm_GisAppliOptRemote
	Public gv_frmGisAppliOptLocal As New frm_GisAppliOptLocal
	Public gv_About As New frm_About
	Public gv_GlobalData As New GistCore.GlobalData
End Module
