using System;
using System.Drawing;
using System.Windows.Forms;
using SFP.classes;
using ZALNETEC;

namespace SFP
{
    /// <summary>
    /// Logs the preparer in to the portal: with the login SCODES.DAT holds for the input's preparer
    /// and account, else (or when the service refuses that one) with a login typed into the dialog,
    /// which is then kept in SCODES.DAT. On success Globals holds the login and CurrentPortalData the
    /// portal's domain, space and the preparer's folder.
    /// </summary>
    public static class Login
    {
        public static ExitCode Execute()
        {
            DDMPreparer stored = Globals.Instance.DDMPreparers.LookupDDMPreparer(Globals.Instance.Preparer, Globals.Instance.AcctNum);
            string message = "";
            if (stored != null)
            {
                AuthenCode code = Authenticate(stored.login, stored.pwd);
                if (code != AuthenCode.Failed) return ToExitCode(code);
                message = "The saved login was refused.";
            }
            // The portal calls after the dialog run on this thread, where no message loop runs: the
            // form installs no WinForms synchronization context (with one in place Mono's HTTP client
            // now and then never completed a call, which then waited out the binding's sendTimeout).
            WindowsFormsSynchronizationContext.AutoInstall = false;
            using (LoginForm form = new LoginForm(stored == null ? "" : stored.login))
            {
                while (true)
                {
                    form.Message.Text = message;
                    if (form.ShowDialog() != DialogResult.OK) return ExitCode.UserCancelled;
                    AuthenCode code = Authenticate(form.UserName.Text, form.Password.Text);
                    if (code == AuthenCode.Authenticated && Globals.Instance.Preparer.Length > 0)
                    {
                        try
                        {
                            Globals.Instance.DDMPreparers.AddDDMPreparer(new DDMPreparer(Globals.Instance.Preparer, form.UserName.Text, form.Password.Text, Globals.Instance.AcctNum));
                            Globals.Instance.DDMPreparers.SaveDDMPreparerList();
                        }
                        catch (Exception ex)
                        {
                            Logger.Instance.Log("The login could not be saved: " + ex.Message);
                        }
                    }
                    if (code != AuthenCode.Failed) return ToExitCode(code);
                    message = "Login failed. Please check your user name and password and try again.";
                }
            }
        }

        private static ExitCode ToExitCode(AuthenCode code)
        {
            if (code == AuthenCode.Authenticated) return ExitCode.Success;
            if (code == AuthenCode.BadAccount) return ExitCode.AccountHasNoPortal;
            return ExitCode.WebServiceUnavailable;
        }

        private static AuthenCode Authenticate(string login, string pwd)
        {
            PortalXML.Instance.LoadXML(Utility.CallAuthenticatePortalCreds(login, pwd, "DomainName"));
            AuthenCode code = PortalXML.Instance.AuthenPassed();
            Logger.Instance.Log("Login of " + login + ": " + code);
            if (code == AuthenCode.Authenticated)
            {
                Globals.Instance.UserName = login;
                Globals.Instance.Password = pwd;
                CurrentPortalData data = CurrentPortalData.Instance;
                data.DomainName = PortalXML.Instance.DomainName();
                data.PortalTotalSize = PortalXML.Instance.PortalSize();
                // The service counts space in MB; the files are counted in KB (ClientFile.FileSize).
                data.PortalUsed = PortalXML.Instance.PortalUsed() * 1024;
                data.PortalRemaining = PortalXML.Instance.PortalRemaining() * 1024;
                data.MaxFileSize = PortalXML.Instance.MaxFileSize();
                data.FromPreparerFolder = PortalXML.Instance.PreparerFolder().Length > 0 ? "\\" + PortalXML.Instance.PreparerFolder() : "";
            }
            return code;
        }

        /// <summary>Asks for the portal login of the preparer.</summary>
        private sealed class LoginForm : Form
        {
            public readonly Label Message = new Label { Left = 12, Top = 10, Width = 300, Height = 32, ForeColor = Color.DarkRed };
            public readonly TextBox UserName = new TextBox { Left = 100, Top = 48, Width = 212 };
            public readonly TextBox Password = new TextBox { Left = 100, Top = 78, Width = 212, UseSystemPasswordChar = true };

            public LoginForm(string login)
            {
                Text = "Portal Login - Account " + Globals.Instance.AcctNum;
                ClientSize = new Size(324, 150);
                FormBorderStyle = FormBorderStyle.FixedDialog;
                StartPosition = FormStartPosition.CenterScreen;
                MaximizeBox = MinimizeBox = false;
                UserName.Text = login;
                Button ok = new Button { Text = "Login", Left = 156, Top = 112, DialogResult = DialogResult.OK };
                Button cancel = new Button { Text = "Cancel", Left = 237, Top = 112, DialogResult = DialogResult.Cancel };
                Controls.AddRange(new Control[] { Message, new Label { Text = "User name", Left = 12, Top = 51, Width = 86 }, UserName,
                    new Label { Text = "Password", Left = 12, Top = 81, Width = 86 }, Password, ok, cancel });
                AcceptButton = ok;
                CancelButton = cancel;
            }
        }
    }
}
