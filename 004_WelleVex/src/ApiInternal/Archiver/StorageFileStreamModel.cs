/*
 * Pairs a file name with a Stream that holds its content.
 */
using System.IO;

namespace WelleVex.ApiInternal.Archiver
{
    public class StorageFileStreamModel
    {
        public string Name { get; set; }
        public Stream File { get; set; }
    }
}
