/*
 * Login activation reply that inherits the ActivationCodeModel members and adds application name,
 * version and a boolean Result.
 */
namespace WelleVex.ApiInternal.Activation
{
    public class LoginActivationResultModel : ActivationCodeModel
    {
        public string ApplicationName { get; set; }
        public string VersionNumber { get; set; }
        public bool Result { get; set; }
    }
}
