/*
 * Names the account for a password reset request by user name.
 */
namespace WelleVex.ApiInternal.User
{
    public class ResetPasswordModel
    {
        public string UserName { get; set; }
    }
}
