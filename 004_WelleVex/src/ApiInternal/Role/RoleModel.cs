/*
 * Pairs a role's numeric identifier with its name.
 */
namespace WelleVex.ApiInternal.Role
{
    public class RoleModel
    {
        public int Id { get; set; }

        public string Name { get; set; }
    }
}
