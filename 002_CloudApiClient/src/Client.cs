/*
 * Each public API call maps to one route under ApiUrl. Send turns the model into a JSON body, or
 * none when the model is null. Run sends the HTTP request on a thread-pool thread with the ApiKey,
 * AccessCode and Language headers, and picks the callback from the status code. A read function
 * turns the response body into the result: JSON for most routes, raw bytes for GetArchiveById.
 * CreateArchive uploads file bytes instead of JSON. Headers are read when the worker runs, not
 * when the call is made, and callbacks run on the pool thread, so form callers must marshal back
 * themselves.
 */
using System;
using System.Configuration;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using Core.DataModel;
using Newtonsoft.Json;
using WelleVex.ApiInternal.Activation;
using WelleVex.ApiInternal.Application;
using WelleVex.ApiInternal.Archiver;
using WelleVex.Consts;
using CloudApiClient.FluentClient;
using CloudApiClient.Helpers;

namespace CloudApiClient
{
    /// <summary>
    /// REST client of the licensing and archiver API. Every call runs on a worker thread and ends in
    /// exactly one of its callbacks: success with the result, or error with the HTTP status (401 when
    /// the access code is refused, -1 when the server cannot be reached).
    /// The setting CloudApiUrl (appSettings) or the environment variable CLOUDAPI_URL points every
    /// client at one address instead of the one its caller names.
    /// </summary>
    public class Client
    {
        public Client(string apiUrl)
        {
            string setting = Environment.GetEnvironmentVariable("CLOUDAPI_URL");
            if (string.IsNullOrEmpty(setting))
            {
                setting = ConfigurationManager.AppSettings["CloudApiUrl"];
            }
            ApiUrl = (string.IsNullOrEmpty(setting) ? apiUrl : setting).TrimEnd('/');
            // Sent in the Language header of every request unless changed.
            Language = "pl";
        }

        public string ApiUrl { get; private set; }
        public string ApiKey { get; set; }
        public string AccessCode { get; set; }
        public string Language { get; set; }

        public void GetApplication(ApplicationRequestModel model, Action<ApplicationInfo, ServiceResponse> success, Action<ServiceResponse> error)
        {
            Send("Application/GetApplication", model, success, error);
        }

        public void CheckActivation(ApplicationRequestModel model, Action<ActivationResultModel, ServiceResponse> success, Action<ServiceResponse> error)
        {
            Send("Activation/CheckActivation", model, success, error);
        }

        public void LoginByActivation(LoginActivationModel model, Action<LoginActivationResultModel, ServiceResponse> success, Action<ServiceResponse> error)
        {
            Send("Activation/LoginByActivation", model, success, error);
        }

        public void ActivateWorkstation(ActivationModel model, Action<ActivationResultModel, ServiceResponse> success, Action<ServiceResponse> error)
        {
            Send("Activation/ActivateWorkstation", model, success, error);
        }

        public void ActivateWorkstationWithNewCompany(ActivationRequestModel model, Action<ActivationResultModel, ServiceResponse> success, Action<ServiceResponse> error)
        {
            Send("Activation/ActivateWorkstationWithNewCompany", model, success, error);
        }

        public void ActivateLicense(string licenseNumber, Action<LicenseActivationResponse, ServiceResponse> success, Action<ServiceResponse> error)
        {
            Send("License/ActivateLicense", new StringValue(licenseNumber), success, error);
        }

        /// <summary>
        /// Writes the offline activation request (encrypted) into the folder, for activation on a
        /// machine with internet access.
        /// </summary>
        public void GenerateActivationFile(ActivationModel model, string folderPath)
        {
            // Runs on the caller's thread, unlike the API calls, so an IO error throws to the
            // caller instead of reaching a callback.
            File.WriteAllBytes(Path.Combine(folderPath, "activationRequest.dat"), CipherHelper.Encrypt(JsonConvert.SerializeObject(model)));
        }

        public void GetArchiverPlanDetails(Action<ArchiverPlanModel, ServiceResponse> success, Action<ServiceResponse> error)
        {
            // A null model makes this a GET with no body.
            Send("Archiver/GetArchiverPlanDetails", null, success, error);
        }

        public void GetArchiverSchedule(Action<ArchiverSchedule, ServiceResponse> success, Action<ServiceResponse> error)
        {
            Send("Archiver/GetArchiverSchedule", null, success, error);
        }

        public void UpdateArchiverSchedule(ArchiverSchedule schedule, Action<EmptyResultModel, ServiceResponse> success, Action<ServiceResponse> error)
        {
            Send("Archiver/UpdateArchiverSchedule", schedule, success, error);
        }

        public void GetArchives(Action<ListModel<StorageFileModel>, ServiceResponse> success, Action<ServiceResponse> error)
        {
            Send("Archiver/GetArchives", null, success, error);
        }

