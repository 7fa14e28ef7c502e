/*
 * Summarises one batch of generated licenses. It holds the shared settings the licenses were
 * created with, the creating user and the creation date, and the application, archiver plan and
 * license names next to their identifiers. It also lists the license numbers produced.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace WelleVex.ApiInternal.License
{
    public class SummaryInfo
    {
        /// <summary>
        /// Starting LicenseNumbers as an empty list lets callers add numbers and enumerate the list
        /// at once without a null check, unless a setter later assigns null.
        /// </summary>
        public SummaryInfo()
        {
            LicenseNumbers = new List<string>();
        }

        public int Id { get; set; }

        public string GenerationIdentifier { get; set; }

        /// <summary>
        /// DisplayName attributes give Polish captions to the fields meant for display. Fields
        /// without one, such as the identifiers and CreationDate, keep their property names
        /// wherever these captions are read.
        /// </summary>
        [DisplayName("Ilość wygenerowanych licencji")]
        public int LicenseQuantity { get; set; }

        [DisplayName("Numer wersji")]
        public string VersionNumber { get; set; }

        [DisplayName("Ilość dozwolonych stanowisk dla licencji")]
        public int StandQuantity { get; set; }

        [DisplayName("Ilość pracowników")]
        public int EmployeeQuantity { get; set; }

        [DisplayName("Ilość baz")]
        public int DatabaseQuantity { get; set; }

        [DisplayName("Dozwolona ilość reaktywacji licencji")]
        public int AllowedReactivationQuantity { get; set; }

        [DisplayName("Demo")]
        public bool IsTrial { get; set; }

        [DisplayName("Aktywne przez okres miesięcy")]
        public int PeriodOfValidityMonth { get; set; }

        public int ApplicationId { get; set; }

        public long UserId { get; set; }

        public int? ArchiverPlanId { get; set; }

        public DateTime CreationDate { get; set; }

        public string UserName { get; set; }

        [DisplayName("Nazwa aplikacji")]
        public string ApplicationName { get; set; }

        [DisplayName("Nazwa licencji")]
        public string Name { get; set; }

        [DisplayName("Plan e-archiwizatora")]
        public string ArchiverPlanName { get; set; }

        public List<string> LicenseNumbers { get; set; }
    }
}
