/*
 * Carries the user name and password submitted for a login.
 */
namespace WelleVex.ApiInternal.User
{
    public class UserLoginModel
    {
        public string Username { get; set; }

        public string Password { get; set; }
    }
}
