/*
 * Activates the application on this workstation in one of three ways: logging into an existing
 * customer account with NIP and password, registering a new company, or exchanging activation
 * files offline. The two radio buttons swap which group boxes are visible. Each Validating handler
 * writes its message into the shared errorProviderLogin. The login and register buttons call
 * ValidateChildren, then read those messages back through IsLoginFormCorrect or
 * IsRegisterFormCorrect before building a request model for Client. Every successful path stores
 * an ActivationResultModel and sets DialogResult to OK, which closes the modal form so the caller
 * can read ActivationResult.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using CloudApiClient.Consts;
using CloudApiClient.Helpers;
using WelleVex.ApiInternal.Activation;
using WelleVex.ApiInternal.Company;
using WelleVex.Enums;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;

namespace CloudApiClient.FormsViews
{
    public class ActivationForm : Form
    {
        #region Private fields

        private GroupBox registerGroupBox;
        private TextBox cityTextbox;
        private Button registerButton;
        private TextBox zipCodeTextBox;
        private TextBox registerPasswordTextBox;
        private Label confirmPasswordLabel;
        private Label passwordLabel;
        private TextBox confirmPasswordTextbox;
        private TextBox companyNameTextBox;
        private Label label5;
        private TextBox streetWithNumberTextBox;
        private Label label12;
        private Label label6;
        private TextBox websiteTextBox;
        private Label label7;
        private Label label11;
        private Label label8;
        private TextBox emailTextBox;
        private TextBox registerNIPTextBox;
        private Label label10;
        private Label label9;
        private TextBox phoneNumberTextBox;
        private GroupBox groupBox3;
        private RadioButton registerRadioButton;
        private RadioButton loginRadioButton;
        private GroupBox fileGroupBox;
        private Button generateOfflineActivationFileButton;
        private Button readActivationFileButton;
        private Label label3;
        private LinkLabel activationLinkLabel;
        private GroupBox loginGroupBox;
        private TextBox loginPasswordTextBox;
        private Label loginPasswordLabel;
        private TextBox loginNIPTextBox;
        private Button loginButton;
        private Label loginNIPLabel;
        private ErrorProvider errorProviderLogin;
        /// <summary>
        /// Written by the online success callbacks or by reading an activation file, and exposed
        /// through ActivationResult; it keeps its previous value when a request fails through the
        /// error callback.
        /// </summary>
        private ActivationResultModel _activationResult;
        private Client _client;
        private int _applicationVersionId;
        private string _applicationName;
        private string _versionNumber;
        private string _licenseNumber;
        /// <summary>
        /// When true, the constructor discards any license number passed in, so every request model
        /// carries an empty LicenseNumber.
        /// </summary>
        private bool _isTrial;

        #endregion

        #region Properties

        /// <summary>
        /// Public so the code that opened the dialog can read the outcome after it closes; it may
        /// hold a result whose Result is not Success.
        /// </summary>
        public ActivationResultModel ActivationResult
        {
            get { return _activationResult; }
            set { _activationResult = value; }
        }

        /// <summary>
        /// Performs the three server-side operations used here: activating with an existing
        /// account, activating with a new company, and generating an offline activation file.
        /// </summary>
        private Client Client
        {
            get { return _client; }
            set { _client = value; }
        }

        /// <summary>
        /// This and the next three values come from the constructor and are copied unchanged into
        /// every request model the form builds.
        /// </summary>
        private int ApplicationVersionId
        {
            get { return _applicationVersionId; }
            set { _applicationVersionId = value; }
        }

        private string ApplicationName
        {
            get { return _applicationName; }
            set { _applicationName = value; }
        }

        private string VersionNumber
        {
            get { return _versionNumber; }
            set { _versionNumber = value; }
        }

        private string LicenseNumber
        {
            get { return _licenseNumber; }
            set { _licenseNumber = value; }
        }

        private bool IsTrial
        {
            get { return _isTrial; }
            set { _isTrial = value; }
        }

        #endregion

        #region Initialize form

        /// <summary>
        /// licenseNumber defaults to an empty string, and the constructor ignores it when isTrial
        /// is true, so trial activations never send a license number.
        /// </summary>
        public ActivationForm(Client client, int applicationVersionId, string applicationName, string versionNumber, bool isTrial, string licenseNumber = "")
        {
            Client = client;
            ApplicationVersionId = applicationVersionId;
            ApplicationName = applicationName;
            VersionNumber = versionNumber;
            IsTrial = isTrial;

            if (isTrial)
            {
                LicenseNumber = string.Empty;
            }
            else
            {
                LicenseNumber = licenseNumber;
            }
            
            // InitializeComponent must run before the size and link text are set, because those
            // lines use controls that it creates.
            InitializeComponent();
            // The designer lays the form out 800 wide, with the register box at x=402 and hidden;
            // fixing the border and setting Width to 425 shows only the left column, and the radio
            // handlers move the register box into that column.
            FormBorderStyle = FormBorderStyle.FixedSingle;
            Width = 425;
            CenterToScreen();
            // setting links to download activation file directly from hardcoded cloud site
            activationLinkLabel.Text = @"http://activation-portal.example/Activation/GetActivationFile";
        }

        #endregion

        #region Events

        /// <summary>
        /// Changing the selection raises CheckedChanged on both radio buttons, and both handlers
        /// produce the same layout for the same choice, so the order in which they fire does not
        /// matter.
        /// </summary>
        private void loginRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (loginRadioButton.Checked)
            {
                loginGroupBox.Visible = true;
                fileGroupBox.Visible = true;
                // The login box sits at (13, 112) and the register box is moved to the same point,
                // so the two overlap and only one may be visible at a time.
                fileGroupBox.Location = new Point(13, 254);
                registerGroupBox.Visible = false;
            }
            else
            {
                loginGroupBox.Visible = false;
                registerGroupBox.Location = new Point(13, 112);
                fileGroupBox.Visible = false;
                registerGroupBox.Visible = true;
            }
            // Clearing every error lets the user start again after switching modes; the messages
            // are rebuilt by ValidateChildren when a button is pressed.
            errorProviderLogin.Clear();
        }

        private void registerRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (registerRadioButton.Checked)
            {
                loginGroupBox.Visible = false;
                registerGroupBox.Location = new Point(13, 112);
                fileGroupBox.Visible = false;
                registerGroupBox.Visible = true;
            }
            else
            {
                loginGroupBox.Visible = true;
                fileGroupBox.Visible = true;
                fileGroupBox.Location = new Point(13, 254);
                registerGroupBox.Visible = false;
            }
            errorProviderLogin.Clear();
        }

        /// <summary>
        /// Online login: validates the fields, sends NIP and password together with the machine's
        /// name and hardware identifier, waits for the reply, and closes the dialog with OK only on
        /// a Success result.
        /// </summary>
        private void loginButton_Click(object sender, EventArgs e)
        {
            // The boolean that ValidateChildren returns is ignored; the decision comes from the
            // error messages the Validating handlers leave in the provider, and IsLoginFormCorrect
            // reads only the NIP and password fields.
            ValidateChildren();
            if (!IsLoginFormCorrect())
            {
                MessageBox.Show("Sprawdź czy podałeś poprawne dane w formularzu");
                return;
            }
            
            try
            {
                var activationModel = new ActivationModel
                {
                    LicenseNumber = LicenseNumber,
                    ComputerName =  ActivationHelper.GetComputerName(),
                    IsTrialMode = IsTrial,
                    NIP = loginNIPTextBox.Text,
                    Password = loginPasswordTextBox.Text,
                    HardwareIdentifier = HardwareIdHelper.Value(),
                    ApplicationVersionId = ApplicationVersionId,
                    ApplicationName = ApplicationName,
                    VersionNumber = VersionNumber,
                };

                // ActivateWorkstation reports through one of two callbacks; each callback calls
                // Set, and WaitOne(-1) blocks this thread with no timeout until one of them has
                // run.
                using var handler = new EventWaitHandle(false, EventResetMode.ManualReset);
                Client.ActivateWorkstation(activationModel,
                    (result, response) =>
                        {
                            ActivationResult = result;
                            handler.Set();
                        },
                    (response) =>
                        {
                            ErrorHelper.HandleErrorResponse(response);
                            handler.Set();
                        });
                handler.WaitOne(-1);

                 // On the error callback, ActivationResult is not assigned, so no message appears
                 // here (ErrorHelper has handled the response). A non-success result shows its
                 // message and leaves the form open.
                 if (ActivationResult != null && ActivationResult.Result != WelleVex.Enums.ActivationResult.Success)
                    MessageBox.Show(ActivationHelper.GetActivationResultMessage(ActivationResult));
            }
            catch
            {
                // Any exception, whether from building the model or from the call, ends up here
                // with a generic message.
                MessageBox.Show(ErrorMessage.UnknownException);
            }
            
            // This check sits outside the try, so a Success result stored before an exception
            // still closes the dialog with OK.
            if (ActivationResult != null && ActivationResult.Result == WelleVex.Enums.ActivationResult.Success)
                DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Registration path: same validate, send, wait and close sequence as loginButton_Click,
        /// but the request also carries company, address and contact fields plus both password
        /// entries.
        /// </summary>
        private void registerButton_Click(object sender, EventArgs e)
        {
            ValidateChildren();
            // IsRegisterFormCorrect checks all ten register fields; a failure shows one generic
            // message, and the red icons next to the fields say which ones are wrong.
            if (!IsRegisterFormCorrect())
            {
                MessageBox.Show("Sprawdź czy podałeś poprawne dane w formularzu");
                return;
            }

            try
            {
                var activationModel = new ActivationRequestModel
                {
                    LicenseNumber = LicenseNumber,
                    ApplicationVersionId = ApplicationVersionId,
                    ApplicationName = ApplicationName,
                    VersionNumber = VersionNumber,
                    ComputerName = ActivationHelper.GetComputerName(),
                    IsTrialMode = IsTrial,
                    CompanyName = companyNameTextBox.Text,
                    StreetWithNumber = streetWithNumberTextBox.Text,
                    ZipCode =  zipCodeTextBox.Text,
                    City = cityTextbox.Text,
                    NIP = registerNIPTextBox.Text,
                    PhoneNumber = phoneNumberTextBox.Text,
                    Email = emailTextBox.Text,
                    Website =websiteTextBox.Text,
                    Password = registerPasswordTextBox.Text,
                    ConfirmPassword = confirmPasswordTextbox.Text,
                    HardwareIdentifier = HardwareIdHelper.Value(),
                };

                // Same blocking handshake as the login path: either callback must call Set, or
                // WaitOne(-1) never returns.
                using var handler = new EventWaitHandle(false, EventResetMode.ManualReset);
                Client.ActivateWorkstationWithNewCompany(activationModel,
                    (result, response) =>
                        {
                            ActivationResult = result;
                            handler.Set();
                        },
                    (response) =>
                        {
                            ErrorHelper.HandleErrorResponse(response);
                            handler.Set();
                        });
                handler.WaitOne(-1);

                if (ActivationResult != null && ActivationResult.Result != WelleVex.Enums.ActivationResult.Success)
                    MessageBox.Show(ActivationHelper.GetActivationResultMessage(ActivationResult));
            }
            catch
            {
                MessageBox.Show(ErrorMessage.UnknownException);
            }
            
            if (ActivationResult != null && ActivationResult.Result == WelleVex.Enums.ActivationResult.Success)
                DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Offline step one: builds an ActivationModel without NIP or password and asks Client to
        /// write an activation file into a folder the user picks. Field validation is not involved.
        /// </summary>
        private void generateOfflineActivationFileButton_Click(object sender, EventArgs e)
        {
            try
            {
                var activationModel = new ActivationModel
                {
                    LicenseNumber = LicenseNumber,
                    ComputerName = ActivationHelper.GetComputerName(),
                    ApplicationName = ApplicationName,
                    VersionNumber = VersionNumber,
                    IsTrialMode = IsTrial,
                    HardwareIdentifier = HardwareIdHelper.Value(),
                    ApplicationVersionId = ApplicationVersionId,
                };

                FolderBrowserDialog selectPathDialog = new FolderBrowserDialog();
                string selectPath = string.Empty;
                // Nothing is generated when the folder dialog is cancelled; the saved message
                // appears only after GenerateActivationFile returns without throwing.
                if (selectPathDialog.ShowDialog() == DialogResult.OK)
                {
                    selectPath = selectPathDialog.SelectedPath;

                    var path = selectPath;
                    Client.GenerateActivationFile(activationModel, path);

                    MessageBox.Show(ActionMessage.ActivationOfflineFileSaved);
                }
            }
            catch (WebException)
            {
                MessageBox.Show(ErrorMessage.NoInternetAccess);
            }
            catch
            {
                MessageBox.Show(ErrorMessage.UnknownException);
            }
        }

        /// <summary>
        /// Opens the activation page that the constructor put into the label text. LinkData is used
        /// when set; otherwise the URL is the part of the label text covered by the clicked link,
        /// which for the default single link is the whole text.
        /// </summary>
        private void activationLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            string target;
            if (e.Link.LinkData != null)
                target = e.Link.LinkData.ToString();
            else
                target = activationLinkLabel.Text.Substring(e.Link.Start, e.Link.Length);

            if (!target.Contains("://"))
                target = "http://" + target;
    
            var sInfo = new ProcessStartInfo(target);
            Process.Start(sInfo);
    
            activationLinkLabel.LinkVisited = true;
        }

        /// <summary>
        /// Offline step two: reads the chosen file whole into memory, decrypts it with CipherHelper
        /// to JSON, and deserializes that into ActivationResult.
        /// </summary>
        private void readActivationFileButton_Click(object sender, EventArgs e)
        {
            try
            {
                var openFileDialog = new OpenFileDialog
                {
                    InitialDirectory = @"c:\",
                    FilterIndex = 2,
                    RestoreDirectory = true,
                };

                if (openFileDialog.ShowDialog() == DialogResult.OK)
                {
                    var stream = openFileDialog.OpenFile();

                    // The file is copied in 16 KB chunks; a 40 KB file takes three reads of 16, 16
                    // and 8 KB, and then a fourth read that returns 0 and ends the loop.
                    var buffer = new Byte[16 * 1024];

                    using (stream)
                    using (var output = new MemoryStream())
                    {
                        int bytesRead;
                        while ((bytesRead = stream.Read(buffer, 0, buffer.Length)) > 0)
                        {
                            // Write only number of bytes that could be read
                            output.Write(buffer, 0, bytesRead);
                        }

                        // Read the data from the file
                        string jsonResult = CipherHelper.Decrypt(output.ToArray());

                        // Deserialize activation result
                        ActivationResult = JsonConvert.DeserializeObject<ActivationResultModel>(jsonResult);
                    }

                    // DialogResult becomes OK whenever a file was chosen and decoded without an
                    // exception, even if the result is not Success (after its message) or the JSON
                    // deserialized to null.
                    if (ActivationResult != null && ActivationResult.Result != WelleVex.Enums.ActivationResult.Success)
                        MessageBox.Show(ActivationHelper.GetActivationResultMessage(ActivationResult));

                    DialogResult = DialogResult.OK;
                }
            }
            catch (WebException)
            {
                MessageBox.Show(ErrorMessage.NoInternetAccess);
            }
            catch (CryptographicException)
            {
                MessageBox.Show(ErrorMessage.IncorrectActivationFile);
            }
            catch
            {
                MessageBox.Show(ErrorMessage.UnknownException);
            }
        }

        #region Login validation

        /// <summary>
        /// Like every Validating handler here, this one never sets e.Cancel: focus can always leave
        /// the field, and passing null clears any earlier message for it.
        /// </summary>
        private void loginPasswordTextBox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            if (loginPasswordTextBox.Text.Length == 0)
            {
                error = "Musisz podać hasło";
            }
            errorProviderLogin.SetError((Control)sender, error);
        }

        private void loginNIPTextBox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            // Only hyphens are removed before the length check. "123-456-78-90" becomes
            // "1234567890" and passes with 10 characters, while "123 456 78 90" keeps its spaces,
            // has 13 characters and fails. The characters are not checked to be digits.
            string nip = loginNIPTextBox.Text.Replace("-", "");
            if (nip.Length != 10)
            {
                error = "NIP musi posiadać 10 cyfr";
            }
            errorProviderLogin.SetError((Control)sender, error);
        }

        #endregion

        #region Register validation
        
        /// <summary>
        /// An empty password sets its error and returns without touching the confirmation box.
        /// Otherwise it clears its own error and also updates the confirmation box's error, so
        /// editing the password refreshes the mismatch message.
        /// </summary>
        private void registerPasswordTextBox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            if (registerPasswordTextBox.Text.Length == 0)
            {
                error = "Musisz podać hasło.";
                errorProviderLogin.SetError((Control)sender, error);
                return;
            }

            errorProviderLogin.SetError((Control)sender, error);

            if (registerPasswordTextBox.Text == confirmPasswordTextbox.Text)
            {
                // String.Empty clears the message just as null does; IsRegisterFormCorrect tests
                // with IsNullOrEmpty, so either value counts as no error.
                errorProviderLogin.SetError(confirmPasswordTextbox, String.Empty);
            }
            else
            {
                errorProviderLogin.SetError(confirmPasswordTextbox, "Powtórzone hasło nie jest takie samo jak hasło.");
            }
        }

        /// <summary>
        /// Compares exactly as typed, case-sensitively, so "Abc" and "abc" are a mismatch; two
        /// empty boxes match, leaving the empty case to the password handler.
        /// </summary>
        private void confirmPasswordTextbox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            if (confirmPasswordTextbox.Text != registerPasswordTextBox.Text)
            {
                error = "Powtórzone hasło nie jest takie samo jak hasło.";
            }
            errorProviderLogin.SetError((Control)sender, error);
        }

        private void companyNameTextBox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            if (companyNameTextBox.Text.Length == 0)
            {
                error = "Musisz podać nazwę firmy.";
            }
            errorProviderLogin.SetError((Control)sender, error);
        }

        private void streetWithNumberTextBox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            if (streetWithNumberTextBox.Text.Length == 0)
            {
                error = "Musisz podać nazwę ulicy";
            }
            errorProviderLogin.SetError((Control)sender, error);
        }

        private void zipCodeTextBox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            // The whole text must be two digits, a hyphen and three digits: "00-950" passes, while
            // "00950" and "00-9500" fail. IgnoreCase has no effect on this pattern.
            Match m = Regex.Match(zipCodeTextBox.Text, @"^\d{2}-\d{3}$", RegexOptions.IgnoreCase);
            if (!m.Success)
            {
                error = "Musisz podać kod pocztowy w formacie xx-xxx";
            }

            errorProviderLogin.SetError((Control)sender, error);
        }

        private void cityTextbox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            if (cityTextbox.Text.Length == 0)
            {
                error = "Musisz podać nazwę miasta";
            }
            errorProviderLogin.SetError((Control)sender, error);
        }

        private void registerNIPTextBox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            // Accepts ten digits grouped 3-3-2-2 or 3-2-2-3, each separator being a hyphen or a
            // space, and mixing is allowed: "123-456-78 90" and "123 45 67 890" pass, while
            // "1234567890" fails even though the login NIP check accepts it.
            Match m = Regex.Match(registerNIPTextBox.Text, @"^((\d{3}[- ]\d{3}[- ]\d{2}[- ]\d{2})|(\d{3}[- ]\d{2}[- ]\d{2}[- ]\d{3}))$", RegexOptions.IgnoreCase);
            if (!m.Success)
            {
                error = "Musisz podać NIP w formacie xxx-xxx-xx-xx lub xxx-xx-xx-xxx";
            }
            errorProviderLogin.SetError((Control)sender, error);
        }

        private void phoneNumberTextBox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            if (phoneNumberTextBox.Text.Length == 0)
            {
                error = "Musisz podać numer telefonu";
            }
            errorProviderLogin.SetError((Control)sender, error);
        }

        private void emailTextBox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            if (emailTextBox.Text.Length == 0)
            {
                error = "Musisz podać adres email";
            }
            errorProviderLogin.SetError((Control)sender, error);
        }

        private void websiteTextBox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            // TextBox.Text returns an empty string rather than null, so this branch always runs.
            if (websiteTextBox.Text != null)
            {
                Uri uriResult; 
                bool result = Uri.TryCreate(websiteTextBox.Text, UriKind.RelativeOrAbsolute, out uriResult);
                if (!result)
                {
                    error = "Adres strony internetowej musi być poprawny";
                }
            }

            errorProviderLogin.SetError((Control)sender, error);
        }

        #endregion

        #endregion

        #region Methods

        /// <summary>
        /// GetError returns an empty string for a control with no message, so the concatenation is
        /// empty exactly when both login fields passed; the result is current only if
        /// ValidateChildren ran just before.
        /// </summary>
        private bool IsLoginFormCorrect()
        {
            bool correct = false;
            

            string errors = errorProviderLogin.GetError(loginNIPTextBox);
            errors += errorProviderLogin.GetError(loginPasswordTextBox);

            if (String.IsNullOrEmpty(errors))
            {
                correct = true;
            }

            return correct;
        }

        /// <summary>
        /// Same concatenation test over all ten register fields; one message on any of them,
        /// including the confirmation box set by the password handler, makes the form incorrect.
        /// </summary>
        private bool IsRegisterFormCorrect()
        {
            bool correct = false;

            string errors = errorProviderLogin.GetError(registerPasswordTextBox);
            errors += errorProviderLogin.GetError(confirmPasswordTextbox);
            errors += errorProviderLogin.GetError(companyNameTextBox);
            errors += errorProviderLogin.GetError(streetWithNumberTextBox);
            errors += errorProviderLogin.GetError(zipCodeTextBox);
            errors += errorProviderLogin.GetError(cityTextbox);
            errors += errorProviderLogin.GetError(registerNIPTextBox);
            errors += errorProviderLogin.GetError(phoneNumberTextBox);
            errors += errorProviderLogin.GetError(emailTextBox);
            errors += errorProviderLogin.GetError(websiteTextBox);
            
            if (String.IsNullOrEmpty(errors))
            {
                correct = true;
            }

            return correct;
        }

        #endregion

        #region Windows Forms Designer

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // errorProviderLogin was created with the components container, so disposing that
            // container also disposes the error provider.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            registerGroupBox = new GroupBox();
            cityTextbox = new TextBox();
            registerButton = new Button();
            zipCodeTextBox = new TextBox();
            registerPasswordTextBox = new TextBox();
            confirmPasswordLabel = new Label();
            passwordLabel = new Label();
            confirmPasswordTextbox = new TextBox();
            companyNameTextBox = new TextBox();
            label5 = new Label();
            streetWithNumberTextBox = new TextBox();
            label12 = new Label();
            label6 = new Label();
            websiteTextBox = new TextBox();
            label7 = new Label();
            label11 = new Label();
            label8 = new Label();
            emailTextBox = new TextBox();
            registerNIPTextBox = new TextBox();
            label10 = new Label();
            label9 = new Label();
            phoneNumberTextBox = new TextBox();
            groupBox3 = new GroupBox();
            registerRadioButton = new RadioButton();
            loginRadioButton = new RadioButton();
            fileGroupBox = new GroupBox();
            generateOfflineActivationFileButton = new Button();
            readActivationFileButton = new Button();
            label3 = new Label();
            activationLinkLabel = new LinkLabel();
            loginGroupBox = new GroupBox();
            loginPasswordTextBox = new TextBox();
            loginPasswordLabel = new Label();
            loginNIPTextBox = new TextBox();
            loginButton = new Button();
            loginNIPLabel = new Label();
            errorProviderLogin = new ErrorProvider(components);
            registerGroupBox.SuspendLayout();
            groupBox3.SuspendLayout();
            fileGroupBox.SuspendLayout();
            loginGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(errorProviderLogin)).BeginInit();
            SuspendLayout();
            // 
            // registerGroupBox
            // 
            registerGroupBox.Controls.Add(cityTextbox);
            registerGroupBox.Controls.Add(registerButton);
            registerGroupBox.Controls.Add(zipCodeTextBox);
            registerGroupBox.Controls.Add(registerPasswordTextBox);
            registerGroupBox.Controls.Add(confirmPasswordLabel);
            registerGroupBox.Controls.Add(passwordLabel);
            registerGroupBox.Controls.Add(confirmPasswordTextbox);
            registerGroupBox.Controls.Add(companyNameTextBox);
            registerGroupBox.Controls.Add(label5);
            registerGroupBox.Controls.Add(streetWithNumberTextBox);
            registerGroupBox.Controls.Add(label12);
            registerGroupBox.Controls.Add(label6);
            registerGroupBox.Controls.Add(websiteTextBox);
            registerGroupBox.Controls.Add(label7);
            registerGroupBox.Controls.Add(label11);
            registerGroupBox.Controls.Add(label8);
            registerGroupBox.Controls.Add(emailTextBox);
            registerGroupBox.Controls.Add(registerNIPTextBox);
            registerGroupBox.Controls.Add(label10);
            registerGroupBox.Controls.Add(label9);
            registerGroupBox.Controls.Add(phoneNumberTextBox);
            registerGroupBox.Location = new Point(402, 15);
            registerGroupBox.Name = "registerGroupBox";
            registerGroupBox.Size = new Size(383, 354);
            registerGroupBox.TabIndex = 64;
            registerGroupBox.TabStop = false;
            registerGroupBox.Text = "Rejestracja";
            registerGroupBox.Visible = false;
            // 
            // cityTextbox
            // 
            cityTextbox.Location = new Point(107, 168);
            cityTextbox.Name = "cityTextbox";
            cityTextbox.Size = new Size(242, 20);
            cityTextbox.TabIndex = 45;
            cityTextbox.Validating += cityTextbox_Validating;
            // 
            // registerButton
            // 
            registerButton.Location = new Point(107, 316);
            registerButton.Name = "registerButton";
            registerButton.Size = new Size(242, 23);
            registerButton.TabIndex = 50;
            registerButton.Text = "Zarejestruj";
            registerButton.UseVisualStyleBackColor = true;
            registerButton.Click += registerButton_Click;
            // 
            // zipCodeTextBox
            // 
            zipCodeTextBox.Location = new Point(107, 137);
            zipCodeTextBox.Name = "zipCodeTextBox";
            zipCodeTextBox.Size = new Size(242, 20);
            zipCodeTextBox.TabIndex = 44;
            zipCodeTextBox.Validating += zipCodeTextBox_Validating;
            // 
            // registerPasswordTextBox
            // 
            registerPasswordTextBox.Location = new Point(107, 20);
            registerPasswordTextBox.Name = "registerPasswordTextBox";
            registerPasswordTextBox.Size = new Size(242, 20);
            registerPasswordTextBox.TabIndex = 40;
            registerPasswordTextBox.UseSystemPasswordChar = true;
            registerPasswordTextBox.Validating += registerPasswordTextBox_Validating;
            // 
            // confirmPasswordLabel
            // 
            confirmPasswordLabel.AutoSize = true;
            confirmPasswordLabel.Location = new Point(18, 51);
            confirmPasswordLabel.Name = "confirmPasswordLabel";
            confirmPasswordLabel.Size = new Size(83, 13);
            confirmPasswordLabel.TabIndex = 60;
            confirmPasswordLabel.Text = "Potwierdź hasło";
            // 
            // passwordLabel
            // 
            passwordLabel.AutoSize = true;
            passwordLabel.Location = new Point(65, 23);
            passwordLabel.Name = "passwordLabel";
            passwordLabel.Size = new Size(36, 13);
            passwordLabel.TabIndex = 41;
            passwordLabel.Text = "Hasło";
            // 
            // confirmPasswordTextbox
            // 
            confirmPasswordTextbox.Location = new Point(107, 48);
            confirmPasswordTextbox.Name = "confirmPasswordTextbox";
            confirmPasswordTextbox.Size = new Size(242, 20);
            confirmPasswordTextbox.TabIndex = 41;
            confirmPasswordTextbox.UseSystemPasswordChar = true;
            confirmPasswordTextbox.Validating += confirmPasswordTextbox_Validating;
            // 
            // companyNameTextBox
            // 
            companyNameTextBox.Location = new Point(107, 79);
            companyNameTextBox.Name = "companyNameTextBox";
            companyNameTextBox.Size = new Size(242, 20);
            companyNameTextBox.TabIndex = 42;
            companyNameTextBox.Validating += companyNameTextBox_Validating;
            // 
            // label5
            // 
            label5.AutoSize = true;
            label5.Location = new Point(37, 82);
            label5.Name = "label5";
            label5.Size = new Size(64, 13);
            label5.TabIndex = 43;
            label5.Text = "Nazwa firmy";
            // 
            // streetWithNumberTextBox
            // 
            streetWithNumberTextBox.Location = new Point(107, 107);
            streetWithNumberTextBox.Name = "streetWithNumberTextBox";
            streetWithNumberTextBox.Size = new Size(242, 20);
            streetWithNumberTextBox.TabIndex = 43;
            streetWithNumberTextBox.Validating += streetWithNumberTextBox_Validating;
            // 
            // label12
            // 
            label12.AutoSize = true;
            label12.Location = new Point(5, 289);
            label12.Name = "label12";
            label12.Size = new Size(96, 13);
            label12.TabIndex = 56;
            label12.Text = "Strona internetowa";
            // 
            // label6
            // 
            label6.AutoSize = true;
            label6.Location = new Point(33, 110);
            label6.Name = "label6";
            label6.Size = new Size(68, 13);
            label6.TabIndex = 45;
            label6.Text = "Ulica i numer";
            // 
            // websiteTextBox
            // 
            websiteTextBox.Location = new Point(107, 286);
            websiteTextBox.Name = "websiteTextBox";
            websiteTextBox.Size = new Size(242, 20);
            websiteTextBox.TabIndex = 49;
            websiteTextBox.Validating += websiteTextBox_Validating;
            // 
            // label7
            // 
            label7.AutoSize = true;
            label7.Location = new Point(27, 140);
            label7.Name = "label7";
            label7.Size = new Size(74, 13);
            label7.TabIndex = 46;
            label7.Text = "Kod pocztowy";
            // 
            // label11
            // 
            label11.AutoSize = true;
            label11.Location = new Point(69, 262);
            label11.Name = "label11";
            label11.Size = new Size(32, 13);
            label11.TabIndex = 54;
            label11.Text = "Email";
            // 
            // label8
            // 
            label8.AutoSize = true;
            label8.Location = new Point(63, 171);
            label8.Name = "label8";
            label8.Size = new Size(38, 13);
            label8.TabIndex = 48;
            label8.Text = "Miasto";
            // 
            // emailTextBox
            // 
            emailTextBox.Location = new Point(107, 259);
            emailTextBox.Name = "emailTextBox";
            emailTextBox.Size = new Size(242, 20);
            emailTextBox.TabIndex = 48;
            emailTextBox.Validating += emailTextBox_Validating;
            // 
            // registerNIPTextBox
            // 
            registerNIPTextBox.Location = new Point(107, 199);
            registerNIPTextBox.Name = "registerNIPTextBox";
            registerNIPTextBox.Size = new Size(242, 20);
            registerNIPTextBox.TabIndex = 46;
            registerNIPTextBox.Validating += registerNIPTextBox_Validating;
            // 
            // label10
            // 
            label10.AutoSize = true;
            label10.Location = new Point(22, 231);
            label10.Name = "label10";
            label10.Size = new Size(79, 13);
            label10.TabIndex = 52;
            label10.Text = "Numer telefonu";
            // 
            // label9
            // 
            label9.AutoSize = true;
            label9.Location = new Point(76, 202);
            label9.Name = "label9";
            label9.Size = new Size(25, 13);
            label9.TabIndex = 50;
            label9.Text = "NIP";
            // 
            // phoneNumberTextBox
            // 
            phoneNumberTextBox.Location = new Point(107, 228);
            phoneNumberTextBox.Name = "phoneNumberTextBox";
            phoneNumberTextBox.Size = new Size(242, 20);
            phoneNumberTextBox.TabIndex = 47;
            phoneNumberTextBox.Validating += phoneNumberTextBox_Validating;
            // 
            // groupBox3
            // 
            groupBox3.Controls.Add(registerRadioButton);
            groupBox3.Controls.Add(loginRadioButton);
            groupBox3.Location = new Point(13, 15);
            groupBox3.Name = "groupBox3";
            groupBox3.Size = new Size(383, 91);
            groupBox3.TabIndex = 44;
            groupBox3.TabStop = false;
            groupBox3.Text = "Wybierz metodę aktywacji";
            // 
            // registerRadioButton
            // 
            registerRadioButton.AutoSize = true;
            registerRadioButton.Location = new Point(23, 53);
            registerRadioButton.Name = "registerRadioButton";
            registerRadioButton.Size = new Size(250, 17);
            registerRadioButton.TabIndex = 1;
            registerRadioButton.Text = "Nie mam utworzonego konta klienta - zarejestruj";
            registerRadioButton.UseVisualStyleBackColor = true;
            registerRadioButton.CheckedChanged += registerRadioButton_CheckedChanged;
            // 
            // loginRadioButton
            // 
            loginRadioButton.AutoSize = true;
            loginRadioButton.Checked = true;
            loginRadioButton.Location = new Point(23, 30);
            loginRadioButton.Name = "loginRadioButton";
            loginRadioButton.Size = new Size(222, 17);
            loginRadioButton.TabIndex = 0;
            loginRadioButton.TabStop = true;
            loginRadioButton.Text = "Mam już utworzone konto klienta - zaloguj";
            loginRadioButton.UseVisualStyleBackColor = true;
            loginRadioButton.CheckedChanged += loginRadioButton_CheckedChanged;
            // 
            // fileGroupBox
            // 
            fileGroupBox.Controls.Add(generateOfflineActivationFileButton);
            fileGroupBox.Controls.Add(readActivationFileButton);
            fileGroupBox.Controls.Add(label3);
            fileGroupBox.Controls.Add(activationLinkLabel);
            fileGroupBox.Location = new Point(13, 256);
            fileGroupBox.Name = "fileGroupBox";
            fileGroupBox.Size = new Size(383, 161);
            fileGroupBox.TabIndex = 70;
            fileGroupBox.TabStop = false;
            fileGroupBox.Text = "Aktywacja za pomocą pliku";
            // 
            // generateOfflineActivationFileButton
            // 
            generateOfflineActivationFileButton.Location = new Point(9, 29);
            generateOfflineActivationFileButton.Name = "generateOfflineActivationFileButton";
            generateOfflineActivationFileButton.Size = new Size(303, 23);
            generateOfflineActivationFileButton.TabIndex = 5;
            generateOfflineActivationFileButton.Text = "Generuj plik do aktywacji bez połączenia z internetem";
            generateOfflineActivationFileButton.UseVisualStyleBackColor = true;
            generateOfflineActivationFileButton.Click += generateOfflineActivationFileButton_Click;
            // 
            // readActivationFileButton
            // 
            readActivationFileButton.Location = new Point(9, 125);
            readActivationFileButton.Name = "readActivationFileButton";
            readActivationFileButton.Size = new Size(189, 23);
            readActivationFileButton.TabIndex = 4;
            readActivationFileButton.Text = "Wczytaj plik z aktywacją";
            readActivationFileButton.UseVisualStyleBackColor = true;
            readActivationFileButton.Click += readActivationFileButton_Click;
            // 
            // label3
            // 
            label3.AutoSize = true;
            label3.Location = new Point(6, 65);
            label3.Name = "label3";
            label3.Size = new Size(371, 13);
            label3.TabIndex = 3;
            label3.Text = "Należy przejść do poniższego linku, aby wykonać aktywację za pomocą pliku";
            // 
            // activationLinkLabel
            // 
            activationLinkLabel.AutoSize = true;
            activationLinkLabel.Location = new Point(6, 100);
            activationLinkLabel.Name = "activationLinkLabel";
            activationLinkLabel.Size = new Size(104, 13);
            activationLinkLabel.TabIndex = 2;
            activationLinkLabel.TabStop = true;
            activationLinkLabel.Text = "http://www.vendor-site.example/";
            activationLinkLabel.LinkClicked += activationLinkLabel_LinkClicked;
            // 
            // loginGroupBox
            // 
            loginGroupBox.Controls.Add(loginPasswordTextBox);
            loginGroupBox.Controls.Add(loginPasswordLabel);
            loginGroupBox.Controls.Add(loginNIPTextBox);
            loginGroupBox.Controls.Add(loginButton);
            loginGroupBox.Controls.Add(loginNIPLabel);
            loginGroupBox.Location = new Point(13, 112);
            loginGroupBox.Name = "loginGroupBox";
            loginGroupBox.Size = new Size(383, 127);
            loginGroupBox.TabIndex = 69;
            loginGroupBox.TabStop = false;
            loginGroupBox.Text = "Logowanie";
            // 
            // loginPasswordTextBox
            // 
            loginPasswordTextBox.Location = new Point(70, 62);
            loginPasswordTextBox.Name = "loginPasswordTextBox";
            loginPasswordTextBox.Size = new Size(242, 20);
            loginPasswordTextBox.TabIndex = 38;
            loginPasswordTextBox.UseSystemPasswordChar = true;
            loginPasswordTextBox.Validating += loginPasswordTextBox_Validating;
            // 
            // loginPasswordLabel
            // 
            loginPasswordLabel.AutoSize = true;
            loginPasswordLabel.Location = new Point(28, 65);
            loginPasswordLabel.Name = "loginPasswordLabel";
            loginPasswordLabel.Size = new Size(36, 13);
            loginPasswordLabel.TabIndex = 36;
            loginPasswordLabel.Text = "Hasło";
            // 
            // loginNIPTextBox
            // 
            loginNIPTextBox.Location = new Point(69, 36);
            loginNIPTextBox.Name = "loginNIPTextBox";
            loginNIPTextBox.Size = new Size(242, 20);
            loginNIPTextBox.TabIndex = 37;
            loginNIPTextBox.Validating += loginNIPTextBox_Validating;
            // 
            // loginButton
            // 
            loginButton.Location = new Point(70, 88);
            loginButton.Name = "loginButton";
            loginButton.Size = new Size(242, 23);
            loginButton.TabIndex = 39;
            loginButton.Text = "Zaloguj";
            loginButton.UseVisualStyleBackColor = true;
            loginButton.Click += loginButton_Click;
            // 
            // loginNIPLabel
            // 
            loginNIPLabel.AutoSize = true;
            loginNIPLabel.Location = new Point(38, 39);
            loginNIPLabel.Name = "loginNIPLabel";
            loginNIPLabel.Size = new Size(25, 13);
            loginNIPLabel.TabIndex = 38;
            loginNIPLabel.Text = "NIP";
            // 
            // errorProviderLogin
            // 
            errorProviderLogin.BlinkStyle = ErrorBlinkStyle.NeverBlink;
            errorProviderLogin.ContainerControl = this;
            // 
            // ActivationForm
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(800, 549);
            Controls.Add(loginGroupBox);
            Controls.Add(fileGroupBox);
            Controls.Add(registerGroupBox);
            Controls.Add(groupBox3);
            Name = "ActivationForm";
            Text = "Aktywacja";
            registerGroupBox.ResumeLayout(false);
            registerGroupBox.PerformLayout();
            groupBox3.ResumeLayout(false);
            groupBox3.PerformLayout();
            fileGroupBox.ResumeLayout(false);
            fileGroupBox.PerformLayout();
            loginGroupBox.ResumeLayout(false);
            loginGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(errorProviderLogin)).EndInit();
            ResumeLayout(false);
        }

        #endregion
    }
}
