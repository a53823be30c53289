/*
 * Public ApplicationException subtype, so code outside the assembly can catch it by type; it takes
 * a message and can wrap a causing exception.
 */
namespace CALDEZO.Bounce
{
    using System;

    public class NoAPIConfigurationFile : ApplicationException
    {
        public NoAPIConfigurationFile(string message)
            : base(message)
        {
        }

        public NoAPIConfigurationFile(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
