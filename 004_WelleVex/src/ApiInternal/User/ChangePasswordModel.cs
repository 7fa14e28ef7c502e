/*
 * Declares an internal type, visible only inside its own assembly.
 */
namespace WelleVex.ApiInternal.User
{
    internal class ChangePasswordModel
    {
    }
}
