/*
 * Publishes the Java runtime folders under the GIS system directory as machine-wide environment
 * variables, chosen by processor architecture. The single method builds three paths, logs each
 * variable name and value to the supplied writer, then writes them, reporting any exception
 * through Terminate.AbEnd.
 */
using System;
using System.IO;
using GistCore;
using GisTypeLib.Enums;
using GisTypeLib.Structures;

namespace GistHelperSharp
{
  public static class SharpHelperFx
  {
    public static bool SetSystemVar_JCLIENT(GlobalData p_GlobalData, StreamWriter p_Logger)
    {
      s__TerminateOpt TerminateOpt;
      // Set before the try block so the catch block can pass it to AbEnd.
      TerminateOpt.NoOpt = true;

      //--- protection
      try
      {

        // Debug
        p_Logger.WriteLine("SetSystemVar_JCLIENT");

        // get paths
        string l_p64 = Path.Combine(p_GlobalData.Paths.GiDesk_P.GideskGisSysDir, "jre\\64\\8");
        string l_p32 = Path.Combine(p_GlobalData.Paths.GiDesk_P.GideskGisSysDir, "jre\\32\\7");
        string l_p32_8 = Path.Combine(p_GlobalData.Paths.GiDesk_P.GideskGisSysDir, "jre\\32\\8");

        // if 64
        if (p_GlobalData.SetupInfos.OSinfo.ProcessorArchitecture == e__OSpa.P64)
        {
          // 64-bit systems receive all three variables.
          p_Logger.WriteLine("SetSystemVar_JCLIENT is 64 -> ALL");

          // set var
          p_Logger.WriteLine("ENV:GISJREC864");
          p_Logger.WriteLine("VAL:" + l_p64);
          p_Logger.WriteLine("ENV:GISJREC732");
          p_Logger.WriteLine("VAL:" + l_p32);
          p_Logger.WriteLine("ENV:GISJREC832");
          p_Logger.WriteLine("VAL:" + l_p32_8);

          // set system environment var
          Environment.SetEnvironmentVariable("GISJREC864", l_p64, EnvironmentVariableTarget.Machine);
          Environment.SetEnvironmentVariable("GISJREC732", l_p32, EnvironmentVariableTarget.Machine);
          Environment.SetEnvironmentVariable("GISJREC832", l_p32_8, EnvironmentVariableTarget.Machine);
        }
        // if 32
        else
        {
          p_Logger.WriteLine("SetSystemVar_JCLIENT is 32 -> ONLY");

          // set var
          p_Logger.WriteLine("ENV:GISJREC732");
          p_Logger.WriteLine("VAL:" + l_p32);
          p_Logger.WriteLine("ENV:GISJREC832");
          p_Logger.WriteLine("VAL:" + l_p32_8);

          // set system environment var
          Environment.SetEnvironmentVariable("GISJREC864", "", EnvironmentVariableTarget.Machine);
          Environment.SetEnvironmentVariable("GISJREC732", l_p32, EnvironmentVariableTarget.Machine);
          Environment.SetEnvironmentVariable("GISJREC832", l_p32_8, EnvironmentVariableTarget.Machine);
        }

        // exit ok
        return true;
      }
      // crash processing
      catch (Exception exc)
      {
        // Reports a ProgramError abend with the trace and message; false is returned only if AbEnd
        // comes back.
        Terminate.AbEnd(p_GlobalData, (int)eAbendStatus.ProgramError, TerminateOpt, Terminate.GetTraceInfos(exc), exc.Message, null);
        return false;
      }
    }


  }
}
