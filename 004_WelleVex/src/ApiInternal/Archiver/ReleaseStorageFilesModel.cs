/*
 * Holds a list of file ids and a database-size flag as plain settable data, with no logic of its
 * own.
 */
using System.Collections.Generic;

namespace WelleVex.ApiInternal.Archiver
{
    public class ReleaseStorageFilesModel
    {
        List<int> _filesIdToRemove;
        bool _isDbTooSmall;

        /// <summary>
        /// Starts null; the setter keeps the caller's list reference itself rather than a copy.
        /// </summary>
        public List<int> FilesIdToRemove
        {
            get { return _filesIdToRemove; }
            set { _filesIdToRemove = value; }
        }

        public bool IsDbTooSmall
        {
            get { return _isDbTooSmall; }
            set { _isDbTooSmall = value; }
        }
    }
}
