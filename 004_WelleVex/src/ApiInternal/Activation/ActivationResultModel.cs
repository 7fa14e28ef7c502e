/*
 * Activation outcome: an ActivationResult status and code, license limits, nested application,
 * archiver plan and company info, and optional dates.
 */
using WelleVex.ApiInternal.Application;
using WelleVex.ApiInternal.Archiver;
using WelleVex.ApiInternal.Company;
using WelleVex.Enums;
using System;
using System.Collections.Generic;

namespace WelleVex.ApiInternal.Activation
{
    public class ActivationResultModel
    {
        /// <summary>
        /// Starts ModulesNames empty, so a new result can be iterated without a null check unless a
        /// caller later assigns null.
        /// </summary>
        public ActivationResultModel()
        {
            ModulesNames = new List<string>();
        }

        public ActivationResult Result { get; set; }
        public string ActivationCode { get; set; }
        public bool IsTrial { get; set; }
        public int EmployeeQuantity { get; set; }
        public int DatabaseQuantity { get; set; }
        public ApplicationInfo Application { get; set; }
        public ArchiverPlanInfo ArchiverPlan { get; set; }
        public CompanyInfo Company { get; set; }
        public string VersionNumber { get; set; }
        public string LicenseNumber { get; set; }
        /// <summary>
        /// Nullable, so a result may carry no expiration date at all.
        /// </summary>
        public DateTime? ExpirationDate { get; set; }
        public DateTime? ActivationDate { get; set; }
        public int ActivationQuantity { get; set; }
        public List<string> ModulesNames { get; set; }
    }
}
