/*
 * A Windows Forms login dialog that validates a NIP-style user name and a password, then sends
 * them with a hardware id to a remote API. On success it stores the returned access code,
 * application name and version number in public properties and sets DialogResult.OK, so the caller
 * can read them after the dialog closes. loginButton_Click handles validation and results.
 * LoginByActivation makes the client's callback-based call blocking.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CloudApiClient;
using CloudApiClient.Helpers;
using WelleVex.ApiInternal.Activation;

namespace Archiver
{
    public class LoginForm : Form
    {
        private Label userNameLabel;
        private Label passwordLabel;
        private Button loginButton;
        internal TextBox userNameTextBox;
        internal TextBox passwordTextBox;
        private LinkLabel resetPasswordLinkLabel;
        private ErrorProvider loginArchiverErrorProvider;
        private IContainer components = null;

        public string AccessCode { get; set; }
        public string ApplicationName { get; set; }
        public string VersionNumber { get; set; }

        public LoginForm()
        {
            InitializeComponent();
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.CenterToScreen();
            // Pressing Enter anywhere in the form triggers the login click.
            this.AcceptButton = loginButton;
        }

        private void loginButton_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            // Clearing earlier error markers first means that only the current attempt's problem
            // is shown.
            loginArchiverErrorProvider.SetError(userNameTextBox, "");
            loginArchiverErrorProvider.SetError(passwordTextBox, "");
            var model = new LoginActivationModel()
                {
                    Nip =  userNameTextBox.Text.Replace("-", ""),
                    Password = passwordTextBox.Text,
                    HardwareId = HardwareIdHelper.Value(),
                };
            // Dashes are removed before this check, so "123-456-78-90" becomes 10 characters and
            // passes. Only the length is checked.
            if (model.Nip.Length != 10)
            {
                Cursor.Current = Cursors.Default;
                loginArchiverErrorProvider.SetError(userNameTextBox, "NIP musi posiadać 10 cyfr");
                return;
            }
            if (model.Password.Length == 0)
            {
                Cursor.Current = Cursors.Default;
                loginArchiverErrorProvider.SetError(passwordTextBox, "Hasło nie może być puste");
                return;
            }

            // Blocks the UI thread until one of the client's callbacks runs.
            var cloudResultModel = LoginByActivation(model);
            this.AccessCode = cloudResultModel.ActivationCode;
            this.ApplicationName = cloudResultModel.ApplicationName;
            this.VersionNumber = cloudResultModel.VersionNumber;
            // An error with code -1 sets the code to "-1", which shows the first message. Any
            // other error leaves the code null and Result false, which falls through to the second
            // message. On failure the form stays open for another try.
            if (this.AccessCode != null && this.AccessCode != "-1" && cloudResultModel.Result)
            {
                this.DialogResult = DialogResult.OK;

            }
            else if (this.AccessCode == "-1")
            {
                MessageBox.Show("Brak dostępu do internetu");
            }
            else if(!cloudResultModel.Result)
            {
                MessageBox.Show("Nie znaleziono podanego użytkownika");
            }
            Cursor.Current = Cursors.Default;
        }

        LoginActivationResultModel LoginByActivation(LoginActivationModel model)
        {
            var client = new Client("https://api.example:8088/api") { ApiKey = "YOUR_API_KEY" };

            var resultModel = new LoginActivationResultModel();
            // Starts unsignalled. Each callback sets it, so the wait ends after whichever callback
            // runs first.
            using var handler = new System.Threading.EventWaitHandle(false, System.Threading.EventResetMode.ManualReset);
            client.LoginByActivation(model, (result, response) =>
            {
                resultModel.ActivationCode = result.ActivationCode;
                resultModel.ApplicationName = result.ApplicationName;
                resultModel.VersionNumber = result.VersionNumber;
                resultModel.Result = result.Result;
                handler.Set(); 
            },response =>
            {
                ErrorHelper.HandleErrorResponse(response);
                // The code -1 is passed on as the text "-1" so that the click handler can tell it
                // apart from other errors.
                if (response.Code == -1)
                {
                    resultModel.ActivationCode = "-1";
                }
                handler.Set();
            });
            // A timeout of -1 waits forever, so this returns only after a callback has set the
            // handle.
            handler.WaitOne(-1);

            return resultModel;
        }

        protected override void Dispose(bool disposing)
        {
            // components owns the error provider, so it is disposed here.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new Container();
            this.userNameTextBox = new TextBox();
            this.passwordTextBox = new TextBox();
            this.userNameLabel = new Label();
            this.passwordLabel = new Label();
            this.loginButton = new Button();
            this.resetPasswordLinkLabel = new LinkLabel();
            this.loginArchiverErrorProvider = new ErrorProvider(this.components);
            ((ISupportInitialize)(this.loginArchiverErrorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // userNameTextBox
            // 
            this.userNameTextBox.Location = new Point(61, 112);
            this.userNameTextBox.Name = "userNameTextBox";
            this.userNameTextBox.Size = new Size(211, 20);
            this.userNameTextBox.TabIndex = 0;
            // 
            // passwordTextBox
            // 
            this.passwordTextBox.Location = new Point(61, 169);
            this.passwordTextBox.Name = "passwordTextBox";
            this.passwordTextBox.Size = new Size(211, 20);
            this.passwordTextBox.TabIndex = 1;
            this.passwordTextBox.UseSystemPasswordChar = true;
            // 
            // userNameLabel
            // 
            this.userNameLabel.AutoSize = true;
            this.userNameLabel.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(238)));
            this.userNameLabel.Location = new Point(58, 93);
            this.userNameLabel.Name = "userNameLabel";
            this.userNameLabel.Size = new Size(157, 16);
            this.userNameLabel.TabIndex = 2;
            this.userNameLabel.Text = "Nazwa użytkownika (NIP)";
            // 
            // passwordLabel
            // 
            this.passwordLabel.AutoSize = true;
            this.passwordLabel.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(238)));
            this.passwordLabel.Location = new Point(58, 150);
            this.passwordLabel.Name = "passwordLabel";
            this.passwordLabel.Size = new Size(47, 16);
            this.passwordLabel.TabIndex = 3;
            this.passwordLabel.Text = "Hasło";
            // 
            // loginButton
            // 
            this.loginButton.Location = new Point(127, 205);
            this.loginButton.Name = "loginButton";
            this.loginButton.Size = new Size(75, 23);
            this.loginButton.TabIndex = 4;
            this.loginButton.Text = "Zaloguj się";
            this.loginButton.UseVisualStyleBackColor = true;
            this.loginButton.Click += new EventHandler(this.loginButton_Click);
            // 
            // resetPasswordLinkLabel
            // 
            this.resetPasswordLinkLabel.AutoSize = true;
            this.resetPasswordLinkLabel.Location = new Point(91, 243);
            this.resetPasswordLinkLabel.Name = "resetPasswordLinkLabel";
            this.resetPasswordLinkLabel.Size = new Size(146, 13);
            this.resetPasswordLinkLabel.TabIndex = 5;
            this.resetPasswordLinkLabel.TabStop = true;
            this.resetPasswordLinkLabel.Text = "Przejdź do resetowania hasła";
            // 
            // loginArchiverErrorProvider
            // 
            this.loginArchiverErrorProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink;
            this.loginArchiverErrorProvider.ContainerControl = this;
            // 
            // LoginForm
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(342, 351);
            this.Controls.Add(this.resetPasswordLinkLabel);
            this.Controls.Add(this.loginButton);
            this.Controls.Add(this.passwordLabel);
            this.Controls.Add(this.userNameLabel);
            this.Controls.Add(this.passwordTextBox);
            this.Controls.Add(this.userNameTextBox);
            this.Name = "LoginForm";
            this.RightToLeft = RightToLeft.No;
            this.Text = "Logowanie";
            ((ISupportInitialize)(this.loginArchiverErrorProvider)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
