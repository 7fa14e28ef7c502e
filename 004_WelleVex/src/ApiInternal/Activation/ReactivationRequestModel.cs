/*
 * Reactivation request carrying only the hardware identifier, NIP and password.
 */
namespace WelleVex.ApiInternal.Activation
{
    public class ReactivationRequestModel
    {
        public string HardwareIdentifier { get; set; }
        public string NIP { get; set; }
        public string Password { get; set; }
    }
}
