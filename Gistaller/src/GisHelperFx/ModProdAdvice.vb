Namespace Global.GisHelperFx

    Public Module ModProdAdvice

        ''' <summary>Asks to confirm the installation of GisStudio, which works on data in use; No is the default.</summary>
        Public Function OverRiskConfirm() As MsgBoxResult
            Return MsgBox("L'installazione di GisStudio modifica i dati dell'applicativo in uso." & ControlChars.CrLf &
                          "Confermi l'installazione ?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2)
        End Function

    End Module

End Namespace
