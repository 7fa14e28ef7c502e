/*
 * Plain holder for a user's identifier, phone number, language code and corporation identifier.
 */
namespace Core.DataModel
{
    public class UserSecurityInfoModel
    {
        public string UserId { get; set; }

        public string PhoneNo { get; set; }
        public string LanguageCode { get; set; }

        public string CorporationId { get; set; }
    }
}
