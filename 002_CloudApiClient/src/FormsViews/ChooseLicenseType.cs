/*
 * Lets the user choose demo or licensed activation. A licensed choice needs a license number made
 * of five dash-separated groups of five digits. When the choice is valid, the dialog opens
 * ActivationForm and keeps its result in ActivationResult for the caller. It closes with OK only
 * after a successful activation.
 */
using CloudApiClient.Helpers;
using WelleVex.ApiInternal.Activation;
using WelleVex.ApiInternal.License;
using WelleVex.ApiInternal.Responses.Activation;
using WelleVex.Enums;
using System;
using System.ComponentModel;
using System.Management;
using System.Net.NetworkInformation;
using System.Security.Cryptography;
using System.Security.Principal;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace CloudApiClient.FormsViews
{
    public partial class ChooseLicenseType : Form
    {
        public ActivationResultModel ActivationResult { get; set; }
        private Client Client { get; set; }
        private int ApplicationVersionId { get; set; }
        private string ApplicationName { get; set; }

        private string VersionNumber { get; set; }
        public ChooseLicenseType(Client client, int applicationVersionId, string applicationName, string versionNumber)
        {
            Client = client;
            ApplicationVersionId = applicationVersionId;
            ApplicationName = applicationName;
            VersionNumber = versionNumber;

            InitializeComponent();
            FormBorderStyle = FormBorderStyle.FixedSingle;
            CenterToScreen();
        }

        private void fullLicenseRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (fullLicenseRadioButton.Checked)
            {
                licenseNumber_label.Visible = true;
                licenseNumberMaskedTextBox.Visible = true;
            }
            else
            {
                licenseNumber_label.Visible = false;
                licenseNumberMaskedTextBox.Visible = false;
            }
            // Switching the license type drops any earlier validation error, so a stale marker is
            // not left beside a hidden box.
            errorProvider.Clear();
        }

        private void demoLicenseRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (demoLicenseRadioButton.Checked)
            {
                licenseNumber_label.Visible = false;
                licenseNumberMaskedTextBox.Visible = false;
            }
            else
            {
                licenseNumber_label.Visible = true;
                licenseNumberMaskedTextBox.Visible = true;
            }
            errorProvider.Clear();
        }

        private void chooseLicenseTypeButton_Click(object sender, EventArgs e)
        {
            // ValidateChildren runs licenseNumberMaskedTextBox_Validating, which fills the error
            // provider that is checked next.
            this.ValidateChildren();
            // The error only blocks the licensed path. For a demo choice, an invalid or empty
            // number is ignored and activation goes ahead.
            if (!string.IsNullOrEmpty(errorProvider.GetError(licenseNumberMaskedTextBox)) && fullLicenseRadioButton.Checked)
            {
                MessageBox.Show("Popraw numer licencji");
            }
            else
            {
                using (var form = new ActivationForm(Client, ApplicationVersionId, ApplicationName, VersionNumber, demoLicenseRadioButton.Checked, licenseNumberMaskedTextBox.Text))
                {
                    if (form.ShowDialog() == DialogResult.OK)
                    {
                        ActivationResult = form.ActivationResult;
                        if (ActivationResult != null && ActivationResult.Result == WelleVex.Enums.ActivationResult.Success)
                        {
                            // Setting DialogResult on this modal form closes it and returns OK to
                            // its caller.
                            DialogResult = DialogResult.OK;
                        }

                        if (ActivationResult.Result == WelleVex.Enums.ActivationResult.Success)
                        {
                            MessageBox.Show(ActivationHelper.GetActivationResultMessage(ActivationResult));
                        }
                    }
                    // The result is copied whether or not ActivationForm returned OK, so the
                    // caller also sees failed or cancelled outcomes.
                    ActivationResult = form.ActivationResult;
                }
            }
        }

        private void licenseNumberMaskedTextBox_Validating(object sender, CancelEventArgs e)
        {
            string error = null;
            // The text must be exactly five groups of five digits joined by dashes, for example
            // "12345-12345-12345-12345-12345". Any other text fails the match.
            Match mLicencseNumber = Regex.Match(licenseNumberMaskedTextBox.Text, @"^(\d{5}-\d{5}-\d{5}-\d{5}-\d{5})$", RegexOptions.IgnoreCase);
            if (!mLicencseNumber.Success)
            {
                error = "Musisz podać numer licencji w formacie xxxxx-xxxxx-xxxxx-xxxxx-xxxxx";
            }
            // A null error clears the marker on the box, and a non-null error shows it.
            errorProvider.SetError((Control)sender, error);
        }
    }
}
