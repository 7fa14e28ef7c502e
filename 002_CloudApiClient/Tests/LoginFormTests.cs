/*
 * Tests LoginForm: the Login helper shows it modally and lets a UiDriver script type the NIP and
 * password and click login. It then reads the texts loginArchiverErrorProvider set on both text
 * boxes. It returns any message-box texts together with the dialog result.
 */
using System.Windows.Forms;
using Archiver;
using Xunit;

namespace CloudApiClient.Tests
{
    [Collection("stand-in")]
    public class LoginFormTests
    {
        private static string[] Login(string nip, string password, out string nipError, out string passwordError, out DialogResult result)
        {
            // Out parameters cannot be used inside a lambda, so the script writes these locals,
            // which are copied out after ShowDialog returns.
            string nipText = null, passwordText = null;
            using (var form = new LoginForm())
            using (var driver = new UiDriver(f =>
            {
                UiDriver.Get<TextBox>(f, "userNameTextBox").Text = nip;
                UiDriver.Get<TextBox>(f, "passwordTextBox").Text = password;
                UiDriver.Click(f, "loginButton");
                var errors = UiDriver.Get<ErrorProvider>(f, "loginArchiverErrorProvider");
                nipText = errors.GetError(UiDriver.Get<TextBox>(f, "userNameTextBox"));
                passwordText = errors.GetError(UiDriver.Get<TextBox>(f, "passwordTextBox"));
                // The form may have closed itself after the click, so it is closed only if it is
                // still visible.
                if (f.Visible) f.Close();
            }))
            {
                result = form.ShowDialog();
                nipError = nipText;
                passwordError = passwordText;
                return driver.Messages.ToArray();
            }
        }

        [Fact]
        public void WellFormedLoginIsRefusedByTheServer()
        {
            string nipError, passwordError;
            DialogResult result;
            var messages = Login("123-456-78-90", "secret", out nipError, out passwordError, out result);

            Assert.Equal(new[] { "Nie znaleziono podanego użytkownika" }, messages);
            // A refused login must not end the dialog with OK.
            Assert.NotEqual(DialogResult.OK, result);
        }

        [Fact]
        public void ShortNipAndEmptyPasswordAreFieldErrors()
        {
            string nipError, passwordError;
            DialogResult result;

            // Neither call raises a message box: the first shows the short-NIP error, the second
            // the empty-password error.
            Assert.Empty(Login("123-456", "secret", out nipError, out passwordError, out result));
            Assert.Equal("NIP musi posiadać 10 cyfr", nipError);

            Assert.Empty(Login("1234567890", "", out nipError, out passwordError, out result));
            Assert.Equal("Hasło nie może być puste", passwordError);
        }
    }
}
