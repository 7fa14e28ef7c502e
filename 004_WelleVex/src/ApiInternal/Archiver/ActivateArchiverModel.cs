namespace WelleVex.ApiInternal.Archiver
{
    /// <summary>
    /// Archiver licence number sent together with the company NIP and password.
    /// </summary>
    public class ActivateArchiverModel
    {
        public string ArchiverLicenseNumber { get; set; }
        public string NIP { get; set; }
        public string Password { get; set; }
    }
}
