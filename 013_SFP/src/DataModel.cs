/*
 * Declares the enumerations shared across the SFP namespace. Only explicitly numbered members have
 * fixed values; every other member is one more than the member before it.
 */
namespace SFP
{
    public enum BatchType
    {
        Organizers = 1,
        /// <summary>
        /// Implicitly 2, and FileUpload is 3, because Organizers starts the sequence at 1.
        /// </summary>
        ClientCreate,
        FileUpload
    }


    public enum ExitCode
    {
        Success = 0,
        IDontKnowYou,
        UserCancelled,
        InsufficientPortalSpace,
        InputXMLFileDoesNotExist,
        InvalidInputParms,
        WebServiceUnavailable,
        InputXMLInvalid,
        UploadFileDoesNotExist,
        ErrorExportingReport,
        AccountHasNoPortal,
        UnknownError = 99
    }

    public enum MatchCriteria
    {
        NameLast4Email = 0,
        NameLast4 = 1
    }

    public enum SFPFileType
    {
        Organizer = 0,
        OtherFile = 1
    }

    public enum AuthenCode
    {
        Authenticated = 1,
        Failed = -1,
        BadAccount = -2,
        WebServiceUnavailable = -3
    }

    public enum NextDialog
    {
        FolderList = 0,
        CreateClient = 1,
        SelectClient = 2
    }

}
