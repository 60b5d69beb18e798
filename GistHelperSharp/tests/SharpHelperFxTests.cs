/*
 * Checks that SetSystemVar_JCLIENT returns true and logs, in order, one VAL line per JRE folder
 * under the gissys root.
 */
using System.IO;
using GistCore;
using GisTypeLib.Enums;
using GistHelperSharp;
using Xunit;

public class SharpHelperFxTests
{
  [Theory]
  [InlineData(e__OSpa.P64, new[] { @"jre\64\8", @"jre\32\7", @"jre\32\8" })]
  [InlineData(e__OSpa.undef, new[] { @"jre\32\7", @"jre\32\8" })]
  public void SetSystemVar_JCLIENT_LogsTheJreFoldersOfTheArchitecture(e__OSpa arch, string[] folders)
  {
    var data = new GlobalData();
    data.Paths.GiDesk_P.GideskGisSysDir = "gissys";
    data.SetupInfos.OSinfo.ProcessorArchitecture = arch;
    var stream = new MemoryStream();
    var logger = new StreamWriter(stream);

    Assert.True(SharpHelperFx.SetSystemVar_JCLIENT(data, logger));

    logger.Flush();
    // Keeps only the VAL lines of the UTF-8 log, dropping ENV and heading lines.
    string[] values = System.Array.FindAll(System.Text.Encoding.UTF8.GetString(stream.ToArray()).Split('\n'), l => l.StartsWith("VAL:"));
    Assert.Equal(folders.Length, values.Length);
    // Splitting on \n leaves the \r of Windows line ends, hence TrimEnd.
    for (int i = 0; i < folders.Length; i++)
      Assert.Equal("VAL:" + Path.Combine("gissys", folders[i]), values[i].TrimEnd('\r'));
  }
}
