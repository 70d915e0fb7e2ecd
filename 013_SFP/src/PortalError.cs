using System.Windows.Forms;
using SFP.classes;

namespace SFP
{
    /// <summary>
    /// Shows the preparer why the batch stops, titled with the exit code the tax program gets.
    /// </summary>
    public static class PortalError
    {
        public static void Execute(string msg, ExitCode code)
        {
            Logger.Instance.Log("Error " + (int)code + " (" + code + "): " + msg);
            MessageBox.Show(msg, "Portal Error " + (int)code, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }
}
