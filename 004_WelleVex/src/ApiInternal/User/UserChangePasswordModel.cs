/*
 * Carries three password strings for a change request and does no checking itself.
 */
namespace WelleVex.ApiInternal.User
{
    public class UserChangePasswordModel
    {
        public string OldPassword { get; set; }

        public string NewPassword { get; set; }

        public string ConfirmPassword { get; set; }
    }
}
