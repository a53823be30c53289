/*
 * Defines an internal ApplicationException subtype that carries a message and can optionally wrap
 * the exception that caused it.
 */
namespace CALDEZO.Bounce
{
    using System;

    internal class FailedLicenseKeyCheck : ApplicationException
    {
        public FailedLicenseKeyCheck(string message)
            : base(message)
        {
        }

        public FailedLicenseKeyCheck(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
