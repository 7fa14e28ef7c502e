/*
 * Describes one file by name, path and size, all stored as strings.
 */
namespace WelleVex.ApiInternal.Archiver
{
    public class ArchiverLibraryModel
    {
        public string Filename { get; set; }
        public string Size { get; set; }
        public string Filepath { get; set; }
    }
}
