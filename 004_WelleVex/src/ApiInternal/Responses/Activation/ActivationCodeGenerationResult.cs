/*
 * Extends the activation code holder with a hardware identifier string, so both travel as one
 * object.
 */
using WelleVex.ApiInternal.Activation;

namespace WelleVex.ApiInternal.Responses.Activation
{
    public class ActivationCodeGenerationResult : ActivationCodeModel
    {
        public string HardwareIdentifier { get; set; }
    }
}
