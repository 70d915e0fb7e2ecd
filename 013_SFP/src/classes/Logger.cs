/*
 * One process-wide logger that appends lines to SFPLogs.txt in the application's base directory
 * and can delete that file; both actions happen only while the Debug setting is on.
 */
using System.IO;
using SFP.Properties;

namespace SFP.classes
{
    public sealed class Logger
    {
       static string Logfilename = "SFPLogs.txt";
       private string logFilePath = string.Empty;
       private static readonly Logger instance = new Logger();
       
       private Logger() {
           logFilePath = Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, Logfilename);
       }

       public static Logger Instance
       {
           get
           {
               return instance;
           }
       }

       public void DeleteLog() {
           if (Settings.Default.Debug && File.Exists(logFilePath)) File.Delete(logFilePath);
       }

       public void Log(string entry) {
           // Each call opens the file for appending and closes it again, so an entry is on disk
           // once the call returns.
           if (Settings.Default.Debug) using (var w = new StreamWriter(logFilePath, true)) w.WriteLine(entry);
       }
    }
}
