Imports GistCore
Imports GisTypeLib.Structures

Namespace Global.GisHelperFx

    Public Module CommonFX

        ''' <summary>
        ''' A version text ("2021.04.1.0", "[2021.01.0.0]") as its four numbers; a missing or non-numeric
        ''' part is 0.
        ''' </summary>
        Public Function CFX_String2Ver(ByVal p_version As String) As s__Version
            Dim parts(3) As Integer
            Dim texts As String() = If(p_version, String.Empty).Trim().Trim("["c, "]"c).Split("."c)
            For i As Integer = 0 To Math.Min(3, texts.Length - 1)
                Integer.TryParse(texts(i).Trim(), parts(i))
            Next
            Return New s__Version With {.Major = parts(0), .Minor = parts(1), .BuildNumber = parts(2), .Revision = parts(3)}
        End Function

        ''' <summary>A version as the packs write it, in four parts: "2021.04.1.0".</summary>
        Public Function CFX_Ver2String(ByVal p_version As s__Version) As String
            Return p_version.Major.ToString() & "." & p_version.Minor.ToString("00") & "." & p_version.BuildNumber.ToString() & "." & p_version.Revision.ToString()
        End Function

        Public Function CFX_String2PaddedString(ByVal p_version As String) As String
            Throw New NotImplementedException("issue 5: Installation")
        End Function

        Public Function CFX_SetUserGroupRights(ByVal p_folder As String, ByVal p_recursive As Boolean) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

        Public Function CFX_SetAdminGroupRights(ByVal p_folder As String, ByVal p_recursive As Boolean) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

        ''' <summary>The default folder of a new local sigla: "nuova" among the local sigle of the GiDesk folder.</summary>
        Public Function Fx_ComposeAPdir(ByVal p_GlobalData As GlobalData) As String
            Return IO.Path.Combine(p_GlobalData.Paths.GiDesk_P.GiDeskDir, "sigle", "nuova")
        End Function

    End Module

End Namespace
