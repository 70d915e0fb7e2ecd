using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Live;

namespace OComCal
{
    /// <summary>
    /// The Outlook.com sign-in window: it opens the service's sign-in page (startUrl) for the
    /// account and password typed in, and ends when the page sends it to endUrl, keeping the code
    /// (or the error) the page gave in returnValue. Closing it without signing in gives the
    /// page's "denied" answer. The callback, when given, hears the result too.
    /// </summary>
    public class LiveAuthForm : Form
    {
        private readonly string startUrl;
        private readonly string endUrl;
        private readonly Action<AuthResult> callback;
        private readonly TextBox accountTXT = new TextBox();
        private readonly TextBox passwordTXT = new TextBox();

        public AuthResult returnValue;

        public LiveAuthForm(string startUrl, string endUrl, Action<AuthResult> callback)
        {
            this.startUrl = startUrl;
            this.endUrl = endUrl;
            this.callback = callback;

            Text = "Sign in to Outlook.com";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            MaximizeBox = false;
            MinimizeBox = false;
            ClientSize = new Size(320, 130);

            var accountLBL = new Label { Text = "Microsoft account", Location = new Point(12, 15), AutoSize = true };
            var passwordLBL = new Label { Text = "Password", Location = new Point(12, 47), AutoSize = true };
            accountTXT.Name = "accountTXT";
            accountTXT.SetBounds(130, 12, 178, 22);
            passwordTXT.Name = "passwordTXT";
            passwordTXT.SetBounds(130, 44, 178, 22);
            passwordTXT.UseSystemPasswordChar = true;
            var signInBTN = new Button { Name = "signInBTN", Text = "Sign in", Location = new Point(152, 90), Size = new Size(75, 26) };
            var cancelBTN = new Button { Name = "cancelBTN", Text = "Cancel", Location = new Point(233, 90), Size = new Size(75, 26), DialogResult = DialogResult.Cancel };
            signInBTN.Click += (s, e) => Navigated(LiveSignInPage.SignIn(this.startUrl, accountTXT.Text, passwordTXT.Text));
            Controls.AddRange(new Control[] { accountLBL, accountTXT, passwordLBL, passwordTXT, signInBTN, cancelBTN });
            AcceptButton = signInBTN;
            CancelButton = cancelBTN;
            FormClosing += (s, e) => { if (returnValue == null) Navigated(LiveSignInPage.Cancel(this.startUrl)); };
        }

        // The page has moved on: at endUrl the sign-in is over.
        private void Navigated(Uri uri)
        {
            if (!uri.AbsoluteUri.StartsWith(endUrl, StringComparison.OrdinalIgnoreCase)) return;
            returnValue = new AuthResult(uri);
            if (callback != null) callback(returnValue);
            DialogResult = returnValue.AuthorizeCode != null ? DialogResult.OK : DialogResult.Cancel;
        }
    }
}
