/*
 * Chooses the file name a log session writes to. The user's name is kept when overwriting is
 * allowed or no such file exists; otherwise the first free name with a numbered suffix is used.
 */
using System;
using ConfXMLFileDef;
using System.IO;

namespace DBCMessageLogger
{
    public class LoggingHelpFunctions
    {
        private LoggingHelpFunctions()
        {
            //No instance shall be created
        }
        public static void IncrementLogFileName(LoggingSettings inlogSettings)
        {
            String fName;
            String fExtension;
            String fPath;
            Int32 counter = 1;

            inlogSettings.ActualWritingFileName = inlogSettings.UserSelectedFileName;
            fExtension = Path.GetExtension(inlogSettings.UserSelectedFileName);
            fName = Path.GetFileNameWithoutExtension(inlogSettings.UserSelectedFileName);
            fPath = Path.GetDirectoryName(inlogSettings.UserSelectedFileName);
            // Suffixes start at 1: if trace.asc exists the loop tries trace_1.asc, then
            // trace_2.asc, until a name is free, and stores it in ActualWritingFileName.
            while (File.Exists(inlogSettings.ActualWritingFileName) && !inlogSettings.OverwriteFile)
            {
                inlogSettings.ActualWritingFileName = fPath + "\\" + fName + "_" + counter.ToString() + fExtension;
                counter++;
            }
        }
    }
}
