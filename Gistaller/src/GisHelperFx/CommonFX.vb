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

        ''' <summary>A version text that sorts as text: each of its four parts padded to six digits.</summary>
        Public Function CFX_String2PaddedString(ByVal p_version As String) As String
            Dim v As s__Version = CFX_String2Ver(p_version)
            Return v.Major.ToString("000000") & "." & v.Minor.ToString("000000") & "." & v.BuildNumber.ToString("000000") & "." & v.Revision.ToString("000000")
        End Function

        ''' <summary>
        ''' Lets the local users group write in the folder (and what it holds, when p_recursive).
        ''' This OS has no ACLs: the group gets the rights through the file mode (rwxrwxr-x).
        ''' </summary>
        Public Function CFX_SetUserGroupRights(ByVal p_folder As String, ByVal p_recursive As Boolean) As Boolean
            Return SetMode(p_folder, p_recursive, &O775)
        End Function

        ''' <summary>Keeps writing to the folder's owner, the administrator (rwxr-xr-x), as CFX_SetUserGroupRights does.</summary>
        Public Function CFX_SetAdminGroupRights(ByVal p_folder As String, ByVal p_recursive As Boolean) As Boolean
            Return SetMode(p_folder, p_recursive, &O755)
        End Function

        <Runtime.InteropServices.DllImport("libc", SetLastError:=True)>
        Private Function chmod(ByVal p_path As String, ByVal p_mode As UInteger) As Integer
        End Function

        Private Function SetMode(ByVal p_folder As String, ByVal p_recursive As Boolean, ByVal p_mode As UInteger) As Boolean
            Dim ok As Boolean = chmod(p_folder, p_mode) = 0
            If p_recursive Then
                For Each entry As String In IO.Directory.GetFileSystemEntries(p_folder, "*", IO.SearchOption.AllDirectories)
                    ok = ok And chmod(entry, p_mode) = 0
                Next
            End If
            Logging.Writelog("rights " & Convert.ToString(p_mode, 8) & " on " & p_folder & ": " & ok.ToString)
            Return ok
        End Function

        ''' <summary>The default folder of a new local sigla: "nuova" among the local sigle of the GiDesk folder.</summary>
        Public Function Fx_ComposeAPdir(ByVal p_GlobalData As GlobalData) As String
            Return IO.Path.Combine(p_GlobalData.Paths.GiDesk_P.GiDeskDir, "sigle", "nuova")
        End Function

    End Module

End Namespace
