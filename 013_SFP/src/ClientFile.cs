/*
 * Describes one file to upload by its path, with an existence check and a size in whole kilobytes
 * read lazily from disk.
 */
using System;
using System.Windows.Forms;
using System.IO;

namespace SFP
{
    public class ClientFile
    {
        public string filePath { get; set; }
        private Int64 fileSize { get; set; }

        public Int64 FileSize
        {
            get
            {
                // Zero means the size is not yet known. The size is the length divided by 1024 and
                // truncated, so 1500 bytes gives 1. Files under 1024 bytes stay 0 and are re-read
                // on every access, and a missing file is swallowed and reports 0.
                if (fileSize == 0)
                {
                    try
                    {
                        FileInfo f = new FileInfo(this.filePath);
                        fileSize = f.Length / 1024;
                    }
                    catch
                    { }
                    return fileSize;
                }
                else
                    return fileSize;
            }
            set
            {
                fileSize = value;
            }
        }
        public bool uploaded { get; set; }

        public ClientFile()
        {
            
        }

        public bool fileExists()
        {
            return File.Exists(filePath);
        }
    }
}
