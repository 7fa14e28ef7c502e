/*
 * Hosts a two-tab window for cloud archives of local databases: one tab lists stored archives with
 * plan and schedule details and restores a chosen copy, the other lists local databases and
 * uploads one. The constructor picks which tabs stay, then either shows the no-plan state at once
 * or loads data when the form is first shown. Loading goes through Client callbacks, and every
 * grid, label and progress-bar change is queued to the UI thread with BeginInvoke through the
 * delegate types and their matching *Method handlers. Controls are found by their designer Name
 * strings, so those names, the tab page keys and grid column positions must stay in step with this
 * code.
 */
using WelleVex.ApiInternal.Archiver;
using System.Drawing;
using System.Windows.Forms;
using CloudApiClient.FluentClient;
using CloudApiClient.Helpers;
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;


namespace CloudApiClient.FormsViews
{
    public class EArchiverForm : Form
    {
        #region Variables

        /// <summary>
        /// Designer component container; released in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private TabControl archiverTabControl;
        private TabPage archiverTabPage;
        private TabPage createArchiveTabPage;
        private Label planEALabel;
        private Label frequencyPlanLabel;
        private Label dailyLimitPlanLabel;
        private Label fileLimitLabel;
        private Label periodValidityPlanLabel;
        private Label schedulePlanLabel;
        private Label scheduleTypeLabel;
        private Label namePlanLabel;
        private Label pricePlanLabel;
        private Label sizePlanLabel;
        private Label scheduleValuePlanLabel;
        private Label titleArchivesLabel;
        private Button editScheduleButton;
        private Button restoreDatabaseButton;
        private Label titleListLocalFilesLabel;
        private Button archiveButton;
        private Label hourLabel;
        private Panel archiverPlanPanel;
        private CheckBox removeOldCopiesCheckBox;
        private DataGridView storageFilesDataGridView;
        private DataGridView localFilesDataGridView;
        private Label scheduleValuePlanResultLabel;
        private Label hourSchedulePlanResultLabel;
        private Label scheduleTypePlanResultLabel;
        private Label periodValidityPlanResultLabel;
        private Label filesLimitPlanResultLabel;
        private Label dailyLimitPlanResultLabel;
        private Label frequencyPlanResultLabel;
        private Label sizePlanResultLabel;
        private Label pricePlanResultLabel;
        private Label namePlanResultLabel;
        private ProgressBar getArchiveByIdProgressBar;
        private ProgressBar archiveDatabaseProgressBar;
        private Label stateScheduleLabel;
        private Label stateScheduleResultLabel;
        private Label noArchiverPlanLabel;

        /// <summary>
        /// Assigned to Client.AccessCode in GetDataMethod; when null or empty, no data is loaded.
        /// </summary>
        private string _accessCode;
        private string _applicationName;
        private Client _client;
        /// <summary>
        /// When false, the constructor hides the schedule edit button.
        /// </summary>
        private bool _isEditScheduleVisible;
        private bool _isUserValidated;
        /// <summary>
        /// Chooses the tab layout: "CreateArchive" keeps only the create tab, "ShowArchives" only
        /// the archives tab, and any other value keeps both.
        /// </summary>
        private string _method;
        /// <summary>
        /// Current schedule: passed to EditScheduleForm and replaced by its result or by whatever
        /// GetArchiverPlan loads.
        /// </summary>
        private ArchiverSchedule _schedule;
        private string _versionNumber;
        /// <summary>
        /// Set true in the constructor and cleared by ShowNoPlanInformationMethod; the tab-change
        /// handler fills the local database grid only while it is true.
        /// </summary>
        private bool _isArchiverPlan;

        #endregion Variables


        #region Properties
        public string AccessCode
        {
            get { return _accessCode; }
            set { _accessCode = value; }
        }

        public string ApplicationName
        {
            get { return _applicationName; }
            set { _applicationName = value; }
        }

        public Client Client
        {
            get { return _client; }
            set { _client = value; }
        }

        public bool IsEditScheduleVisible
        {
            get { return _isEditScheduleVisible; }
            set { _isEditScheduleVisible = value; }
        }

        public bool IsUserValidated
        {
            get { return _isUserValidated; }
            set { _isUserValidated = value; }
        }

        public string Method
        {
            get { return _method; }
            set { _method = value; }
        }

        public ArchiverSchedule Schedule
        {
            get { return _schedule; }
            set { _schedule = value; }
        }

        public string VersionNumber
        {
            get { return _versionNumber; }
            set { _versionNumber = value; }
        }

        public bool IsArchiverPlan
        {
            get { return _isArchiverPlan; }
            set { _isArchiverPlan = value; }
        }

        #endregion

        #region Helpers

        #region Invoke methods

        /// <summary>
        /// Delegate types for BeginInvoke, which queues the matching *Method onto the thread that
        /// owns the target control.
        /// </summary>
        public delegate void SetLabelText(string text, string controlName);
        public delegate void FillStorageFilesDataGridView(List<ArchivesDataGridViewModel> list);
        public delegate void FillLocalFilesDataGridView(List<ArchiverLibraryModel> list);
        public delegate void StartProgressBar(string nameOfProgressBar);
        public delegate void StopProgressBar(string nameOfProgressBar);
        public delegate void ShowNoPlanInformation();
        public delegate void EnableButtonsOnShowArchivesTab();

        /// <summary>
        /// Searches all nested controls for the given name and sets the text of the first match
        /// whose runtime type name is exactly "Label"; an unknown name changes nothing.
        /// </summary>
        public void SetLabelTextMethod(string text, string controlName)
        {
            Control[] ctrls = Controls.Find(controlName, true);

            foreach (Control ctrl in ctrls)
            {
                // A subclass of Label has a different type name and would not match here.
                if (ctrl.GetType().Name == "Label")
                {
                    ctrl.Text = text;
                    return;
                }
            }
        }

        /// <summary>
        /// An empty list binds a one-row placeholder instead of an empty grid. Otherwise column 0
        /// holds the archive Id and is hidden, yet restoreDatabaseButton_Click still reads it to
        /// pick the archive.
        /// </summary>
        public void FillStorageFilesDataGridViewMethod(List<ArchivesDataGridViewModel> list)
        {
            if (list.Count == 0)
            {
                var placeholderRows = new List<StringValue>
                 {
                     new StringValue("Brak zarchiwizowanych plików")
                 };

                // In placeholder mode column 0 holds the message text, so a later restore attempt
                // fails TryParse and asks the user to pick a file.
                storageFilesDataGridView.DataSource = placeholderRows;
                storageFilesDataGridView.Columns[0].HeaderText = "Informacja";
                storageFilesDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            }
            else
            {
                storageFilesDataGridView.DataSource = list;
                storageFilesDataGridView.Columns[0].Visible = false;
                storageFilesDataGridView.Columns[1].HeaderText = "Nazwa pliku";
                storageFilesDataGridView.Columns[2].HeaderText = "Rozmiar";
                storageFilesDataGridView.Columns[3].HeaderText = "Data archiwizacji";
                storageFilesDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            }
        }

