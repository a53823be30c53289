/*
 * Internal ApplicationException that Logger raises when the logging configuration file is missing;
 * the second constructor keeps an inner exception.
 */
namespace CALDEZO.Bounce
{
    using System;

    internal class FailedValidation : ApplicationException
    {
        public FailedValidation(string message)
            : base(message)
        {
        }

        public FailedValidation(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
