/*
 * Carries a response code and error message as plain settable values.
 */
namespace CloudApiClient.FluentClient
{

    public class ServiceResponse
    {

        int code;
        public int Code
        {
            get { return code; }
            set { code = value; }
        }
        string errorMessage;
        /// <summary>
        /// Null until assigned; not tied to Code.
        /// </summary>
        public string ErrorMessage
        {
            get { return errorMessage; }
            set { errorMessage = value; }
        }

    }
}
