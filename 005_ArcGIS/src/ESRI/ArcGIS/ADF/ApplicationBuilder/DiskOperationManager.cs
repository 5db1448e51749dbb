/*
 * Writes and reads whole text files on disk and reports failure through a boolean result instead
 * of letting most exceptions escape. Each method first demands code access permission for the
 * path, then does the I/O, and writes any exception it handles to the event log with its stack
 * trace.
 */
using System;
using System.IO;
using System.Security.Permissions;
using System.Text;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder
{
    class DiskOperationManager:IDiskOperationManager
    {
        #region IDiskOperationManager Members

        /// <summary>
        /// Returns true when the file was written. On any exception, including a failed permission
        /// demand, status holds the exception message and the result is false.
        /// </summary>
        public bool WriteFileContentsToDiskFile(string filePath, string fileContents, out string status)
        {
            status = string.Empty;
            try
            {
                //check for code access permissions
                FileIOPermission filePermission = new FileIOPermission(FileIOPermissionAccess.Write, filePath);
                filePermission.Demand();

                // Passing false for append overwrites an existing file, and the UTF-8 encoding
                // built with true writes a byte order mark at the start.
                using (StreamWriter streamWriter = new StreamWriter(filePath, false, new UTF8Encoding(true)))
                {
                    streamWriter.Write(fileContents);
                    streamWriter.Close();
                }
            }
            catch (Exception ex)
            {
                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", ex.Message + "\r\n"
                                           + ex.StackTrace);
                status = ex.Message;
                return false;
            }
            return true;
        }

        public bool ReadFileContentsFromDiskFile(string filePath, out string fileContents)
        {
            fileContents = string.Empty;
            try
            {
                // The exception thrown here is caught by the general handler below, so a missing
                // file gives false and an event log entry rather than propagating.
                if (!File.Exists(filePath))
                {
                    throw new ApplicationException("Unable to locate file. Attempted to look in " + filePath);
                }
                //check for code access permissions
                FileIOPermission filePermission = new FileIOPermission(FileIOPermissionAccess.Read, filePath);
                filePermission.Demand();

                // Because it detects encoding from byte order marks, the reader recognises the
                // UTF-8 mark that WriteFileContentsToDiskFile writes.
                using (StreamReader streamReader = new StreamReader(filePath, true))
                {
                    fileContents = streamReader.ReadToEnd();
                    streamReader.Close();
                }
            }
            catch (System.Security.SecurityException)
            {
                // A failed permission demand is the one failure that leaves this method, rethrown
                // as an ApplicationException without logging.
                throw new ApplicationException("Unable to read file" + filePath);
            }
            catch (Exception ex)
            {
                System.Diagnostics.EventLog.WriteEntry("ArcGIS Server Manager", ex.Message + "\r\n"
                                           + ex.StackTrace);
                return false;
            }
            return true;
        }

        #endregion
    }
}
