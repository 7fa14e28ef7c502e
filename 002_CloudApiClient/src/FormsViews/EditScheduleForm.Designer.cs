namespace CloudApiClient.FormsViews
{
    partial class EditScheduleForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.titleEditLabel = new System.Windows.Forms.Label();
            this.dayDailyLabel = new System.Windows.Forms.Label();
            this.monthsMonthlyLabel = new System.Windows.Forms.Label();
            this.dailyRadioButton = new System.Windows.Forms.RadioButton();
            this.weeklyRadioButton = new System.Windows.Forms.RadioButton();
            this.monthlyRadioButton = new System.Windows.Forms.RadioButton();
            this.dayMonthly = new System.Windows.Forms.Label();
            this.weekWeeklyLabel = new System.Windows.Forms.Label();
            this.daysWeeklyLabel = new System.Windows.Forms.Label();
            this.mondayCheckBox = new System.Windows.Forms.CheckBox();
            this.tuesdayCheckBox = new System.Windows.Forms.CheckBox();
            this.wednesdayCheckBox = new System.Windows.Forms.CheckBox();
            this.thursdayCheckBox = new System.Windows.Forms.CheckBox();
            this.fridayCheckBox = new System.Windows.Forms.CheckBox();
            this.saturdayCheckBox = new System.Windows.Forms.CheckBox();
            this.sundayCheckBox = new System.Windows.Forms.CheckBox();
            this.saveScheduleButton = new System.Windows.Forms.Button();
            this.dailyPanel = new System.Windows.Forms.Panel();
            this.dayDailyNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.weeklyPanel = new System.Windows.Forms.Panel();
            this.weekWeeklyNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.monthlyPanel = new System.Windows.Forms.Panel();
            this.monthsMonthlyNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.daysMonthlyNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.hourScheduleLabel = new System.Windows.Forms.Label();
            this.HourScheduleGroupBox = new System.Windows.Forms.GroupBox();
            this.hourDateTimePicker = new System.Windows.Forms.DateTimePicker();
            this.patternScheduleGroupBox = new System.Windows.Forms.GroupBox();
            this.stateScheduleCheckbox = new System.Windows.Forms.CheckBox();
            this.stateScheduleLabel = new System.Windows.Forms.Label();
            this.scheduleErrorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.isOldestFileDeletingCheckBox = new System.Windows.Forms.CheckBox();
            this.dailyPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dayDailyNumericUpDown)).BeginInit();
            this.weeklyPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.weekWeeklyNumericUpDown)).BeginInit();
            this.monthlyPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.monthsMonthlyNumericUpDown)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.daysMonthlyNumericUpDown)).BeginInit();
            this.HourScheduleGroupBox.SuspendLayout();
            this.patternScheduleGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.scheduleErrorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // titleEditLabel
            // 
            this.titleEditLabel.AutoSize = true;
            this.titleEditLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.titleEditLabel.Location = new System.Drawing.Point(23, 24);
            this.titleEditLabel.Name = "titleEditLabel";
            this.titleEditLabel.Size = new System.Drawing.Size(168, 20);
            this.titleEditLabel.TabIndex = 0;
            this.titleEditLabel.Text = "Edycja harmonogramu";
            // 
            // dayDailyLabel
            // 
            this.dayDailyLabel.AutoSize = true;
            this.dayDailyLabel.Location = new System.Drawing.Point(17, 19);
            this.dayDailyLabel.Name = "dayDailyLabel";
            this.dayDailyLabel.Size = new System.Drawing.Size(56, 13);
            this.dayDailyLabel.TabIndex = 1;
            this.dayDailyLabel.Text = "Co ile dni?";
            // 
            // monthsMonthlyLabel
            // 
            this.monthsMonthlyLabel.AutoSize = true;
            this.monthsMonthlyLabel.Location = new System.Drawing.Point(213, 20);
            this.monthsMonthlyLabel.Name = "monthsMonthlyLabel";
            this.monthsMonthlyLabel.Size = new System.Drawing.Size(82, 13);
            this.monthsMonthlyLabel.TabIndex = 2;
            this.monthsMonthlyLabel.Text = "Co ile miesięcy?";
            // 
            // dailyRadioButton
            // 
            this.dailyRadioButton.AutoSize = true;
            this.dailyRadioButton.Checked = true;
            this.dailyRadioButton.Location = new System.Drawing.Point(30, 46);
            this.dailyRadioButton.Name = "dailyRadioButton";
            this.dailyRadioButton.Size = new System.Drawing.Size(63, 17);
            this.dailyRadioButton.TabIndex = 3;
            this.dailyRadioButton.TabStop = true;
            this.dailyRadioButton.Text = "Dzienny";
            this.dailyRadioButton.UseVisualStyleBackColor = true;
            this.dailyRadioButton.CheckedChanged += new System.EventHandler(this.dailyRadioButton_CheckedChanged);
            // 
            // weeklyRadioButton
            // 
            this.weeklyRadioButton.AutoSize = true;
            this.weeklyRadioButton.Location = new System.Drawing.Point(30, 92);
            this.weeklyRadioButton.Name = "weeklyRadioButton";
            this.weeklyRadioButton.Size = new System.Drawing.Size(82, 17);
            this.weeklyRadioButton.TabIndex = 4;
            this.weeklyRadioButton.Text = "Tygodniowy";
            this.weeklyRadioButton.UseVisualStyleBackColor = true;
            this.weeklyRadioButton.CheckedChanged += new System.EventHandler(this.weeklyRadioButton_CheckedChanged);
            // 
            // monthlyRadioButton
            // 
            this.monthlyRadioButton.AutoSize = true;
            this.monthlyRadioButton.Location = new System.Drawing.Point(30, 141);
            this.monthlyRadioButton.Name = "monthlyRadioButton";
            this.monthlyRadioButton.Size = new System.Drawing.Size(77, 17);
            this.monthlyRadioButton.TabIndex = 5;
            this.monthlyRadioButton.Text = "Miesięczny";
            this.monthlyRadioButton.UseVisualStyleBackColor = true;
            this.monthlyRadioButton.CheckedChanged += new System.EventHandler(this.monthlyRadioButton_CheckedChanged);
            // 
            // dayMonthly
            // 
            this.dayMonthly.AutoSize = true;
            this.dayMonthly.Location = new System.Drawing.Point(39, 20);
            this.dayMonthly.Name = "dayMonthly";
            this.dayMonthly.Size = new System.Drawing.Size(34, 13);
            this.dayMonthly.TabIndex = 8;
            this.dayMonthly.Text = "Dzień";
            // 
            // weekWeeklyLabel
            // 
            this.weekWeeklyLabel.AutoSize = true;
            this.weekWeeklyLabel.Location = new System.Drawing.Point(43, 31);
            this.weekWeeklyLabel.Name = "weekWeeklyLabel";
            this.weekWeeklyLabel.Size = new System.Drawing.Size(76, 13);
            this.weekWeeklyLabel.TabIndex = 9;
            this.weekWeeklyLabel.Text = "Co ile tygodni?";
            // 
            // daysWeeklyLabel
            // 
            this.daysWeeklyLabel.AutoSize = true;
            this.daysWeeklyLabel.Location = new System.Drawing.Point(10, 81);
            this.daysWeeklyLabel.Name = "daysWeeklyLabel";
            this.daysWeeklyLabel.Size = new System.Drawing.Size(109, 13);
            this.daysWeeklyLabel.TabIndex = 10;
            this.daysWeeklyLabel.Text = "W jakie dni tygodnia?";
            // 
            // mondayCheckBox
            // 
            this.mondayCheckBox.AutoSize = true;
            this.mondayCheckBox.Location = new System.Drawing.Point(154, 80);
            this.mondayCheckBox.Name = "mondayCheckBox";
            this.mondayCheckBox.Size = new System.Drawing.Size(88, 17);
            this.mondayCheckBox.TabIndex = 11;
            this.mondayCheckBox.Text = "Poniedziałek";
            this.mondayCheckBox.UseVisualStyleBackColor = true;
            // 
            // tuesdayCheckBox
            // 
            this.tuesdayCheckBox.AutoSize = true;
            this.tuesdayCheckBox.Location = new System.Drawing.Point(248, 81);
            this.tuesdayCheckBox.Name = "tuesdayCheckBox";
            this.tuesdayCheckBox.Size = new System.Drawing.Size(61, 17);
            this.tuesdayCheckBox.TabIndex = 12;
            this.tuesdayCheckBox.Text = "Wtorek";
            this.tuesdayCheckBox.UseVisualStyleBackColor = true;
            // 
            // wednesdayCheckBox
            // 
            this.wednesdayCheckBox.AutoSize = true;
            this.wednesdayCheckBox.Location = new System.Drawing.Point(315, 82);
            this.wednesdayCheckBox.Name = "wednesdayCheckBox";
            this.wednesdayCheckBox.Size = new System.Drawing.Size(54, 17);
            this.wednesdayCheckBox.TabIndex = 13;
            this.wednesdayCheckBox.Text = "Środa";
            this.wednesdayCheckBox.UseVisualStyleBackColor = true;
            // 
            // thursdayCheckBox
            // 
            this.thursdayCheckBox.AutoSize = true;
            this.thursdayCheckBox.Location = new System.Drawing.Point(390, 82);
            this.thursdayCheckBox.Name = "thursdayCheckBox";
            this.thursdayCheckBox.Size = new System.Drawing.Size(70, 17);
            this.thursdayCheckBox.TabIndex = 14;
            this.thursdayCheckBox.Text = "Czwartek";
            this.thursdayCheckBox.UseVisualStyleBackColor = true;
            // 
            // fridayCheckBox
            // 
            this.fridayCheckBox.AutoSize = true;
            this.fridayCheckBox.Location = new System.Drawing.Point(154, 103);
            this.fridayCheckBox.Name = "fridayCheckBox";
            this.fridayCheckBox.Size = new System.Drawing.Size(56, 17);
            this.fridayCheckBox.TabIndex = 15;
            this.fridayCheckBox.Text = "Piątek";
            this.fridayCheckBox.UseVisualStyleBackColor = true;
            // 
            // saturdayCheckBox
            // 
            this.saturdayCheckBox.AutoSize = true;
            this.saturdayCheckBox.Location = new System.Drawing.Point(248, 104);
            this.saturdayCheckBox.Name = "saturdayCheckBox";
            this.saturdayCheckBox.Size = new System.Drawing.Size(60, 17);
            this.saturdayCheckBox.TabIndex = 16;
            this.saturdayCheckBox.Text = "Sobota";
            this.saturdayCheckBox.UseVisualStyleBackColor = true;
            // 
            // sundayCheckBox
            // 
            this.sundayCheckBox.AutoSize = true;
            this.sundayCheckBox.Location = new System.Drawing.Point(314, 107);
            this.sundayCheckBox.Name = "sundayCheckBox";
            this.sundayCheckBox.Size = new System.Drawing.Size(69, 17);
            this.sundayCheckBox.TabIndex = 17;
            this.sundayCheckBox.Text = "Niedziela";
            this.sundayCheckBox.UseVisualStyleBackColor = true;
            // 
            // saveScheduleButton
            // 
            this.saveScheduleButton.Location = new System.Drawing.Point(27, 433);
            this.saveScheduleButton.Name = "saveScheduleButton";
            this.saveScheduleButton.Size = new System.Drawing.Size(231, 23);
            this.saveScheduleButton.TabIndex = 20;
            this.saveScheduleButton.Text = "Zapisz wybrany harmonogram";
            this.saveScheduleButton.UseVisualStyleBackColor = true;
            this.saveScheduleButton.Click += new System.EventHandler(this.saveScheduleButton_Click);
            // 
            // dailyPanel
            // 
            this.dailyPanel.Controls.Add(this.dayDailyNumericUpDown);
            this.dailyPanel.Controls.Add(this.dayDailyLabel);
            this.dailyPanel.Location = new System.Drawing.Point(148, 77);
            this.dailyPanel.Name = "dailyPanel";
            this.dailyPanel.Size = new System.Drawing.Size(361, 54);
            this.dailyPanel.TabIndex = 21;
            // 
            // dayDailyNumericUpDown
            // 
            this.dayDailyNumericUpDown.Location = new System.Drawing.Point(107, 16);
            this.dayDailyNumericUpDown.Maximum = new decimal(new int[] { 1000, 0, 0, 0 });
            this.dayDailyNumericUpDown.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.dayDailyNumericUpDown.Name = "dayDailyNumericUpDown";
            this.dayDailyNumericUpDown.Size = new System.Drawing.Size(100, 20);
            this.dayDailyNumericUpDown.TabIndex = 7;
            this.dayDailyNumericUpDown.Value = new decimal(new int[] { 1, 0, 0, 0 });
            // 
            // weeklyPanel
            // 
            this.weeklyPanel.Controls.Add(this.weekWeeklyNumericUpDown);
            this.weeklyPanel.Controls.Add(this.weekWeeklyLabel);
            this.weeklyPanel.Controls.Add(this.daysWeeklyLabel);
            this.weeklyPanel.Controls.Add(this.mondayCheckBox);
            this.weeklyPanel.Controls.Add(this.tuesdayCheckBox);
            this.weeklyPanel.Controls.Add(this.sundayCheckBox);
            this.weeklyPanel.Controls.Add(this.wednesdayCheckBox);
            this.weeklyPanel.Controls.Add(this.saturdayCheckBox);
            this.weeklyPanel.Controls.Add(this.thursdayCheckBox);
            this.weeklyPanel.Controls.Add(this.fridayCheckBox);
            this.weeklyPanel.Location = new System.Drawing.Point(133, 28);
            this.weeklyPanel.Name = "weeklyPanel";
            this.weeklyPanel.Size = new System.Drawing.Size(467, 148);
            this.weeklyPanel.TabIndex = 22;
            // 
            // weekWeeklyNumericUpDown
            // 
            this.weekWeeklyNumericUpDown.Location = new System.Drawing.Point(154, 29);
            this.weekWeeklyNumericUpDown.Maximum = new decimal(new int[] { 1000, 0, 0, 0 });
            this.weekWeeklyNumericUpDown.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.weekWeeklyNumericUpDown.Name = "weekWeeklyNumericUpDown";
            this.weekWeeklyNumericUpDown.Size = new System.Drawing.Size(100, 20);
            this.weekWeeklyNumericUpDown.TabIndex = 18;
            this.weekWeeklyNumericUpDown.Value = new decimal(new int[] { 1, 0, 0, 0 });
            // 
            // monthlyPanel
            // 
            this.monthlyPanel.Controls.Add(this.monthsMonthlyNumericUpDown);
            this.monthlyPanel.Controls.Add(this.daysMonthlyNumericUpDown);
            this.monthlyPanel.Controls.Add(this.monthsMonthlyLabel);
            this.monthlyPanel.Controls.Add(this.dayMonthly);
            this.monthlyPanel.Location = new System.Drawing.Point(118, 75);
            this.monthlyPanel.Name = "monthlyPanel";
            this.monthlyPanel.Size = new System.Drawing.Size(440, 63);
            this.monthlyPanel.TabIndex = 23;
            // 
            // monthsMonthlyNumericUpDown
            // 
            this.monthsMonthlyNumericUpDown.Location = new System.Drawing.Point(301, 17);
            this.monthsMonthlyNumericUpDown.Maximum = new decimal(new int[] { 1000, 0, 0, 0 });
            this.monthsMonthlyNumericUpDown.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.monthsMonthlyNumericUpDown.Name = "monthsMonthlyNumericUpDown";
            this.monthsMonthlyNumericUpDown.Size = new System.Drawing.Size(100, 20);
            this.monthsMonthlyNumericUpDown.TabIndex = 21;
            this.monthsMonthlyNumericUpDown.Value = new decimal(new int[] { 1, 0, 0, 0 });
            // 
            // daysMonthlyNumericUpDown
            // 
            this.daysMonthlyNumericUpDown.Location = new System.Drawing.Point(79, 17);
            this.daysMonthlyNumericUpDown.Maximum = new decimal(new int[] { 31, 0, 0, 0 });
            this.daysMonthlyNumericUpDown.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.daysMonthlyNumericUpDown.Name = "daysMonthlyNumericUpDown";
            this.daysMonthlyNumericUpDown.Size = new System.Drawing.Size(100, 20);
            this.daysMonthlyNumericUpDown.TabIndex = 20;
            this.daysMonthlyNumericUpDown.Value = new decimal(new int[] { 1, 0, 0, 0 });
            // 
            // hourScheduleLabel
            // 
            this.hourScheduleLabel.AutoSize = true;
            this.hourScheduleLabel.Location = new System.Drawing.Point(27, 35);
            this.hourScheduleLabel.Name = "hourScheduleLabel";
            this.hourScheduleLabel.Size = new System.Drawing.Size(46, 13);
            this.hourScheduleLabel.TabIndex = 24;
            this.hourScheduleLabel.Text = "Godzina";
            // 
            // HourScheduleGroupBox
            // 
            this.HourScheduleGroupBox.Controls.Add(this.hourDateTimePicker);
            this.HourScheduleGroupBox.Controls.Add(this.hourScheduleLabel);
            this.HourScheduleGroupBox.Location = new System.Drawing.Point(27, 69);
            this.HourScheduleGroupBox.Name = "HourScheduleGroupBox";
            this.HourScheduleGroupBox.Size = new System.Drawing.Size(660, 77);
            this.HourScheduleGroupBox.TabIndex = 26;
            this.HourScheduleGroupBox.TabStop = false;
            this.HourScheduleGroupBox.Text = "Godzina wykonania automatycznej kopii bazy danych";
            // 
            // hourDateTimePicker
            // 
            this.hourDateTimePicker.CustomFormat = "HH:mm";
            this.hourDateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.hourDateTimePicker.Location = new System.Drawing.Point(100, 32);
            this.hourDateTimePicker.Name = "hourDateTimePicker";
            this.hourDateTimePicker.ShowUpDown = true;
            this.hourDateTimePicker.Size = new System.Drawing.Size(91, 20);
            this.hourDateTimePicker.TabIndex = 26;
            // 
            // patternScheduleGroupBox
            // 
            this.patternScheduleGroupBox.Controls.Add(this.dailyPanel);
            this.patternScheduleGroupBox.Controls.Add(this.weeklyPanel);
            this.patternScheduleGroupBox.Controls.Add(this.monthlyPanel);
            this.patternScheduleGroupBox.Controls.Add(this.dailyRadioButton);
            this.patternScheduleGroupBox.Controls.Add(this.weeklyRadioButton);
            this.patternScheduleGroupBox.Controls.Add(this.monthlyRadioButton);
            this.patternScheduleGroupBox.Location = new System.Drawing.Point(27, 152);
            this.patternScheduleGroupBox.Name = "patternScheduleGroupBox";
            this.patternScheduleGroupBox.Size = new System.Drawing.Size(660, 191);
            this.patternScheduleGroupBox.TabIndex = 27;
            this.patternScheduleGroupBox.TabStop = false;
            this.patternScheduleGroupBox.Text = "Wzór rekurencyjny harmonogramu";
            // 
            // stateScheduleCheckbox
            // 
            this.stateScheduleCheckbox.AutoSize = true;
            this.stateScheduleCheckbox.Checked = true;
            this.stateScheduleCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.stateScheduleCheckbox.Location = new System.Drawing.Point(140, 393);
            this.stateScheduleCheckbox.Name = "stateScheduleCheckbox";
            this.stateScheduleCheckbox.Size = new System.Drawing.Size(65, 17);
            this.stateScheduleCheckbox.TabIndex = 29;
            this.stateScheduleCheckbox.Text = "aktywny";
            this.stateScheduleCheckbox.UseVisualStyleBackColor = true;
            this.stateScheduleCheckbox.CheckedChanged += new System.EventHandler(this.stateScheduleCheckbox_CheckedChanged);
            // 
            // stateScheduleLabel
            // 
            this.stateScheduleLabel.AutoSize = true;
            this.stateScheduleLabel.Location = new System.Drawing.Point(24, 394);
            this.stateScheduleLabel.Name = "stateScheduleLabel";
            this.stateScheduleLabel.Size = new System.Drawing.Size(110, 13);
            this.stateScheduleLabel.TabIndex = 28;
            this.stateScheduleLabel.Text = "Status harmonogramu";
            // 
            // scheduleErrorProvider
            // 
            this.scheduleErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.scheduleErrorProvider.ContainerControl = this;
            // 
            // isOldestFileDeletingCheckBox
            // 
            this.isOldestFileDeletingCheckBox.AutoSize = true;
            this.isOldestFileDeletingCheckBox.Location = new System.Drawing.Point(27, 359);
            this.isOldestFileDeletingCheckBox.Name = "isOldestFileDeletingCheckBox";
            this.isOldestFileDeletingCheckBox.Size = new System.Drawing.Size(362, 17);
            this.isOldestFileDeletingCheckBox.TabIndex = 31;
            this.isOldestFileDeletingCheckBox.Text = "Czy usuwać najstarsze kopie bazy danych w przypadku braku miejsca?";
            this.isOldestFileDeletingCheckBox.UseVisualStyleBackColor = true;
            // 
            // EditScheduleForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(717, 477);
            this.Controls.Add(this.isOldestFileDeletingCheckBox);
            this.Controls.Add(this.stateScheduleCheckbox);
            this.Controls.Add(this.stateScheduleLabel);
            this.Controls.Add(this.patternScheduleGroupBox);
            this.Controls.Add(this.HourScheduleGroupBox);
            this.Controls.Add(this.saveScheduleButton);
            this.Controls.Add(this.titleEditLabel);
            this.Name = "EditScheduleForm";
            this.Text = "Edycja harmonogramu";
            this.dailyPanel.ResumeLayout(false);
            this.dailyPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dayDailyNumericUpDown)).EndInit();
            this.weeklyPanel.ResumeLayout(false);
            this.weeklyPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.weekWeeklyNumericUpDown)).EndInit();
            this.monthlyPanel.ResumeLayout(false);
            this.monthlyPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.monthsMonthlyNumericUpDown)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.daysMonthlyNumericUpDown)).EndInit();
            this.HourScheduleGroupBox.ResumeLayout(false);
            this.HourScheduleGroupBox.PerformLayout();
            this.patternScheduleGroupBox.ResumeLayout(false);
            this.patternScheduleGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.scheduleErrorProvider)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label titleEditLabel;
        private System.Windows.Forms.Label dayDailyLabel;
        private System.Windows.Forms.Label monthsMonthlyLabel;
        private System.Windows.Forms.RadioButton dailyRadioButton;
        private System.Windows.Forms.RadioButton weeklyRadioButton;
        private System.Windows.Forms.RadioButton monthlyRadioButton;
        private System.Windows.Forms.Label dayMonthly;
        private System.Windows.Forms.Label weekWeeklyLabel;
        private System.Windows.Forms.Label daysWeeklyLabel;
        private System.Windows.Forms.CheckBox mondayCheckBox;
        private System.Windows.Forms.CheckBox tuesdayCheckBox;
        private System.Windows.Forms.CheckBox wednesdayCheckBox;
        private System.Windows.Forms.CheckBox thursdayCheckBox;
        private System.Windows.Forms.CheckBox fridayCheckBox;
        private System.Windows.Forms.CheckBox saturdayCheckBox;
        private System.Windows.Forms.CheckBox sundayCheckBox;
        private System.Windows.Forms.Button saveScheduleButton;
        private System.Windows.Forms.Panel dailyPanel;
        private System.Windows.Forms.Panel weeklyPanel;
        private System.Windows.Forms.Panel monthlyPanel;
        private System.Windows.Forms.Label hourScheduleLabel;
        private System.Windows.Forms.GroupBox HourScheduleGroupBox;
        private System.Windows.Forms.GroupBox patternScheduleGroupBox;
        private System.Windows.Forms.DateTimePicker hourDateTimePicker;
        private System.Windows.Forms.CheckBox stateScheduleCheckbox;
        private System.Windows.Forms.Label stateScheduleLabel;
        private System.Windows.Forms.ErrorProvider scheduleErrorProvider;
        private System.Windows.Forms.CheckBox isOldestFileDeletingCheckBox;
        private System.Windows.Forms.NumericUpDown dayDailyNumericUpDown;
        private System.Windows.Forms.NumericUpDown weekWeeklyNumericUpDown;
        private System.Windows.Forms.NumericUpDown monthsMonthlyNumericUpDown;
        private System.Windows.Forms.NumericUpDown daysMonthlyNumericUpDown;
    }
}
