// Stand-in for the licensing and archiver API that CloudApiClient.Client talks to (the real one is a
// licence and sign-in server that cannot be had here). It listens on http://127.0.0.1:PORT/api/ (PORT
// is the first argument, 5080 when none). As a licence server it always refuses: CheckActivation
// answers 401, LoginByActivation answers Result false, the activations answer LoginFailed and
// ActivateLicense answers LicenseType.InvalidLicense. GetApplication checks the name and version it
// is sent. The archiver side does the real work per access code: schedules, stored archives and the
// limits of a plan. No access code has a plan until a test's own call to Test/GivePlan gives it one.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using Core.DataModel;
using Newtonsoft.Json;
using WelleVex.ApiInternal.Activation;
using WelleVex.ApiInternal.Application;
using WelleVex.ApiInternal.Archiver;
using WelleVex.Consts;
using WelleVex.Enums;

namespace CloudApiStub
{
    /// <summary>
    /// Requests are handled one at a time on the main thread, and an exception thrown while
    /// handling one becomes a 500 reply carrying its message. Licence routes are answered before
    /// any access-code check; every other route needs the access-code header, and an unknown code
    /// gets an empty in-memory Account even when the route is then unknown. CreateArchive checks
    /// the plan, the single-file size, the gap since the newest archive and today's count, then
    /// drops the oldest archives (index 0) to meet the count and space limits when deletion is
    /// allowed.
    /// </summary>
    internal class StoredArchive
    {
        public StorageFileModel File;
        public byte[] Content;
    }

    internal class Account
    {
        public ArchiverPlanModel Plan;
        public ArchiverSchedule Schedule;
        public List<StoredArchive> Archives = new List<StoredArchive>();
    }

    internal static class Program
    {
        private static readonly Dictionary<string, Account> Accounts = new Dictionary<string, Account>();
        private static int nextArchiveId = 1;

        private static void Main(string[] args)
        {
            string port = args.Length > 0 ? args[0] : "5080";
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/api/");
            listener.Start();
            Console.WriteLine("CloudApiStub listening on http://127.0.0.1:" + port + "/api/");
            while (true)
            {
                var context = listener.GetContext();
                try
                {
                    Handle(context);
                }
                catch (Exception ex)
                {
                    Reply(context, 500, Encoding.UTF8.GetBytes(ex.Message));
                }
            }
        }

        private static void Handle(HttpListenerContext context)
        {
            var request = context.Request;
            string route = request.Url.AbsolutePath.Substring("/api/".Length);
            byte[] body;
            using (var memory = new MemoryStream())
            {
                request.InputStream.CopyTo(memory);
                body = memory.ToArray();
            }
            string json = Encoding.UTF8.GetString(body);

            switch (route)
            {
                case "Application/GetApplication":
                    var application = JsonConvert.DeserializeObject<ApplicationRequestModel>(json);
                    if (string.IsNullOrEmpty(application.Name) || application.Version == null || !Regex.IsMatch(application.Version, Patterns.VersionNumber))
                    {
                        Reply(context, 404, Encoding.UTF8.GetBytes("Nie znaleziono aplikacji"));
                        return;
                    }
                    ReplyJson(context, new ApplicationInfo
                    {
                        Name = application.Name,
                        VersionNumber = application.Version,
                        ApplicationVersionId = VersionId(application.Name + "/" + application.Version)
                    });
                    return;
                case "Activation/CheckActivation":
                    Reply(context, 401, new byte[0]);
                    return;
                case "Activation/LoginByActivation":
                    ReplyJson(context, new LoginActivationResultModel { Result = false });
                    return;
                case "Activation/ActivateWorkstation":
                case "Activation/ActivateWorkstationWithNewCompany":
                    ReplyJson(context, new ActivationResultModel { Result = ActivationResult.LoginFailed });
                    return;
                case "License/ActivateLicense":
                    ReplyJson(context, new LicenseActivationResponse { LicenseType = LicenseType.InvalidLicense });
                    return;
            }

            string accessCode = request.Headers[WebApiAuthorizationVerbs.AccessCode];
            if (string.IsNullOrEmpty(accessCode))
            {
                Reply(context, 401, new byte[0]);
                return;
            }
            Account account;
            if (!Accounts.TryGetValue(accessCode, out account))
            {
                account = Accounts[accessCode] = new Account();
            }

            switch (route)
            {
                case "Test/GivePlan":
                    account.Plan = JsonConvert.DeserializeObject<ArchiverPlanModel>(json);
                    ReplyJson(context, new EmptyResultModel());
                    return;
                case "Archiver/GetArchiverPlanDetails":
                    ReplyJson(context, account.Plan);
                    return;
                case "Archiver/GetArchiverSchedule":
                    if (account.Schedule == null)
                    {
                        Reply(context, 404, new byte[0]);
                        return;
                    }
                    ReplyJson(context, account.Schedule);
                    return;
                case "Archiver/UpdateArchiverSchedule":
                    account.Schedule = JsonConvert.DeserializeObject<ArchiverSchedule>(json);
                    ReplyJson(context, new EmptyResultModel());
                    return;
                case "Archiver/GetArchives":
                    ReplyJson(context, new ListModel<StorageFileModel>(account.Archives.Select(archive => archive.File)));
                    return;
                case "Archiver/GetArchiveById":
                    var found = account.Archives.FirstOrDefault(archive => archive.File.Id.ToString() == request.QueryString["id"]);
                    if (found == null)
                    {
                        Reply(context, 404, new byte[0]);
                        return;
                    }
                    context.Response.Headers["FileName"] = found.File.FileName;
                    Reply(context, 200, found.Content);
                    return;
                case "Archiver/CreateArchive":
                    ReplyJson(context, new CreateArchiveResultModel
                    {
                        Result = CreateArchive(account, request.QueryString["fileName"], body, request.QueryString["isOldestFileDeleting"] == "True")
                    });
                    return;
            }

            Reply(context, 404, new byte[0]);
        }

