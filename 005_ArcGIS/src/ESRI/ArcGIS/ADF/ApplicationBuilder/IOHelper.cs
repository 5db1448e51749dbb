/*
 * Copies the files of one directory into another, optionally going down into subdirectories and
 * optionally replacing files that already exist at the destination. The four-argument overload
 * does the work, and the three-argument overload passes false for overwriting.
 */
using System;
using System.IO;

namespace ESRI.ArcGIS.ADF.ApplicationBuilder
{
    abstract class IOHelper
    {      
        public static void CopyDirectoryContents(string sourceDir, string destDir, bool recursiveCopy)
        {
            CopyDirectoryContents(sourceDir, destDir, recursiveCopy, false);
        }

        /// <summary>
        /// The top-level destination must already exist, while each subdirectory is created as the
        /// recursion reaches it. Without overwriteFiles, File.Copy throws on the first file name
        /// that already exists in the destination.
        /// </summary>
        public static void CopyDirectoryContents(string sourceDir, string destDir, bool recursiveCopy, bool overwriteFiles)
        {
            string[] fullNameFilesOnSource = System.IO.Directory.GetFiles(sourceDir);
            foreach (string oneFileFullNameOnSource in fullNameFilesOnSource)
            {
                // Takes the text after the last slash of either kind; for example "C:\src\a.txt"
                // gives "a.txt".
                int indexOfBackSlash = oneFileFullNameOnSource.LastIndexOfAny(new char[] { '\\', '/' });
                String fileName = oneFileFullNameOnSource.Substring(indexOfBackSlash + 1);
                if (overwriteFiles && File.Exists(System.IO.Path.Combine(destDir, fileName)))
                    File.Delete(System.IO.Path.Combine(destDir, fileName));

                System.IO.File.Copy(oneFileFullNameOnSource, System.IO.Path.Combine(destDir, fileName));
            }
            if (recursiveCopy)
            {
                string[] namesOfDirectoriesOnSource = System.IO.Directory.GetDirectories(sourceDir);
                if (namesOfDirectoriesOnSource.Length > 0)
                {
                    foreach (string oneDirectoryFullNameOnSource in namesOfDirectoriesOnSource)
                    {
                        int indexOfBackSlash = oneDirectoryFullNameOnSource.LastIndexOfAny(new char[] { '\\', '/' });
                        String directoryName = oneDirectoryFullNameOnSource.Substring(indexOfBackSlash + 1) + "\\";
                        // CreateDirectory does nothing if the folder already exists, so copying
                        // into an existing tree only conflicts on files.
                        System.IO.Directory.CreateDirectory(System.IO.Path.Combine(destDir, directoryName));
                        CopyDirectoryContents(oneDirectoryFullNameOnSource, System.IO.Path.Combine(destDir, directoryName), true, overwriteFiles);
                    }
                }
            }
        }
    }
}
