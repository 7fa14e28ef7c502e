/*
 * Drives the archiver windows end to end through ArchiverManager against the StandIn API. Each
 * test writes the encrypted access code and activation result beside the client assembly, then
 * calls CreateArchive or ShowArchives. A UiDriver script clicks through the form that opens, and
 * the driver collects the message-box texts. xUnit builds a new instance per test, so the
 * constructor receives the shared StandIn and Dispose removes both activation files before the
 * next test. With a plan, Activate also posts the same plan to the StandIn under the new access
 * code, so the local result file and the server's answer agree.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Windows.Forms;
using CloudApiClient.FormsViews;
using CloudApiClient.Helpers;
using Newtonsoft.Json;
using WelleVex.ApiInternal.Activation;
using WelleVex.ApiInternal.Archiver;
using Xunit;

namespace CloudApiClient.Tests
{
    /// <summary>
    /// The archiver as the program opens it: through ArchiverManager, with the access code and the plan
    /// of the local activation files.
    /// </summary>
    [Collection("stand-in")]
    public class ArchiverTests : IDisposable
    {
        private readonly StandIn standIn;

        public ArchiverTests(StandIn standIn)
        {
            this.standIn = standIn;
        }

        /// <summary>
        /// Paths are built in the folder of the assembly that holds Client, so the activation files
        /// land beside the client library.
        /// </summary>
        private static string LocalFile(string name)
        {
            return Path.Combine(Path.GetDirectoryName(typeof(Client).Assembly.Location), name);
        }

        /// <summary>
        /// Writes the access code and the activation result, with the plan or without one, as an
        /// activation leaves them; with a plan, the stand-in gets the same plan for that access code.
        /// </summary>
        private string Activate(bool withPlan)
        {
            // A fresh GUID per test keeps the plan posted for this test apart from plans posted by
            // earlier tests under other access codes.
            string accessCode = Guid.NewGuid().ToString();
            File.WriteAllBytes(LocalFile(Consts.LocalFileName.AccessFile), ActivationHelper.EncryptAccessCode(accessCode));
            // The later label checks rest on these numbers: 10 * 1024 * 1024 = 10485760 bytes is
            // expected as "10 MB", 86400 seconds (one day) as "1 dzień", and the 22:00 schedule
            // time as "22:00".
            var plan = new ArchiverPlanModel
            {
                Name = "Standard", SpaceSizeBytes = 10 * 1024 * 1024, SendingDatabaseFrequencyInSeconds = 86400, DailyLimitSendingDatabase = 5,
                LimitQuantityFilesOnServer = 3, ScheduleType = "Daily", DailyCount = 2, ScheduleTime = new TimeSpan(22, 0, 0)
            };
            // Serializing the ArchiverPlanModel and reading it back as ArchiverPlanInfo copies the
            // properties whose names match between the two types.
            File.WriteAllBytes(LocalFile(Consts.LocalFileName.ActivationResultFile), ActivationHelper.ActivationResultToFile(new ActivationResultModel
            {
                Result = WelleVex.Enums.ActivationResult.Success,
                ActivationCode = accessCode,
                ArchiverPlan = withPlan ? JsonConvert.DeserializeObject<ArchiverPlanInfo>(JsonConvert.SerializeObject(plan)) : null
            }));
            if (withPlan)
            {
                // The AccessCode header tells the StandIn which access code the plan posted to
                // Test/GivePlan belongs to.
                using (var web = new WebClient())
                {
                    web.Headers[WelleVex.Consts.WebApiAuthorizationVerbs.AccessCode] = accessCode;
                    web.UploadString(standIn.Url + "/Test/GivePlan", JsonConvert.SerializeObject(plan));
                }
            }
            return accessCode;
        }

        /// <summary>
        /// Runs after every test, even a failed one. File.Delete does nothing for an absent file,
        /// so a test that wrote no files still ends cleanly.
        /// </summary>
        public void Dispose()
        {
            File.Delete(LocalFile(Consts.LocalFileName.AccessFile));
            File.Delete(LocalFile(Consts.LocalFileName.ActivationResultFile));
        }

        /// <summary>
        /// Scripts run on the UI thread, so Application.DoEvents keeps the form processing updates
        /// while the condition is polled every 50 ms. After 20 seconds the final Assert.True fails
        /// the test.
        /// </summary>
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

        /// <summary>
        /// Gives the tab page names in order; which tabs exist tells which mode the archiver form
        /// opened in.
        /// </summary>
        private static string[] Tabs(Form form)
        {
            return UiDriver.Get<TabControl>(form, "archiverTabControl").TabPages.Cast<TabPage>().Select(page => page.Name).ToArray();
        }

        [Fact]
        public void WithoutActivationTheArchiverSaysSo()
        {
            // No activation files exist here, and the script closes every window. Both calls are
            // expected to raise the same message box and nothing else.
            using (var driver = new UiDriver(form => form.Close()))
            {
                var manager = new ArchiverManager("Kadry", "1.2.0.0");
                manager.CreateArchive();
                manager.ShowArchives();
                Assert.Equal(new[] { "Brak aktywacji", "Brak aktywacji" }, driver.Messages);
            }
        }

        [Fact]
        public void LocalDatabaseIsUploadedThenListedWithThePlanAndRestored()
        {
            string accessCode = Activate(true);
            // The first database listed for this application and version receives known text, so
            // its upload, listing and restore can be checked byte for byte.
            var database = DatabaseConnector.Create().GetDatabases("Kadry", "1.2")[0];
            string content = "database " + accessCode;
            File.WriteAllText(database.Filepath, content);
            var manager = new ArchiverManager("Kadry", "1.2.0.0");

            // driver is declared before the using so the script lambda can read driver.Messages.
            // The lambda only runs once a form opens, which is after the assignment.
            UiDriver driver = null;
            using (driver = new UiDriver(form =>
            {
                // With an activation, CreateArchive opens the form with only the create-archive
                // tab.
                Assert.Equal(new[] { "createArchiveTabPage" }, Tabs(form));
                var local = UiDriver.Get<DataGridView>(form, "localFilesDataGridView");
                WaitFor(() => local.Rows.Count > 0);
                // A row must be current before archiveButton is clicked, so the first local file
                // is selected.
                local.CurrentCell = local[0, 0];
                UiDriver.Click(form, "archiveButton");
                // Waits for the confirmation box; closing the form afterwards lets CreateArchive
                // return.
                WaitFor(() => driver.Messages.Count == 1);
                form.Close();
            }))
            {
                manager.CreateArchive();
                Assert.Equal(new[] { "Kopia bazy danych została zarchiwizowana." }, driver.Messages);
            }

            using (driver = new UiDriver(form =>
            {
                Assert.Equal(new[] { "archiverTabPage" }, Tabs(form));
                // The plan labels fill in asynchronously, so the wait ends only when both the name
                // and the schedule type are shown. The plan's "Daily" type is expected as
                // "Dzienny".
                WaitFor(() => Label(form, "namePlanResultLabel") == "Standard" && Label(form, "scheduleTypePlanResultLabel") == "Dzienny");
                Assert.Equal("10 MB", Label(form, "sizePlanResultLabel"));
                Assert.Equal("1 dzień", Label(form, "frequencyPlanResultLabel"));
                Assert.Equal("5", Label(form, "dailyLimitPlanResultLabel"));
                Assert.Equal("3", Label(form, "filesLimitPlanResultLabel"));
                Assert.Equal("22:00", Label(form, "hourSchedulePlanResultLabel"));

                var stored = UiDriver.Get<DataGridView>(form, "storageFilesDataGridView");
                // Waiting for four columns ensures the grid is bound. Column 1 holds the name,
                // column 2 the size and column 3 the date.
                WaitFor(() => stored.Rows.Count > 0 && stored.Columns.Count == 4);
                Assert.Equal(Path.GetFileName(database.Filepath), stored[1, 0].Value);
                // Size is the text length plus " B". "database " (9 characters) plus a
                // 36-character GUID gives "45 B"; the text is ASCII, so characters equal bytes.
                Assert.Equal(content.Length + " B", stored[2, 0].Value);
                Assert.Equal(DateTime.Today, ((DateTime)stored[3, 0].Value).Date);
                stored.CurrentCell = stored[1, 0];
                // The local copy is removed before restoring. The final assertion reads the
                // restored bytes from TempFiles/file1.jpg in the temp folder.
                File.Delete(database.Filepath);
                UiDriver.Click(form, "restoreDatabaseButton");
                WaitFor(() => driver.Messages.Count == 1);
                form.Close();
            }))
            {
                manager.ShowArchives();
                Assert.Equal(new[] { "Kopia bazy danych została poprawnie przywrócona." }, driver.Messages);
            }
            Assert.Equal(content, File.ReadAllText(Path.Combine(Path.GetTempPath(), "TempFiles", "file1.jpg")));
        }

        [Fact]
        public void ChangedScheduleIsKeptByTheServerAndShown()
        {
            Activate(true);
            var manager = new ArchiverManager("Kadry", "1.2.0.0");
            UiDriver driver = null;
            using (driver = new UiDriver(form =>
            {
                // Clicking editScheduleButton opens EditScheduleForm modally on the UI thread, and
                // the driver hands that dialog to this same script. The script picks weekly on
                // Monday and Friday at 07:05 and saves. The main form is closed only after the
                // dialog returns.
                if (form is EditScheduleForm)
                {
                    UiDriver.Get<RadioButton>(form, "weeklyRadioButton").Checked = true;
                    UiDriver.Get<CheckBox>(form, "mondayCheckBox").Checked = true;
                    UiDriver.Get<CheckBox>(form, "fridayCheckBox").Checked = true;
                    UiDriver.Get<DateTimePicker>(form, "hourDateTimePicker").Value = DateTime.Today.AddHours(7).AddMinutes(5);
                    UiDriver.Click(form, "saveScheduleButton");
                    return;
                }
                // The edit button is used only once it is enabled and the initial Daily schedule
                // has loaded.
                WaitFor(() => UiDriver.Get<Button>(form, "editScheduleButton").Enabled && Label(form, "scheduleTypePlanResultLabel") == "Dzienny");
                UiDriver.Click(form, "editScheduleButton");
                form.Close();
            }))
            {
                manager.ShowArchives();
                Assert.Equal(new[] { "Harmonogram został zaktualizowany" }, driver.Messages);
            }

            // A second ShowArchives reads the schedule back from the StandIn, showing the change
            // was kept by the server and not only displayed in the first window.
            using (new UiDriver(form =>
            {
                WaitFor(() => Label(form, "scheduleTypePlanResultLabel") == "Tygodniowy");
                Assert.Equal("07:05", Label(form, "hourSchedulePlanResultLabel"));
                Assert.Contains("Poniedziałek, Piątek", Label(form, "scheduleValuePlanResultLabel"));
                form.Close();
            }))
            {
                manager.ShowArchives();
            }
        }

        [Fact]
        public void WithoutPlanTheNoPlanInformationIsShown()
        {
            // No plan is written into the result file, and none is posted to the StandIn.
            Activate(false);
            var manager = new ArchiverManager("Kadry", "1.2.0.0");
            int shown = 0;
            using (new UiDriver(form =>
            {
                // Both CreateArchive and ShowArchives open a form here; the single tab tells which
                // call opened it.
                if (Tabs(form).Single() == "createArchiveTabPage")
                {
                    Assert.False(UiDriver.Get<Button>(form, "archiveButton").Enabled);
                    Assert.Equal("Brak planu E-Archiwizatora", Label(form, "titleListLocalFilesLabel"));
                }
                else
                {
                    Assert.True(UiDriver.Get<Label>(form, "noArchiverPlanLabel").Visible);
                    Assert.False(UiDriver.Get<DataGridView>(form, "storageFilesDataGridView").Enabled);
                }
                shown++;
                form.Close();
            }))
            {
                manager.CreateArchive();
                manager.ShowArchives();
            }
            // Counting proves both calls really opened a window; a form that never appeared would
            // leave its assertions unrun.
            Assert.Equal(2, shown);
        }
    }
}
