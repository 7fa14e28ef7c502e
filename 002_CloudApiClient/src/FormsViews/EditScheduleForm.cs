/*
 * Lets the user create or edit a database copy schedule (daily, weekly or monthly recurrence, time
 * of day, active flag) and sends it through Client. The constructor fills the controls from an
 * existing ArchiverSchedule, or sets daily defaults, and also reads the oldest-copy-deletion flag
 * from the registry. The save click checks only the fields of the selected pattern and builds a
 * new ArchiverSchedule. It passes that schedule to UpdateScheduleInDb and writes the flag back to
 * the registry. The update callbacks set Schedule and DialogResult for the code that opened the
 * form, and the radio handlers switch between the pattern panels.
 */
using System;
using System.Text;
using System.Windows.Forms;
using CloudApiClient.Helpers;
using WelleVex.ApiInternal.Archiver;
using Microsoft.Win32;

namespace CloudApiClient.FormsViews
{
    public partial class EditScheduleForm : Form
    {

        /// <summary>
        /// Used by UpdateScheduleInDb, so it must be set before the save button is clicked.
        /// </summary>
        public Client Client { get; set; }
        /// <summary>
        /// Assigned only in the success callback, to the schedule that was sent. The constructor's
        /// schedule argument is not stored here.
        /// </summary>
        public ArchiverSchedule Schedule { get; set; }
        public EditScheduleForm(Client client, ArchiverSchedule schedule)
        {
            InitializeComponent();
            FormBorderStyle = FormBorderStyle.FixedSingle;
            CenterToScreen();
            Client = client;
            // GetValue returns null when the key is absent, and the false default when only the
            // value is absent.
            var oldestFile = Registry.GetValue("HKEY_CURRENT_USER\\RalvenixAccessCode", "IsOldestFileDeleting", false);
            bool isDelete;
            // Going through a string accepts both the bool default and the "True"/"False" text
            // that Registry.SetValue stores for a bool. A null from a missing key becomes "",
            // which fails to parse, so the box stays unchecked.
            var isConvert = Boolean.TryParse(Convert.ToString(oldestFile), out isDelete);
            isOldestFileDeletingCheckBox.Checked = isConvert && isDelete;
            if (schedule != null)
            {
                // The time is given in the picker's own "HH:mm" format ("14:30"), which every
                // runtime's picker parses as today at 14:30.
                hourDateTimePicker.Text = schedule.ScheduleTime.ToString(@"hh\:mm");
                stateScheduleCheckbox.Checked = schedule.IsActive;
                // A type other than these three matches no case, so the daily button stays checked
                // from the designer and no panel is hidden here.
                switch (schedule.ScheduleType)
                {
                    case "Daily":
                        dailyRadioButton.Checked = true;
                        weeklyPanel.Hide();
                        monthlyPanel.Hide();
                        dayDailyNumericUpDown.Text = schedule.DailyCount.ToString();
                        break;
                    case "Weekly":
                        weeklyRadioButton.Checked = true;
                        dailyPanel.Hide();
                        monthlyPanel.Hide();
                        weekWeeklyNumericUpDown.Text = schedule.WeeklyCount.ToString();
                        // The parsed result is matched against the Polish checkbox captions, while
                        // the save step writes English day names.
                        var weekDays = schedule.DayInWeek.Parse();
                        if (weekDays.Contains("Poniedziałek")) mondayCheckBox.Checked = true;
                        if (weekDays.Contains("Wtorek")) tuesdayCheckBox.Checked = true;
                        if (weekDays.Contains("Środa")) wednesdayCheckBox.Checked = true;
                        if (weekDays.Contains("Czwartek")) thursdayCheckBox.Checked = true;
                        if (weekDays.Contains("Piątek")) fridayCheckBox.Checked = true;
                        if (weekDays.Contains("Sobota")) saturdayCheckBox.Checked = true;
                        if (weekDays.Contains("Niedziela")) sundayCheckBox.Checked = true;
                        break;
                    case "Monthly":
                        monthlyRadioButton.Checked = true;
                        dailyPanel.Hide();
                        weeklyPanel.Hide();
                        daysMonthlyNumericUpDown.Text = schedule.MonthlyDay.ToString();
                        monthsMonthlyNumericUpDown.Text = schedule.MonthlyMonthCount.ToString();
                        break;
                }
                // Enter triggers the save only when an existing schedule is being edited.
                AcceptButton = saveScheduleButton;
            }
            else
            {
                dailyRadioButton.Checked = true;
                weeklyPanel.Hide();
                monthlyPanel.Hide();
            }
        }


