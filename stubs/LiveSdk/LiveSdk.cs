// Stand-in for the Live SDK (Microsoft.Live) and the Outlook.com service behind it: sign-in
// (login.live.com's authorize page, the code-for-token exchange, refresh tokens) and the REST
// calendar "me/events" (GET lists the account's events, those starting from the query's start_time
// to its end_time when it gives them; POST adds one). The service keeps its data
// in a local folder, LIVE_STANDIN_FOLDER, else LiveStandIn in the local application data:
//   accounts.txt             one "account|password" line per Microsoft account
//   codes/<code>, tokens/<token>, refresh/<token>   the account a code or token was given for
//   <account>/events/<id>.xml  one calendar event each (name, description, location, start_time,
//                              end_time in UTC, and the other posted properties)
// A wrong account or password is refused (access_denied), as is an unknown code or token.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Dynamic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Xml.Linq;

namespace Microsoft.Live
{
    internal static class LiveService
    {
        internal static string Folder
        {
            get
            {
                string p = Environment.GetEnvironmentVariable("LIVE_STANDIN_FOLDER");
                if (string.IsNullOrEmpty(p))
                    p = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "LiveStandIn");
                Directory.CreateDirectory(p);
                return p;
            }
        }

        internal static bool CheckPassword(string account, string password)
        {
            string file = Path.Combine(Folder, "accounts.txt");
            if (!File.Exists(file) || string.IsNullOrEmpty(account)) return false;
            return File.ReadAllLines(file).Select(l => l.Split('|'))
                .Any(f => f.Length >= 2 && string.Equals(f[0].Trim(), account.Trim(), StringComparison.OrdinalIgnoreCase) && f[1] == password);
        }

        // Issues a token (or code) of the given kind for the account.
        internal static string Issue(string kind, string account)
        {
            string dir = Path.Combine(Folder, kind);
            Directory.CreateDirectory(dir);
            string token = Guid.NewGuid().ToString("N");
            File.WriteAllText(Path.Combine(dir, token), account.Trim().ToLowerInvariant());
            return token;
        }

        // The account a token was issued for, or null. A code is good once.
        internal static string Redeem(string kind, string token, bool once)
        {
            if (string.IsNullOrEmpty(token) || token.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0) return null;
            string file = Path.Combine(Folder, kind, token);
            if (!File.Exists(file)) return null;
            string account = File.ReadAllText(file);
            // Only codes are deleted on use; access and refresh tokens stay valid for good in this
            // stub, unlike the service, where access tokens expire.
            if (once) File.Delete(file);
            return account;
        }

