/*
 * Pairs an authentication outcome with a UserModel describing the user.
 */
namespace WelleVex.ApiInternal.User
{
    public class AuthResultModel
    {
        public AuthResult Result { get; set; }

        public UserModel User { get; set; }
    }
}
