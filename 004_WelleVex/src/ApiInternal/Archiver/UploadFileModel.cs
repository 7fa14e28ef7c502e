/*
 * Describes one file to upload: its name, file name, content type and extra values.
 */
using System.Collections.Specialized;

namespace WelleVex.ApiInternal.Archiver
{
    public class UploadFileModel
    {
        public UploadFileModel()
        {
            // Generic binary type, kept unless a caller sets another.
            ContentType = "application/octet-stream";
        }

        public string Name { get; set; }
        public string Filename { get; set; }
        public string ContentType { get; set; }
        public NameValueCollection Values { get; set; }
    }
}