        internal static string EventsFolder(string account)
        {
            string dir = Path.Combine(Folder, account, "events");
            Directory.CreateDirectory(dir);
            return dir;
        }
    }

    /// <summary>
    /// The sign-in page of the service (login.live.com/oauth20_authorize.srf): the account signs in
    /// and the page sends the browser to the redirect address with a code, or with an error.
    /// </summary>
    public static class LiveSignInPage
    {
        public static Uri SignIn(string loginUrl, string account, string password)
        {
            string redirect = Query(new Uri(loginUrl), "redirect_uri") ?? "https://login.live.com/oauth20_desktop.srf";
            if (!LiveService.CheckPassword(account, password))
                return new Uri(redirect + "?error=access_denied&error_description=" +
                               Uri.EscapeDataString("The account or password is not correct."));
            return new Uri(redirect + "?code=" + LiveService.Issue("codes", account));
        }

        /// <summary>Where the page goes when the user cancels the sign-in.</summary>
        public static Uri Cancel(string loginUrl)
        {
            string redirect = Query(new Uri(loginUrl), "redirect_uri") ?? "https://login.live.com/oauth20_desktop.srf";
            return new Uri(redirect + "?error=access_denied&error_description=" + Uri.EscapeDataString("The user has denied access."));
        }

        internal static string Query(Uri uri, string name)
        {
            foreach (string pair in uri.Query.TrimStart('?').Split('&'))
            {
                int eq = pair.IndexOf('=');
                if (eq > 0 && pair.Substring(0, eq) == name) return Uri.UnescapeDataString(pair.Substring(eq + 1).Replace('+', ' '));
            }
            return null;
        }
    }

    /// <summary>The outcome of the sign-in page: the code, or the error it gave.</summary>
    public class AuthResult
    {
        public AuthResult(Uri resultUri)
        {
            AuthorizeCode = LiveSignInPage.Query(resultUri, "code");
            ErrorCode = LiveSignInPage.Query(resultUri, "error");
            ErrorDescription = LiveSignInPage.Query(resultUri, "error_description");
        }

        public string AuthorizeCode { get; private set; }
        public string ErrorCode { get; private set; }
        public string ErrorDescription { get; private set; }
    }

    public class RefreshTokenInfo
    {
        public RefreshTokenInfo(string refreshToken) { RefreshToken = refreshToken; }
        public string RefreshToken { get; private set; }
    }

    public interface IRefreshTokenHandler
    {
        Task SaveRefreshTokenAsync(RefreshTokenInfo tokenInfo);
        Task<RefreshTokenInfo> RetrieveRefreshTokenAsync();
    }

    public class LiveConnectSession
    {
        internal LiveConnectSession(string accessToken, string refreshToken)
        {
            AccessToken = accessToken;
            RefreshToken = refreshToken;
        }

        public string AccessToken { get; private set; }
        public string RefreshToken { get; private set; }
    }

    public class LiveLoginResult
    {
        internal LiveLoginResult(LiveConnectSession session) { Session = session; }
        public LiveConnectSession Session { get; private set; }
    }

    public class LiveAuthException : Exception
    {
        public LiveAuthException(string errorCode, string message) : base(message) { ErrorCode = errorCode; }
        public string ErrorCode { get; private set; }
    }

    public class LiveConnectException : Exception
    {
        public LiveConnectException(string errorCode, string message) : base(message) { ErrorCode = errorCode; }
        public string ErrorCode { get; private set; }
    }

    public class LiveAuthClient : INotifyPropertyChanged
    {
        private const string AuthorizeUrl = "https://login.live.com/oauth20_authorize.srf";
        private const string DesktopUrl = "https://login.live.com/oauth20_desktop.srf";
        private readonly string clientId;
        private readonly IRefreshTokenHandler handler;
        private LiveConnectSession session;

        public LiveAuthClient(string clientId, IRefreshTokenHandler refreshTokenHandler)
        {
            this.clientId = clientId;
            handler = refreshTokenHandler;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        public LiveConnectSession Session
        {
            get { return session; }
            private set
            {
                session = value;
                if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs("Session"));
            }
        }

        /// <summary>Signs in silently with the refresh token the handler keeps, if any.</summary>
        public Task<LiveLoginResult> InitializeAsync()
        {
            return Task.Run(async () =>
            {
                RefreshTokenInfo info = handler == null ? null : await handler.RetrieveRefreshTokenAsync();
                string account = info == null ? null : LiveService.Redeem("refresh", info.RefreshToken, false);
                if (account != null)
                    Session = new LiveConnectSession(LiveService.Issue("tokens", account), info.RefreshToken);
                return new LiveLoginResult(Session);
            });
        }

        public string GetLoginUrl(IEnumerable<string> scopes)
        {
            return AuthorizeUrl + "?client_id=" + Uri.EscapeDataString(clientId ?? "") +
                   "&scope=" + Uri.EscapeDataString(string.Join(" ", scopes)) +
                   "&response_type=code&redirect_uri=" + Uri.EscapeDataString(DesktopUrl);
        }

        public Task<LiveConnectSession> ExchangeAuthCodeAsync(string authorizationCode)
        {
            return Task.Run(async () =>
            {
                // The code is accepted without checking the client id or redirect address it was
                // issued for, both of which the service checks.
                string account = LiveService.Redeem("codes", authorizationCode, true);
                if (account == null)
                    throw new LiveAuthException("invalid_grant", "The provided value for the 'code' parameter is not valid.");
                string refresh = LiveService.Issue("refresh", account);
                Session = new LiveConnectSession(LiveService.Issue("tokens", account), refresh);
                if (handler != null) await handler.SaveRefreshTokenAsync(new RefreshTokenInfo(refresh));
                return Session;
            });
        }
    }

    public class LiveOperationResult
    {
        internal LiveOperationResult(IDictionary<string, object> result) { Result = result; }

        /// <summary>The response: a dictionary that can also be read as a dynamic object.</summary>
        public IDictionary<string, object> Result { get; private set; }
    }

    public class LiveConnectClient
    {
        private readonly LiveConnectSession session;

        public LiveConnectClient(LiveConnectSession session)
        {
            this.session = session;
        }

        private string Account()
        {
            // The scopes asked for in the login URL are never checked here, so any token can read
            // and add events; the service refuses calendar calls without a calendar scope.
            string account = session == null ? null : LiveService.Redeem("tokens", session.AccessToken, false);
            if (account == null)
                throw new LiveConnectException("request_token_invalid", "The access token isn't valid.");
            return account;
        }

        private static string CheckPath(string path)
        {
            // This stub serves only me/events, and every other REST path fails with
            // request_url_invalid, though the service has many others.
            if (path == null || path.Split('?')[0].Trim('/').ToLowerInvariant() != "me/events")
                throw new LiveConnectException("request_url_invalid", "The URL \"" + path + "\" isn't valid.");
            return path;
        }

        public Task<LiveOperationResult> GetAsync(string path)
        {
            return Task.Run(() =>
            {
                CheckPath(path);
                string dir = LiveService.EventsFolder(Account());
                Uri uri = new Uri("https://apis.live.net/v5.0/" + path);
                string from = LiveSignInPage.Query(uri, "start_time"), to = LiveSignInPage.Query(uri, "end_time");
                var data = new List<object>();
                foreach (string file in Directory.GetFiles(dir, "*.xml").OrderBy(f => f))
                {
                    IDictionary<string, object> ev = new ExpandoObject();
                    ev["id"] = "event." + Path.GetFileNameWithoutExtension(file);
                    // Every property comes back as a string here, booleans included, whereas the
                    // service's JSON gives booleans as true or false values.
                    foreach (XElement x in XElement.Load(file).Elements()) ev[x.Name.LocalName] = x.Value;
                    DateTimeOffset start = DateTimeOffset.Parse((string)ev["start_time"], CultureInfo.InvariantCulture);
                    if ((from == null || start >= DateTimeOffset.Parse(from, CultureInfo.InvariantCulture)) && (to == null || start <= DateTimeOffset.Parse(to, CultureInfo.InvariantCulture)))
                        data.Add(ev);
                }
                IDictionary<string, object> result = new ExpandoObject();
                result["data"] = data;
                return new LiveOperationResult(result);
            });
        }

        public Task<LiveOperationResult> PostAsync(string path, IDictionary<string, object> body)
        {
            return Task.Run(() =>
            {
                CheckPath(path);
                string account = Account();
                foreach (string required in new[] { "name", "start_time" })
                    if (!body.ContainsKey(required) || body[required] == null || body[required].ToString().Length == 0)
                        throw new LiveConnectException("request_parameter_missing", "The parameter \"" + required + "\" is missing.");
                DateTimeOffset start = DateTimeOffset.Parse(body["start_time"].ToString(), CultureInfo.InvariantCulture);
                DateTimeOffset end = body.ContainsKey("end_time") && body["end_time"] != null
                    ? DateTimeOffset.Parse(body["end_time"].ToString(), CultureInfo.InvariantCulture) : start.AddMinutes(30);
                if (end < start)
                    throw new LiveConnectException("request_parameter_invalid", "The end time is before the start time.");

                string id = Guid.NewGuid().ToString("N");
                var x = new XElement("event");
                IDictionary<string, object> result = new ExpandoObject();
                result["id"] = "event." + id;
                foreach (KeyValuePair<string, object> kv in body)
                {
                    object value = kv.Value;
                    if (kv.Key == "start_time") value = start.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:sszzz", CultureInfo.InvariantCulture);
                    if (kv.Key == "end_time") value = end.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:sszzz", CultureInfo.InvariantCulture);
                    string text = value is bool ? ((bool)value ? "true" : "false") : Convert.ToString(value, CultureInfo.InvariantCulture);
                    x.Add(new XElement(kv.Key, text));
                    result[kv.Key] = text;
                }
                x.Save(Path.Combine(LiveService.EventsFolder(account), id + ".xml"));
                return new LiveOperationResult(result);
            });
        }
    }
}
