/*
 * Opens the archiver dialog for the current application once activation is present, or shows a
 * message when it is not. The constructor shortens the version number and builds one API client
 * that every dialog shares. CreateArchive and ShowArchives re-read the access code and the offline
 * activation state on each call. They pass their own method name so the form knows which action
 * was requested.
 */
using CloudApiClient.FormsViews;
using WelleVex.ApiInternal.Activation;
using WelleVex.ApiInternal.Archiver;
using WelleVex.ApiInternal.Responses.Activation;
using WelleVex.ApiInternal.Application;
using WelleVex.Enums;
using System.Reflection;
using System.Security;
using System.Text.RegularExpressions;
using System.Windows.Forms;


namespace CloudApiClient
{
    public class ArchiverManager
    {
        private string AccessCode { get; set; }
        public string ApplicationName { get; set; }
        private Client Client { get; set; }
        public string VersionNumber { get; set; }

        public ArchiverManager(string applicationName, string versionNumber)
        {
            if (versionNumber != null)
            {
                Match mVersionNumber = Regex.Match(versionNumber, @"^(\d+\.\d+)(\.\d+){2}$");
                if (mVersionNumber.Success)
                {
                    versionNumber = mVersionNumber.Groups[1].Value;
                }
            }
            Client = new Client("http://archiver-api.example:8088/api") { ApiKey = "YOUR_API_KEY" };
            AccessCode = Helpers.ActivationHelper.ReadAccessCode();
            ApplicationName = applicationName;
            VersionNumber = versionNumber;
        }

        public void CreateArchive()
        {
            // The code is read again here, so an activation done after construction is picked up.
            AccessCode = Helpers.ActivationHelper.ReadAccessCode();
            var activationResult = Helpers.GetActivationOffline.CheckActivationOffline();
            // The form is built and disposed even when there is no access code. It is only shown
            // when a code exists. A null activation result passes a null plan.
            using (EArchiverForm form = new EArchiverForm(true, AccessCode, Client, ApplicationName, VersionNumber, MethodBase.GetCurrentMethod().Name, activationResult?.ArchiverPlan))
            {
                if (!string.IsNullOrEmpty(AccessCode))
                {
                    form.ShowDialog();
                }
                else{
                    MessageBox.Show("Brak aktywacji");
                }

            }
        }

        public void ShowArchives()
        {
            // The code is refreshed here for the same reason as in CreateArchive.
            AccessCode = Helpers.ActivationHelper.ReadAccessCode();
            var activationResult = Helpers.GetActivationOffline.CheckActivationOffline();
            using (EArchiverForm form = new EArchiverForm(true, AccessCode, Client, ApplicationName, VersionNumber,MethodBase.GetCurrentMethod().Name,  activationResult?.ArchiverPlan))
            {
                if (!string.IsNullOrEmpty(AccessCode))
                {
                    form.ShowDialog();
                }
                else
                {
                    MessageBox.Show("Brak aktywacji");
                }
            }
        }
    }
}