        /// <summary>
        /// Builds a fresh ArchiverSchedule rather than changing the one passed to the constructor.
        /// Each failed check sets an ErrorProvider message and sends nothing. Each passed check
        /// clears the message on that control.
        /// </summary>
        private void saveScheduleButton_Click(object sender, EventArgs e)
        {
            var schedule = new ArchiverSchedule();
            TimeSpan scheduleTime;
            // The picker shows "HH:mm", so for example "14:30" parses to 14:30:00. If the parse
            // fails, no other field is checked.
            var result = TimeSpan.TryParse(hourDateTimePicker.Text, out scheduleTime);
            if (result)
            {
                schedule.ScheduleTime = scheduleTime;
                schedule.IsActive = stateScheduleCheckbox.Checked;
                // These three ifs are independent, but the radio buttons share one group box, so
                // only one branch runs.
                if (dailyRadioButton.Checked)
                {
                    int dailyCount;
                    if (Int32.TryParse(dayDailyNumericUpDown.Text, out dailyCount) && dailyCount > 0)
                    {
                        schedule.DailyCount = dailyCount;
                        schedule.ScheduleType = "Daily";
                        UpdateScheduleInDb(schedule);
                        // The flag is written after the update call in each branch, whatever the
                        // callback outcome.
                        Registry.SetValue("HKEY_CURRENT_USER\\RalvenixAccessCode", "IsOldestFileDeleting", isOldestFileDeletingCheckBox.Checked);
                        scheduleErrorProvider.SetError(dayDailyNumericUpDown, "");
                    }
                    else
                    {
                        scheduleErrorProvider.SetError(dayDailyNumericUpDown, "Proszę podać poprawną liczbę dni");
                    }
                }
                if (weeklyRadioButton.Checked)
                {
                    var days = new StringBuilder();
                    int weeklyCount;
                    if (Int32.TryParse(weekWeeklyNumericUpDown.Text, out weeklyCount) && weeklyCount > 0)
                    {
                        schedule.WeeklyCount = weeklyCount;
                        // Every day but Sunday adds a trailing comma; Sunday is last and adds
                        // none.
                        if (mondayCheckBox.Checked) days.Append("Monday,");
                        if (tuesdayCheckBox.Checked) days.Append("Tuesday,");
                        if (wednesdayCheckBox.Checked) days.Append("Wednesday,");
                        if (thursdayCheckBox.Checked) days.Append("Thursday,");
                        if (fridayCheckBox.Checked) days.Append("Friday,");
                        if (saturdayCheckBox.Checked) days.Append("Saturday,");
                        if (sundayCheckBox.Checked) days.Append("Sunday");
                        if (days.Length > 0)
                        {
                            var dayInWeek = days.ToString();
                            if (dayInWeek.EndsWith(","))
                            {
                                // Example: Monday and Friday give "Monday,Friday,", which is
                                // trimmed to "Monday,Friday". With Sunday checked, nothing is
                                // trimmed.
                                dayInWeek = dayInWeek.Remove(dayInWeek.LastIndexOf(","));
                            }
                            schedule.DayInWeek = dayInWeek;
                            schedule.ScheduleType = "Weekly";
                            UpdateScheduleInDb(schedule);
                            Registry.SetValue("HKEY_CURRENT_USER\\RalvenixAccessCode", "IsOldestFileDeleting", isOldestFileDeletingCheckBox.Checked);
                            scheduleErrorProvider.SetError(sundayCheckBox, "");
                        }
                        else
                        {
                            scheduleErrorProvider.SetError(sundayCheckBox, "Proszę wybrać przynajmniej jeden dzień tygodnia");
                        }
                        scheduleErrorProvider.SetError(weekWeeklyNumericUpDown, "");
                    }
                    else
                    {
                        scheduleErrorProvider.SetError(weekWeeklyNumericUpDown, "Proszę podać poprawną liczbę tygodni");
                    }
                }
                if (monthlyRadioButton.Checked)
                {
                    int monthlyDay;
                    var isMonthlyDayParsed = Int32.TryParse(daysMonthlyNumericUpDown.Text, out monthlyDay);
                    if (isMonthlyDayParsed && (monthlyDay > 0) && (monthlyDay < 32))
                    {
                        // The message is only informational; the save continues with the chosen
                        // day.
                        if (monthlyDay > 28)
                        {
                            MessageBox.Show(string.Format("Niektóre miesiące posiadają mniej niż {0} dni. Jeśli taka sytuacja wystąpi to archiwizacja nastąpi w ostatnim dniu miesiąca", monthlyDay));
                        }
                        schedule.MonthlyDay = monthlyDay;
                        // These fields are set before the month count is checked. If that count
                        // fails, this object is dropped unsent.
                        schedule.ScheduleType = "Monthly";

                        int monthlyMonthCount;
                        if (Int32.TryParse(monthsMonthlyNumericUpDown.Text, out monthlyMonthCount) && monthlyMonthCount > 0)
                        {
                            schedule.MonthlyMonthCount = monthlyMonthCount;
                            UpdateScheduleInDb(schedule);
                            Registry.SetValue("HKEY_CURRENT_USER\\RalvenixAccessCode", "IsOldestFileDeleting", isOldestFileDeletingCheckBox.Checked);
                            scheduleErrorProvider.SetError(monthsMonthlyNumericUpDown, "");
                        }
                        else
                        {
                            scheduleErrorProvider.SetError(monthsMonthlyNumericUpDown, "Proszę podać poprawną liczbę miesięcy");
                        }
                        scheduleErrorProvider.SetError(daysMonthlyNumericUpDown, "");
                    }
                    else
                    {
                        scheduleErrorProvider.SetError(daysMonthlyNumericUpDown, "Proszę podać poprawny dzień miesiąca");
                    }
                }
                // Cleared even if the pattern branch failed, since it concerns only the time.
                scheduleErrorProvider.SetError(hourDateTimePicker, "");
            }
            else
            {
                scheduleErrorProvider.SetError(hourDateTimePicker, "Proszę podać poprawną godzinę (hh:mm)");
            }
        }

