namespace WelleVex.ApiInternal.Application
{
    public class ApplicationRequestModel
    {
        public string Name { get; set; }
        /// <summary>
        /// Called Version here, versus VersionNumber in the other models.
        /// </summary>
        public string Version { get; set; }
    }
}
