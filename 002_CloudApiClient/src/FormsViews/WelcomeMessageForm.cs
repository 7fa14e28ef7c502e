/*
 * Shows a fixed-size window whose WebBrowser, docked to fill it, renders the HTML string passed to
 * the constructor.
 */
using System.Windows.Forms;

namespace CloudApiClient.FormsViews
{
    public class WelcomeMessageForm : Form
    {
        private WebBrowser welcomeMessageWebBrowser;
        private System.ComponentModel.IContainer components = null;

        public WelcomeMessageForm(string message)
            : base()
        {
            // Must run first, because it creates the browser that DocumentText is assigned to
            // below.
            InitializeComponent();
            FormBorderStyle = FormBorderStyle.FixedSingle;
            CenterToScreen();
            welcomeMessageWebBrowser.DocumentText = message;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.welcomeMessageWebBrowser = new WebBrowser();
            this.SuspendLayout();
            // 
            // welcomeMessageWebBrowser
            // 
            this.welcomeMessageWebBrowser.Dock = DockStyle.Fill;
            this.welcomeMessageWebBrowser.Location = new System.Drawing.Point(0, 0);
            this.welcomeMessageWebBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.welcomeMessageWebBrowser.Name = "welcomeMessageWebBrowser";
            this.welcomeMessageWebBrowser.ScrollBarsEnabled = false;
            this.welcomeMessageWebBrowser.Size = new System.Drawing.Size(500, 274);
            this.welcomeMessageWebBrowser.TabIndex = 0;
            // 
            // WelcomeMessageForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(500, 274);
            this.Controls.Add(this.welcomeMessageWebBrowser);
            this.Name = "WelcomeMessageForm";
            this.Text = "Wiadomość z aplikacji";
            this.ResumeLayout(false);
        }
    }
}
