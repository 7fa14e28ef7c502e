/*
 * Links one long user identifier to one int role identifier.
 */
namespace WelleVex.ApiInternal.Role
{
    public class UserRoleModel
    {
        public long UserId { get; set; }

        public int RoleId { get; set; }
    }
}
