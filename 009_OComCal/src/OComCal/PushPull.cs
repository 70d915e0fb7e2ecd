using System;
using System.Windows.Forms;
using System.Text;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using System.IO;
using System.Net.NetworkInformation;
using System.Security.Cryptography;
using System.Linq;
using System.Reflection;

//Office.com
using Microsoft.Live;

namespace OComCal
{
    /// <summary>
    /// One appointment's fields plus the online sign-in state. Every result list returns more
    /// PushPull objects built from pCi. A failure becomes an entry whose title starts with "*ERROR:
    /// ". The class is its own refresh-token handler for the auth client.
    /// </summary>
    public class PushPull : IRefreshTokenHandler
    {

    public string applicationDriveLetter;

    public int direction;
    public int otherProduct;
    public string title;
    public string description;
    public string location;
    public string starttime;
    public DateTime startdate;
    public string endtime;
    public DateTime enddate;
    public string userName;
    public string password;
    public string BelritecUser;
    public CalendarItem pCi;

    public string googleCalendarId;

    public LiveLoginResult loginResult = null;
    private LiveAuthForm authForm = null;

    /// <summary>
    /// Kept after the first push so later pushes skip the login form and reuse the same result.
    /// </summary>
    public AuthResult authRes = null;
    public LiveAuthClient liveAuthClient = null;
    private LiveConnectClient liveConnectClient = null;
    private RefreshTokenInfo refreshTokenInfo = null;
    private string ClientID = "<your-client-id>";

