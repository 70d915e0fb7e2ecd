/*
 * Holds client records for a portal and one process-wide store for the current portal's folders,
 * domain, size figures and file-size limit. PortalClient is a plain record, filled either by its
 * full constructor or by setting properties after the empty constructor. CurrentPortalData shares
 * a single instance through Instance. Each of its properties simply reads or writes a private
 * field, so it returns whatever a caller last set, with no checks or locking.
 */
using System.Collections.Generic;

namespace ZALNETEC
{
    public class PortalClient
    {
        public int ID { get; set; }
        public string first { get; set; }
        public string last { get; set; }
        public string email { get; set;}
        public string last4 { get; set; }
        public string encrytedSSN { get; set; }
        public string login { get; set; }
        public string portalName { get; set; }

        /// <summary>
        /// Copies each argument into the matching property in parameter order; nothing is checked,
        /// so null values are kept as given.
        /// </summary>
        public PortalClient(int id, string First, string Last, string Email, string Last4, string EncrytedSSN, string Login,string PortalName)
        {
            this.ID = id;
            this.first = First;
                this.last = Last;
            this.email = Email;
            this.last4 = Last4;
            this.encrytedSSN = EncrytedSSN;
            this.login = Login;
            this.portalName = PortalName;
        }

        /// <summary>
        /// Leaves every property at its default (0 or null) for code that sets fields one by one.
        /// </summary>
        public PortalClient()
        {

        }

    }
    /*
     * Singleton class to store Portal association
     * Should be used for things such as client path
     * and getting portal size
     */
    public sealed class CurrentPortalData
    {

        /// <summary>
        /// This class never assigns the list, so it stays null until a caller sets one.
        /// </summary>
        public List<PortalClient> clientList { get; set; }
        
        
        /// <summary>
        /// Built once when the type is initialized; the private constructor stops other code from
        /// creating a second copy.
        /// </summary>
        private static readonly CurrentPortalData instance = new CurrentPortalData();
        /// <summary>
        /// These string fields start empty rather than null, so reading them before any set is safe
        /// for string calls.
        /// </summary>
        private string clientpath = "";
        private string fromPreparerFolder = "";
        private string portalsize = "";
        private string domainname = "";
        /// <summary>
        /// The long figures stay 0 until a caller sets them.
        /// </summary>
        private long portalused;
        private long portalremaining;
        private long maxfilesize;

        private CurrentPortalData()
        {
        }

        public static CurrentPortalData Instance
        {
            get { return instance; }
        }


        public string DomainName
        {
            get { return domainname; }
            set { domainname = value;  }
        }

        public string ClientPath
        {
            get { return clientpath; }
            set { clientpath = value;  }
        }

        public string FromPreparerFolder
        {
            get { return fromPreparerFolder; }
            set { fromPreparerFolder = value;  }
        }


        /// <summary>
        /// Stored as text, unlike the long used and remaining figures.
        /// </summary>
        public string PortalTotalSize
        {
            get { return portalsize; }
            set { portalsize = value; }
        }

        public long PortalUsed
        {
            get { return portalused; }
            set { portalused = value; }
        }

        /// <summary>
        /// Not worked out from total and used; callers must keep the three figures consistent.
        /// </summary>
        public long PortalRemaining
        {
            get { return portalremaining; }
            set { portalremaining = value; }
        }
        public long MaxFileSize
        {
            get { return maxfilesize; }
            set { maxfilesize = value; }
        }

    }

}