        /// <summary>
        /// Binds the local database list; column 2 is the file path that archiveButton_Click reads
        /// for the selected row.
        /// </summary>
        public void FillLocalFilesDataGridViewMethod(List<ArchiverLibraryModel> list)
        {
            localFilesDataGridView.DataSource = list;
            localFilesDataGridView.Columns[0].HeaderText = "Nazwa pliku";
            localFilesDataGridView.Columns[1].HeaderText = "Rozmiar";
            localFilesDataGridView.Columns[2].HeaderText = "Ścieżka pliku";
            localFilesDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
        }

        /// <summary>
        /// Switches the named bar to an animated marquee at speed 30; an unmatched name does
        /// nothing.
        /// </summary>
        public void StartProgressBarMethod(string nameOfProgressBar)
        {

            if (nameOfProgressBar == "getArchiveByIdProgressBar")
            {
                getArchiveByIdProgressBar.Style = ProgressBarStyle.Marquee;
                getArchiveByIdProgressBar.MarqueeAnimationSpeed = 30;
            }

            if (nameOfProgressBar == "archiveDatabaseProgressBar")
            {
                archiveDatabaseProgressBar.Style = ProgressBarStyle.Marquee;
                archiveDatabaseProgressBar.MarqueeAnimationSpeed = 30;
            }

        }

        /// <summary>
        /// Returns the named bar to a static continuous style with its animation speed at 0.
        /// </summary>
        public void StopProgressBarMethod(string nameOfProgressBar)
        {
            if (nameOfProgressBar == "getArchiveByIdProgressBar")
            {
                getArchiveByIdProgressBar.Style = ProgressBarStyle.Continuous;
                getArchiveByIdProgressBar.MarqueeAnimationSpeed = 0;
            }

            if (nameOfProgressBar == "archiveDatabaseProgressBar")
            {
                archiveDatabaseProgressBar.Style = ProgressBarStyle.Continuous;
                archiveDatabaseProgressBar.MarqueeAnimationSpeed = 0;
            }
        }

        /// <summary>
        /// Shows the no-plan label and disables the archive grid; the create-tab controls are
        /// cleared and disabled only when that tab was not removed by the constructor.
        /// </summary>
        public void ShowNoPlanInformationMethod()
        {
            noArchiverPlanLabel.Visible = true;
            storageFilesDataGridView.Enabled = false;

            if (archiverTabControl.TabPages.ContainsKey("createArchiveTabPage"))
            {
                localFilesDataGridView.DataSource = null;
                localFilesDataGridView.Enabled = false;
                // Clearing this stops later tab switches from refilling the local grid.
                IsArchiverPlan = false;
                archiveButton.Enabled = false;
                removeOldCopiesCheckBox.Enabled = false;
                titleListLocalFilesLabel.Text = "Brak planu E-Archiwizatora";
                titleListLocalFilesLabel.ForeColor = Color.Red;
            }
        }

        /// <summary>
        /// Both buttons start disabled in the designer and are enabled here only after plan details
        /// arrive.
        /// </summary>
        public void EnableButtonsOnShowArchivesTabMethod()
        {
            editScheduleButton.Enabled = true;
            restoreDatabaseButton.Enabled = true;
        }


        #endregion
        #endregion


        /// <summary>
        /// Stores the arguments, builds the controls, trims the tabs by method, and wires loading.
        /// archiverPlan is only tested for null.
        /// </summary>
        public EArchiverForm(bool isEditScheduleVisible, string accessCode, Client client, string applicationName,
            string versionNumber, string method = null, ArchiverPlanInfo archiverPlan = null)
        {
            AccessCode = accessCode;
            ApplicationName = applicationName;
            Client = client;
            IsEditScheduleVisible = isEditScheduleVisible;
            Method = method;
            VersionNumber = versionNumber;
            // Set before ShowNoPlanInformationMethod may run below, which can clear it again.
            IsArchiverPlan = true;

            // Must come before any use of the control fields, which stay null until it has run.
            InitializeComponent();

            FormBorderStyle = FormBorderStyle.FixedSingle;
            CenterToScreen();

            // Removing a page here also makes the TabPages.ContainsKey checks in GetDataMethod and
            // ShowNoPlanInformationMethod skip that page's work.
            switch (Method)
            {
                case "CreateArchive":
                    archiverTabControl.TabPages.RemoveByKey("archiverTabPage");
                    break;
                case "ShowArchives":
                    archiverTabControl.TabPages.RemoveByKey("createArchiveTabPage");
                    break;
            }

            if (!IsEditScheduleVisible)
            {
                editScheduleButton.Hide();
            }

            // With a method given but no plan, the no-plan state shows at once and the Shown
            // handler is never attached, so nothing is fetched.
            if (method != null && archiverPlan == null)
            {
                this.ShowNoPlanInformationMethod();
            }
            else
            {
                this.Shown += EArchiverForm_Shown;

                // Tab switching reloads data; the handler is attached unless Method equals one of
                // the two tab page names.
                if (Method != "archiverTabPage" && Method != "createArchiveTabPage")
                {
                    archiverTabControl.SelectedIndexChanged += archiverTabControl_SelectedIndexChanged;
                }
            }
        }

        /// <summary>
        /// Hands GetDataMethod and the ShowResult completion step to WinformsAsyncHelper once the
        /// form is first displayed.
        /// </summary>
        private void EArchiverForm_Shown(object sender, EventArgs e)
        {
            // Run async code here
            WinformsAsyncHelper.ExecuteAsync(this, new WinformsAsyncHelper.Action(GetDataMethod), new WinformsAsyncHelper.Action(ShowResult));
        }

        /// <summary>
        /// Each switch to the create tab rereads the local databases, and each switch to the
        /// archives tab fetches the archive list again.
        /// </summary>
        private void archiverTabControl_SelectedIndexChanged(object sender, EventArgs e)
        {
            var tabControl = sender as TabControl;

            if (tabControl != null && tabControl.SelectedTab == createArchiveTabPage)
            {
                // The database list is read even without a plan; only filling the grid depends on
                // IsArchiverPlan.
                var databaseConnector = DatabaseConnector.Create();
                var databases = databaseConnector.GetDatabases(this.ApplicationName, this.VersionNumber);

                if (this.IsArchiverPlan)
                {
                    localFilesDataGridView.BeginInvoke(new FillLocalFilesDataGridView(this.FillLocalFilesDataGridViewMethod), databases);
                }
            }

            if (tabControl != null && tabControl.SelectedTab == archiverTabPage)
            {
                this.GetArchives();
            }
        }

