/*
 * Holds license values as plain settable fields with no checks: an id, a validity period, an
 * allowed reactivation count and an activation date.
 */
using System;

namespace WelleVex.ApiInternal.License
{
    public class LicenseActivationLogJoinResult
    {
        int _licenseId;
        int _periodOfValidityMonth;
        int _allowedReactivationQuantity;
        /// <summary>
        /// Defaults to DateTime.MinValue until set, and its Kind is whatever the caller assigns.
        /// </summary>
        DateTime _activationDate;

        public int LicenseId
        {
            get { return _licenseId; }
            set { _licenseId = value; }
        }

        /// <summary>
        /// The value counts months, not days.
        /// </summary>
        public int PeriodOfValidityMonth
        {
            get { return _periodOfValidityMonth; }
            set { _periodOfValidityMonth = value; }
        }

        /// <summary>
        /// Stored as given, so zero or negative counts are not rejected here.
        /// </summary>
        public int AllowedReactivationQuantity
        {
            get { return _allowedReactivationQuantity; }
            set { _allowedReactivationQuantity = value; }
        }

        public DateTime ActivationDate
        {
            get { return _activationDate; }
            set { _activationDate = value; }
        }
    }
}
