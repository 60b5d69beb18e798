Namespace Global.GisHelperFx

    Public Module ModProdAdvice

        Public Function OverRiskConfirm() As MsgBoxResult
            Throw New NotImplementedException("issue 5: Installation")
        End Function

    End Module

End Namespace