        public void GetArchiveById(int id, Action<StorageFileStreamModel, ServiceResponse> success, Action<ServiceResponse> error)
        {
            // The body stays raw bytes in a MemoryStream instead of being parsed as JSON; the file
            // name comes from the FileName response header.
            Run("Archiver/GetArchiveById?id=" + id, null, (body, response) => new StorageFileStreamModel
            {
                Name = response.Headers["FileName"],
                File = new MemoryStream(body)
            }, success, error);
        }

        /// <summary>
        /// Uploads the file at FilePath.
        /// </summary>
        public void CreateArchive(CreateArchiveRequestModel model, Action<CreateArchiveResultModel, ServiceResponse> success, Action<ServiceResponse> error)
        {
            // Only the file name goes into the query, escaped: a path ending in "my db.fdb" sends
            // "my%20db.fdb". The bool is formatted as "True" or "False".
            string route = string.Format("Archiver/CreateArchive?fileName={0}&isOldestFileDeleting={1}",
                Uri.EscapeDataString(Path.GetFileName(model.FilePath)), model.IsOldestFileDeleting);
            // The bytes are read on the worker thread; if the file is missing, ReadAllBytes throws
            // there and the error callback gets code 0.
            Run(route, () => File.ReadAllBytes(model.FilePath), (body, response) => FromJson<CreateArchiveResultModel>(body), success, error);
        }

        private void Send<T>(string route, object model, Action<T, ServiceResponse> success, Action<ServiceResponse> error)
        {
            Func<byte[]> content = null;
            // Run chooses POST or GET from whether content is null, so the model's absence decides
            // the method.
            if (model != null)
            {
                content = () => Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(model));
            }
            Run(route, content, (body, response) => FromJson<T>(body), success, error);
        }

        private static T FromJson<T>(byte[] body)
        {
            return JsonConvert.DeserializeObject<T>(Encoding.UTF8.GetString(body));
        }

        private void Run<T>(string route, Func<byte[]> content, Func<byte[], HttpWebResponse, T> read, Action<T, ServiceResponse> success, Action<ServiceResponse> error)
        {
            ThreadPool.QueueUserWorkItem(state =>
            {
                var serviceResponse = new ServiceResponse();
                // Stays at its default unless a successful response is read.
                T result = default(T);
                try
                {
                    var request = (HttpWebRequest)WebRequest.Create(ApiUrl + "/" + route);
                    request.Method = content == null ? "GET" : "POST";
                    // All three headers are always sent; a missing key or code goes as an empty
                    // string.
                    request.Headers[WebApiAuthorizationVerbs.ApiKey] = ApiKey ?? string.Empty;
                    request.Headers[WebApiAuthorizationVerbs.AccessCode] = AccessCode ?? string.Empty;
                    request.Headers[WebApiAuthorizationVerbs.Language] = Language;
                    if (content != null)
                    {
                        byte[] data = content();
                        request.ContentType = "application/json";
                        using (var stream = request.GetRequestStream())
                        {
                            stream.Write(data, 0, data.Length);
                        }
                    }

                    using (var response = (HttpWebResponse)request.GetResponse())
                    {
                        // The status is recorded before parsing. If read throws, say on bad JSON,
                        // the general catch resets the code to 0, so the error callback runs
                        // instead of success.
                        serviceResponse.Code = (int)response.StatusCode;
                        result = read(ReadAll(response), response);
                    }
                }
                catch (WebException ex)
                {
                    // The error response is closed too, or its connection stays taken and later calls wait.
                    using (var response = ex.Response as HttpWebResponse)
                    {
                        // HttpWebRequest throws WebException for error statuses. With a response,
                        // the code is its status and the message its body text, for example 401
                        // with the server's text. Without a response, as when the host is
                        // unreachable, the code is -1 and the message the exception's.
                        serviceResponse.Code = response == null ? -1 : (int)response.StatusCode;
                        serviceResponse.ErrorMessage = response == null ? ex.Message : Encoding.UTF8.GetString(ReadAll(response));
                    }
                }
                catch (Exception ex)
                {
                    // 0 marks a failure outside HTTP, such as an unreadable upload file or an
                    // unparsable body.
                    serviceResponse.Code = 0;
                    serviceResponse.ErrorMessage = ex.Message;
                }

                // Only 2xx codes reach success; -1, 0 and every other status go to the error
                // callback.
                if (serviceResponse.Code >= 200 && serviceResponse.Code < 300)
                {
                    success(result, serviceResponse);
                }
                else
                {
                    error(serviceResponse);
                }
            });
        }

        /// <summary>
        /// Reads the whole response body into memory; used for both success and error bodies.
        /// </summary>
        private static byte[] ReadAll(WebResponse response)
        {
            using (var stream = response.GetResponseStream())
            using (var memory = new MemoryStream())
            {
                stream.CopyTo(memory);
                return memory.ToArray();
            }
        }
    }
}
