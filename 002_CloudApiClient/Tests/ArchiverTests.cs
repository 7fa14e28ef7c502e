using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Windows.Forms;
using CloudApiClient.FormsViews;
using Newtonsoft.Json;
using WelleVex.ApiInternal.Archiver;
using Xunit;

namespace CloudApiClient.Tests
{
    [Collection("stand-in")]
    public class ArchiverTests
    {
        private readonly StandIn standIn;

        public ArchiverTests(StandIn standIn)
        {
            this.standIn = standIn;
        }

        private void GivePlan(string accessCode)
        {
            using (var web = new WebClient())
            {
                web.Headers[WelleVex.Consts.WebApiAuthorizationVerbs.AccessCode] = accessCode;
                web.UploadString(standIn.Url + "/Test/GivePlan", JsonConvert.SerializeObject(new ArchiverPlanModel
                {
                    Name = "Standard", SpaceSizeBytes = 10 * 1024 * 1024, DailyLimitSendingDatabase = 5, LimitQuantityFilesOnServer = 3,
                    ScheduleType = "Daily", DailyCount = 2, ScheduleTime = new TimeSpan(22, 0, 0)
                }));
            }
        }

        private static void WaitFor(Func<bool> condition)
        {
            var watch = Stopwatch.StartNew();
            while (!condition() && watch.Elapsed < TimeSpan.FromSeconds(20))
            {
                Application.DoEvents();
                Thread.Sleep(50);
            }
            Assert.True(condition());
        }

        private static string Label(Form form, string name)
        {
            return UiDriver.Get<Label>(form, name).Text;
        }

        private static EArchiverForm NewForm(string accessCode)
        {
            return new EArchiverForm(true, accessCode, new Client("http://archiver-api.example:8088/api"), "Kadry", "1.2", null, new ArchiverPlanInfo());
        }

        [Fact]
        public void WithoutActivationTheArchiverSaysSo()
        {
            using (var driver = new UiDriver(form => form.Close()))
            {
                var manager = new ArchiverManager("Kadry", "1.2.0.0");
                manager.CreateArchive();
                manager.ShowArchives();
                Assert.Equal(new[] { "Brak aktywacji", "Brak aktywacji" }, driver.Messages);
            }
        }

        [Fact]
        public void LocalDatabaseIsUploadedListedAndRestored()
        {
            string accessCode = Guid.NewGuid().ToString();
            GivePlan(accessCode);
            var database = DatabaseConnector.Create().GetDatabases("Kadry", "1.2")[0];

            string content = "database " + accessCode;
            File.WriteAllText(database.Filepath, content);
            UiDriver driver = null;
            using (driver = new UiDriver(form =>
            {
                WaitFor(() => Label(form, "namePlanResultLabel") == "Standard" && Label(form, "scheduleTypePlanResultLabel") == "Dzienny");
                Assert.Equal("10 MB", Label(form, "sizePlanResultLabel"));
                Assert.Equal("22:00", Label(form, "hourSchedulePlanResultLabel"));

                var tabs = UiDriver.Get<TabControl>(form, "archiverTabControl");
                tabs.SelectedTab = UiDriver.Get<TabPage>(form, "createArchiveTabPage");
                var local = UiDriver.Get<DataGridView>(form, "localFilesDataGridView");
                WaitFor(() => local.Rows.Count > 0);
                local.CurrentCell = local[0, 0];
                UiDriver.Click(form, "archiveButton");
                WaitFor(() => driver.Messages.Count == 1);

                tabs.SelectedTab = UiDriver.Get<TabPage>(form, "archiverTabPage");
                var stored = UiDriver.Get<DataGridView>(form, "storageFilesDataGridView");
                WaitFor(() => stored.Rows.Count > 0 && stored.Columns.Count == 4);
                Assert.Equal(Path.GetFileName(database.Filepath), stored[1, 0].Value);
                Assert.Equal(content.Length + " B", stored[2, 0].Value);
                Assert.Equal(DateTime.Today, ((DateTime)stored[3, 0].Value).Date);
                stored.CurrentCell = stored[1, 0];
                UiDriver.Click(form, "restoreDatabaseButton");
                WaitFor(() => driver.Messages.Count == 2);
                form.Close();
            }))
            using (var archiver = NewForm(accessCode))
            {
                archiver.ShowDialog();
                Assert.Equal(new[] { "Kopia bazy danych została zarchiwizowana.", "Kopia bazy danych została poprawnie przywrócona." }, driver.Messages);
            }
            Assert.Equal(content, File.ReadAllText(Path.Combine(Path.GetTempPath(), "TempFiles", "file1.jpg")));
        }
    
        [Fact]
        public void ChangedScheduleIsKeptByTheServerAndShown()
        {
            string accessCode = Guid.NewGuid().ToString();
            GivePlan(accessCode);
            UiDriver driver = null;
            using (driver = new UiDriver(form =>
            {
                if (form is EditScheduleForm)
                {
                    UiDriver.Get<RadioButton>(form, "weeklyRadioButton").Checked = true;
                    UiDriver.Get<CheckBox>(form, "mondayCheckBox").Checked = true;
                    UiDriver.Get<CheckBox>(form, "fridayCheckBox").Checked = true;
                    UiDriver.Get<DateTimePicker>(form, "hourDateTimePicker").Value = DateTime.Today.AddHours(7).AddMinutes(5);
                    UiDriver.Click(form, "saveScheduleButton");
                    return;
                }
                WaitFor(() => UiDriver.Get<Button>(form, "editScheduleButton").Enabled && Label(form, "scheduleTypePlanResultLabel") == "Dzienny");
                UiDriver.Click(form, "editScheduleButton");
                form.Close();
            }))
            using (var archiver = NewForm(accessCode))
            {
                archiver.ShowDialog();
                Assert.Equal(new[] { "Harmonogram został zaktualizowany" }, driver.Messages);
            }

            using (new UiDriver(form =>
            {
                WaitFor(() => Label(form, "scheduleTypePlanResultLabel") == "Tygodniowy");
                Assert.Equal("07:05", Label(form, "hourSchedulePlanResultLabel"));
                Assert.Contains("Poniedziałek, Piątek", Label(form, "scheduleValuePlanResultLabel"));
                form.Close();
            }))
            using (var archiver = NewForm(accessCode))
            {
                archiver.ShowDialog();
            }
        }

        [Fact]
        public void WithoutPlanTheNoPlanInformationIsShown()
        {
            using (new UiDriver(form =>
            {
                WaitFor(() => UiDriver.Get<Label>(form, "noArchiverPlanLabel").Visible);
                Assert.False(UiDriver.Get<Button>(form, "archiveButton").Enabled);
                Assert.Equal("Brak planu E-Archiwizatora", Label(form, "titleListLocalFilesLabel"));
                form.Close();
            }))
            using (var archiver = NewForm(Guid.NewGuid().ToString()))
            {
                archiver.ShowDialog();
            }
        }
    }
}
