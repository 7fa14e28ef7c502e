/*
 * Wraps the CreateArchiveResult value returned for one archive creation.
 */
using WelleVex.Enums;

namespace WelleVex.ApiInternal.Archiver
{
    public class CreateArchiveResultModel
    {
        public CreateArchiveResult Result { get; set; }
    }
}
