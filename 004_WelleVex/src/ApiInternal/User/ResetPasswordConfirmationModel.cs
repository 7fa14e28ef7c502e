/*
 * Carries a user name, a password hash and a reset code together.
 */
namespace WelleVex.ApiInternal.User
{
    public class ResetPasswordConfirmationModel
    {
        public string UserName { get; set; }

        public string PasswordHash { get; set; }

        public string ResetPasswordCode { get; set; }
    }
}
