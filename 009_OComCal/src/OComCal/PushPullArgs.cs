using Microsoft.Live;

namespace OComCal
{
    /// <summary>
    /// Settings handed to the PushPull constructor. A default instance gives zero direction and
    /// product and null strings.
    /// </summary>
    public class PushPullArgs
    {

    public int direction;

    public int product;

    public string location;

    public string userName;
    public string password;

    // new for Google connect
    public string loggedInUser;

    public string googleCalendarId;

    // new for O.com connect
    public AuthResult authRes;
    public LiveAuthClient liveAuthClient;

    }

}
