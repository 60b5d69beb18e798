Imports GisHelperFx
Imports GisTypeLib.Structures
Imports Xunit

''' <summary>The version texts that the pack lists and the sigla info files hold.</summary>
Public Class VersionTests

    <Fact>
    Public Sub String2Ver_ReadsPackAndMinimumVersions_AndVer2StringWritesThePackForm()
        ' Four dotted parts map to Major, Minor, BuildNumber and Revision.
        Dim v As s__Version = CommonFX.CFX_String2Ver("2021.04.1.7")
        Assert.Equal({2021, 4, 1, 7}, {v.Major, v.Minor, v.BuildNumber, v.Revision})
        ' The brackets are ignored, and the missing parts become 0.
        v = CommonFX.CFX_String2Ver("[03.50]")
        Assert.Equal({3, 50, 0, 0}, {v.Major, v.Minor, v.BuildNumber, v.Revision})
        ' The non-numeric first part reads as 0, and the fifth part is dropped.
        v = CommonFX.CFX_String2Ver("x.2.3.4.5")
        Assert.Equal({0, 2, 3, 4}, {v.Major, v.Minor, v.BuildNumber, v.Revision})
        ' The output pads Minor to two digits and adds the missing Revision as 0.
        Assert.Equal("2021.04.1.0", CommonFX.CFX_Ver2String(CommonFX.CFX_String2Ver("2021.4.1")))
    End Sub

    <Fact>
    Public Sub PaddedVersions_OrderPacksByVersionNumber()
        Dim versions As String() = {"2021.10.1.0", "2021.9.1.0", "2021.9.0.12"}
        ' Compared as plain strings, "2021.10…" would sort before "2021.9…". The padded form sorts
        ' them by number instead.
        Assert.Equal({"2021.9.0.12", "2021.9.1.0", "2021.10.1.0"}, versions.OrderBy(Function(v) CommonFX.CFX_String2PaddedString(v)))
    End Sub

End Class
