// Stand-in for the host programs that are not in the repository: the tax program Belritec14.exe,
// and, laid down by the build under their names, Reminder.exe (the scheduler's reminders),
// DDMAUUP.EXE (the Archive Cabinet's automatic updater), fldrmgr.exe and FLDRMGR.EXE (its folder manager) and
// ddmcur.exe (DorteMex's Load DDM in internal mode). It does none of their work: it only appends
// the line of arguments it was started with (each argument quoted, as the caller passed it) to a
// log named after itself beside itself (Belritec14.log, Reminder.log...).
using System;
using System.IO;
using System.Linq;
using System.Reflection;

static class Program
{
    static int Main(string[] args)
    {
        string log = Path.ChangeExtension(Assembly.GetEntryAssembly().Location, ".log");
        File.AppendAllText(log, string.Join(" ", args.Select(a => "\"" + a + "\"")) + Environment.NewLine);
        return 0;
    }
}
