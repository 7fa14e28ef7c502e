/*
 * Lists authentication outcomes; Unknown is value 0, so it is the default.
 */
namespace WelleVex.ApiInternal.User
{
    public enum AuthResult
    {
        Unknown,

        Success,

        Failure,

        Locked
    }
}
