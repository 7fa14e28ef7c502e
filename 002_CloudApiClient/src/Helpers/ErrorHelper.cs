/*
 * Shows a message box for a failed service response, choosing the text by its code.
 */
using System.Windows.Forms;
using CloudApiClient.FluentClient;

namespace CloudApiClient.Helpers
{
    public static class ErrorHelper
    {
        public static void HandleErrorResponse(ServiceResponse response)
        {
            string message;
            // Any code other than -1 or 401 shows the response's own error text, or the generic
            // message when that text is null or empty.
            if (response.Code == -1)
            {
                message = Consts.ErrorMessage.NoInternetAccess;
            }
            else if (response.Code == 401)
            {
                message = Consts.ErrorMessage.UserNotAuthorized;
            }
            else
            {
                message = string.IsNullOrEmpty(response.ErrorMessage) ? Consts.ErrorMessage.UnknownException : response.ErrorMessage;
            }

            MessageBox.Show(message);
        }
    }
}
