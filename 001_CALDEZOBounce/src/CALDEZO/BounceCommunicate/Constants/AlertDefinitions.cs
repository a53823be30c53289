/*
 * Defines the alert categories, severities and localisation keys that alert-raising code passes
 * together. The database statistics code, for example, raises DatabaseSize alerts at Critical or
 * Information level with the SYS_ALERT_DATABASE_SIZE key. The two enums and the key set are
 * independent lists, and nothing in this code ties a given AlertType to a given key.
 */
namespace CALDEZO.BounceCommunicate.Constants
{
    public static class AlertDefinitions
    {
        /// <summary>
        /// Explicit values start at 1, with Unknown at -1, so default(AlertType), which is 0,
        /// matches no named member. Any new value needs a number that is not already used.
        /// </summary>
        public enum AlertType
        {
            Unknown = -1,
            AntennaDetected = 1,
            AntennaNotDetected = 2,
            AntennaVersion = 3,
            AntennaUpgrade = 4,
            DatabaseSize = 5,
            EPOPLowBattery = 6,
            NoRFAddressessAvaialable = 7,
            MaxNumberEpopsExceeded = 8,
            LicenseDoesNotSupportPage = 9,
            LicenseNoValidLicense = 10,
            LicenseFailedToApply = 11,
            LicenseSuccessullyApplied = 12,
            AntennaReboot = 13,
            LicenseDoesNotSupportAntennaDiversity = 14,
            AntennaHostnameIncorrect = 15,
            AntennaDoesNotSupportRegion = 16
        }
        /// <summary>
        /// Lower numbers mean more severe alerts here: Critical is 0, which also makes it the
        /// enum's default value, and Information is 2.
        /// </summary>
        public enum AlertLevel
        {
            Unknown = -1,
            Critical = 0,
            Warning = 1,
            Information = 2
        }
        /// <summary>
        /// Each constant's value is identical to its name, so these work as lookup keys for text
        /// rather than as display text. Renaming a constant's value changes the key that is passed
        /// on.
        /// </summary>
        public static class Localisation
        {
            public const string SYS_ALERT_NO_COMMUNICATORS_DETECTED = "SYS_ALERT_NO_COMMUNICATORS_DETECTED";
            public const string SYS_ALERT_NO_COMMUNICATORS_DETECTED_OR_ENABLED = "SYS_ALERT_NO_COMMUNICATORS_DETECTED_OR_ENABLED";
            public const string SYS_ALERT_DATABASE_SIZE = "SYS_ALERT_DATABASE_SIZE";
            public const string SYS_ALERT_CONFIGURED_BUT_NOT_DETECTED = "SYS_ALERT_CONFIGURED_BUT_NOT_DETECTED";
            public const string SYS_ALERT_COMMUNICATOR_NOT_DETECTED = "SYS_ALERT_COMMUNICATOR_NOT_DETECTED";
            public const string SYS_ALERT_USING_COMMUNICATOR = "SYS_ALERT_USING_COMMUNICATOR";
            public const string SYS_ALERT_FW_UPGRADE_SUCCESSFUL = "SYS_ALERT_FW_UPGRADE_SUCCESSFUL";
            public const string SYS_ALERT_FW_UPGRADE_FAILED = "SYS_ALERT_FW_UPGRADE_FAILED";
            public const string SYS_ALERT_COMMUNICATOR_FW_VERSION = "SYS_ALERT_COMMUNICATOR_FW_VERSION";
            public const string SYS_ALERT_MAX_NUMBER_OF_EPOPS_REACHED = "SYS_ALERT_MAX_NUMBER_OF_EPOPS_REACHED";
            public const string SYS_ALERT_LICENSE_DOES_NOT_SUPPORT_PAGE_USE = "SYS_ALERT_LICENSE_DOES_NOT_SUPPORT_PAGE_USE";
            public const string SYS_ALERT_NO_VALID_LICENSE = "SYS_ALERT_NO_VALID_LICENSE";
            public const string SYS_ALERT_FAILED_TO_APPLY_LICENSE = "SYS_ALERT_FAILED_TO_APPLY_LICENSE";
            public const string SYS_ALERT_SUCCESSFULLY_APPLIED_NEW_LICENSE = "SYS_ALERT_SUCCESSFULLY_APPLIED_NEW_LICENSE";
            public const string SYS_ALERT_COMMUNICATOR_REBOOT = "SYS_ALERT_COMMUNICATOR_REBOOT";
            public const string SYS_ALERT_LICENSE_DOES_NOT_SUPPORT_ANTENNA_DIVERSITY = "SYS_ALERT_LICENSE_DOES_NOT_SUPPORT_ANTENNA_DIVERSITY";
            public const string SYS_ALERT_COMMUNICATOR_HOSTNAME_INCORRECT = "SYS_ALERT_COMMUNICATOR_HOSTNAME_INCORRECT";
            public const string SYS_ALERT_COMMUNICATOR_DOES_NOT_SUPPORT_REGION = "SYS_ALERT_COMMUNICATOR_DOES_NOT_SUPPORT_REGION";
        }
    }
}
