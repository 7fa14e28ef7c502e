/*
 * Tests the license dialogs. Without an access file, LicenseManager's welcome message and license
 * dialog return without any message box. A license number typed into ShowLicenseDialogForm is
 * refused by the StandIn. The offline path writes an encrypted activation request and rejects an
 * activation file it cannot read. Each Client below names its own URL, but Client's constructor
 * prefers CLOUDAPI_URL, which points the calls at the StandIn.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using CloudApiClient.FormsViews;
using CloudApiClient.Helpers;
using Newtonsoft.Json;
using WelleVex.ApiInternal.Activation;
using Xunit;

namespace CloudApiClient.Tests
{
    [Collection("stand-in")]
    public class LicenseDialogTests
    {
        [Fact]
        public void WelcomeMessageAndLicenseDialogReturnQuietlyWithoutAccessCode()
        {
            bool changed;
            using (var driver = new UiDriver(form => form.Close()))
            {
                var manager = new LicenseManager("Kadry", "1.2");
                manager.ShowWelcomeMessage();
                manager.ShowLicenseDialog(out changed);
                // An empty list means no message box appeared while the script closed whatever
                // windows opened.
                Assert.Empty(driver.Messages);
            }
            Assert.False(changed);
        }

        [Fact]
        public void LicenseNumberActivatedInTheDialogIsRefused()
        {
            using (var driver = new UiDriver(form =>
            {
                // A 25-digit number fills the mask and the StandIn refuses it. The message box
                // then carries Consts.ErrorMessage.InvalidLicense, and the response's LicenseType
                // is InvalidLicense.
                UiDriver.Get<MaskedTextBox>(form, "licenseNumberActivationMaskedTextBox").Text = "1234512345123451234512345";
                UiDriver.Click(form, "licenseActivationButton");
                form.Close();
            }))
            using (var dialog = new ShowLicenseDialogForm(new Client("http://licensing.example:8088/api"), new ActivationResultModel { ExpirationDate = DateTime.Today }))
            {
                // The driver script runs inside this dialog's message loop, so the click has been
                // handled by the time ShowDialog returns.
                dialog.ShowDialog();
                Assert.Equal(new[] { Consts.ErrorMessage.InvalidLicense }, driver.Messages);
                Assert.Equal(WelleVex.Enums.LicenseType.InvalidLicense, dialog.LicenseActivationResponse.LicenseType);
            }
        }

        [Fact]
        public void OfflineActivationRequestIsWrittenAndAForeignFileIsRejected()
        {
            // A unique temp folder keeps this run's request file and foreign file apart from any
            // other run.
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(folder);
            string foreign = Path.Combine(folder, "activationResult.dat");
            // The foreign file is plain JSON rather than what
            // ActivationHelper.ActivationResultToFile produces, and reading it is expected to end
            // in IncorrectActivationFile.
            File.WriteAllText(foreign, "{\"Result\":1}");
            Dictionary<string, string> parameters;
            using (var driver = new UiDriver(form =>
            {
                if (form is ChooseLicenseType)
                {
                    // Choosing the demo license leads on to ActivationForm; the request written
                    // there is later expected to have IsTrialMode set.
                    UiDriver.Get<RadioButton>(form, "demoLicenseRadioButton").Checked = true;
                    UiDriver.Click(form, "chooseLicenseTypeButton");
                    form.Close();
                }
                else if (form is ActivationForm)
                {
                    // Each button opens a common dialog, handled by the else branch below: the
                    // folder dialog for writing the request, then the file dialog for reading the
                    // foreign file.
                    UiDriver.Click(form, "generateOfflineActivationFileButton");
                    UiDriver.Click(form, "readActivationFileButton");
                    form.Close();
                }
                else
                {
                    // The folder and file dialogs, answered as a user would.
                    var dialog = UiDriver.Get<CommonDialog>(form, "owner");
                    // The driver sees the dialog's window as a Form; its field named owner yields
                    // the CommonDialog, whose controls are then set and clicked.
                    if (dialog is FolderBrowserDialog)
                    {
                        ((FolderBrowserDialog)dialog).SelectedPath = folder;
                        UiDriver.Click(dialog, "okButton");
                    }
                    else
                    {
                        UiDriver.Get<ComboBox>(dialog, "fileNameComboBox").Text = foreign;
                        UiDriver.Click(dialog, "openSaveButton");
                    }
                }
            }))
            {
                Assert.False(new LicenseManager("Kadry", "1.2.0.0").IsProgramLicensed(out parameters));
                // The messages come in order: the save confirmation from the first button, then
                // the rejection from the second.
                Assert.Equal(new[] { Consts.ActionMessage.ActivationOfflineFileSaved, Consts.ErrorMessage.IncorrectActivationFile }, driver.Messages);
            }

            // The request is decrypted with CipherHelper, the counterpart of the Encrypt call in
            // Client.GenerateActivationFile, and read back as ActivationModel.
            var written = JsonConvert.DeserializeObject<ActivationModel>(CipherHelper.Decrypt(File.ReadAllBytes(Path.Combine(folder, "activationRequest.dat"))));
            Assert.Equal(HardwareIdHelper.Value(), written.HardwareIdentifier);
            Assert.Equal("Kadry", written.ApplicationName);
            Assert.True(written.IsTrialMode);
            // The recursive delete removes the folder with both the request and the foreign file.
            Directory.Delete(folder, true);
        }
    }
}
