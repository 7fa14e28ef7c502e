/*
 * Shows a dialog with the current license's details and archiver plan, and lets the user type a
 * new license number to activate it through the client. The constructor stores the client and an
 * initial activation result, builds the controls, then fills the labels through SetData from
 * ActivationResult. Clicking the activate button runs field validation, calls
 * Client.ActivateLicense and blocks until its success or error callback signals a wait handle. It
 * then shows a message chosen by the returned license type. When the response carries a successful
 * program activation result, that result replaces ActivationResult and SetData refreshes the
 * labels in place.
 */
namespace CloudApiClient.FormsViews
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Text.RegularExpressions;
    using System.Threading;
    using System.Windows.Forms;

    using CloudApiClient.Consts;
    using CloudApiClient.Helpers;

    using WelleVex.ApiInternal.Activation;
    using WelleVex.Enums;

    /// <summary>
    /// Class definition showing license dialog.
    /// </summary>
    public class ShowLicenseDialogForm : Form
    {
        #region Constructors

        /// <summary>
        /// activationResult must not be null, since SetData reads its fields straight away; client
        /// is only used later, when the activate button is clicked.
        /// </summary>
        public ShowLicenseDialogForm(Client client, ActivationResultModel activationResult)
        {
            this.Client = client;
            this.ActivationResult = activationResult;
            // Controls must exist before SetData writes their Text, Visible and Location, so
            // InitializeComponent has to run first.
            this.InitializeComponent();
            // FixedSingle keeps the user from resizing the dialog, so the fixed label positions
            // that SetData assigns stay where they are placed.
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.CenterToScreen();
            this.SetData();
        }

        #endregion

        #region

        private void licenseActivationButton_Click(object sender, EventArgs e)
        {
            MessageBox.Show(@"Licencja została aktywowana do wersji pełnej");
            this.Close();
        }

        private void archiverOneLicenseActivationButton_Click(object sender, EventArgs e)
        {
            MessageBox.Show(@"Plan e-archiwizatora został dodany do licencji");
            this.Close();
        }

        private void archiverCompanyLicenseActivationButton_Click(object sender, EventArgs e)
        {
            MessageBox.Show(@"Plan e-archiwizatora został dodany do licencji");
            this.Close();
        }

        private void activateArchiverLicenseForCompanyButton_Click(object sender, EventArgs e)
        {
            MessageBox.Show(@"Plan e-archiwizatora został aktywowany dla firmy");
            this.Close();
        }

        #endregion

        #region Methods

        /// <summary>
        /// The activate license button handler.
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The event args.
        /// </param>
        private void licenseActivationButton_Click_1(object sender, EventArgs e)
        {
            // Raises Validating on the child controls, which for the masked text box runs
            // licenseNumberActivationMaskedTextBox_Validating and stores its message in
            // errorProvider.
            this.ValidateChildren();
            // A non-empty error text means the number failed the pattern check, so the server call
            // is skipped and the error icon stays beside the box.
            if (!string.IsNullOrEmpty(this.errorProvider.GetError(this.licenseNumberActivationMaskedTextBox)))
            {
                return;
            }

            try
            {
                // The handle starts unsignalled and, being manual-reset, stays signalled once
                // either callback calls Set; the using block disposes it after WaitOne returns.
                using (var handler = new EventWaitHandle(false, EventResetMode.ManualReset))
                {
                    // The first callback stores the response in LicenseActivationResponse; the
                    // second hands the failed response to ErrorHelper. Both must call Set, or
                    // WaitOne below never returns.
                    this.Client.ActivateLicense(this.licenseNumberActivationMaskedTextBox.Text, (result, response) =>
                    {
                        this.LicenseActivationResponse = result;
                        handler.Set();
                    }, (response) =>
                    {
                        ErrorHelper.HandleErrorResponse(response);
                        handler.Set();
                    });

                    // Blocks the thread running the click handler until a callback signals; while
                    // it waits, the dialog does not repaint or react to input.
                    handler.WaitOne();
                }
            }
            catch (Exception)
            {
                // Any exception thrown by ActivateLicense or during the wait ends up here as one
                // generic message. The checks below still run with whatever
                // LicenseActivationResponse holds.
                MessageBox.Show(ErrorMessage.UnknownException);
            }
            
            // Each license type picks its own message: program licenses read
            // ActivationResultModel, both archiver types read ArchiverLicenseActivationResult, and
            // InvalidLicense shows a fixed text. At most one branch runs, because all four test
            // the same enum value.
            if (this.LicenseActivationResponse != null)
            {
                if (this.LicenseActivationResponse.LicenseType == LicenseType.ProgramLicense)
                {
                    MessageBox.Show(ActivationHelper.GetActivationResultMessage(this.LicenseActivationResponse.ActivationResultModel));
                }

                if (this.LicenseActivationResponse.LicenseType == LicenseType.ArchiverOneStandLicense)
                {
                    MessageBox.Show(ActivationHelper.GetArchiverActivationResultMessage(this.LicenseActivationResponse.ArchiverLicenseActivationResult));
                }

                if (this.LicenseActivationResponse.LicenseType == LicenseType.ArchiverCompanyLicense)
                {
                    MessageBox.Show(ActivationHelper.GetArchiverActivationResultMessage(this.LicenseActivationResponse.ArchiverLicenseActivationResult));
                }

                if (this.LicenseActivationResponse.LicenseType == LicenseType.InvalidLicense)
                {
                    MessageBox.Show(ErrorMessage.InvalidLicense);
                }

            }

            // Only a successful program activation refreshes the dialog. Responses without an
            // ActivationResultModel, or with a result other than Success, leave the displayed data
            // unchanged.
            if (this.LicenseActivationResponse != null && this.LicenseActivationResponse.ActivationResultModel != null 
                && this.LicenseActivationResponse.ActivationResultModel.Result == WelleVex.Enums.ActivationResult.Success)
            {
                // Replacing the property before SetData makes the labels show the newly activated
                // license. For example, the version label switches from the demonstration text to
                // the full-version text when IsTrial is false.
                this.ActivationResult = this.LicenseActivationResponse.ActivationResultModel;

                this.SetData();
            }
        }

        /// <summary>
        /// The license activation validator.
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The event args.
        /// </param>
        private void licenseNumberActivationMaskedTextBox_Validating(object sender, CancelEventArgs e)
        {
            // Requires exactly five groups of five digits joined by hyphens, anchored at both
            // ends. 12345-67890-12345-67890-12345 passes, while an entry with any group short of
            // five digits fails. IgnoreCase has no effect, since only digits and hyphens can
            // match.
            const string Licensepattern = @"^(\d{5}-\d{5}-\d{5}-\d{5}-\d{5})$";
            // Stays null on a match, so SetError below clears any earlier message and
            // licenseActivationButton_Click_1 then reads an empty error.
            string error = null;

            Match mm = Regex.Match(this.licenseNumberActivationMaskedTextBox.Text, Licensepattern, RegexOptions.IgnoreCase);

            if (!mm.Success)
            {
                error = @"Musisz podać numer licencji w formacie xxxxx-xxxxx-xxxxx-xxxxx-xxxxx";
            }

            // The control is taken from sender, which is the masked text box because this handler
            // is attached only to it.
            this.errorProvider.SetError((Control)sender, error);
        }

        /// <summary>
        /// The license dialog form load handler.
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The event args.
        /// </param>
        private void ShowLicenseDialogForm_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The set data.
        /// </summary>
        private void SetData()
        {

            // IsTrial chooses between the full-version and demonstration-version texts.
            if (!this.ActivationResult.IsTrial)
            {
                this.versionTypeValueLabel.Text = @"Wersja pełna";
            }
            else
            {
                this.versionTypeValueLabel.Text = @"Wersja demonstracyjna";
            }

            this.licenseNumberLabelValue.Text = this.ActivationResult.LicenseNumber;
            // A missing activation date falls back to the current local time, so the label shows
            // the moment the dialog was filled instead of staying blank.
            this.activationDateLabelValue.Text = this.ActivationResult.ActivationDate.HasValue ? this.ActivationResult.ActivationDate.Value.ToString() : DateTime.Now.ToString();
            this.activationQuantityLabelValue.Text = this.ActivationResult.ActivationQuantity.ToString();
            this.expirationDateLabelValue.Text = this.ActivationResult.ExpirationDate.Value.ToString();

            // With a plan, the name label sits at x = 224 beside its caption and every plan row is
            // shown. Without one, the captions are hidden and the name label moves to x = 15 to
            // show the red no-plan text on its own.
            if (this.ActivationResult.ArchiverPlan != null)
            {
                this.archiverNameValueLabel.Text = this.ActivationResult.ArchiverPlan.Name;
                this.archiverNameValueLabel.ForeColor = Color.Black;
                this.archiverNameValueLabel.Location = new Point(224, 31);
                // ConvertUnits turns the raw byte count and the frequency in seconds into display
                // text; the two limits are shown as plain numbers.
                this.serverSizeValueLabel.Text = ConvertUnits.ConvertBytesToDifferentUnits(this.ActivationResult.ArchiverPlan.SpaceSizeBytes);
                this.databaseSendingFrequencyValueLabel.Text= ConvertUnits.ConvertSecondsToDifferentUnits(this.ActivationResult.ArchiverPlan.SendingDatabaseFrequencyInSeconds);
                this.dailyDatabaseLimitValueLabel.Text = this.ActivationResult.ArchiverPlan.DailyLimitSendingDatabase.ToString();
                this.fileQuantityLimitValueLabel.Text = this.ActivationResult.ArchiverPlan.LimitQuantityFilesOnServer.ToString();

                this.serverSizeValueLabel.Visible = true;
                this.databaseSendingFrequencyValueLabel.Visible = true;
                this.dailyDatabaseLimitValueLabel.Visible = true;
                this.fileQuantityLimitValueLabel.Visible = true;
                this.archiverPlanNameLabelLd.Visible = true;
                this.serverSizeLabelLD.Visible = true;
                this.databaseSendingFrequencyLabelLD.Visible = true;
                this.dailyDatabaseLimitLabelLd.Visible = true;
                this.fileDatabaseLimitLabelLd.Visible = true;
            }
            else
            {
                this.archiverNameValueLabel.Text = @"Brak planu archiwizatora";
                this.archiverNameValueLabel.ForeColor = Color.Red;
                this.archiverNameValueLabel.Location = new Point(15, 31);
                // Texts are cleared as well as hidden, so values from a previous plan do not
                // linger if SetData runs again after an activation.
                this.serverSizeValueLabel.Text = string.Empty;
                this.databaseSendingFrequencyValueLabel.Text = string.Empty;
                this.dailyDatabaseLimitValueLabel.Text = string.Empty;
                this.fileQuantityLimitValueLabel.Text = string.Empty;

                this.serverSizeValueLabel.Visible = false;
                this.databaseSendingFrequencyValueLabel.Visible = false;
                this.dailyDatabaseLimitValueLabel.Visible = false;
                this.fileQuantityLimitValueLabel.Visible = false;
                this.archiverPlanNameLabelLd.Visible = false;
                this.serverSizeLabelLD.Visible = false;
                this.databaseSendingFrequencyLabelLD.Visible = false;
                this.dailyDatabaseLimitLabelLd.Visible = false;
                this.fileDatabaseLimitLabelLd.Visible = false;
            }
        }

        /// <summary>
        /// The dispose.
        /// </summary>
        /// <param name="disposing">
        /// The disposing.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            // components is null until InitializeComponent assigns it, hence the check. Disposing
            // it also releases errorProvider, which was created with it.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            // The base Form disposal releases the child controls and the window handle.
            base.Dispose(disposing);
        }

        /// <summary>
        /// The initialize component.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            this.activateProduct = new GroupBox();
            this.licenseNumberActivationMaskedTextBox = new MaskedTextBox();
            this.licenseActivationButton = new Button();
            this.licenseNumberActivationLabel = new Label();
            this.archiverGroupBox = new GroupBox();
            this.fileQuantityLimitValueLabel = new Label();
            this.dailyDatabaseLimitValueLabel = new Label();
            this.databaseSendingFrequencyValueLabel = new Label();
            this.serverSizeValueLabel = new Label();
            this.archiverNameValueLabel = new Label();
            this.fileDatabaseLimitLabelLd = new Label();
            this.dailyDatabaseLimitLabelLd = new Label();
            this.databaseSendingFrequencyLabelLD = new Label();
            this.serverSizeLabelLD = new Label();
            this.archiverPlanNameLabelLd = new Label();
            this.licenseInfoGroupBox = new GroupBox();
            this.versionTypeValueLabel = new Label();
            this.expirationDateLabelValue = new Label();
            this.activationQuantityLabelValue = new Label();
            this.activationDateLabelValue = new Label();
            this.licenseNumberLabelValue = new Label();
            this.licenseNumberLabelLD = new Label();
            this.activationDateLabelLD = new Label();
            this.activationQuantityLabelLD = new Label();
            this.expirationDateLabelLD = new Label();
            this.licenseTypeLabelLd = new Label();
            this.errorProvider = new ErrorProvider(this.components);
            this.activateProduct.SuspendLayout();
            this.archiverGroupBox.SuspendLayout();
            this.licenseInfoGroupBox.SuspendLayout();
            ((ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // activateProduct
            // 
            this.activateProduct.Controls.Add(this.licenseNumberActivationMaskedTextBox);
            this.activateProduct.Controls.Add(this.licenseActivationButton);
            this.activateProduct.Controls.Add(this.licenseNumberActivationLabel);
            this.activateProduct.Location = new Point(25, 387);
            this.activateProduct.Name = "activateProduct";
            this.activateProduct.Size = new Size(460, 98);
            this.activateProduct.TabIndex = 25;
            this.activateProduct.TabStop = false;
            this.activateProduct.Text = @"Aktywuj produkt";
            // 
            // licenseNumberActivationMaskedTextBox
            // 
            this.licenseNumberActivationMaskedTextBox.Location = new Point(108, 32);
            this.licenseNumberActivationMaskedTextBox.Mask = "00000-00000-00000-00000-00000";
            this.licenseNumberActivationMaskedTextBox.Name = "licenseNumberActivationMaskedTextBox";
            this.licenseNumberActivationMaskedTextBox.PromptChar = ' ';
            this.licenseNumberActivationMaskedTextBox.Size = new Size(266, 20);
            this.licenseNumberActivationMaskedTextBox.TabIndex = 62;
            this.licenseNumberActivationMaskedTextBox.Validating += new CancelEventHandler(this.licenseNumberActivationMaskedTextBox_Validating);
            // 
            // licenseActivationButton
            // 
            this.licenseActivationButton.Location = new Point(108, 58);
            this.licenseActivationButton.Name = "licenseActivationButton";
            this.licenseActivationButton.Size = new Size(266, 23);
            this.licenseActivationButton.TabIndex = 5;
            this.licenseActivationButton.Text = @"Aktywuj";
            this.licenseActivationButton.UseVisualStyleBackColor = true;
            this.licenseActivationButton.Click += new EventHandler(this.licenseActivationButton_Click_1);
            // 
            // licenseNumberActivationLabel
            // 
            this.licenseNumberActivationLabel.AutoSize = true;
            this.licenseNumberActivationLabel.Location = new Point(29, 35);
            this.licenseNumberActivationLabel.Name = "licenseNumberActivationLabel";
            this.licenseNumberActivationLabel.Size = new Size(73, 13);
            this.licenseNumberActivationLabel.TabIndex = 3;
            this.licenseNumberActivationLabel.Text = @"Numer licencji";
            // 
            // archiverGroupBox
            // 
            this.archiverGroupBox.Controls.Add(this.fileQuantityLimitValueLabel);
            this.archiverGroupBox.Controls.Add(this.dailyDatabaseLimitValueLabel);
            this.archiverGroupBox.Controls.Add(this.databaseSendingFrequencyValueLabel);
            this.archiverGroupBox.Controls.Add(this.serverSizeValueLabel);
            this.archiverGroupBox.Controls.Add(this.archiverNameValueLabel);
            this.archiverGroupBox.Controls.Add(this.fileDatabaseLimitLabelLd);
            this.archiverGroupBox.Controls.Add(this.dailyDatabaseLimitLabelLd);
            this.archiverGroupBox.Controls.Add(this.databaseSendingFrequencyLabelLD);
            this.archiverGroupBox.Controls.Add(this.serverSizeLabelLD);
            this.archiverGroupBox.Controls.Add(this.archiverPlanNameLabelLd);
            this.archiverGroupBox.Location = new Point(25, 199);
            this.archiverGroupBox.Name = "archiverGroupBox";
            this.archiverGroupBox.Size = new Size(460, 172);
            this.archiverGroupBox.TabIndex = 24;
            this.archiverGroupBox.TabStop = false;
            this.archiverGroupBox.Text = @"Informacje o planie archiwizatora";
            // 
            // fileQuantityLimitValueLabel
            // 
            this.fileQuantityLimitValueLabel.AutoSize = true;
            this.fileQuantityLimitValueLabel.Location = new Point(224, 137);
            this.fileQuantityLimitValueLabel.Name = "fileQuantityLimitValueLabel";
            this.fileQuantityLimitValueLabel.Size = new Size(10, 13);
            this.fileQuantityLimitValueLabel.TabIndex = 29;
            this.fileQuantityLimitValueLabel.Text = @" ";
            // 
            // dailyDatabaseLimitValueLabel
            // 
            this.dailyDatabaseLimitValueLabel.AutoSize = true;
            this.dailyDatabaseLimitValueLabel.Location = new Point(224, 109);
            this.dailyDatabaseLimitValueLabel.Name = "dailyDatabaseLimitValueLabel";
            this.dailyDatabaseLimitValueLabel.Size = new Size(10, 13);
            this.dailyDatabaseLimitValueLabel.TabIndex = 28;
            this.dailyDatabaseLimitValueLabel.Text = @" ";
            // 
            // databaseSendingFrequencyValueLabel
            // 
            this.databaseSendingFrequencyValueLabel.AutoSize = true;
            this.databaseSendingFrequencyValueLabel.Location = new Point(224, 83);
            this.databaseSendingFrequencyValueLabel.Name = "databaseSendingFrequencyValueLabel";
            this.databaseSendingFrequencyValueLabel.Size = new Size(10, 13);
            this.databaseSendingFrequencyValueLabel.TabIndex = 27;
            this.databaseSendingFrequencyValueLabel.Text = @" ";
            // 
            // serverSizeValueLabel
            // 
            this.serverSizeValueLabel.AutoSize = true;
            this.serverSizeValueLabel.Location = new Point(224, 57);
            this.serverSizeValueLabel.Name = "serverSizeValueLabel";
            this.serverSizeValueLabel.Size = new Size(10, 13);
            this.serverSizeValueLabel.TabIndex = 26;
            this.serverSizeValueLabel.Text = @" ";
            // 
            // archiverNameValueLabel
            // 
            this.archiverNameValueLabel.AutoSize = true;
            this.archiverNameValueLabel.Location = new Point(224, 31);
            this.archiverNameValueLabel.Name = "archiverNameValueLabel";
            this.archiverNameValueLabel.Size = new Size(10, 13);
            this.archiverNameValueLabel.TabIndex = 25;
            this.archiverNameValueLabel.Text = @" ";
            // 
            // fileDatabaseLimitLabelLd
            // 
            this.fileDatabaseLimitLabelLd.AutoSize = true;
            this.fileDatabaseLimitLabelLd.Location = new Point(97, 137);
            this.fileDatabaseLimitLabelLd.Name = "fileDatabaseLimitLabelLd";
            this.fileDatabaseLimitLabelLd.Size = new Size(121, 13);
            this.fileDatabaseLimitLabelLd.TabIndex = 17;
            this.fileDatabaseLimitLabelLd.Text = @"Limit plików na serwerze";
            // 
            // dailyDatabaseLimitLabelLd
            // 
            this.dailyDatabaseLimitLabelLd.AutoSize = true;
            this.dailyDatabaseLimitLabelLd.Location = new Point(8, 109);
            this.dailyDatabaseLimitLabelLd.Name = "dailyDatabaseLimitLabelLd";
            this.dailyDatabaseLimitLabelLd.Size = new Size(210, 13);
            this.dailyDatabaseLimitLabelLd.TabIndex = 16;
            this.dailyDatabaseLimitLabelLd.Text = @"Dzienny limit ilości przesłanych baz danych";
            // 
            // databaseSendingFrequencyLabelLD
            // 
            this.databaseSendingFrequencyLabelLD.AutoSize = true;
            this.databaseSendingFrequencyLabelLD.Location = new Point(93, 83);
            this.databaseSendingFrequencyLabelLD.Name = "databaseSendingFrequencyLabelLD";
            this.databaseSendingFrequencyLabelLD.Size = new Size(125, 13);
            this.databaseSendingFrequencyLabelLD.TabIndex = 15;
            this.databaseSendingFrequencyLabelLD.Text = @"Częstość wysyłania kopii";
            // 
            // serverSizeLabelLD
            // 
            this.serverSizeLabelLD.AutoSize = true;
            this.serverSizeLabelLD.Location = new Point(133, 57);
            this.serverSizeLabelLD.Name = "serverSizeLabelLD";
            this.serverSizeLabelLD.Size = new Size(88, 13);
            this.serverSizeLabelLD.TabIndex = 14;
            this.serverSizeLabelLD.Text = @"Rozmiar serwera:";
            // 
            // archiverPlanNameLabelLd
            // 
            this.archiverPlanNameLabelLd.AutoSize = true;
            this.archiverPlanNameLabelLd.Location = new Point(75, 31);
            this.archiverPlanNameLabelLd.Name = "archiverPlanNameLabelLd";
            this.archiverPlanNameLabelLd.Size = new Size(146, 13);
            this.archiverPlanNameLabelLd.TabIndex = 13;
            this.archiverPlanNameLabelLd.Text = @"Nazwa planu e-archiwizatora:";
            // 
            // licenseInfoGroupBox
            // 
            this.licenseInfoGroupBox.Controls.Add(this.versionTypeValueLabel);
            this.licenseInfoGroupBox.Controls.Add(this.expirationDateLabelValue);
            this.licenseInfoGroupBox.Controls.Add(this.activationQuantityLabelValue);
            this.licenseInfoGroupBox.Controls.Add(this.activationDateLabelValue);
            this.licenseInfoGroupBox.Controls.Add(this.licenseNumberLabelValue);
            this.licenseInfoGroupBox.Controls.Add(this.licenseNumberLabelLD);
            this.licenseInfoGroupBox.Controls.Add(this.activationDateLabelLD);
            this.licenseInfoGroupBox.Controls.Add(this.activationQuantityLabelLD);
            this.licenseInfoGroupBox.Controls.Add(this.expirationDateLabelLD);
            this.licenseInfoGroupBox.Controls.Add(this.licenseTypeLabelLd);
            this.licenseInfoGroupBox.Location = new Point(25, 18);
            this.licenseInfoGroupBox.Name = "licenseInfoGroupBox";
            this.licenseInfoGroupBox.Size = new Size(460, 175);
            this.licenseInfoGroupBox.TabIndex = 23;
            this.licenseInfoGroupBox.TabStop = false;
            this.licenseInfoGroupBox.Text = @"Informacje na temat licencji";
            // 
            // versionTypeValueLabel
            // 
            this.versionTypeValueLabel.AutoSize = true;
            this.versionTypeValueLabel.Location = new Point(120, 141);
            this.versionTypeValueLabel.Name = "versionTypeValueLabel";
            this.versionTypeValueLabel.Size = new Size(10, 13);
            this.versionTypeValueLabel.TabIndex = 24;
            this.versionTypeValueLabel.Text = @" ";
            // 
            // expirationDateLabelValue
            // 
            this.expirationDateLabelValue.AutoSize = true;
            this.expirationDateLabelValue.Location = new Point(120, 115);
            this.expirationDateLabelValue.Name = "expirationDateLabelValue";
            this.expirationDateLabelValue.Size = new Size(10, 13);
            this.expirationDateLabelValue.TabIndex = 23;
            this.expirationDateLabelValue.Text = @" ";
            // 
            // activationQuantityLabelValue
            // 
            this.activationQuantityLabelValue.AutoSize = true;
            this.activationQuantityLabelValue.Location = new Point(120, 89);
            this.activationQuantityLabelValue.Name = "activationQuantityLabelValue";
            this.activationQuantityLabelValue.Size = new Size(10, 13);
            this.activationQuantityLabelValue.TabIndex = 22;
            this.activationQuantityLabelValue.Text = @" ";
            // 
            // activationDateLabelValue
            // 
            this.activationDateLabelValue.AutoSize = true;
            this.activationDateLabelValue.Location = new Point(120, 62);
            this.activationDateLabelValue.Name = "activationDateLabelValue";
            this.activationDateLabelValue.Size = new Size(10, 13);
            this.activationDateLabelValue.TabIndex = 21;
            this.activationDateLabelValue.Text = @" ";
            // 
            // licenseNumberLabelValue
            // 
            this.licenseNumberLabelValue.AutoSize = true;
            this.licenseNumberLabelValue.Location = new Point(120, 36);
            this.licenseNumberLabelValue.Name = "licenseNumberLabelValue";
            this.licenseNumberLabelValue.Size = new Size(10, 13);
            this.licenseNumberLabelValue.TabIndex = 20;
            this.licenseNumberLabelValue.Text = @" ";
            // 
            // licenseNumberLabelLD
            // 
            this.licenseNumberLabelLD.AutoSize = true;
            this.licenseNumberLabelLD.Location = new Point(41, 36);
            this.licenseNumberLabelLD.Name = "licenseNumberLabelLD";
            this.licenseNumberLabelLD.Size = new Size(76, 13);
            this.licenseNumberLabelLD.TabIndex = 19;
            this.licenseNumberLabelLD.Text = @"Numer licencji:";
            // 
            // activationDateLabelLD
            // 
            this.activationDateLabelLD.AutoSize = true;
            this.activationDateLabelLD.Location = new Point(37, 62);
            this.activationDateLabelLD.Name = "activationDateLabelLD";
            this.activationDateLabelLD.Size = new Size(80, 13);
            this.activationDateLabelLD.TabIndex = 0;
            this.activationDateLabelLD.Text = @"Data aktywacji:";
            // 
            // activationQuantityLabelLD
            // 
            this.activationQuantityLabelLD.AutoSize = true;
            this.activationQuantityLabelLD.Location = new Point(38, 89);
            this.activationQuantityLabelLD.Name = "activationQuantityLabelLD";
            this.activationQuantityLabelLD.Size = new Size(79, 13);
            this.activationQuantityLabelLD.TabIndex = 1;
            this.activationQuantityLabelLD.Text = @"Ilość aktywacji:";
            // 
            // expirationDateLabelLD
            // 
            this.expirationDateLabelLD.AutoSize = true;
            this.expirationDateLabelLD.Location = new Point(23, 115);
            this.expirationDateLabelLD.Name = "expirationDateLabelLD";
            this.expirationDateLabelLD.Size = new Size(94, 13);
            this.expirationDateLabelLD.TabIndex = 2;
            this.expirationDateLabelLD.Text = @"Data wygaśnięcia:";
            // 
            // licenseTypeLabelLd
            // 
            this.licenseTypeLabelLd.AutoSize = true;
            this.licenseTypeLabelLd.Location = new Point(60, 141);
            this.licenseTypeLabelLd.Name = "licenseTypeLabelLd";
            this.licenseTypeLabelLd.Size = new Size(57, 13);
            this.licenseTypeLabelLd.TabIndex = 12;
            this.licenseTypeLabelLd.Text = @"Typ wersji:";
            // 
            // errorProvider
            // 
            this.errorProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink;
            this.errorProvider.ContainerControl = this;
            // 
            // ShowLicenseDialogForm
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(508, 506);
            this.Controls.Add(this.activateProduct);
            this.Controls.Add(this.archiverGroupBox);
            this.Controls.Add(this.licenseInfoGroupBox);
            this.Name = "ShowLicenseDialogForm";
            this.Text = @"Dane licencji";
            this.Load += new EventHandler(this.ShowLicenseDialogForm_Load);
            this.activateProduct.ResumeLayout(false);
            this.activateProduct.PerformLayout();
            this.archiverGroupBox.ResumeLayout(false);
            this.archiverGroupBox.PerformLayout();
            this.licenseInfoGroupBox.ResumeLayout(false);
            this.licenseInfoGroupBox.PerformLayout();
            ((ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        #region Fields

        /// <summary>
        /// Type defintion for activate product group box.
        /// </summary>
        private GroupBox activateProduct;

        /// <summary>
        /// Type defintion for license activation button.
        /// </summary>
        private Button licenseActivationButton;

        /// <summary>
        /// Type defintion for license number activation label.
        /// </summary>
        private Label licenseNumberActivationLabel;

        /// <summary>
        /// Type defintion for archiver group box.
        /// </summary>
        private GroupBox archiverGroupBox;

        /// <summary>
        /// Type defintion for label file database limit.
        /// </summary>
        private Label fileDatabaseLimitLabelLd;

        /// <summary>
        /// Type defintion for daily database limit label.
        /// </summary>
        private Label dailyDatabaseLimitLabelLd;

        /// <summary>
        /// Type defintion for database sending frequency label.
        /// </summary>
        private Label databaseSendingFrequencyLabelLD;

        /// <summary>
        /// Type defintion for server size label.
        /// </summary>
        private Label serverSizeLabelLD;

        /// <summary>
        /// Type defintion for archiver plan name label.
        /// </summary>
        private Label archiverPlanNameLabelLd;

        /// <summary>
        /// Type defintion for license info group box.
        /// </summary>
        private GroupBox licenseInfoGroupBox;

        /// <summary>
        /// Type defintion for license number label.
        /// </summary>
        private Label licenseNumberLabelLD;

        /// <summary>
        /// Type defintion for activation date label.
        /// </summary>
        private Label activationDateLabelLD;

        /// <summary>
        /// Type defintion for activation quantity label.
        /// </summary>
        private Label activationQuantityLabelLD;

        /// <summary>
        /// Type defintion for expiration date label.
        /// </summary>
        private Label expirationDateLabelLD;

        /// <summary>
        /// Type defintion for license type label.
        /// </summary>
        private Label licenseTypeLabelLd;

        /// <summary>
        /// Type defintion for version type value.
        /// </summary>
        private Label versionTypeValueLabel;

        /// <summary>
        /// Type defintion for expiration date value.
        /// </summary>
        private Label expirationDateLabelValue;

        /// <summary>
        /// Type defintion for activation quantity value.
        /// </summary>
        private Label activationQuantityLabelValue;

        /// <summary>
        /// Type defintion for activation date value.
        /// </summary>
        private Label activationDateLabelValue;

        /// <summary>
        /// Type defintion for license number value.
        /// </summary>
        private Label licenseNumberLabelValue;

        /// <summary>
        /// Type defintion for file quantity limit value.
        /// </summary>
        private Label fileQuantityLimitValueLabel;

        /// <summary>
        /// Type defintion for daily database limit value.
        /// </summary>
        private Label dailyDatabaseLimitValueLabel;

        /// <summary>
        /// Type defintion for database sending frequency value.
        /// </summary>
        private Label databaseSendingFrequencyValueLabel;

        /// <summary>
        /// Type defintion for server size value.
        /// </summary>
        private Label serverSizeValueLabel;

        /// <summary>
        /// Type defintion for archiver name value.
        /// </summary>
        private Label archiverNameValueLabel;

        /// <summary>
        /// Type definition for license number activation.
        /// </summary>
        private MaskedTextBox licenseNumberActivationMaskedTextBox;

        /// <summary>
        /// Type definition for error provider.
        /// </summary>
        private ErrorProvider errorProvider;

        #endregion

        #region

        /// <summary>
        /// Gets or sets activation result.
        /// </summary>
        public ActivationResultModel ActivationResult { get; set; }

        /// <summary>
        /// Gets or sets the license activation response.
        /// </summary>
        public LicenseActivationResponse LicenseActivationResponse { get; set; }

        /// <summary>
        /// Gets or sets the client.
        /// </summary>
        private Client Client { get; set; }

        #endregion

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components = null;
    }
}
