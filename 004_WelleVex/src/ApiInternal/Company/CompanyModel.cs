/*
 * Company record with id, name, address, NIP, contact details, and a password with its
 * confirmation.
 */
namespace WelleVex.ApiInternal.Company
{
    public class CompanyModel
    {
        public int Id { get; set; }
        public string CompanyName { get; set; }
        public string StreetWithNumber { get; set; }
        public string ZipCode { get; set; }
        public string City { get; set; }
        public string NIP { get; set; }
        public string PhoneNumber { get; set; }
        public string Email { get; set; }
        public string Website { get; set; }
        public string Password { get; set; }
        /// <summary>
        /// Held next to Password without any comparison, since the class has no logic.
        /// </summary>
        public string ConfirmPassword { get; set; }
    }
}
