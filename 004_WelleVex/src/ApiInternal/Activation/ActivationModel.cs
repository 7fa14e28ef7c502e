/*
 * Plain data carrier for an activation: license number, hardware and computer identity, NIP and
 * password, a trial flag, and the application name and version; it holds no logic.
 */
namespace WelleVex.ApiInternal.Activation
{
    public class ActivationModel
    {
        public string LicenseNumber { get; set; }
        public string HardwareIdentifier { get; set; }
        public string ComputerName { get; set; }
        public string NIP { get; set; }
        public string Password { get; set; }
        public bool IsTrialMode { get; set; }
        public string ApplicationName { get; set; }
        public string VersionNumber { get; set; }
        public int ApplicationVersionId { get; set; }
    }
}
