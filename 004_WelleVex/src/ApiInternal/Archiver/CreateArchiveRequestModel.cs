/*
 * Asks for an archive to be made from a file path, with an IsOldestFileDeleting flag.
 */
namespace WelleVex.ApiInternal.Archiver
{
    public class CreateArchiveRequestModel
    {
        public string FilePath { get; set; }
        public bool IsOldestFileDeleting { get; set; }
    }
}
