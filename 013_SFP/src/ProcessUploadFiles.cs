namespace SFP
{
    /// <summary>Batch 3: uploads each client's files and writes FileUploadRPT.htm.</summary>
    public static class ProcessUploadFiles
    {
        public static ExitCode Execute()
        {
            return UploadBatch.Run(SFPFileType.OtherFile, report => report.ExportFileUploadReport());
        }
    }
}
