/*
 * Runs the JCLIENT setup under a temp gidesk\gissys root, once per architecture, printing each
 * return value and then the captured log.
 */
using System;
using System.IO;
using GistCore;
using GisTypeLib.Enums;
using GistHelperSharp;

// Calls SetSystemVar_JCLIENT for a 64-bit and a 32-bit system and prints what the log holds.
class Program
{
  static void Main()
  {
    var data = new GlobalData();
    data.Paths.GiDesk_P.GideskGisSysDir = Path.Combine(Path.GetTempPath(), "gidesk", "gissys");
    // undef is not P64, so it exercises the 32-bit branch.
    foreach (var arch in new[] { e__OSpa.P64, e__OSpa.undef })
    {
      data.SetupInfos.OSinfo.ProcessorArchitecture = arch;
      using (var logger = new StreamWriter(new MemoryStream()))
      {
        bool done = SharpHelperFx.SetSystemVar_JCLIENT(data, logger);
        logger.Flush();
        // Rewind after Flush so the reader gets every logged line.
        logger.BaseStream.Position = 0;
        Console.WriteLine("architecture " + arch + ": " + done);
        Console.Write(new StreamReader(logger.BaseStream).ReadToEnd());
      }
    }
  }
}
