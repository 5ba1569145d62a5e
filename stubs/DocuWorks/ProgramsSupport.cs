// Part of the DocuWorks stand-in (the maker's DocuWorks I/O helpers): the safe file operation createDocumentFromAppFile
// uses to put a finished document in place.
using System;
using System.IO;

namespace BelvoRo.DocuWorksIO
{
    /// <summary>Writes a file in place safely: a file already there is first kept in the work folder and put back
    /// when the write fails; the kept copy is removed on Dispose.</summary>
    public class SafeFileOperation : IDisposable
    {
        readonly string mFileName, mWorkFolder;
        string mBackupFileName;

        public SafeFileOperation(string aFileName, string aWorkFolder)
        {
            mFileName = aFileName;
            mWorkFolder = aWorkFolder;
        }

        /// <summary>Copies aSourceFileName to the file, making its folder when missing.</summary>
        public void WriteBackFromFile(string aSourceFileName)
        {
            var folder = Path.GetDirectoryName(Path.GetFullPath(mFileName));
            Directory.CreateDirectory(folder);
            if (File.Exists(mFileName))
            {
                mBackupFileName = Path.Combine(mWorkFolder, "backup." + Guid.NewGuid().ToString("N"));
                File.Move(mFileName, mBackupFileName);
            }
            try
            {
                File.Copy(aSourceFileName, mFileName);
            }
            catch
            {
                if (mBackupFileName != null)
                {
                    File.Delete(mFileName);
                    File.Move(mBackupFileName, mFileName);
                    mBackupFileName = null;
                }
                throw;
            }
        }

        public void Dispose()
        {
            if (mBackupFileName != null && File.Exists(mBackupFileName)) File.Delete(mBackupFileName);
        }
    }
}
