/*
 * Exercises the activation path of LicenseManager and the field checks of ChooseLicenseType and
 * ActivationForm. In the first test the StandIn refuses every login and registration. The test
 * then checks that IsProgramLicensed returns false, fills no parameters and leaves no access file
 * behind. The second test opens each form directly and reads, after each click, the ErrorProvider
 * texts the form attaches to its controls. It also reads the form-level message boxes, showing the
 * bad input is caught by the forms' own checks.
 */
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using CloudApiClient.FormsViews;
using Xunit;

namespace CloudApiClient.Tests
{
    [Collection("stand-in")]
    public class LicenseManagerTests
    {
        /// <summary>
        /// TextBoxBase covers both TextBox and MaskedTextBox, so one helper sets either kind of
        /// field.
        /// </summary>
        private static void Set(Form form, string textBox, string text)
        {
            UiDriver.Get<TextBoxBase>(form, textBox).Text = text;
        }

        private static string Error(Form form, string control)
        {
            // GetError returns an empty string for a control without an error, so every read
            // yields text.
            return UiDriver.Get<ErrorProvider>(form, "errorProviderLogin").GetError(UiDriver.Get<Control>(form, control));
        }

        [Fact]
        public void WithoutAccessCodeTheRefusedActivationShowsItsMessageAndSavesNothing()
        {
            Dictionary<string, string> parameters;
            bool licensed;
            using (var driver = new UiDriver(form =>
            {
                if (form is ChooseLicenseType)
                {
                    UiDriver.Get<RadioButton>(form, "demoLicenseRadioButton").Checked = true;
                    UiDriver.Click(form, "chooseLicenseTypeButton");
                    // The demo choice goes to the StandIn, which answers LoginFailed; the form's
                    // ActivationResult is read right after the click.
                    Assert.Equal(WelleVex.Enums.ActivationResult.LoginFailed, ((ChooseLicenseType)form).ActivationResult.Result);
                    form.Close();
                }
                else if (form is ActivationForm)
                {
                    // Login and registration both use well-formed values, so the field checks pass
                    // and both requests reach the StandIn. Each refusal adds one LoginFailed
                    // message box, giving the two expected messages.
                    Set(form, "loginNIPTextBox", "123-456-78-90");
                    Set(form, "loginPasswordTextBox", "secret");
                    UiDriver.Click(form, "loginButton");
                    UiDriver.Get<RadioButton>(form, "registerRadioButton").Checked = true;
                    Set(form, "companyNameTextBox", "Firma");
                    Set(form, "streetWithNumberTextBox", "Polna 1");
                    Set(form, "zipCodeTextBox", "00-950");
                    Set(form, "cityTextbox", "Warszawa");
                    Set(form, "registerNIPTextBox", "123-456-78-90");
                    Set(form, "phoneNumberTextBox", "123456789");
                    Set(form, "emailTextBox", "a@b.pl");
                    Set(form, "registerPasswordTextBox", "secret");
                    Set(form, "confirmPasswordTextbox", "secret");
                    UiDriver.Click(form, "registerButton");
                    form.Close();
                }
            }))
            {
                // IsProgramLicensed shows ChooseLicenseType and ActivationForm on this thread and
                // returns only after they are closed.
                licensed = new LicenseManager("Kadry", "1.2.0.0").IsProgramLicensed(out parameters);
                Assert.Equal(new[] { Consts.ActionMessage.LoginFailed, Consts.ActionMessage.LoginFailed }, driver.Messages);
            }

            Assert.False(licensed);
            Assert.Empty(parameters);
            // This is the same folder ArchiverTests writes the access file into.
            Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(typeof(Client).Assembly.Location), Consts.LocalFileName.AccessFile)));
        }

        [Fact]
        public void FieldChecksStopBadInputBeforeTheServerIsAsked()
        {
            var errors = new List<string>();
            using (var driver = new UiDriver(form =>
            {
                if (form is ChooseLicenseType)
                {
                    // "12345" leaves the license mask incomplete, which gives the first message
                    // box.
                    Set(form, "licenseNumberMaskedTextBox", "12345");
                    UiDriver.Click(form, "chooseLicenseTypeButton");
                    form.Close();
                }
                else if (form is ActivationForm)
                {
                    // Spaces instead of dashes fail the 10-digit NIP check, and the empty password
                    // gets its own error. The click also raises a form-level message box.
                    Set(form, "loginNIPTextBox", "123 456 78 90");
                    UiDriver.Click(form, "loginButton");
                    errors.Add(Error(form, "loginNIPTextBox"));
                    errors.Add(Error(form, "loginPasswordTextBox"));
                    UiDriver.Get<RadioButton>(form, "registerRadioButton").Checked = true;
                    // A zip code without its dash, a NIP without dashes, mismatched passwords and
                    // an empty email give four field errors and the third message box.
                    Set(form, "zipCodeTextBox", "00950");
                    Set(form, "registerNIPTextBox", "1234567890");
                    Set(form, "registerPasswordTextBox", "secret");
                    Set(form, "confirmPasswordTextbox", "other");
                    UiDriver.Click(form, "registerButton");
                    errors.Add(Error(form, "zipCodeTextBox"));
                    errors.Add(Error(form, "registerNIPTextBox"));
                    errors.Add(Error(form, "confirmPasswordTextbox"));
                    errors.Add(Error(form, "emailTextBox"));
                    form.Close();
                }
            }))
            {
                // Both forms are shown modally here; the URL they name is replaced by CLOUDAPI_URL
                // inside Client.
                using (var choose = new ChooseLicenseType(new Client("http://licensing.example:8088/api"), 1, "Kadry", "1.2"))
                {
                    choose.ShowDialog();
                }
                using (var activation = new ActivationForm(new Client("http://licensing.example:8088/api"), 1, "Kadry", "1.2", true))
                {
                    activation.ShowDialog();
                }

                Assert.Equal(new[] { "Popraw numer licencji", "Sprawdź czy podałeś poprawne dane w formularzu", "Sprawdź czy podałeś poprawne dane w formularzu" }, driver.Messages);
            }
            // The errors are read in this order: two from the login section, then four from the
            // registration section.
            Assert.Equal(new[]
            {
                "NIP musi posiadać 10 cyfr", "Musisz podać hasło", "Musisz podać kod pocztowy w formacie xx-xxx",
                "Musisz podać NIP w formacie xxx-xxx-xx-xx lub xxx-xx-xx-xxx", "Powtórzone hasło nie jest takie samo jak hasło.", "Musisz podać adres email"
            }, errors);
        }
    }
}
