/*
 * Lists application validity states; ApplicationValid is value 0, so it is the default.
 */
namespace WelleVex.Enums
{
    public enum ApplicationState
    {
        ApplicationValid,

        ApplicationInvalid,

        NoInternetAccess,

        ApplicationIsNotValidWithLocalLicense,

        UserNotAuthorized
    }
}