        /// <summary>
        /// On success, Schedule holds the sent object and DialogResult becomes OK. On failure, a
        /// message is shown and the result is Retry. On a modal form, either value closes the
        /// dialog, and the caller decides what Retry means.
        /// </summary>
        private void UpdateScheduleInDb(ArchiverSchedule schedule)
        {
            Client.UpdateArchiverSchedule(schedule,
                (result, response) =>
                {
                    Schedule = schedule;
                    DialogResult = DialogResult.OK;
                },
                response =>
                {
                    MessageBox.Show("Niestety nie udało się zapisać zmiany harmonogramu");
                    DialogResult = DialogResult.Retry;
                });
        }

        /// <summary>
        /// The three panels overlap inside the group box, so each handler shows its own panel and
        /// hides the other two.
        /// </summary>
        private void dailyRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            dailyPanel.Show();
            weeklyPanel.Hide();
            monthlyPanel.Hide();
        }

        private void weeklyRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            dailyPanel.Hide();
            weeklyPanel.Show();
            monthlyPanel.Hide();
        }

        private void monthlyRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            dailyPanel.Hide();
            weeklyPanel.Hide();
            monthlyPanel.Show();
        }

        private void stateScheduleCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            // Keeps the caption in line with the state, e.g. unchecking shows "nieaktywny".
            stateScheduleCheckbox.Text = stateScheduleCheckbox.Checked ? "aktywny" : "nieaktywny";
        }
    }
}