    /// <summary>
    /// Copies the appointment out of ci and the settings out of ppa. Any exception shows a message
    /// box and leaves the object partly filled, so later fields may keep their defaults. ci is the
    /// calendar control's item, so MibeRex's items and DorriRen's (OComCal.CalendarItem) both fit.
    /// </summary>
    public PushPull(PushPullArgs ppa, System.Windows.Forms.Calendar.CalendarItem ci)
    {
        try {
            // set up globals and constants 
            applicationDriveLetter = Path.GetPathRoot((System.Reflection.Assembly.GetExecutingAssembly().Location));
            // First character of the path root, so a root of "C:\" gives "C".
            applicationDriveLetter = applicationDriveLetter.Substring(0, 1);
            Console.WriteLine("applicationDriveLetter = " + applicationDriveLetter);
            
            this.direction = ppa.direction;
            this.otherProduct = ppa.product;
        
            this.title = ci.Text;
            this.description = ci.comment;
            this.location = ci.street;

            // TimeOfDay.ToString gives "hh:mm:ss", so 14:30 is stored as "14:30:00".
            this.starttime = ci.StartDate.TimeOfDay.ToString();
            this.startdate = ci.StartDate;
            this.endtime = ci.EndDate.TimeOfDay.ToString();
            this.enddate = ci.EndDate;

            this.userName = ppa.userName;
            this.password = ppa.password;
            this.BelritecUser = ppa.loggedInUser;

            this.googleCalendarId = ppa.googleCalendarId;
            this.authRes = ppa.authRes;
            this.liveAuthClient = ppa.liveAuthClient;

            // Result entries are built from this fresh item, not from ci itself, so they share
            // ci's calendar but none of its text.
            this.pCi = new CalendarItem(ci.Calendar);

            Console.WriteLine("init done");
        }
        catch (Exception ex)
        {
            MessageBox.Show("*ERROR: " + ex.Message.ToString(), "MibeRex", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }


    }



    /// <summary>
    /// Reloads only the appointment fields. Auth state, pCi and the settings stay as they were.
    /// </summary>
    public void SetCalendarItem(System.Windows.Forms.Calendar.CalendarItem ci)
    {

        this.title = ci.Text;
        this.description = ci.comment;
        this.location = ci.street;

        this.starttime = ci.StartDate.TimeOfDay.ToString();
        this.startdate = ci.StartDate;
        this.endtime = ci.EndDate.TimeOfDay.ToString();
        this.enddate = ci.EndDate;

    }


//=== o.Com ===================================================================================

    public List<PushPull> GetOutlookComAppts()
    {
        // Any failure below ends as a one-entry list carrying the error text, never as a thrown
        // exception.
        try 
        {
            PushPullArgs ppa = new PushPullArgs();
            List<PushPull> ppalist = new List<PushPull>();

            try
            {
                // Blocks on the async call. If it fails, the message box appears and the login
                // form is still tried.
                LiveLoginResult loginResult = this.AuthClient.InitializeAsync().Result;
                // if a valid session was retrieved then Create I LiveConnectClient instance using the session
                if (loginResult.Session != null)
                {
                    this.liveConnectClient = new LiveConnectClient(loginResult.Session);
                }

            }
            catch (Exception e)
            {
                LogOutput("Received an error during initializing. " + e.Message);
            }

            // The form is shown only when none is open. Otherwise the empty list from above is
            // returned.
            if (this.authForm == null)
            {
                string authUrl = AuthClient.GetLoginUrl(new[] { "wl.calendars_update" });
                string desktopSessionURL = "https://login.live.com/oauth20_desktop.srf";

                this.authForm = new LiveAuthForm(authUrl, desktopSessionURL, null);
                this.authForm.ShowDialog();
                
                ppalist = OnAuthCompletedPull(this.authForm.returnValue);
            }


            CleanupAuthForm();

            // Callers always get a list, never null.
            if (ppalist == null)
            { 
                return new List<PushPull>();
            }
            else
            {
                return ppalist;
            }

        }
        catch (Exception ex) // Errors will surface in Outlook as a Belritec appointment
        {                                                                          // with a description of the failure.
            PushPullArgs ppa = new PushPullArgs();

            // The error entry uses empty settings, so direction and product are zero.
            PushPull pp = new PushPull(ppa, this.pCi);

            pp.title = "*ERROR: " + ex.Message.ToString();

            List<PushPull> ppalist = new List<PushPull>();
            ppalist.Add(pp);
            return ppalist;
        }
    }


    /// <summary>
    /// Upon completion of OAuth workflow, if authorized, construct a request URI to retrieve calendar data.
    /// </summary>
    /// <param name="result"></param>
    /// <returns></returns>
    private List<PushPull> OnAuthCompletedPull(AuthResult result)
    {
        // The form is disposed here, so the CleanupAuthForm call after the dialog finds nothing
        // left to do.
        this.CleanupAuthForm();
        
        // A null code means sign-in did not authorise. ErrorCode and ErrorDescription become the
        // entry's title.
        if (result.AuthorizeCode != null)
        {
            // success. Use the information to construct a request URI to retrieve calendar data using the LiveConnect library
            try
            {
                List<PushPull> ppalist = new List<PushPull>();
                PushPullArgs ppa = new PushPullArgs();

                LiveConnectSession session = this.AuthClient.ExchangeAuthCodeAsync(result.AuthorizeCode).Result;
                this.liveConnectClient = new LiveConnectClient(session);

                Dictionary<String, object> parameters = new Dictionary<String, object>();

                LiveOperationResult opResult = this.liveConnectClient.GetAsync("me/events?start_time=" + this.startdate.ToUniversalTime().ToString("s") + "Z&end_time=" + this.enddate.ToUniversalTime().ToString("s") + "Z").Result;
                // The events arrive under the "data" key of the response dictionary.
                dynamic response = opResult.Result as IDictionary<string, object>;
                ICollection<object> events = response.data;

                // Display liveEvent with Title, Start time, and End time
                foreach (dynamic liveEvent in events)
                {
                    PushPull pp = new PushPull(ppa, this.pCi);
                    pp.title = liveEvent.name;    // put the actual calendar values into the PushPull variables.
                    pp.description = liveEvent.description;
                    pp.location = liveEvent.location;
                    // DateTime.Parse uses the current culture. A string carrying an offset is
                    // converted to local time.
                    pp.startdate = DateTime.Parse((string)liveEvent.start_time);
                    pp.enddate = DateTime.Parse((string)liveEvent.end_time);

                    ppalist.Add(pp);
                }

                return ppalist;
            }
            catch (LiveAuthException aex)
            {
                LogOutput("Failed to retrieve access token. Error: " + aex.Message);
                PushPullArgs ppa = new PushPullArgs();
                PushPull pp = new PushPull(ppa, this.pCi);
                pp.title = "*ERROR: " + aex.Message.ToString();

                List<PushPull> ppalist = new List<PushPull>();
                ppalist.Add(pp);
                return ppalist;
            }
            catch (LiveConnectException cex)
            {
                LogOutput("Failed to retrieve the user's data. Error: " + cex.Message);
                PushPullArgs ppa = new PushPullArgs();
                PushPull pp = new PushPull(ppa, this.pCi);
                pp.title = "*ERROR: " + cex.Message.ToString();

                List<PushPull> ppalist = new List<PushPull>();
                ppalist.Add(pp);
                return ppalist;
            }
            catch (Exception ex)
            {
                LogOutput("error: " + ex.Message + "\r\n" + (ex.InnerException != null ? ex.InnerException.Message : ""));
                PushPullArgs ppa = new PushPullArgs();
                PushPull pp = new PushPull(ppa, this.pCi);
                pp.title = "*ERROR: " + ex.Message.ToString();

                List<PushPull> ppalist = new List<PushPull>();
                ppalist.Add(pp);
                return ppalist;
            }
        }
        else
        {
            PushPullArgs ppa = new PushPullArgs();
            PushPull pp = new PushPull(ppa, this.pCi);
            pp.title = "*ERROR: " + string.Format(" Error: {0} Detail: {1}", result.ErrorCode, result.ErrorDescription);

            List<PushPull> ppalist = new List<PushPull>();
            ppalist.Add(pp);
            return ppalist;
        }
    }

    /// <summary>
    /// The token lives only in this object's memory and is lost with it.
    /// </summary>
    Task IRefreshTokenHandler.SaveRefreshTokenAsync(RefreshTokenInfo tokenInfo)
    {
        return Task.Factory.StartNew(() =>
            {
                this.refreshTokenInfo = tokenInfo;
            });
        
    }

    /// <summary>
    /// Returns null until SaveRefreshTokenAsync has stored a token.
    /// </summary>
    Task<RefreshTokenInfo> IRefreshTokenHandler.RetrieveRefreshTokenAsync()
    {
        return Task.Factory.StartNew<RefreshTokenInfo>(() =>
            {
                return this.refreshTokenInfo;
            });
        
    }
    /// <summary>
    /// PropertyChanged event handler for the LiveAuthClient object.
    /// </summary>
    /// <param name="sender"></param>
    ///<param name="e"></param>
    private void liveAuthClient_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
    {
        if (e.PropertyName == "Session")
        {
        }
    }

    /// <summary>
    /// Auth client property; if the specified auth client has not been created then the method will create a new one using the specified app client ID.
    /// </summary>
    private LiveAuthClient AuthClient
    {
        // Created lazily with this object as refresh-token handler.
        get
        {
            if (this.liveAuthClient == null)
            {
                // Goes through the setter so the PropertyChanged handler is attached.
                this.AuthClient = new LiveAuthClient(ClientID, this);
            }

            return this.liveAuthClient;
        }

        set
        {
            // Detaches from the old client so one client never fires the handler twice.
            if (this.liveAuthClient != null)
            {
                this.liveAuthClient.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(this.liveAuthClient_PropertyChanged);
            }

            this.liveAuthClient = value;
            if (this.liveAuthClient != null)
            {
                this.liveAuthClient.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler(this.liveAuthClient_PropertyChanged);
            }

            // A connect client belongs to the old auth client's session, so it is dropped on every
            // replacement.
            this.liveConnectClient = null;
        }
    }

    /// <summary>
    /// If authentication form is open then forcefully close it.
    /// </summary>
    private void CleanupAuthForm()
    {
        if (this.authForm != null)
        {
            this.authForm.Dispose();
            this.authForm = null;
        }
    }

    /// <summary>
    /// Log the specified text.
    /// </summary>
    private void LogOutput(string text)
    {
        // Shows a modal box, so execution waits until the user dismisses it.
        MessageBox.Show(text + "\r\n");
    }

    /// <summary>
    /// Upon completion of OAuth workflow, if authorized, post the appointment to the user's calendar.
    /// </summary>
    /// <param name="result"></param>
    private bool OnAuthCompletedPush(AuthResult result)
    {
        this.CleanupAuthForm();

        if (result.AuthorizeCode != null)
        {
            // success. Use the information to construct a request URI to post the appointment
            try
            {
                // An existing connect client is reused. A code is exchanged only when none exists.
                if (this.liveConnectClient == null)
                {
                    LiveConnectSession session = this.AuthClient.ExchangeAuthCodeAsync(result.AuthorizeCode).Result;
                    this.liveConnectClient = new LiveConnectClient(session);
                }




                // Audit calendar properties and values here
                /**
                        Property                            Status	Type	    Maximum Length	Description
                        ------------                        ------  -------     -------------   ------------------------------------
                        name                                1.0		string	    255		        The subject of the event.
                        description                         1.0		string	    3075	        The body of the event.
                        start_time                          1.0	    Date	    -		        The start time of the event.
                        end_time                            1.0	    Date	    -		        The end time of the event. In calendars, the end_time property is required.
                        is_all_day_event	                1.0	    bool	    -		        Indicates whether the event is an all day event or not.
                        location	                        1.0	    string	    255		        The location of the event.
                        availability	                    1.0	    string	    -		        The availability of the user for the duration of the event. Valid values are busy, free, tentative or blank.
                        visibility	                        1.0	    string	    -		        Whether the event is visible to anyone else in the event's calendar. Valid values are public or private.
                        recurrence                          1.0	    Recurrence	-		        The recurrence pattern for the event.
                        reminder	                        1.0	    Date	    -		        The date and time at which the user is to be reminded of the event. 
                                                                                                The reminder date and time will be provided with the same time zone in which the event's start time and end time is provided.
                        custom_properties	                1.0	    JSON Object	-		        Custom properties on a event.
                        id	                                1.0	    string	    -		        The resource ID for the event.
                        start_time_timezone                 1.0		string	    -		        By default, events are saved in server time (UTC). 
                                                                                                If you want to change the time zone of an event, you can set this property to a;
                                                                                                  1) canonical Windows time zone file name available at (http://go.microsoft.com/fwlink/p/?LinkId=243909), 
                                                                                                  2) canonical Unix/Olson time zone file name available at (http://go.microsoft.com/fwlink/p/?LinkId=243910), or
                                                                                                  3) a time offset (for example, -08:00). 
                                                                                                For all day events, this property indicates the time zone of the start date.
                        end_time_timezone                   1.0		string	    -		        By default, events are saved in server time (UTC). 
                                                                                                If you want to change the time zone of an event, you can set this property to a;
                                                                                                  1) canonical Windows time zone file name available at (http://go.microsoft.com/fwlink/p/?LinkId=243909), 
                                                                                                  2) canonical Unix/Olson time zone file name available at (http://go.microsoft.com/fwlink/p/?LinkId=243910), or
                                                                                                  3) a time offset (for example, -08:00). 
                                                                                                For all day events, this property indicates the time zone of the end date.
                                                                                                Not all clients can save dates with different time zones for start and end time; this property takes effect only when both start and end time zone properties are set.
                        created_time	                    1.0	    Date	    -		        The date and time that the event creation occurred.
                        updated_time	                    1.0	    Date	    -		        The date and time that the event was last updated.
                        attendees	 	                    1.0	    Attendee	-		        Returns the attendees of the event. ("Returns" meaning in relation to the PARENT record ... the source record)
                        comments	 	                    1.0	    Comment	    -		        Represents the comments on the event.
                        exchange_web_link	                1.0		string	    -		        Gets the URL of the Exchange On-line web client to show the event in Outlook Calendar.
                        owner	 	                        1.0	    Contact	    -		        Represents information about the event's owner.
                        sensitivity	                        1.0	    string	    -		        Represents whether the privacy of the event is Normal, Personal, Private, and Confidential. 
                        timeZone	                        1.0		string	    -		        Returns the time zone identifier for the time properties. The value for this property must be set (using PUT or POST) 
                                                                                                before the start time and end time properties.
                        categories	                        1.0	    JSON array	-		        Represents an array of categories associated with the event. For example, ["Business"]
                        recurring_event_id	                1.0		string	    -		        The ID of the series for the recurring event.
                 */

                if (this.description == null) { this.description = "Required Description"; }
                if (this.location == null) { this.location = " "; }
                

                Dictionary<String, object> parameters = new Dictionary<String, object>();
                parameters.Add("name", this.title);
                parameters.Add("description", this.description);
                // Converts local times to UTC with the offset of their own moment. At UTC-05:00,
                // 09:00 becomes 14:00. The fields are rewritten in place, so they hold UTC
                // afterwards.
                this.startdate = this.startdate.Subtract(TimeZone.CurrentTimeZone.GetUtcOffset(this.startdate));
                this.enddate = this.enddate.Subtract(TimeZone.CurrentTimeZone.GetUtcOffset(this.enddate));
                // Format "u" writes "yyyy-MM-dd HH:mm:ssZ" and appends Z without converting, which
                // is why the subtraction above comes first.
                parameters.Add("start_time", this.startdate.ToString("u"));
                parameters.Add("end_time", this.enddate.ToString("u"));
                parameters.Add("location", this.location);
                parameters.Add("is_all_day_event", false);
                parameters.Add("availability", "busy");    // busy|free|tentative|blank
                parameters.Add("visibility", "public");   // This property tells whether the event is visible to anyone else in the event's calendar. Valid values are public or private.

                // The response body is not examined. Reaching the next line counts as success.
                LiveOperationResult operationResult = this.liveConnectClient.PostAsync("me/events", parameters).Result;
                var data = operationResult.Result as IDictionary<string, object>;

                return true;

            }
            catch (LiveAuthException aex)
            {
                LogOutput("Failed to retrieve access token. Error: " + aex.Message);
                return false;
            }
            catch (LiveConnectException cex)
            {
                LogOutput("Failed to retrieve the user's data. Error: " + cex.Message);
                return false;
            }
            catch (Exception ex)
            {
                LogOutput("error: " + ex.Message + "\r\n" + (ex.InnerException != null ? ex.InnerException.Message : ""));
                return false;
            }
        }
        else
        {
            // No authorisation code: report it and post nothing.
            LogOutput(string.Format("Error received. Error: {0} Detail: {1}", result.ErrorCode, result.ErrorDescription));
            return false;
        }
    }

    private void AuthForm_FormClosed(object sender, FormClosedEventArgs e)
    {
        CleanupAuthForm();
    }


    /// <summary>
    /// Returns true only when the post succeeded. Any exception outside the inner handlers shows
    /// its message and returns false.
    /// </summary>
    public bool SendAppt2OutlookCom()
    {
        try
        {
            // calls the private method after app authentication, onauthcompleted has the action to talk to outlook.com

            // Use one shot authentication model
            // https://msdn.microsoft.com/en-us/library/office/dn593154.aspx
            // https://msdn.microsoft.com/en-US/library/live/hh243641.aspx
            //

            try
            {
                // The login result is fetched once and kept on this object for later calls.
                if (this.loginResult == null)
                {
                    this.loginResult = this.AuthClient.InitializeAsync().Result;
                }

                // if a valid session was retrieved then Create I LiveConnectClient instance using the session
                if (loginResult.Session != null)
                {
                    liveConnectClient = new LiveConnectClient(loginResult.Session);
                }

            }
            catch (Exception e)
            {
                LogOutput("Received an error during initializing. " + e.Message);
            }

            bool retStat= false;

            // The login form appears only when no earlier auth result is kept.
            if (this.authRes == null)
            {
                string authUrl = AuthClient.GetLoginUrl(new[] { "wl.calendars_update" });
                string desktopURL = "https://login.live.com/oauth20_desktop.srf";

                this.authForm = new LiveAuthForm(authUrl, desktopURL, null);
                
                this.authForm.ShowDialog();
                
                this.authRes = this.authForm.returnValue;

                retStat = OnAuthCompletedPush(this.authForm.returnValue);
            }
            else
            {
                retStat = OnAuthCompletedPush(this.authRes);    // if already authenticated, then call publish for appointment...
            }

            CleanupAuthForm();

            return retStat;
        }
        catch (Exception ex)
        {
            MessageBox.Show(ex.Message);
            return false;
        }
    }
    //=== end o.Com ===============================================================================

    //=== Google ==================================================================================
    // Google Calendar is SchInter's (012): its SchInter_test1 sends one event or reads a range, given
    // SchInter's command-line arguments, and hands the outcome back in its files, as to any host:
    // <drive>\belritec13\schedule\<BelritecUser>.CAL for a send's error, .DWN for the events read.

    // The Google account asked for once and kept while the program runs (until Google refuses it).
    private static string googleUser, googlePassword;

    private SchInter.SchInter_test1 GoogleRequest(int googleDirection, out string outFile, string extension)
    {
        if (string.IsNullOrEmpty(this.userName))
        {
            if (googleUser == null) GoogleSignIn();
            this.userName = googleUser;
            this.password = googlePassword;
        }
        string[] args = { googleDirection.ToString(), "1", this.title ?? "", this.description ?? "", this.location ?? "",
                          this.startdate.ToString("HHmm"), this.startdate.ToString("MMddyyyy"),
                          this.enddate.ToString("HHmm"), this.enddate.ToString("MMddyyyy"),
                          this.userName ?? "", this.password ?? "", this.BelritecUser };
        SchInter.SchInter_test1 x = new SchInter.SchInter_test1(args);
        outFile = Path.Combine(x.applicationDriveLetter, "belritec13", "schedule", this.BelritecUser + extension);
        Directory.CreateDirectory(Path.GetDirectoryName(outFile));
        File.Delete(outFile);
        return x;
    }

    // Asks for the Google account and password (Cancel leaves them empty, which Google refuses).
    private static void GoogleSignIn()
    {
        using (Form f = new Form { Text = "Sign in to Google Calendar", FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterScreen, MaximizeBox = false, MinimizeBox = false, ClientSize = new System.Drawing.Size(320, 130) })
        {
            TextBox accountTXT = new TextBox { Name = "accountTXT", Bounds = new System.Drawing.Rectangle(130, 12, 178, 22) };
            TextBox passwordTXT = new TextBox { Name = "passwordTXT", Bounds = new System.Drawing.Rectangle(130, 44, 178, 22), UseSystemPasswordChar = true };
            Button signInBTN = new Button { Name = "signInBTN", Text = "Sign in", Bounds = new System.Drawing.Rectangle(152, 90, 75, 26), DialogResult = DialogResult.OK };
            Button cancelBTN = new Button { Name = "cancelBTN", Text = "Cancel", Bounds = new System.Drawing.Rectangle(233, 90, 75, 26), DialogResult = DialogResult.Cancel };
            f.Controls.AddRange(new Control[] { new Label { Text = "Google account", Location = new System.Drawing.Point(12, 15), AutoSize = true }, accountTXT,
                                                new Label { Text = "Password", Location = new System.Drawing.Point(12, 47), AutoSize = true }, passwordTXT, signInBTN, cancelBTN });
            f.AcceptButton = signInBTN;
            f.CancelButton = cancelBTN;
            bool ok = f.ShowDialog() == DialogResult.OK;
            googleUser = ok ? accountTXT.Text : "";
            googlePassword = ok ? passwordTXT.Text : "";
        }
    }

    /// <summary>
    /// Sends this appointment to the Google account's default calendar; false (after showing the
    /// error) when SchInter reports one.
    /// </summary>
    public bool SendAppt2Google()
    {
        string calFile;
        GoogleRequest(1, out calFile, ".CAL").SendAppt2Google();
        if (!File.Exists(calFile)) return true;
        string error = File.ReadAllText(calFile);
        googleUser = null;
        MessageBox.Show(error, "MibeRex", MessageBoxButtons.OK, MessageBoxIcon.Error);
        return false;
    }

    /// <summary>
    /// The Google events from startdate to enddate, from the records SchInter writes
    /// (title||description||location||HHMM||MMDDYYYY||minutes!!); an error comes back as one entry
    /// titled "*ERROR: ...".
    /// </summary>
    public List<PushPull> GetGoogleAppts()
    {
        string dwnFile;
        GoogleRequest(2, out dwnFile, ".DWN").GetGoogleAppts();
        string text = File.Exists(dwnFile) ? File.ReadAllText(dwnFile) : "*ERROR: no answer from Google";
        List<PushPull> appttimes = new List<PushPull>();
        if (text.StartsWith("*ERROR"))
        {
            googleUser = null;
            PushPull pp = new PushPull(new PushPullArgs(), this.pCi);
            pp.title = text;
            appttimes.Add(pp);
            return appttimes;
        }
        foreach (string record in text.Split(new[] { "!!\r\n" }, StringSplitOptions.RemoveEmptyEntries))
        {
            string[] f = record.Split(new[] { "||" }, StringSplitOptions.None);
            PushPull pp = new PushPull(new PushPullArgs(), this.pCi);
            pp.title = f[0];
            pp.description = f[1];
            pp.location = f[2];
            pp.startdate = DateTime.ParseExact(f[4] + f[3], "MMddyyyyHHmm", System.Globalization.CultureInfo.InvariantCulture);
            pp.enddate = pp.startdate.AddMinutes(Convert.ToDouble(f[5]));
            appttimes.Add(pp);
        }
        return appttimes;
    }
    //=== end Google ==============================================================================


    public List<PushPull> getOutlookAppts()
    {
        StringBuilder apptinfo = new StringBuilder();
        try
        {
            Microsoft.Office.Interop.Outlook.Application myNewOutlookApp = null;
            // Outlook's Application, created as SchInter creates it. Any failure ends in the catch
            // below.
            myNewOutlookApp = new Microsoft.Office.Interop.Outlook.Application();

            Microsoft.Office.Interop.Outlook.Folder myNewFolder = myNewOutlookApp.Session.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderCalendar) as Microsoft.Office.Interop.Outlook.Folder;

            DateTime startTime = new DateTime();
            DateTime endTime = new DateTime();

            startTime = this.startdate;
            endTime = this.enddate;

            // End time now determined by looking for max appts allowed and no beyond then endTime.
            Microsoft.Office.Interop.Outlook.Items apptsInRange = GetAppointmentsInRange(myNewFolder, startTime, endTime);

            List<PushPull> appttimes = new List<PushPull>();

            // Null means no matches or a lookup error, and both give an empty list.
            if (apptsInRange != null)
            {
                PushPullArgs ppa = new PushPullArgs();

                foreach (Microsoft.Office.Interop.Outlook._AppointmentItem appt in apptsInRange)
                {
                    PushPull pp = new PushPull(ppa, this.pCi);    // put the actual calendar values into the PushPull variables.

                    pp.title = appt.Subject;
                    Console.WriteLine(this.title);

                    if (appt.Location != null)
                    {
                        pp.location = appt.Location.ToString();
                    }
                    else
                    {
                        pp.location = "";
                    }
                    Console.WriteLine("get body");
                    pp.description = appt.Body;
                    Console.WriteLine("done with body");
                    // Writes this object's starttime, not the entry's, as "HHmm", so 9:05 gives
                    // "0905".
                    this.starttime = appt.Start.Hour.ToString("00") + appt.Start.Minute.ToString("00");
                    Console.WriteLine("got start time");

                    pp.startdate = appt.Start;
                    // End comes from Start plus Duration in minutes, so 10:00 with 90 gives 11:30.
                    pp.enddate = appt.Start.AddMinutes(appt.Duration);
                    

                    appttimes.Add(pp);


                    // Use this to close the item.
                    appt.Close(Microsoft.Office.Interop.Outlook.OlInspectorClose.olDiscard);
                }

            }

            return appttimes;
        }
        catch (Exception ex)                                                       // Errors will surface as an appointment
        {                                                                          // with a description of the failure.
            PushPullArgs ppa = new PushPullArgs();
            PushPull pp = new PushPull(ppa, this.pCi);

            pp.title = "*ERROR: " + ex.Message.ToString();

            return new List<PushPull>{pp};
        }



    }

