/*
 * Checks whether a desktop program is licensed by asking a licensing web API about the application
 * and its current activation, and uses a locally stored activation result when the server cannot
 * be reached. The three public methods share one flow: they validate the name and version, read
 * the stored access code, check the activation online or offline, and open a WinForms dialog when
 * a license must be chosen or shown. A successful activation is stored as an encrypted access code
 * file, with a registry copy, and as an activation result file beside the assembly. Each server
 * check is callback based and blocks the calling thread on a wait handle until a callback fires.
 * Failures are shown as message boxes instead of being thrown. A cryptographic or file-not-found
 * failure deletes the stored access code file, and a cryptographic failure also deletes the
 * activation file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Reflection;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;

using Microsoft.Win32;

using Newtonsoft.Json.Serialization;

using WelleVex.Enums;
using WelleVex.ApiInternal.Activation;
using WelleVex.ApiInternal.Application;

using CloudApiClient.Helpers;
using CloudApiClient.FormsViews;
using CloudApiClient.FluentClient;

namespace CloudApiClient
{
    /// <summary>
    /// Holds the application name, the version and one API client. The public methods can be called
    /// in any order, but ApplicationVersionId is set only by a successful CheckApplicationOnline,
    /// and IsProgramLicensed never calls that method.
    /// </summary>
    public class LicenseManager
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="LicenseManager"/> class.
        /// </summary>
        /// <param name="applicationName">Name of the application.</param>
        /// <param name="versionNumber">The version number.</param>
        public LicenseManager(string applicationName, string versionNumber)
        {
            // A null version is kept as it is and later fails ValidateApplicationInformation.
            if (versionNumber != null)
            {
                Match match = Regex.Match(versionNumber, @"^(\d+\.\d+)(\.\d+){2}$");
                if (match.Success)
                {
                    versionNumber = match.Groups[1].Value;
                }
            }

            ApplicationName = applicationName;
            VersionNumber = versionNumber;
            // Each manager owns its own API client. The client's access code is loaded from local
            // storage by each public method before any activation call.
            Client = new Client("http://licensing.example:8088/api") { ApiKey = "YOUR_API_KEY" };
        }

        /// <summary>
        /// Gets or sets the name of the application.
        /// </summary>
        /// <value>
        /// The name of the application.
        /// </value>
        public string ApplicationName { get; set; }

        /// <summary>
        /// Gets or sets the version number.
        /// </summary>
        /// <value>
        /// The version number.
        /// </value>
        public string VersionNumber { get; set; }

        /// <summary>
        /// Gets or sets the client.
        /// </summary>
        /// <value>
        /// The client.
        /// </value>
        private Client Client { get; set; }

        /// <summary>
        /// Gets or sets the application version id.
        /// </summary>
        /// <value>
        /// The application version id.
        /// </value>
        private int ApplicationVersionId { get; set; }

        /// <summary>
        /// This handle indicates your program whether to run or proceed with its usual duties (if it normally needs a license to run, for example).
        /// </summary>
        /// <param name="licenseParameters">The license parameters.</param>
        /// <returns>This function returns true when the program is valid</returns>
        public bool IsProgramLicensed(out Dictionary<string, string> licenseParameters)
        {
            bool isLicensed = false;
            // Assigned first because an out parameter must be set on every path, including the
            // early return and the catch blocks, so a failed check still hands back an empty
            // dictionary.
            licenseParameters = new Dictionary<string, string>();

            try
            {
                // Rejects an empty name, or a version not shaped like "2.1", before any network or
                // file access.
                bool isApplicationInformationValid = this.ValidateApplicationInformation();
                if (!isApplicationInformationValid)
                {
                    MessageBox.Show(Consts.ErrorMessage.ApplicationValidationFailed);
                    return false;
                }

                this.Client.AccessCode = ActivationHelper.ReadAccessCode();
                // An empty code means no activation is stored, so the user must pick a license
                // type. Otherwise the stored activation is verified.
                if (string.IsNullOrEmpty(this.Client.AccessCode))
                {
                    // ApplicationVersionId here holds whatever an earlier CheckApplicationOnline
                    // on this instance stored, or 0 if there was none.
                    using (ChooseLicenseType chooseLicenseType = new ChooseLicenseType(this.Client, this.ApplicationVersionId, this.ApplicationName, this.VersionNumber))
                    {
                        if (chooseLicenseType.ShowDialog() == DialogResult.OK)
                        {
                            var activationResultModel = chooseLicenseType.ActivationResult;
                            if (activationResultModel.Result == ActivationResult.Success)
                            {
                                // Both the new code and the full activation result are written
                                // locally, so the next run finds a stored access code.
                                this.SaveAccessCode(activationResultModel.ActivationCode);
                                this.SaveOfflineLicenseModel(activationResultModel);
                                isLicensed = true;
                                this.BuildIsProgramLicensedResponse(out licenseParameters, activationResultModel);
                            }
                        }
                    }
                }
                else
                {
                    ActivationResultModel activationResultModel = null;

                    // The online check runs first. A null result means the server call failed, and
                    // only then is the locally stored activation result used.
                    activationResultModel = this.CheckActivationOnline();
                    if (activationResultModel == null)
                    {
                        activationResultModel = GetActivationOffline.CheckActivationOffline();
                    }

                    // A missing or unsuccessful activation is explained to the user, who may then
                    // activate again. Only a successful re-activation returns early with the new
                    // parameters.
                    if (activationResultModel == null || activationResultModel.Result != ActivationResult.Success)
                    {
                        MessageBox.Show(ActivationHelper.GetActivationResultMessage(activationResultModel));
                        using (ChooseLicenseType chooseLicenseType = new ChooseLicenseType(this.Client, this.ApplicationVersionId, this.ApplicationName, this.VersionNumber))
                        {
                            if (chooseLicenseType.ShowDialog() == DialogResult.OK)
                            {
                                var newActivationResultModel = chooseLicenseType.ActivationResult;
                                if (newActivationResultModel.Result == ActivationResult.Success)
                                {
                                    this.SaveAccessCode(newActivationResultModel.ActivationCode);
                                    this.SaveOfflineLicenseModel(newActivationResultModel);
                                    isLicensed = true;
                                    this.BuildIsProgramLicensedResponse(out licenseParameters, newActivationResultModel);
                                    return isLicensed;
                                }
                            }
                        }
                    }

                    // Reached when the stored activation succeeded, or when re-activation was
                    // cancelled or failed. The checked model is written to the activation file
                    // either way, and the parameters are built from it. With a null model the
                    // builder's empty catch leaves the dictionary empty.
                    this.SaveOfflineLicenseModel(activationResultModel);

                    if (activationResultModel != null && activationResultModel.Result == ActivationResult.Success)
                    {
                        isLicensed = true;
                    }

                    this.BuildIsProgramLicensedResponse(out licenseParameters, activationResultModel);
                }
            }
            catch (WebException)
            {
                // A network failure is only reported, and the stored files are left untouched.
                MessageBox.Show(Consts.ErrorMessage.NoInternetAccess);
            }
            catch (FileNotFoundException)
            {
                // A missing file during the check removes only the access code file.
                this.RemoveAccessCode();
                MessageBox.Show(Consts.ErrorMessage.CorruptedLicenseFile);
            }
            catch (CryptographicException)
            {
                // A decryption failure treats both local files as corrupt and deletes them.
                this.RemoveAccessCode();
                this.RemoveOfflineLicenseModel();
                MessageBox.Show(Consts.ErrorMessage.CorruptedLicenseFile);
            }
            catch
            {
                // Any other exception returns false after a generic message.
                MessageBox.Show(Consts.ErrorMessage.UnknownException);
            }

            // Still false on every failure path. It is true only after a successful activation.
            return isLicensed;
        }

        /// <summary>
        /// We run this method directly when your program launched. Welcome message window gets displayed.
        /// </summary>
        public void ShowWelcomeMessage()
        {
            try
            {
                bool isApplicationInformationValid = this.ValidateApplicationInformation();
                if (!isApplicationInformationValid)
                {
                    MessageBox.Show(Consts.ErrorMessage.ApplicationValidationFailed);
                    return;
                }

                // Unlike IsProgramLicensed, this asks the server about the application first. That
                // call records ApplicationVersionId and yields the state that decides between the
                // online and offline activation checks below.
                ApplicationState applicationState = this.CheckApplicationOnline();

                if (applicationState == ApplicationState.ApplicationInvalid)
                {
                    MessageBox.Show(Consts.ErrorMessage.ApplicationInvalid);
                    return;
                }

                if (applicationState == ApplicationState.UserNotAuthorized)
                {
                    MessageBox.Show(Consts.ErrorMessage.UserNotAuthorized);
                    // A 401 from the server discards both local files and clears the in-memory
                    // code, so this client stops sending it.
                    this.RemoveAccessCode();
                    this.RemoveOfflineLicenseModel();
                    this.Client.AccessCode = string.Empty;
                    return;
                }

                this.Client.AccessCode = ActivationHelper.ReadAccessCode();
                // Without a stored code there is no activation to check, so no welcome message
                // appears.
                if (string.IsNullOrEmpty(this.Client.AccessCode))
                {
                    return;
                }

                ActivationResultModel activationResultModel = null;
                // NoInternetAccess comes from a -1 status code in CheckApplicationOnline. Only in
                // that case is the local activation result used instead of the server.
                if (applicationState == ApplicationState.NoInternetAccess)
                {
                    activationResultModel = GetActivationOffline.CheckActivationOffline();
                }
                else
                {
                    activationResultModel = this.CheckActivationOnline();
                }

                if (activationResultModel.Result != ActivationResult.Success)
                {
                    MessageBox.Show(ActivationHelper.GetActivationResultMessage(activationResultModel));
                    return;
                }

                // When offline, the stored activation is compared with this program's name and
                // version, because the server could not confirm them.
                if (applicationState == ApplicationState.NoInternetAccess)
                {
                    applicationState = this.CheckApplicationOffline();
                    if (applicationState == ApplicationState.ApplicationIsNotValidWithLocalLicense)
                    {
                        MessageBox.Show(Consts.ErrorMessage.ApplicationIsNotValidWithLocalLicense);
                        return;
                    }
                }

                // The welcome form appears only when the application record has a message and both
                // dimensions are positive. For example, width 400 with height 0 shows nothing.
                if (!string.IsNullOrEmpty(activationResultModel.Application.Message) && activationResultModel.Application.MessageHeight > 0 && activationResultModel.Application.MessageWidth > 0)
                {
                    WelcomeMessageForm form = new WelcomeMessageForm(activationResultModel.Application.Message)
                    {
                        Size = new System.Drawing.Size(activationResultModel.Application.MessageWidth, activationResultModel.Application.MessageHeight)
                    };

                    // Shown modeless, so this method returns while the form stays open.
                    form.Show();
                }
            }
            catch (WebException)
            {
                MessageBox.Show(Consts.ErrorMessage.NoInternetAccess);
            }
            catch (FileNotFoundException)
            {
                this.RemoveAccessCode();
                MessageBox.Show(Consts.ErrorMessage.CorruptedLicenseFile);
            }
            catch (CryptographicException)
            {
                this.RemoveAccessCode();
                this.RemoveOfflineLicenseModel();
                MessageBox.Show(Consts.ErrorMessage.CorruptedLicenseFile);
            }
            catch
            {
                MessageBox.Show(Consts.ErrorMessage.UnknownException);
            }
        }

        /// <summary>
        /// Run this method when your program has an option of showing license details.
        /// </summary>
        /// <param name="licenseChanged">The license changed.</param>
        public void ShowLicenseDialog(out bool licenseChanged)
        {
            // Set first, so every early return and every catch leaves the caller with false.
            licenseChanged = false;
            try
            {
                bool isApplicationInformationValid = this.ValidateApplicationInformation();
                if (!isApplicationInformationValid)
                {
                    MessageBox.Show(Consts.ErrorMessage.ApplicationValidationFailed);
                    return;
                }

                // Follows the same steps as ShowWelcomeMessage up to the point where a form is
                // opened.
                ApplicationState applicationState = this.CheckApplicationOnline();

                if (applicationState == ApplicationState.ApplicationInvalid)
                {
                    MessageBox.Show(Consts.ErrorMessage.ApplicationInvalid);
                    return;
                }

                if (applicationState == ApplicationState.UserNotAuthorized)
                {
                    MessageBox.Show(Consts.ErrorMessage.UserNotAuthorized);
                    this.RemoveAccessCode();
                    this.RemoveOfflineLicenseModel();
                    this.Client.AccessCode = string.Empty;
                    return;
                }

                this.Client.AccessCode = ActivationHelper.ReadAccessCode();
                if (string.IsNullOrEmpty(this.Client.AccessCode))
                {
                    return;
                }

                ActivationResultModel activationResultModel = null;
                if (applicationState == ApplicationState.NoInternetAccess)
                {
                    activationResultModel = GetActivationOffline.CheckActivationOffline();
                }
                else
                {
                    activationResultModel = this.CheckActivationOnline();
                }

                if (activationResultModel.Result != ActivationResult.Success)
                {
                    MessageBox.Show(ActivationHelper.GetActivationResultMessage(activationResultModel));
                    return;
                }

                if (applicationState == ApplicationState.NoInternetAccess)
                {
                    applicationState = this.CheckApplicationOffline();
                    if (applicationState == ApplicationState.ApplicationIsNotValidWithLocalLicense)
                    {
                        MessageBox.Show(Consts.ErrorMessage.ApplicationIsNotValidWithLocalLicense);
                        return;
                    }
                }

                using (ShowLicenseDialogForm showLicenseDialogForm = new ShowLicenseDialogForm(this.Client, activationResultModel))
                {
                    // The dialog result is ignored. The response is read whether the user
                    // confirmed the form or just closed it.
                    if (showLicenseDialogForm.ShowDialog() == DialogResult.OK)
                    {
                    }

                    var licenseActivationResponse = showLicenseDialogForm.LicenseActivationResponse;
                    if (licenseActivationResponse != null)
                    {
                        // Only a successful program-license activation replaces the stored code
                        // and activation file and sets licenseChanged. Any other license type or
                        // result leaves the local files as they are.
                        if (licenseActivationResponse.LicenseType == LicenseType.ProgramLicense)
                        {
                            if (licenseActivationResponse.ActivationResultModel.Result == ActivationResult.Success)
                            {
                                this.SaveAccessCode(licenseActivationResponse.ActivationResultModel.ActivationCode);
                                this.SaveOfflineLicenseModel(licenseActivationResponse.ActivationResultModel);
                                licenseChanged = true;
                            }
                        }
                    }
                }
            }
            catch (WebException)
            {
                MessageBox.Show(Consts.ErrorMessage.NoInternetAccess);
            }
            catch (FileNotFoundException)
            {
                this.RemoveAccessCode();
                MessageBox.Show(Consts.ErrorMessage.CorruptedLicenseFile);
            }
            catch (CryptographicException)
            {
                this.RemoveAccessCode();
                this.RemoveOfflineLicenseModel();
                MessageBox.Show(Consts.ErrorMessage.CorruptedLicenseFile);
            }
            catch
            {
                MessageBox.Show(Consts.ErrorMessage.UnknownException);
            }
        }

        /// <summary>
        /// Validates the application information.
        /// </summary>
        /// <returns>Return true if all good</returns>
        private bool ValidateApplicationInformation()
        {
            string versionNumber = this.VersionNumber;
            string applicationName = this.ApplicationName;

            var result = !string.IsNullOrEmpty(applicationName) && !string.IsNullOrEmpty(versionNumber) && Regex.IsMatch(versionNumber, @"^[1-9]\d{0,2}\.\d{1,2}$");

            return result;
        }

        /// <summary>
        /// Saves the access code.
        /// </summary>
        /// <param name="activationCode">The activation code.</param>
        private void SaveAccessCode(string activationCode)
        {
            // Files go in the directory of the assembly that holds this class, not the working
            // directory.
            string assemblyPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string accessPath = Path.Combine(assemblyPath, Consts.LocalFileName.AccessFile);
            try
            {
                var accessCode = ActivationHelper.EncryptAccessCode(activationCode);
                // The same encrypted bytes go to a file and to a binary value under the current
                // user's registry hive. If the file write throws, the registry write is skipped
                // and one save error is shown.
                File.WriteAllBytes(accessPath, accessCode);
                Registry.SetValue("HKEY_CURRENT_USER\\RalvenixAccessCode", "AccessCode", accessCode);
            }
            catch (Exception)
            {
                MessageBox.Show(Consts.ErrorMessage.CanNotSaveAccessCode);
            }
        }

        /// <summary>
        /// Removes the access code.
        /// </summary>
        private void RemoveAccessCode()
        {
            string assemblyPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string accessPath = Path.Combine(assemblyPath, Consts.LocalFileName.AccessFile);
            try
            {
                // Only the file is deleted, and the registry value written by SaveAccessCode
                // stays. File.Delete does not throw for a missing file, so a repeated removal
                // shows no message.
                File.Delete(accessPath);
            }
            catch (Exception)
            {
                MessageBox.Show(Consts.ErrorMessage.CanNotSaveAccessCode);
            }
        }

        /// <summary>
        /// Saves the offline license model.
        /// </summary>
        /// <param name="model">The model.</param>
        private void SaveOfflineLicenseModel(ActivationResultModel model)
        {
            string assemblyPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string accessPath = Path.Combine(assemblyPath, Consts.LocalFileName.ActivationResultFile);

            try
            {
                // The model is turned into bytes by ActivationHelper, and those bytes overwrite
                // any earlier activation file.
                var activationBytes = ActivationHelper.ActivationResultToFile(model);
                File.WriteAllBytes(accessPath, activationBytes);
            }
            catch (Exception)
            {
                MessageBox.Show(Consts.ErrorMessage.CanNotSaveAccessCode);
            }
        }

        /// <summary>
        /// Removes the offline license model.
        /// </summary>
        private void RemoveOfflineLicenseModel()
        {
            string assemblyPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string accessPath = Path.Combine(assemblyPath, Consts.LocalFileName.ActivationResultFile);
            try
            {
                // A missing file is not an error for File.Delete, so this can run after the file
                // is already gone.
                File.Delete(accessPath);
            }
            catch (Exception)
            {
                MessageBox.Show(Consts.ErrorMessage.CanNotSaveAccessCode);
            }
        }

        /// <summary>
        /// Checks the application online.
        /// </summary>
        /// <returns>Returns the ApplicationState</returns>
        private ApplicationState CheckApplicationOnline()
        {
            // ApplicationInvalid remains the result for any failure code other than 401, unless
            // the code is -1.
            ApplicationState applicationState = ApplicationState.ApplicationInvalid;
            ApplicationRequestModel appRequestModel = new ApplicationRequestModel
            {
                Name = this.ApplicationName,
                Version = this.VersionNumber
            };

            int statusCode = 0;
            // A manual-reset handle lets this synchronous method block until either callback
            // signals it.
            EventWaitHandle handler = new EventWaitHandle(false, EventResetMode.ManualReset);

            this.Client.GetApplication(appRequestModel, (result, response) =>
            {
                // On success the application's version id is kept for later use by
                // ChooseLicenseType.
                applicationState = ApplicationState.ApplicationValid;
                this.ApplicationVersionId = result.ApplicationVersionId;
                handler.Set();
            }, response =>
            {
                statusCode = response.Code;
                if (response.Code == 401)
                {
                    applicationState = ApplicationState.UserNotAuthorized;
                }
                else
                {
                    applicationState = ApplicationState.ApplicationInvalid;
                }

                handler.Set();
            });

            // Waits with no timeout, so the calling thread stays blocked until the client invokes
            // one of the callbacks.
            handler.WaitOne(Timeout.Infinite);

            // Checked after the wait, so -1 overrides the error branch. A 401 alone gives
            // UserNotAuthorized, but a -1 code turns any failure into NoInternetAccess, which
            // sends callers to the offline path.
            if (statusCode == -1)
            {
                applicationState = ApplicationState.NoInternetAccess;
            }

            return applicationState;
        }

        /// <summary>
        /// Checks the application offline.
        /// </summary>
        /// <returns>Returns the ApplicationState</returns>
        private ApplicationState CheckApplicationOffline()
        {
            // Callers act only on ApplicationIsNotValidWithLocalLicense. A missing or matching
            // local activation returns ApplicationInvalid, which they ignore, so they continue.
            ApplicationState applicationState = ApplicationState.ApplicationInvalid;
            var activationResult = GetActivationOffline.CheckActivationOffline();
            if (activationResult != null)
            {
                // A different name or a different version marks the stored activation as belonging
                // to another program. For example, a stored "2.0" fails while "2.1" is running.
                if (this.ApplicationName != activationResult.Application.Name || this.VersionNumber != activationResult.VersionNumber)
                {
                    applicationState = ApplicationState.ApplicationIsNotValidWithLocalLicense;
                }
            }

            return applicationState;
        }

        /// <summary>
        /// Checks the activation online.
        /// </summary>
        /// <returns>Returns ActivationResultModel.</returns>
        private ActivationResultModel CheckActivationOnline()
        {
            EventWaitHandle handler = new EventWaitHandle(false, EventResetMode.ManualReset);
            ActivationResultModel activationResult = null;

            ApplicationRequestModel appRequestModel = new ApplicationRequestModel()
            {
                Name = this.ApplicationName,
                Version = this.VersionNumber
            };

            this.Client.CheckActivation(appRequestModel, (result, response) =>
            {
                // On success the server's model is captured. On error activationResult stays null,
                // which IsProgramLicensed treats as the cue to read the offline result.
                activationResult = result;
                handler.Set();
            }, response =>
            {
                // A 401 means the server rejects the stored activation, so the offline activation
                // file is deleted before ErrorHelper handles the response.
                if (response.Code == 401)
                {
                    this.RemoveOfflineLicenseModel();
                }

                ErrorHelper.HandleErrorResponse(response);
                handler.Set();
            });

            handler.WaitOne(Timeout.Infinite);

            return activationResult;
        }

        /// <summary>
        /// Builds the is program licensed response.
        /// </summary>
        /// <param name="licenseParameters">The license parameters.</param>
        /// <param name="model">The model.</param>
        private void BuildIsProgramLicensedResponse(out Dictionary<string, string> licenseParameters, ActivationResultModel model)
        {
            // Replaces the caller's dictionary instead of adding to it.
            licenseParameters = new Dictionary<string, string>();

            // All values are strings, and booleans and numbers go through ToString. Any exception,
            // such as a null model, a date without a value or a repeated module name, is swallowed
            // by the empty catch and keeps only the entries added before it.
            try
            {
                licenseParameters.Add("IsTrial", model.IsTrial.ToString());
                licenseParameters.Add("ActivationDate", model.ActivationDate.Value.ToString());
                licenseParameters.Add("ExpirationDate", model.ExpirationDate.Value.ToString());
                // True only when Result is LicenseIsBlocked, so a successful activation always
                // reports "False".
                licenseParameters.Add("IsBlocked", (model.Result == ActivationResult.LicenseIsBlocked).ToString());

                // Plan and company entries appear only when those parts are present, so callers
                // cannot rely on their keys existing.
                if (model.ArchiverPlan != null)
                {
                    licenseParameters.Add("SpaceSizeLimit", model.ArchiverPlan.SpaceSizeBytes.ToString());
                    licenseParameters.Add("FrequencyLimit", model.ArchiverPlan.SendingDatabaseFrequencyInSeconds.ToString());
                    licenseParameters.Add("DailyLimit", model.ArchiverPlan.DailyLimitSendingDatabase.ToString());
                    licenseParameters.Add("FilesLimit", model.ArchiverPlan.LimitQuantityFilesOnServer.ToString());
                }

                if (model.Company != null)
                {
                    licenseParameters.Add("CompanyName", model.Company.Name);
                    licenseParameters.Add("StreetWithNumber", model.Company.StreetWithNumber);
                    licenseParameters.Add("ZipCode", model.Company.ZipCode);
                    licenseParameters.Add("City", model.Company.City);
                    licenseParameters.Add("NIP", model.Company.Nip);
                    licenseParameters.Add("PhoneNumber", model.Company.PhoneNumber);
                    licenseParameters.Add("Email", model.Company.Email);
                    licenseParameters.Add("Website", model.Company.Website);
                }

                licenseParameters.Add("EmployeeQuantity", model.EmployeeQuantity.ToString());
                licenseParameters.Add("DatabaseQuantity", model.DatabaseQuantity.ToString());
                // Each module becomes a flag key. Modules "Reports" and "Export" give
                // "Module-Reports" and "Module-Export", both set to "True".
                foreach (string module in model.ModulesNames)
                {
                    licenseParameters.Add("Module-" + module, "True");
                }
            }
            catch
            {
            }
        }
    }
}
