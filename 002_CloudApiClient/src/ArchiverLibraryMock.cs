/*
 * Supplies fixed archive data without consulting any real archive. Each method ignores the
 * application name and version it receives. The path-returning methods make sure a TempFiles
 * folder exists under the temporary directory and build file paths inside it. GetDatabase returns
 * one path, GetDatabases returns a hard-coded list of eleven entries, and RestoreDatabase reports
 * success, with no method creating or reading the named files.
 */
using System.Collections.Generic;
using System.IO;

using WelleVex.ApiInternal.Archiver;

namespace CloudApiClient
{
    public class ArchiverLibraryMock
    {
        /// <summary>
        /// Returns the same path as the first entry of GetDatabases, file1.jpg in the TempFiles
        /// folder; the file itself is not created.
        /// </summary>
        public string GetDatabase(string applicationName, string versionNumber)
        {
            var path = Path.Combine(Path.GetTempPath(), "TempFiles");
            // The folder exists before any path into it is handed out; CreateDirectory on an
            // existing folder does nothing, so the check only skips a redundant call.
            if (!Directory.Exists(path))
            {
                Directory.CreateDirectory(path);
            }

            // A literal backslash is used instead of Path.Combine, so the path is Windows-style on
            // every platform.
            var tempPath = path + "\\file1.jpg";

            return tempPath;

        }
        public List<ArchiverLibraryModel> GetDatabases(string applicationName, string versionNumber)
        {
            var path = Path.Combine(Path.GetTempPath(), "TempFiles");
            if (!Directory.Exists(path))
            {
                Directory.CreateDirectory(path);
            }
            // Entries run file1 to file11. Size is display text such as "300 MB", not a number, so
            // any caller that sorts or sums sizes must parse it first.
            var result = new List<ArchiverLibraryModel>
            {
                new ArchiverLibraryModel
                {
                    Filename = "file1",
                    Filepath = path + "\\file1.jpg",
                    Size = "300 MB",
                },
                new ArchiverLibraryModel
                {
                    Filename = "file2",
                    Filepath = path + "\\file2.jpg",
                    Size = "200 MB",
                },new ArchiverLibraryModel
                {
                    Filename = "file3",
                    Filepath = path + "\\file3.jpg",
                    Size = "400 MB",
                },
                new ArchiverLibraryModel
                {
                    Filename = "file4",
                    Filepath = path + "\\file4.jpg",
                    Size = "600 MB",
                },new ArchiverLibraryModel
                {
                    Filename = "file5",
                    Filepath = path + "\\file5.jpg",
                    Size = "500 MB",
                },new ArchiverLibraryModel
                {
                    Filename = "file6",
                    Filepath = path + "\\file6.jpg",
                    Size = "100 MB",
                },new ArchiverLibraryModel
                {
                    Filename = "file7",
                    Filepath = path + "\\file7.jpg",
                    Size = "100 MB",
                },new ArchiverLibraryModel
                {
                    Filename = "file8",
                    Filepath = path + "\\file8.jpg",
                    Size = "300 MB",
                },new ArchiverLibraryModel
                {
                    Filename = "file9",
                    Filepath = path + "\\file9.jpg",
                    Size = "200 MB",
                },new ArchiverLibraryModel
                {
                    Filename = "file10",
                    Filepath = path + "\\file10.jpg",
                    Size = "700 MB",
                },new ArchiverLibraryModel
                {
                    Filename = "file11",
                    Filepath = path + "\\file11.jpg",
                    Size = "500 MB",
                }
            };

            return result;

        }

        /// <summary>
        /// Always returns true without restoring anything or reading filePath.
        /// </summary>
        public bool RestoreDatabase(string applicationName,string versionNumber,string filePath,string filename)
        {
            return true;
        }
    }
}
