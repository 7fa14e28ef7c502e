/*
 * Describes an employee tied to a user by a long UserId, with names, email, a RoleModel array, a
 * deletion flag and a nullable LastLogin.
 */
using System;
using WelleVex.ApiInternal.Role;

namespace WelleVex.ApiInternal.Employee
{
    public class EmployeeInfo
    {
        public int Id { get; set; }

        public long UserId { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Email { get; set; }

        public bool IsDeleted { get; set; }

        public RoleModel[] Roles { get; set; }

        public DateTime? LastLogin { get; set; }
    }
}
