/*
 * Holds one company's identity, address and contact fields as strings, with an integer Id and an
 * IsDeleted flag.
 */
namespace WelleVex.ApiInternal.Company
{
    public class CompanyInfo
    {
        public int Id { get; set; }

        public string Name { get; set; }
        public string Nip { get; set; }
        public string StreetWithNumber { get; set; }
        public string City { get; set; }
        public string ZipCode { get; set; }
        public string PhoneNumber { get; set; }
        public string Email { get; set; }
        public string Website { get; set; }
        public bool IsDeleted { get; set; }
    }
}
