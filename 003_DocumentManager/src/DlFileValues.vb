''' <summary>
''' What a portal download found (DownloadFromPortal): files to download, or none for the client,
''' the public or the private folders. It goes to UploadData as the result status.
''' </summary>
Public Enum DlFileValues
    DOWNLOAD_FILES
    NO_FILES_CLIENT
    NO_FILES_PUBLIC
    NO_FILES_PRIVATE
End Enum