        #region Buttons

        /// <summary>
        /// Opens the schedule editor modally; only an OK result replaces Schedule and redraws the
        /// schedule labels.
        /// </summary>
        private void editScheduleButton_Click(object sender, EventArgs e)
        {
            using (EditScheduleForm editScheduleForm = new EditScheduleForm(this.Client, this.Schedule))
            {
                DialogResult result = editScheduleForm.ShowDialog();
                if (result == DialogResult.OK)
                {
                    this.Schedule = editScheduleForm.Schedule;
                    this.SetScheduleInformation(this.Schedule);
                    MessageBox.Show("Harmonogram został zaktualizowany");
                }
            }
        }

        /// <summary>
        /// Restores a database from the archive in the selected row: downloads it by Id into a temp
        /// folder and passes that folder and file name to DatabaseConnector.RestoreDatabase.
        /// </summary>
        private void restoreDatabaseButton_Click(object sender, EventArgs e)
        {
            if (storageFilesDataGridView.CurrentCell == null)
            {
                MessageBox.Show("Wybierz plik do ściągnięcia");
            }
            else
            {
                var selectedRowId = storageFilesDataGridView.CurrentCell.RowIndex;
                // Column 0 is the hidden archive Id bound by FillStorageFilesDataGridViewMethod.
                var selectedRowValue = storageFilesDataGridView[0, selectedRowId].Value.ToString();
                int id;

                bool isParsed = Int32.TryParse(selectedRowValue, out id);

                // A non-numeric cell, such as the placeholder text shown when no archives exist,
                // ends here without a request.
                if (!isParsed)
                {
                    MessageBox.Show("Wybierz plik do ściągnięcia");
                }
                else
                {
                    getArchiveByIdProgressBar.BeginInvoke(new StartProgressBar(this.StartProgressBarMethod),
                        "getArchiveByIdProgressBar");

                    // The first callback receives the downloaded archive, the second runs on
                    // failure; each branch stops the progress bar before showing its message.
                    this.Client.GetArchiveById(id, (result, response) =>
                    {
                        // Downloads are written to a "TempFiles" folder under the user's temp
                        // path, created on first use.
                        var tempFilesDirectory = Path.Combine(Path.GetTempPath(), "TempFiles");

                        if (!Directory.Exists(tempFilesDirectory))
                        {
                            Directory.CreateDirectory(tempFilesDirectory);
                        }

                        // The trailing separator keeps a sibling folder such as "TempFiles2" from
                        // matching the prefix test below.
                        var baseDirectory = Path.GetFullPath(tempFilesDirectory).TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
                        // GetFullPath resolves ".." segments in the server-given name, so for
                        // example a name of "..\x.bak" becomes temp\x.bak, which fails the prefix
                        // test and is not written.
                        var filePath = Path.GetFullPath(Path.Combine(tempFilesDirectory, result.Name));

                        if (!filePath.StartsWith(baseDirectory, StringComparison.OrdinalIgnoreCase))
                        {
                            getArchiveByIdProgressBar.BeginInvoke(new StopProgressBar(this.StopProgressBarMethod),
                                "getArchiveByIdProgressBar");

                            MessageBox.Show("Wystąpił błąd, proszę spróbować ponownie.");
                            return;
                        }

                        // File.Create overwrites a file of the same name left by an earlier
                        // restore.
                        using (var stream = File.Create(filePath))
                        {
                            CopyStream.Copy(result.File, stream);
                        }

                        var databaseConnector = DatabaseConnector.Create();

                        getArchiveByIdProgressBar.BeginInvoke(new StopProgressBar(this.StopProgressBarMethod),
                            "getArchiveByIdProgressBar");

                        // RestoreDatabase reports success as a bool, which selects the message.
                        MessageBox.Show(databaseConnector.RestoreDatabase(this.ApplicationName, this.VersionNumber, tempFilesDirectory, result.Name)
                            ? "Kopia bazy danych została poprawnie przywrócona."
                            : "Wystąpił błąd, proszę spróbować ponownie.");
                    }, response =>
                    {
                        getArchiveByIdProgressBar.BeginInvoke(new StopProgressBar(this.StopProgressBarMethod),
                            "getArchiveByIdProgressBar");

                        MessageBox.Show("Wystąpił błąd, proszę spróbować ponownie.");
                    });
                }
            }
        }

        /// <summary>
        /// Uploads the database file in the selected local row, with the check box deciding whether
        /// the oldest stored copies may be deleted when space runs out.
        /// </summary>
        private void archiveButton_Click(object sender, EventArgs e)
        {
            if (localFilesDataGridView.CurrentCell == null)
            {
                MessageBox.Show("Wybierz bazę do zarchiwizowania");
            }
            else
            {
                // The bar starts before the file check, so the missing-file branch below has to
                // stop it again.
                archiveDatabaseProgressBar.BeginInvoke(new StartProgressBar(this.StartProgressBarMethod),
                    "archiveDatabaseProgressBar");

                var selectedRowId = localFilesDataGridView.CurrentCell.RowIndex;
                // Column 2 holds the full file path bound by FillLocalFilesDataGridViewMethod.
                var selectedRowValue = localFilesDataGridView[2, selectedRowId].Value.ToString();

                if (!File.Exists(selectedRowValue))
                {
                    archiveDatabaseProgressBar.BeginInvoke(new StopProgressBar(this.StopProgressBarMethod),
                        "archiveDatabaseProgressBar");
                    MessageBox.Show("Wybrana baza danych nie istnieje");
                    return;
                }

                var createArchive = new CreateArchiveRequestModel()
                {
                    FilePath = selectedRowValue,
                    IsOldestFileDeleting = removeOldCopiesCheckBox.Checked
                };

                this.Client.CreateArchive(createArchive, (result, response) =>
                {
                    archiveDatabaseProgressBar.BeginInvoke(new StopProgressBar(this.StopProgressBarMethod),
                        "archiveDatabaseProgressBar");

                    // ShowCreateArchiveResult turns the server's result value into the message
                    // text shown.
                    var message = ShowCreateArchiveResult.Show(result.Result);

                    MessageBox.Show(message);
                }, response =>
                {
                    archiveDatabaseProgressBar.BeginInvoke(new StopProgressBar(this.StopProgressBarMethod),
                        "archiveDatabaseProgressBar");

                    MessageBox.Show("Nie udało się zarchiwizować zaby danych. Sprawdź połączenie z internetem");
                });
            }
        }

        #endregion Buttons

        #region GetData

        #region GetDataMethod

