Namespace Global.GistCore

    Public Module CoreSupportFx

        Public Function EvaluateCondition(ByVal p_GlobalData As GlobalData, ByVal p_condition As String) As Boolean
            Throw New NotImplementedException("issue 3: Start-up data and wizard routing")
        End Function

        Public Function GetPCList(ByVal p_GlobalData As GlobalData) As SortedList
            Throw New NotImplementedException("issue 4: Server, sigle and the package list")
        End Function

    End Module

End Namespace