        private static CreateArchiveResult CreateArchive(Account account, string fileName, byte[] content, bool isOldestFileDeleting)
        {
            var plan = account.Plan;
            if (plan == null)
            {
                return CreateArchiveResult.FoundNoPlanArchiver;
            }
            if (content.Length > plan.SpaceSizeBytes)
            {
                return CreateArchiveResult.TooSmallSpaceLimit;
            }

            DateTime now = DateTime.Now;
            var newest = account.Archives.Select(archive => archive.File.CreationDate).DefaultIfEmpty(DateTime.MinValue).Max();
            if ((now - newest).TotalSeconds < plan.SendingDatabaseFrequencyInSeconds)
            {
                return CreateArchiveResult.FrequencyLimitReached;
            }
            if (account.Archives.Count(archive => archive.File.CreationDate.Date == now.Date) >= plan.DailyLimitSendingDatabase)
            {
                return CreateArchiveResult.DailyQuantityLimitReached;
            }

            while (account.Archives.Count >= plan.LimitQuantityFilesOnServer && account.Archives.Count > 0)
            {
                if (!isOldestFileDeleting)
                {
                    return CreateArchiveResult.QuantityFilesLimitReached;
                }
                account.Archives.RemoveAt(0);
            }
            while (account.Archives.Sum(archive => archive.File.BytesLength) + content.Length > plan.SpaceSizeBytes)
            {
                if (!isOldestFileDeleting)
                {
                    return CreateArchiveResult.SpaceLimitReached;
                }
                account.Archives.RemoveAt(0);
            }

            account.Archives.Add(new StoredArchive
            {
                File = new StorageFileModel { Id = nextArchiveId++, FileName = fileName, BytesLength = content.Length, CreationDate = now },
                Content = content
            });
            return CreateArchiveResult.Success;
        }

        private static int VersionId(string nameAndVersion)
        {
            int id = 17;
            foreach (char c in nameAndVersion)
            {
                id = unchecked(id * 31 + c);
            }
            return (id & 0x7fffffff) % 100000 + 1;
        }

        private static void ReplyJson(HttpListenerContext context, object value)
        {
            Reply(context, 200, Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(value)));
        }

        private static void Reply(HttpListenerContext context, int status, byte[] content)
        {
            context.Response.StatusCode = status;
            context.Response.ContentLength64 = content.Length;
            context.Response.OutputStream.Write(content, 0, content.Length);
            context.Response.Close();
        }
    }
}
