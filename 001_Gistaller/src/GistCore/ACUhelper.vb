Namespace Global.GistCore

    ''' <summary>The ACU runtime and connector of this PC.</summary>
    Public Module ACUhelper

        Public Sub Get_GisAcuini(ByVal p_GlobalData As GlobalData, ByVal p_iniPath As String)
            Throw New NotImplementedException("issue 3: Start-up data and wizard routing")
        End Sub

        Public Sub Get_AcuConnectStatus(ByVal p_GlobalData As GlobalData, ByRef p_AcuconnectExist As Boolean, ByRef p_AcurunExist As Boolean,
                                        ByRef p_AcuiniExist As Boolean, ByRef p_IsServer As Boolean, ByRef p_IsOnline As Boolean)
            Throw New NotImplementedException("issue 3: Start-up data and wizard routing")
        End Sub

    End Module

End Namespace
