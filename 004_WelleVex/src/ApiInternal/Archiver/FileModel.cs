/*
 * Pairs a file path with extra name-value pairs in a NameValueCollection.
 */
using System.Collections.Specialized;

namespace WelleVex.ApiInternal.Archiver
{
    public class FileModel
    {
        public string FilePath { get; set; }
        public NameValueCollection Values { get; set; }
    }
}
