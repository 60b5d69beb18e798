Imports System.IO
Imports GistCore
Imports Xunit

''' <summary>The core rules the start rests on: the INI reader, the settings file, the process count.</summary>
Public Class CoreTests

    <Fact>
    Public Sub GetPut_FindsTheEntryOfItsSectionInAnyCase_ElseTheDefault()
        Dim ini As String = Path.GetTempFileName()
        ' The file holds the same key name in another section and a commented copy in Gist, so the
        ' expected "value" shows that lookup keeps to the asked section, skips lines starting with
        ' ";", ignores case in section and entry names, and trims spaces around key and value.
        File.WriteAllText(ini, "[OTHER]" & vbLf & "Key=other" & vbLf & "[Gist]" & vbLf & "; Key=comment" & vbLf & " key = value " & vbLf)
        Dim tf As New GisIniFile.GetPut With {.FileName = ini, .SectionName = "GIST", .EntryName = "KEY", .DefaultValue = "dflt"}
        Assert.Equal("value", tf.GetValue)
        tf.EntryName = "Missing"
        Assert.Equal("dflt", tf.GetValue)
        ' A missing file gives the default, just as a missing entry does.
        tf.FileName = ini & ".none"
        Assert.Equal("dflt", tf.GetValue)
    End Sub

    <Fact>
    Public Sub Get_GISTALLERSYS_ReadsTheSettingsFile_AndDerivesThePaths()
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim sys As String = Path.Combine(dir, "sys.ini")
        File.WriteAllText(sys, "[GISTALLERSYS]" & vbLf & "GISTEMP=t" & vbLf & "GISTALLERDIR=inst" & vbLf & "DebugLevel=1" & vbLf & "GISELCOBOLMODE=dialog" & vbLf)
        ' The variable is saved here and restored in Finally, with DebugLevel reset, because both
        ' are process-wide and later tests would otherwise see this test's values.
        Dim before As String = Environment.GetEnvironmentVariable("GISTALLERSYS")
        Try
            Dim data As New GlobalData
            ' A GISTALLERSYS naming a file that does not exist makes the read return False.
            Environment.SetEnvironmentVariable("GISTALLERSYS", Path.Combine(dir, "none.ini"))
            Assert.False(Storage.Get_GISTALLERSYS(data))
            Environment.SetEnvironmentVariable("GISTALLERSYS", sys)
            Assert.True(Storage.Get_GISTALLERSYS(data))
            data.ReAssignGlobalVars()
            ' Relative settings resolve against the settings file's folder: GISTEMP=t gives dir\t,
            ' GISTALLERDIR=inst gives dir\inst\gist.ini, and the lock file sits in the temp
            ' folder.
            Assert.Equal(Path.Combine(dir, "t"), data.gv_GSYS.GetGistallerSysData.GISTEMP)
            Assert.Equal(GisTypeLib.Enums.e__SelCobolMode.Dialog, data.gv_GSYS.GetGistallerSysData.GISELCOBOLMODE)
            ' DebugLevel=1 is expected to come out as e__DebugLevel.Duplicate.
            Assert.Equal(GisTypeLib.Enums.e__DebugLevel.Duplicate, Terminate.DebugLevel)
            Assert.Equal(Path.Combine(dir, "inst", "gist.ini"), data.Paths.Gistaller_P.GistIniPath)
            Assert.Equal(Path.Combine(dir, "t", "gistaller.lock"), data.Paths.Gistaller_P.gistlocker)
        Finally
            Environment.SetEnvironmentVariable("GISTALLERSYS", before)
            Terminate.DebugLevel = 0
        End Try
    End Sub

    <Fact>
    Public Sub GetActiveInstanceCount_CountsTheProcessesWhoseNameHoldsTheText()
        ' The copy is named xWrun32x while the search text is WRUN32, so the match must ignore
        ' case and find the text inside the name.
        Dim fake As String = Path.Combine(Path.GetTempPath(), "xWrun32x")
        File.Copy("/bin/sleep", fake, True)
        Dim os As New OServices
        ' Only the difference from this baseline is checked, so other matching processes already
        ' running do not matter.
        Dim before As Integer = os.GetActiveInstanceCount(New GlobalData, "WRUN32")
        Using p As Process = Process.Start(fake, "30")
            Try
                Assert.Equal(before + 1, os.GetActiveInstanceCount(New GlobalData, "WRUN32"))
            Finally
                p.Kill()
            End Try
        End Using
    End Sub

End Class
