/*
 * Pairs a verification result with an expiration date, which is DateTime.MinValue when unset.
 */
using System;
using WelleVex.Enums;

namespace WelleVex.ApiInternal.License
{
    public class LicenseVeryficationResultModel
    {
        public LicenseVeryficationResult Result { get; set; }

        public DateTime ExpirationDate { get; set; }
    }
}
