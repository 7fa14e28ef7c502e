/*
 * Credentials for activation by login: NIP, password and hardware id.
 */
namespace WelleVex.ApiInternal.Activation
{
    public class LoginActivationModel
    {
        public string Nip { get; set; }
        public string Password { get; set; }
        public string HardwareId { get; set; }
    }
}