        /// <summary>
        /// Runs on the form's first display. With no access code it only marks the user as not
        /// validated; otherwise it sets the client's access code first, because the requests that
        /// follow depend on it.
        /// </summary>
        public void GetDataMethod()
        {
            if (String.IsNullOrEmpty(this.AccessCode))
            {
                this.IsUserValidated = false;
                return;
            }
            else
            {
                this.IsUserValidated = true;

                this.Client.AccessCode = this.AccessCode;

                // Only the pages the constructor kept are loaded: plan details and archives for
                // the archives tab, local databases for the create tab.
                if (archiverTabControl.TabPages.ContainsKey("archiverTabPage"))
                {
                    this.GetArchiverPlan();
                    this.GetArchives();
                }

                if (archiverTabControl.TabPages.ContainsKey("createArchiveTabPage"))
                {
                    var databaseConnector = DatabaseConnector.Create();
                    var databases = databaseConnector.GetDatabases(this.ApplicationName, this.VersionNumber);

                    localFilesDataGridView.BeginInvoke(new FillLocalFilesDataGridView(this.FillLocalFilesDataGridViewMethod), databases);
                }
            }
        }

        /// <summary>
        /// Fills the plan labels from the plan details, enables the edit and restore buttons, then
        /// loads the schedule. A null plan or a failed request switches the form to the no-plan
        /// state.
        /// </summary>
        private void GetArchiverPlan()
        {
            this.Client.GetArchiverPlanDetails((result, response) =>
            {
                if (result != null)
                {
                    // Every label update is queued through namePlanResultLabel only to reach the
                    // UI thread; SetLabelTextMethod finds the actual target by the name argument.
                    namePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod), result.Name,
                        "namePlanResultLabel");

                    namePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod), result.Price.ToString(),
                        "pricePlanResultLabel");

