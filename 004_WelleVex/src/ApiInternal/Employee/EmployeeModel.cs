/*
 * Carries an employee's email, password, and first and last names as plain strings.
 */
namespace WelleVex.ApiInternal.Employee
{
    public class EmployeeModel
    {
        public string Email { get; set; }
        public string Password { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
    }
}
