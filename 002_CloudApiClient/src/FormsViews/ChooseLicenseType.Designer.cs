namespace CloudApiClient.FormsViews
{
    partial class ChooseLicenseType
    {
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
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.demoLicenseRadioButton = new System.Windows.Forms.RadioButton();
            this.fullLicenseRadioButton = new System.Windows.Forms.RadioButton();
            this.chooseLicenseTypeButton = new System.Windows.Forms.Button();
            this.licenseNumber_label = new System.Windows.Forms.Label();
            this.licenseNumberMaskedTextBox = new System.Windows.Forms.MaskedTextBox();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // demoLicenseRadioButton
            // 
            this.demoLicenseRadioButton.AutoSize = true;
            this.demoLicenseRadioButton.Location = new System.Drawing.Point(28, 28);
            this.demoLicenseRadioButton.Name = "demoLicenseRadioButton";
            this.demoLicenseRadioButton.Size = new System.Drawing.Size(135, 17);
            this.demoLicenseRadioButton.TabIndex = 3;
            this.demoLicenseRadioButton.Text = "Wersja demonstracyjna";
            this.demoLicenseRadioButton.UseVisualStyleBackColor = true;
            this.demoLicenseRadioButton.CheckedChanged += new System.EventHandler(this.fullLicenseRadioButton_CheckedChanged);
            // 
            // fullLicenseRadioButton
            // 
            this.fullLicenseRadioButton.AutoSize = true;
            this.fullLicenseRadioButton.Checked = true;
            this.fullLicenseRadioButton.Location = new System.Drawing.Point(28, 51);
            this.fullLicenseRadioButton.Name = "fullLicenseRadioButton";
            this.fullLicenseRadioButton.Size = new System.Drawing.Size(135, 17);
            this.fullLicenseRadioButton.TabIndex = 4;
            this.fullLicenseRadioButton.TabStop = true;
            this.fullLicenseRadioButton.Text = "Wersja licencjonowana";
            this.fullLicenseRadioButton.UseVisualStyleBackColor = true;
            this.fullLicenseRadioButton.CheckedChanged += new System.EventHandler(this.demoLicenseRadioButton_CheckedChanged);
            // 
            // chooseLicenseTypeButton
            // 
            this.chooseLicenseTypeButton.Location = new System.Drawing.Point(28, 133);
            this.chooseLicenseTypeButton.Name = "chooseLicenseTypeButton";
            this.chooseLicenseTypeButton.Size = new System.Drawing.Size(135, 23);
            this.chooseLicenseTypeButton.TabIndex = 5;
            this.chooseLicenseTypeButton.Text = "Dalej";
            this.chooseLicenseTypeButton.UseVisualStyleBackColor = true;
            this.chooseLicenseTypeButton.Click += new System.EventHandler(this.chooseLicenseTypeButton_Click);
            // 
            // licenseNumber_label
            // 
            this.licenseNumber_label.AutoSize = true;
            this.licenseNumber_label.Location = new System.Drawing.Point(25, 101);
            this.licenseNumber_label.Name = "licenseNumber_label";
            this.licenseNumber_label.Size = new System.Drawing.Size(73, 13);
            this.licenseNumber_label.TabIndex = 60;
            this.licenseNumber_label.Text = "Numer licencji";
            // 
            // licenseNumberMaskedTextBox
            // 
            this.licenseNumberMaskedTextBox.Location = new System.Drawing.Point(104, 98);
            this.licenseNumberMaskedTextBox.Mask = "00000-00000-00000-00000-00000";
            this.licenseNumberMaskedTextBox.Name = "licenseNumberMaskedTextBox";
            this.licenseNumberMaskedTextBox.PromptChar = ' ';
            this.licenseNumberMaskedTextBox.Size = new System.Drawing.Size(242, 20);
            this.licenseNumberMaskedTextBox.TabIndex = 61;
            this.licenseNumberMaskedTextBox.Validating += new System.ComponentModel.CancelEventHandler(this.licenseNumberMaskedTextBox_Validating);
            // 
            // errorProvider
            // 
            this.errorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errorProvider.ContainerControl = this;
            // 
            // ChooseLicenseType
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(375, 168);
            this.Controls.Add(this.licenseNumberMaskedTextBox);
            this.Controls.Add(this.licenseNumber_label);
            this.Controls.Add(this.chooseLicenseTypeButton);
            this.Controls.Add(this.fullLicenseRadioButton);
            this.Controls.Add(this.demoLicenseRadioButton);
            this.Name = "ChooseLicenseType";
            this.Text = "Wybierz typ licencji";
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.RadioButton demoLicenseRadioButton;
        private System.Windows.Forms.RadioButton fullLicenseRadioButton;
        private System.Windows.Forms.Button chooseLicenseTypeButton;
        private System.Windows.Forms.Label licenseNumber_label;
        private System.Windows.Forms.MaskedTextBox licenseNumberMaskedTextBox;
        private System.Windows.Forms.ErrorProvider errorProvider;
    }
}
