/*
 * Extends FileResult so a file result can also carry an activation result model.
 */
using WelleVex.ApiInternal.Activation;

namespace WelleVex.ApiInternal.File
{
    public class ActivationFileResult : FileResult
    {
        public ActivationResultModel ActivationResultModel { get; set; }
    }
}