                    namePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod), ConvertUnits.ConvertBytesToDifferentUnits(result.SpaceSizeBytes),
                        "sizePlanResultLabel");

                    namePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod),
                        ConvertUnits.ConvertSecondsToDifferentUnits(result.SendingDatabaseFrequencyInSeconds),
                        "frequencyPlanResultLabel");

                    namePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod),
                        result.DailyLimitSendingDatabase.ToString(),
                        "dailyLimitPlanResultLabel");

                    namePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod), result.LimitQuantityFilesOnServer.ToString(),
                        "filesLimitPlanResultLabel");

                    namePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod), result.PeriodOfValidityMonth.ToString(),
                        "periodValidityPlanResultLabel");

                    // Built from the plan details as the fallback schedule, marked active, and
                    // used only if the separate schedule request fails.
                    var scheduleModel = new ArchiverSchedule()
                    {
                        DailyCount = result.DailyCount,
                        DayInWeek = result.WeekDay,
                        MonthlyDay = result.MonthlyDay,
                        MonthlyMonthCount = result.MonthlyMonthCount,
                        ScheduleTime = result.ScheduleTime,
                        ScheduleType = result.ScheduleType,
                        WeeklyCount = result.WeeklyCount,
                        IsActive = true
                    };

                    editScheduleButton.BeginInvoke(new EnableButtonsOnShowArchivesTab(this.EnableButtonsOnShowArchivesTabMethod));

                    // A fetched schedule replaces the fallback; either way Schedule ends up set
                    // for the edit dialog.
                    this.Client.GetArchiverSchedule((resultSchedule, responseSchedule) =>
                    {
                        this.SetScheduleInformation(resultSchedule);
                        this.Schedule = resultSchedule;
                    }, (responseSchedule) =>
                    {
                        this.SetScheduleInformation(scheduleModel);
                        this.Schedule = scheduleModel;
                    });
                }
                else
                {
                    noArchiverPlanLabel.BeginInvoke(new ShowNoPlanInformation(this.ShowNoPlanInformationMethod));
                }

            }, (response) =>
            {
                noArchiverPlanLabel.BeginInvoke(new ShowNoPlanInformation(this.ShowNoPlanInformationMethod));
            });
        }

        /// <summary>
        /// Writes the active state, the time and the type-specific text to the schedule labels. A
        /// ScheduleType other than Daily, Weekly or Monthly leaves the type and value labels
        /// unchanged.
        /// </summary>
        private void SetScheduleInformation(ArchiverSchedule model)
        {
            var schedule = model.IsActive ? "Aktywny" : "nieaktywny";

            stateScheduleResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod), schedule,
                "stateScheduleResultLabel");

            var timespan = model.ScheduleTime;
            // Only hours and minutes are shown, each padded to two digits; for example 7 h 5 min
            // gives "07:05".
            var time = string.Format("{0:00}:{1:00}", timespan.Hours, timespan.Minutes);

            hourSchedulePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod), time,
                "hourSchedulePlanResultLabel");

            if (model.ScheduleType == "Daily")
            {
                scheduleTypePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod), "Dzienny",
                    "scheduleTypePlanResultLabel");

                scheduleValuePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod),
                    string.Format("Liczba dni pomiędzy wysyłaniem kopii:\r\n{0}", model.DailyCount),
                    "scheduleValuePlanResultLabel");
            }

            if (model.ScheduleType == "Weekly")
            {
                scheduleTypePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod), "Tygodniowy",
                    "scheduleTypePlanResultLabel");

                // ParseWeekDays turns DayInWeek into day names, joined with commas in the label.
                var weekDays = ParseWeekDays.Parse(model.DayInWeek);

                scheduleValuePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod),
                    string.Format("Liczba tygodni pomiędzy wysyłaniem kopii:\r\n{0}\r\n\r\nDni wysyłek:\r\n{1}", model.WeeklyCount, string.Join(", ", weekDays)),
                    "scheduleValuePlanResultLabel");
            }

            if (model.ScheduleType == "Monthly")
            {
                scheduleTypePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod), "Miesięczny",
                    "scheduleTypePlanResultLabel");

                scheduleValuePlanResultLabel.BeginInvoke(new SetLabelText(this.SetLabelTextMethod),
                    string.Format("Dzień miesiąca:\r\n{0}\r\n\r\nLiczba miesięcy pomiędzy wysyłaniem kopii:\r\n{1}", model.MonthlyDay, model.MonthlyMonthCount),
                    "scheduleValuePlanResultLabel");
            }
        }

        /// <summary>
        /// Maps each returned archive to a grid row with its size converted to readable units and
        /// queues the grid fill. An empty Items list yields an empty list, which shows the
        /// placeholder row.
        /// </summary>
        private void GetArchives()
        {
         this.Client.GetArchives((result, response) =>
            {
                var data = new List<ArchivesDataGridViewModel>();

                if (result.Items.Count > 0)
                {
                    foreach (var model in result.Items)
                    {
                        data.Add(new ArchivesDataGridViewModel
                        {
                            Id = model.Id,
                            Filename = model.FileName,
                            BytesLength = ConvertUnits.ConvertBytesToDifferentUnits(model.BytesLength),
                            CreationDate = model.CreationDate,
                        });
                    }
                }

                storageFilesDataGridView.BeginInvoke(new FillStorageFilesDataGridView(this.FillStorageFilesDataGridViewMethod), data);
            }, response =>
            {
                MessageBox.Show("Nie udało się pobrać archiwów baz danych. Sprawdź połączenie z internetem.");
            });
        }

        #endregion GetDataMethod

        /// <summary>
        /// The completion step passed to WinformsAsyncHelper does nothing; all UI updates are
        /// queued from the callbacks in GetDataMethod.
        /// </summary>
        public void ShowResult()
        {
        }

        #endregion GetData

        #region Closing form

        /// <summary>
        /// Disposes the designer container when disposing is true, then lets the base form release
        /// its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Creates and lays out every control. The Name values set here are the keys used by
        /// RemoveByKey, ContainsKey, SetLabelTextMethod and the progress-bar methods. The edit and
        /// restore buttons start disabled, and the no-plan label starts hidden.
        /// </summary>
        private void InitializeComponent()
        {

            this.archiverTabControl = new System.Windows.Forms.TabControl();
            this.archiverTabPage = new System.Windows.Forms.TabPage();
            this.getArchiveByIdProgressBar = new System.Windows.Forms.ProgressBar();
            this.storageFilesDataGridView = new System.Windows.Forms.DataGridView();
            this.archiverPlanPanel = new System.Windows.Forms.Panel();
            this.noArchiverPlanLabel = new System.Windows.Forms.Label();
            this.stateScheduleResultLabel = new System.Windows.Forms.Label();
            this.scheduleValuePlanResultLabel = new System.Windows.Forms.Label();
            this.hourSchedulePlanResultLabel = new System.Windows.Forms.Label();
            this.scheduleTypePlanResultLabel = new System.Windows.Forms.Label();
            this.periodValidityPlanResultLabel = new System.Windows.Forms.Label();
            this.filesLimitPlanResultLabel = new System.Windows.Forms.Label();
            this.dailyLimitPlanResultLabel = new System.Windows.Forms.Label();
            this.frequencyPlanResultLabel = new System.Windows.Forms.Label();
            this.sizePlanResultLabel = new System.Windows.Forms.Label();
            this.pricePlanResultLabel = new System.Windows.Forms.Label();
            this.namePlanResultLabel = new System.Windows.Forms.Label();
            this.planEALabel = new System.Windows.Forms.Label();
            this.hourLabel = new System.Windows.Forms.Label();
            this.sizePlanLabel = new System.Windows.Forms.Label();
            this.pricePlanLabel = new System.Windows.Forms.Label();
            this.namePlanLabel = new System.Windows.Forms.Label();
            this.scheduleTypeLabel = new System.Windows.Forms.Label();
            this.schedulePlanLabel = new System.Windows.Forms.Label();
            this.periodValidityPlanLabel = new System.Windows.Forms.Label();
            this.editScheduleButton = new System.Windows.Forms.Button();
            this.fileLimitLabel = new System.Windows.Forms.Label();
            this.stateScheduleLabel = new System.Windows.Forms.Label();
            this.dailyLimitPlanLabel = new System.Windows.Forms.Label();
            this.frequencyPlanLabel = new System.Windows.Forms.Label();
            this.scheduleValuePlanLabel = new System.Windows.Forms.Label();
            this.restoreDatabaseButton = new System.Windows.Forms.Button();
            this.titleArchivesLabel = new System.Windows.Forms.Label();
            this.createArchiveTabPage = new System.Windows.Forms.TabPage();
            this.archiveDatabaseProgressBar = new System.Windows.Forms.ProgressBar();
            this.localFilesDataGridView = new System.Windows.Forms.DataGridView();
            this.removeOldCopiesCheckBox = new System.Windows.Forms.CheckBox();
            this.archiveButton = new System.Windows.Forms.Button();
            this.titleListLocalFilesLabel = new System.Windows.Forms.Label();
            this.archiverTabControl.SuspendLayout();
            this.archiverTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.storageFilesDataGridView)).BeginInit();
            this.archiverPlanPanel.SuspendLayout();
            this.createArchiveTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.localFilesDataGridView)).BeginInit();
            this.SuspendLayout();
            // 
            // archiverTabControl
            // 
            this.archiverTabControl.Controls.Add(this.archiverTabPage);
            this.archiverTabControl.Controls.Add(this.createArchiveTabPage);
            this.archiverTabControl.Location = new System.Drawing.Point(12, 12);
            this.archiverTabControl.Name = "archiverTabControl";
            this.archiverTabControl.SelectedIndex = 0;
            this.archiverTabControl.Size = new System.Drawing.Size(1279, 592);
            this.archiverTabControl.TabIndex = 0;
            // 
            // archiverTabPage
            // 
            this.archiverTabPage.Controls.Add(this.getArchiveByIdProgressBar);
            this.archiverTabPage.Controls.Add(this.storageFilesDataGridView);
            this.archiverTabPage.Controls.Add(this.archiverPlanPanel);
            this.archiverTabPage.Controls.Add(this.restoreDatabaseButton);
            this.archiverTabPage.Controls.Add(this.titleArchivesLabel);
            this.archiverTabPage.Location = new System.Drawing.Point(4, 22);
            this.archiverTabPage.Name = "archiverTabPage";
            this.archiverTabPage.Padding = new System.Windows.Forms.Padding(3);
            this.archiverTabPage.Size = new System.Drawing.Size(1271, 566);
            this.archiverTabPage.TabIndex = 0;
            this.archiverTabPage.Text = "Archiwizator";
            this.archiverTabPage.UseVisualStyleBackColor = true;
            // 
            // getArchiveByIdProgressBar
            // 
            this.getArchiveByIdProgressBar.Location = new System.Drawing.Point(1032, 495);
            this.getArchiveByIdProgressBar.Name = "getArchiveByIdProgressBar";
            this.getArchiveByIdProgressBar.Size = new System.Drawing.Size(200, 23);
            this.getArchiveByIdProgressBar.TabIndex = 31;
            // 
            // storageFilesDataGridView
            // 
            this.storageFilesDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.storageFilesDataGridView.Location = new System.Drawing.Point(554, 74);
            this.storageFilesDataGridView.Name = "storageFilesDataGridView";
            this.storageFilesDataGridView.ReadOnly = true;
            this.storageFilesDataGridView.Size = new System.Drawing.Size(679, 394);
            this.storageFilesDataGridView.TabIndex = 30;
            // 
            // archiverPlanPanel
            // 
            this.archiverPlanPanel.Controls.Add(this.noArchiverPlanLabel);
            this.archiverPlanPanel.Controls.Add(this.stateScheduleResultLabel);
            this.archiverPlanPanel.Controls.Add(this.scheduleValuePlanResultLabel);
            this.archiverPlanPanel.Controls.Add(this.hourSchedulePlanResultLabel);
            this.archiverPlanPanel.Controls.Add(this.scheduleTypePlanResultLabel);
            this.archiverPlanPanel.Controls.Add(this.periodValidityPlanResultLabel);
            this.archiverPlanPanel.Controls.Add(this.filesLimitPlanResultLabel);
            this.archiverPlanPanel.Controls.Add(this.dailyLimitPlanResultLabel);
            this.archiverPlanPanel.Controls.Add(this.frequencyPlanResultLabel);
            this.archiverPlanPanel.Controls.Add(this.sizePlanResultLabel);
            this.archiverPlanPanel.Controls.Add(this.pricePlanResultLabel);
            this.archiverPlanPanel.Controls.Add(this.namePlanResultLabel);
            this.archiverPlanPanel.Controls.Add(this.planEALabel);
            this.archiverPlanPanel.Controls.Add(this.hourLabel);
            this.archiverPlanPanel.Controls.Add(this.sizePlanLabel);
            this.archiverPlanPanel.Controls.Add(this.pricePlanLabel);
            this.archiverPlanPanel.Controls.Add(this.namePlanLabel);
            this.archiverPlanPanel.Controls.Add(this.scheduleTypeLabel);
            this.archiverPlanPanel.Controls.Add(this.schedulePlanLabel);
            this.archiverPlanPanel.Controls.Add(this.periodValidityPlanLabel);
            this.archiverPlanPanel.Controls.Add(this.editScheduleButton);
            this.archiverPlanPanel.Controls.Add(this.fileLimitLabel);
            this.archiverPlanPanel.Controls.Add(this.stateScheduleLabel);
            this.archiverPlanPanel.Controls.Add(this.dailyLimitPlanLabel);
            this.archiverPlanPanel.Controls.Add(this.frequencyPlanLabel);
            this.archiverPlanPanel.Controls.Add(this.scheduleValuePlanLabel);
            this.archiverPlanPanel.Location = new System.Drawing.Point(15, 20);
            this.archiverPlanPanel.Name = "archiverPlanPanel";
            this.archiverPlanPanel.Size = new System.Drawing.Size(486, 514);
            this.archiverPlanPanel.TabIndex = 29;
            // 
            // noArchiverPlanLabel
            // 
            this.noArchiverPlanLabel.AutoSize = true;
            this.noArchiverPlanLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.noArchiverPlanLabel.ForeColor = System.Drawing.Color.Red;
            this.noArchiverPlanLabel.Location = new System.Drawing.Point(205, 18);
            this.noArchiverPlanLabel.Name = "noArchiverPlanLabel";
            this.noArchiverPlanLabel.Size = new System.Drawing.Size(200, 20);
            this.noArchiverPlanLabel.TabIndex = 40;
            this.noArchiverPlanLabel.Text = "Brak planu E-Archiwizatora";
            this.noArchiverPlanLabel.Visible = false;
            // 
            // stateScheduleResultLabel
            // 
            this.stateScheduleResultLabel.AutoSize = true;
            this.stateScheduleResultLabel.Location = new System.Drawing.Point(206, 270);
            this.stateScheduleResultLabel.Name = "stateScheduleResultLabel";
            this.stateScheduleResultLabel.Size = new System.Drawing.Size(10, 13);
            this.stateScheduleResultLabel.TabIndex = 39;
            this.stateScheduleResultLabel.Text = " ";
            // 
            // scheduleValuePlanResultLabel
            // 
            this.scheduleValuePlanResultLabel.Location = new System.Drawing.Point(206, 345);
            this.scheduleValuePlanResultLabel.Name = "scheduleValuePlanResultLabel";
            this.scheduleValuePlanResultLabel.Size = new System.Drawing.Size(267, 115);
            this.scheduleValuePlanResultLabel.TabIndex = 38;
            this.scheduleValuePlanResultLabel.Text = " ";
            // 
            // hourSchedulePlanResultLabel
            // 
            this.hourSchedulePlanResultLabel.AutoSize = true;
            this.hourSchedulePlanResultLabel.Location = new System.Drawing.Point(206, 320);
            this.hourSchedulePlanResultLabel.Name = "hourSchedulePlanResultLabel";
            this.hourSchedulePlanResultLabel.Size = new System.Drawing.Size(10, 13);
            this.hourSchedulePlanResultLabel.TabIndex = 37;
            this.hourSchedulePlanResultLabel.Text = " ";
            // 
            // scheduleTypePlanResultLabel
            // 
            this.scheduleTypePlanResultLabel.AutoSize = true;
            this.scheduleTypePlanResultLabel.Location = new System.Drawing.Point(206, 295);
            this.scheduleTypePlanResultLabel.Name = "scheduleTypePlanResultLabel";
            this.scheduleTypePlanResultLabel.Size = new System.Drawing.Size(10, 13);
            this.scheduleTypePlanResultLabel.TabIndex = 36;
            this.scheduleTypePlanResultLabel.Text = " ";
            // 
            // periodValidityPlanResultLabel
            // 
            this.periodValidityPlanResultLabel.AutoSize = true;
            this.periodValidityPlanResultLabel.Location = new System.Drawing.Point(206, 204);
            this.periodValidityPlanResultLabel.Name = "periodValidityPlanResultLabel";
            this.periodValidityPlanResultLabel.Size = new System.Drawing.Size(10, 13);
            this.periodValidityPlanResultLabel.TabIndex = 35;
            this.periodValidityPlanResultLabel.Text = " ";
            // 
            // filesLimitPlanResultLabel
            // 
            this.filesLimitPlanResultLabel.AutoSize = true;
            this.filesLimitPlanResultLabel.Location = new System.Drawing.Point(206, 179);
            this.filesLimitPlanResultLabel.Name = "filesLimitPlanResultLabel";
            this.filesLimitPlanResultLabel.Size = new System.Drawing.Size(10, 13);
            this.filesLimitPlanResultLabel.TabIndex = 34;
            this.filesLimitPlanResultLabel.Text = " ";
            // 
            // dailyLimitPlanResultLabel
            // 
            this.dailyLimitPlanResultLabel.AutoSize = true;
            this.dailyLimitPlanResultLabel.Location = new System.Drawing.Point(206, 154);
            this.dailyLimitPlanResultLabel.Name = "dailyLimitPlanResultLabel";
            this.dailyLimitPlanResultLabel.Size = new System.Drawing.Size(10, 13);
            this.dailyLimitPlanResultLabel.TabIndex = 33;
            this.dailyLimitPlanResultLabel.Text = " ";
            // 
            // frequencyPlanResultLabel
            // 
            this.frequencyPlanResultLabel.AutoSize = true;
            this.frequencyPlanResultLabel.Location = new System.Drawing.Point(206, 129);
            this.frequencyPlanResultLabel.Name = "frequencyPlanResultLabel";
            this.frequencyPlanResultLabel.Size = new System.Drawing.Size(10, 13);
            this.frequencyPlanResultLabel.TabIndex = 32;
            this.frequencyPlanResultLabel.Text = " ";
            // 
            // sizePlanResultLabel
            // 
            this.sizePlanResultLabel.AutoSize = true;
            this.sizePlanResultLabel.Location = new System.Drawing.Point(206, 104);
            this.sizePlanResultLabel.Name = "sizePlanResultLabel";
            this.sizePlanResultLabel.Size = new System.Drawing.Size(10, 13);
            this.sizePlanResultLabel.TabIndex = 31;
            this.sizePlanResultLabel.Text = " ";
            // 
            // pricePlanResultLabel
            // 
            this.pricePlanResultLabel.AutoSize = true;
            this.pricePlanResultLabel.Location = new System.Drawing.Point(206, 79);
            this.pricePlanResultLabel.Name = "pricePlanResultLabel";
            this.pricePlanResultLabel.Size = new System.Drawing.Size(10, 13);
            this.pricePlanResultLabel.TabIndex = 30;
            this.pricePlanResultLabel.Text = " ";
            // 
            // namePlanResultLabel
            // 
            this.namePlanResultLabel.AutoSize = true;
            this.namePlanResultLabel.Location = new System.Drawing.Point(206, 54);
            this.namePlanResultLabel.Name = "namePlanResultLabel";
            this.namePlanResultLabel.Size = new System.Drawing.Size(10, 13);
            this.namePlanResultLabel.TabIndex = 29;
            this.namePlanResultLabel.Text = " ";
            // 
            // planEALabel
            // 
            this.planEALabel.AutoSize = true;
            this.planEALabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.planEALabel.Location = new System.Drawing.Point(13, 18);
            this.planEALabel.Name = "planEALabel";
            this.planEALabel.Size = new System.Drawing.Size(155, 20);
            this.planEALabel.TabIndex = 0;
            this.planEALabel.Text = "Plan E-Archiwizatora";
            // 
            // hourLabel
            // 
            this.hourLabel.AutoSize = true;
            this.hourLabel.Location = new System.Drawing.Point(13, 320);
            this.hourLabel.Name = "hourLabel";
            this.hourLabel.Size = new System.Drawing.Size(57, 13);
            this.hourLabel.TabIndex = 27;
            this.hourLabel.Text = "O godzinie";
            // 
            // sizePlanLabel
            // 
            this.sizePlanLabel.AutoSize = true;
            this.sizePlanLabel.Location = new System.Drawing.Point(13, 104);
            this.sizePlanLabel.Name = "sizePlanLabel";
            this.sizePlanLabel.Size = new System.Drawing.Size(76, 13);
            this.sizePlanLabel.TabIndex = 1;
            this.sizePlanLabel.Text = "Rozmiar dysku";
            // 
            // pricePlanLabel
            // 
            this.pricePlanLabel.AutoSize = true;
            this.pricePlanLabel.Location = new System.Drawing.Point(13, 79);
            this.pricePlanLabel.Name = "pricePlanLabel";
            this.pricePlanLabel.Size = new System.Drawing.Size(50, 13);
            this.pricePlanLabel.TabIndex = 2;
            this.pricePlanLabel.Text = "Cena (zł)";
            // 
            // namePlanLabel
            // 
            this.namePlanLabel.AutoSize = true;
            this.namePlanLabel.Location = new System.Drawing.Point(13, 54);
            this.namePlanLabel.Name = "namePlanLabel";
            this.namePlanLabel.Size = new System.Drawing.Size(40, 13);
            this.namePlanLabel.TabIndex = 3;
            this.namePlanLabel.Text = "Nazwa";
            // 
            // scheduleTypeLabel
            // 
            this.scheduleTypeLabel.AutoSize = true;
            this.scheduleTypeLabel.Location = new System.Drawing.Point(13, 295);
            this.scheduleTypeLabel.Name = "scheduleTypeLabel";
            this.scheduleTypeLabel.Size = new System.Drawing.Size(98, 13);
            this.scheduleTypeLabel.TabIndex = 4;
            this.scheduleTypeLabel.Text = "Typ harmonogramu";
            // 
            // schedulePlanLabel
            // 
            this.schedulePlanLabel.AutoSize = true;
            this.schedulePlanLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.schedulePlanLabel.Location = new System.Drawing.Point(13, 234);
            this.schedulePlanLabel.Name = "schedulePlanLabel";
            this.schedulePlanLabel.Size = new System.Drawing.Size(154, 20);
            this.schedulePlanLabel.TabIndex = 5;
            this.schedulePlanLabel.Text = "Harmonogram planu";
            // 
            // periodValidityPlanLabel
            // 
            this.periodValidityPlanLabel.AutoSize = true;
            this.periodValidityPlanLabel.Location = new System.Drawing.Point(13, 204);
            this.periodValidityPlanLabel.Name = "periodValidityPlanLabel";
            this.periodValidityPlanLabel.Size = new System.Drawing.Size(148, 13);
            this.periodValidityPlanLabel.TabIndex = 6;
            this.periodValidityPlanLabel.Text = "Ważność planu w miesiącach";
            // 
            // editScheduleButton
            // 
            this.editScheduleButton.Enabled = false;
            this.editScheduleButton.Location = new System.Drawing.Point(16, 475);
            this.editScheduleButton.Name = "editScheduleButton";
            this.editScheduleButton.Size = new System.Drawing.Size(200, 23);
            this.editScheduleButton.TabIndex = 21;
            this.editScheduleButton.Text = "Edytuj harmonogram";
            this.editScheduleButton.UseVisualStyleBackColor = true;
            this.editScheduleButton.Click += new System.EventHandler(this.editScheduleButton_Click);
            // 
            // fileLimitLabel
            // 
            this.fileLimitLabel.AutoSize = true;
            this.fileLimitLabel.Location = new System.Drawing.Point(13, 179);
            this.fileLimitLabel.Name = "fileLimitLabel";
            this.fileLimitLabel.Size = new System.Drawing.Size(152, 13);
            this.fileLimitLabel.TabIndex = 7;
            this.fileLimitLabel.Text = "Limit przechowywanych plików";
            // 
            // stateScheduleLabel
            // 
            this.stateScheduleLabel.AutoSize = true;
            this.stateScheduleLabel.Location = new System.Drawing.Point(14, 270);
            this.stateScheduleLabel.Name = "stateScheduleLabel";
            this.stateScheduleLabel.Size = new System.Drawing.Size(110, 13);
            this.stateScheduleLabel.TabIndex = 20;
            this.stateScheduleLabel.Text = "Status harmonogramu";
            // 
            // dailyLimitPlanLabel
            // 
            this.dailyLimitPlanLabel.AutoSize = true;
            this.dailyLimitPlanLabel.Location = new System.Drawing.Point(13, 154);
            this.dailyLimitPlanLabel.Name = "dailyLimitPlanLabel";
            this.dailyLimitPlanLabel.Size = new System.Drawing.Size(115, 13);
            this.dailyLimitPlanLabel.TabIndex = 8;
            this.dailyLimitPlanLabel.Text = "Dzienny limit wysyłania";
            // 
            // frequencyPlanLabel
            // 
            this.frequencyPlanLabel.AutoSize = true;
            this.frequencyPlanLabel.Location = new System.Drawing.Point(13, 129);
            this.frequencyPlanLabel.Name = "frequencyPlanLabel";
            this.frequencyPlanLabel.Size = new System.Drawing.Size(100, 13);
            this.frequencyPlanLabel.TabIndex = 9;
            this.frequencyPlanLabel.Text = "Częstość wysyłania";
            // 
            // scheduleValuePlanLabel
            // 
            this.scheduleValuePlanLabel.AutoSize = true;
            this.scheduleValuePlanLabel.Location = new System.Drawing.Point(13, 345);
            this.scheduleValuePlanLabel.Name = "scheduleValuePlanLabel";
            this.scheduleValuePlanLabel.Size = new System.Drawing.Size(158, 13);
            this.scheduleValuePlanLabel.TabIndex = 18;
            this.scheduleValuePlanLabel.Text = "Kiedy wysyłana kopia archiwum";
            // 
            // restoreDatabaseButton
            // 
            this.restoreDatabaseButton.Enabled = false;
            this.restoreDatabaseButton.Location = new System.Drawing.Point(554, 495);
            this.restoreDatabaseButton.Name = "restoreDatabaseButton";
            this.restoreDatabaseButton.Size = new System.Drawing.Size(200, 23);
            this.restoreDatabaseButton.TabIndex = 25;
            this.restoreDatabaseButton.Text = "Przywróć wybraną kopię bazy danych";
            this.restoreDatabaseButton.UseVisualStyleBackColor = true;
            this.restoreDatabaseButton.Click += new System.EventHandler(this.restoreDatabaseButton_Click);
            // 
            // titleArchivesLabel
            // 
            this.titleArchivesLabel.AutoSize = true;
            this.titleArchivesLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.titleArchivesLabel.Location = new System.Drawing.Point(550, 38);
            this.titleArchivesLabel.Name = "titleArchivesLabel";
            this.titleArchivesLabel.Size = new System.Drawing.Size(181, 20);
            this.titleArchivesLabel.TabIndex = 23;
            this.titleArchivesLabel.Text = "Archiwizacje baz danych";
            // 
            // createArchiveTabPage
            // 
            this.createArchiveTabPage.Controls.Add(this.archiveDatabaseProgressBar);
            this.createArchiveTabPage.Controls.Add(this.localFilesDataGridView);
            this.createArchiveTabPage.Controls.Add(this.removeOldCopiesCheckBox);
            this.createArchiveTabPage.Controls.Add(this.archiveButton);
            this.createArchiveTabPage.Controls.Add(this.titleListLocalFilesLabel);
            this.createArchiveTabPage.Location = new System.Drawing.Point(4, 22);
            this.createArchiveTabPage.Name = "createArchiveTabPage";
            this.createArchiveTabPage.Padding = new System.Windows.Forms.Padding(3);
            this.createArchiveTabPage.Size = new System.Drawing.Size(1271, 566);
            this.createArchiveTabPage.TabIndex = 1;
            this.createArchiveTabPage.Text = "Archiwizuj nową bazę";
            this.createArchiveTabPage.UseVisualStyleBackColor = true;
            // 
            // archiveDatabaseProgressBar
            // 
            this.archiveDatabaseProgressBar.Location = new System.Drawing.Point(1033, 495);
            this.archiveDatabaseProgressBar.Name = "archiveDatabaseProgressBar";
            this.archiveDatabaseProgressBar.Size = new System.Drawing.Size(200, 23);
            this.archiveDatabaseProgressBar.TabIndex = 29;
            // 
            // localFilesDataGridView
            // 
            this.localFilesDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.localFilesDataGridView.Location = new System.Drawing.Point(27, 74);
            this.localFilesDataGridView.Name = "localFilesDataGridView";
            this.localFilesDataGridView.ReadOnly = true;
            this.localFilesDataGridView.Size = new System.Drawing.Size(1206, 343);
            this.localFilesDataGridView.TabIndex = 28;
            // 
            // removeOldCopiesCheckBox
            // 
            this.removeOldCopiesCheckBox.AutoSize = true;
            this.removeOldCopiesCheckBox.Location = new System.Drawing.Point(27, 440);
            this.removeOldCopiesCheckBox.Name = "removeOldCopiesCheckBox";
            this.removeOldCopiesCheckBox.Size = new System.Drawing.Size(362, 17);
            this.removeOldCopiesCheckBox.TabIndex = 27;
            this.removeOldCopiesCheckBox.Text = "Czy usuwać najstarsze kopie bazy danych w przypadku braku miejsca?";
            this.removeOldCopiesCheckBox.UseVisualStyleBackColor = true;
            // 
            // archiveButton
            // 
            this.archiveButton.Location = new System.Drawing.Point(27, 495);
            this.archiveButton.Name = "archiveButton";
            this.archiveButton.Size = new System.Drawing.Size(200, 23);
            this.archiveButton.TabIndex = 2;
            this.archiveButton.Text = "Zarchiwizuj wybraną bazę danych";
            this.archiveButton.UseVisualStyleBackColor = true;
            this.archiveButton.Click += new System.EventHandler(this.archiveButton_Click);
            // 
            // titleListLocalFilesLabel
            // 
            this.titleListLocalFilesLabel.AutoSize = true;
            this.titleListLocalFilesLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.titleListLocalFilesLabel.Location = new System.Drawing.Point(23, 37);
            this.titleListLocalFilesLabel.Name = "titleListLocalFilesLabel";
            this.titleListLocalFilesLabel.Size = new System.Drawing.Size(299, 20);
            this.titleListLocalFilesLabel.TabIndex = 0;
            this.titleListLocalFilesLabel.Text = "Wybierz bazę danych do zarchiwizowania";
            // 
            // EArchiverForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1303, 616);
            this.Controls.Add(this.archiverTabControl);
            this.Name = "EArchiverForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "E-Archiwizator";
            this.archiverTabControl.ResumeLayout(false);
            this.archiverTabPage.ResumeLayout(false);
            this.archiverTabPage.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.storageFilesDataGridView)).EndInit();
            this.archiverPlanPanel.ResumeLayout(false);
            this.archiverPlanPanel.PerformLayout();
            this.createArchiveTabPage.ResumeLayout(false);
            this.createArchiveTabPage.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.localFilesDataGridView)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }

}
