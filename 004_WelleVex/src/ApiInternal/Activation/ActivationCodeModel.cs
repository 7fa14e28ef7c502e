/*
 * Plain data holder carrying one activation code string, with no validation.
 */
namespace WelleVex.ApiInternal.Activation
{
    public class ActivationCodeModel
    {
        public string ActivationCode { get; set; }
    }
}