    // to fuss with appointments outside the range issue.
    private Microsoft.Office.Interop.Outlook.Items GetAppointmentsInRange(Microsoft.Office.Interop.Outlook.Folder folder, DateTime startTime, DateTime endTime)
    {
        int count;			// to determine if appointment count exceeds max allowed for this folder (calendar)
        Microsoft.Office.Interop.Outlook.Items reti;	// the return set of appointments for the given range of dates.

        do             // count not allowed to exceed predefined level, which helps with iCloud calendar because of performance issues.
        {
            count = 0;
            // "g" uses the current culture's short date and time, for example "M/d/yyyy h:mm tt"
            // in US English.
            String filter = "[Start] >= '" + startTime.ToString("g") + "' AND [End] <= '" + endTime.ToString("g") + "'";
            try
            {
                Microsoft.Office.Interop.Outlook.Items items = folder.Items;
                // Recurrences are expanded only when IncludeRecurrences is set and the items are
                // sorted by Start before Restrict, so keep this order.
                items.IncludeRecurrences = true;
                items.Sort("[Start]", Type.Missing);

                reti = items.Restrict(filter);

                Console.WriteLine(items.Count);
                Console.WriteLine("filter = " + filter);

                if (reti.Count == 0)
                {
                    return null;
                }

                
                // Counts by walking the restricted set. A non-appointment item fails the cast and
                // falls into the catch, which returns null.
                foreach (Microsoft.Office.Interop.Outlook.AppointmentItem appointment in reti)
                {
                    count++;
                }
            }
            catch
            {
                // no records for this MailBox - go on.
                return null;
            }
            // Shrinks the range for the next pass. This only matters when more than 200 matched.
            endTime = endTime.Subtract(new TimeSpan(30, 0, 0, 0));
        } while (count > 200);     // no more than 200 appts allowed per calendar

        if (reti.Count > 0)
        {
            return reti;
        }
        else
        {
            return null;
        }


    }

    /// <summary>
    /// Uses the stored times as they are. Unlike the online push, no UTC conversion is made here.
    /// </summary>
    public bool SendAppt2Outlook()                  // Called only to POST calendar entries to Outlook
    {
        try
        {
            Microsoft.Office.Interop.Outlook.Application objApp = null;
            Microsoft.Office.Interop.Outlook.AppointmentItem apptItem = null;

            objApp = new Microsoft.Office.Interop.Outlook.Application();

            apptItem = (Microsoft.Office.Interop.Outlook.AppointmentItem)objApp.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olAppointmentItem);

            apptItem.Subject = this.title;
            apptItem.Body = this.description;
            apptItem.Location = this.location;
            apptItem.Start = this.startdate;
            apptItem.End = this.enddate;

            // Saving an item from CreateItem stores it in the default calendar before Send runs.
            apptItem.Save();
            apptItem.Send();

            return true;
        }
        catch (Exception ex)
        {
            MessageBox.Show("*ERROR: " + ex.Message.ToString(), "MibeRex", MessageBoxButtons.OK, MessageBoxIcon.Error);
            return false;
        }
    }
}

}
