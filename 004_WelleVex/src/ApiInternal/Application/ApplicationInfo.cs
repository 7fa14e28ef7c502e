/*
 * Application description with its id and name, a message with its height and width, a version id
 * and number, and a deletion flag.
 */
namespace WelleVex.ApiInternal.Application
{
    public class ApplicationInfo
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public string Message { get; set; }
        public int MessageHeight { get; set; }
        public int MessageWidth { get; set; }
        public int ApplicationVersionId { get; set; }
        public string VersionNumber { get; set; }
        public bool IsDeleted { get; set; }
    }
}
