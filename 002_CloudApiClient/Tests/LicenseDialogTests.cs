using System;
using System.IO;
using System.Security.Cryptography;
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
                Assert.Empty(driver.Messages);
            }
            Assert.False(changed);
        }

        [Fact]
        public void LicenseNumberActivatedInTheDialogIsRefused()
        {
            using (var driver = new UiDriver(form =>
            {
                UiDriver.Get<MaskedTextBox>(form, "licenseNumberActivationMaskedTextBox").Text = "1234512345123451234512345";
                UiDriver.Click(form, "licenseActivationButton");
                form.Close();
            }))
            using (var dialog = new ShowLicenseDialogForm(new Client("http://licensing.example:8088/api"), new ActivationResultModel { ExpirationDate = DateTime.Today }))
            {
                dialog.ShowDialog();
                Assert.Equal(new[] { Consts.ErrorMessage.InvalidLicense }, driver.Messages);
                Assert.Equal(WelleVex.Enums.LicenseType.InvalidLicense, dialog.LicenseActivationResponse.LicenseType);
            }
        }

        [Fact]
        public void OfflineActivationFileIsWrittenAndAForeignFileIsRejected()
        {
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(folder);
            var model = new ActivationModel { ApplicationName = "Kadry", VersionNumber = "1.2", HardwareIdentifier = HardwareIdHelper.Value() };

            new Client("http://licensing.example:8088/api").GenerateActivationFile(model, folder);

            var written = JsonConvert.DeserializeObject<ActivationModel>(CipherHelper.Decrypt(File.ReadAllBytes(Path.Combine(folder, "activationRequest.dat"))));
            Assert.Equal(model.HardwareIdentifier, written.HardwareIdentifier);
            Assert.Throws<CryptographicException>(() => CipherHelper.Decrypt(System.Text.Encoding.UTF8.GetBytes("{\"Result\":1}")));
            Assert.Throws<CryptographicException>(() => CipherHelper.Decrypt(new byte[32]));
            Directory.Delete(folder, true);
        }
    }
}
