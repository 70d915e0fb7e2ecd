// Stand-in for the tax program Belritec14.exe (a host program that is not in the repository).
// It does none of the tax program's work: it only appends the line of arguments it was started
// with (each argument quoted, as the caller passed it) to Belritec14.log beside itself.
using System;
using System.IO;
using System.Linq;

static class Program
{
    static int Main(string[] args)
    {
        string log = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Belritec14.log");
        File.AppendAllText(log, string.Join(" ", args.Select(a => "\"" + a + "\"")) + Environment.NewLine);
        return 0;
    }
}
