/*
 * Declares system-wide administration operations, covering images, services, communicator
 * settings, work queues and licensing. Every method except GetLoggingDirectory returns a
 * SystemInterface.SystemRes and delivers data through ref parameters. Setters and getters come in
 * matching pairs that share a value type, such as the power level, resync period and retry
 * settings.
 */
using System.Drawing;
using System.Collections.Generic;


using LicenceKeyLib;


namespace CALDEZO.Bounce
{
    public interface ISystemInterface
    {
        /// <summary>
        /// Takes one SystemImage value and a list of bitmaps, so several images are supplied in a
        /// single call.
        /// </summary>
        SystemInterface.SystemRes ReplaceSystemImages(SystemInterface.SystemImage sys_image, List<Bitmap> bmap_list);

        SystemInterface.SystemRes RestoreAllSystemImagesToDefault();

        SystemInterface.SystemRes RestartServices(bool clear_queues);

        /// <summary>
        /// The outcome comes back in two forms: the SystemRes status and a string handed back
        /// through ref res.
        /// </summary>
        SystemInterface.SystemRes SystemBackup(string destination, ref string res);

        SystemInterface.SystemRes GetSystemState(ref List<SystemInterface.SystemState> system_state);
        /// <summary>
        /// The second overload also fills a list of SystemInterface.CommunicatorState.
        /// ServiceManager.get_current_service_state builds lists of the same SystemState element
        /// type that the first ref carries.
        /// </summary>
        SystemInterface.SystemRes GetSystemState(ref List<SystemInterface.SystemState> system_state, ref List<SystemInterface.CommunicatorState> communicator_state);
        string GetLoggingDirectory(SystemInterface.SupportLog support_log);
        SystemInterface.SystemRes ModifyAuditLoggingSetting(bool enable);

        SystemInterface.SystemRes ModifyImageHistorySetting(bool enable);

        /// <summary>
        /// Each of these pairs has an overload that also takes a communicator or EPOP serial string
        /// ahead of the ref output.
        /// </summary>
        SystemInterface.SystemRes GetCurrentWorkQueueInfo(ref SystemInterface.CurrentQueueInfo cqi); 

        SystemInterface.SystemRes GetCurrentWorkQueueInfo(string communicator,ref SystemInterface.CurrentQueueInfo cqi);

        SystemInterface.SystemRes GetWorkQueueEpopDetails(ref List<SystemInterface.QueueDetails> queue_details); 

        SystemInterface.SystemRes GetWorkQueueEpopDetails(string epop_serial_number,ref List<SystemInterface.QueueDetails> queue_details);

        /// <summary>
        /// Power level is an int in both directions, and the global setter takes only the level,
        /// with no serial number.
        /// </summary>
        SystemInterface.SystemRes GetCommunicatorPowerLevel(string serial_number, ref int power_level);

        SystemInterface.SystemRes SetCommunicatorPowerLevel(string serial_number, int power_level);

        SystemInterface.SystemRes SetGlobalCommunicatorPowerLevel(int power_level);

        SystemInterface.SystemRes SetMulticastResyncPeriod(int ts);

        SystemInterface.SystemRes GetMulticastResyncPeriod(ref int ts);

        /// <summary>
        /// RequestMulticastResync and RequestSyncStorm each have a serial-number overload and a
        /// parameterless one.
        /// </summary>
        SystemInterface.SystemRes RequestMulticastResync(string serial_number);

        SystemInterface.SystemRes RequestMulticastResync();

        SystemInterface.SystemRes RequestSyncStorm(string serial_number);

        SystemInterface.SystemRes RequestSyncStorm();

        /// <summary>
        /// Retry level is a pair of ints, number and delay, which are set and read together.
        /// </summary>
        SystemInterface.SystemRes GetBroadcastRetryLevel(ref int number, ref int delay);

        SystemInterface.SystemRes SetBroadcastRetryLevel(int number, int delay);

        SystemInterface.SystemRes SetDuplicateImageMode(bool enabled);

        SystemInterface.SystemRes GetDuplicateImageMode(ref bool enabled);

        SystemInterface.SystemRes SetCommunicatorAutoEnableMode(bool enabled);

        SystemInterface.SystemRes GetCommunicatorAutoEnableMode(ref bool enabled);

        SystemInterface.SystemRes SetRetryConfiguration(SystemInterface.RetrySettings new_setting);

        /// <summary>
        /// The getter selects settings by a QueueAction, while the setter takes only a
        /// RetrySettings value.
        /// </summary>
        SystemInterface.SystemRes GetRetryConfiguration(SystemInterface.QueueAction action, ref SystemInterface.RetrySettings current_setting);

        SystemInterface.SystemRes SetEPOPStatsCollection(bool enabled);

        SystemInterface.SystemRes GetEPOPStatsCollection(ref bool enabled);

        SystemInterface.SystemRes RemoveCommunicator(string serial_number);

        /// <summary>
        /// Registers a communicator by serial number with its channel, operation mode, enabled
        /// flag, location and name. Each of these except the serial number has its own Modify
        /// method below.
        /// </summary>
        SystemInterface.SystemRes AddCommunicator(string serial_number,
                                                  SystemInterface.CommunicatorChannel channel,
                                                  SystemInterface.CommunicatorOpMode mode,
                                                  bool enabled,
                                                  SystemInterface.CommunicatorLocation location,
                                                  string name);

        SystemInterface.SystemRes ModifyCommunicatorChannel(string serial_number, SystemInterface.CommunicatorChannel channel);

        SystemInterface.SystemRes ModifyCommunicatorMode(string serial_number, SystemInterface.CommunicatorOpMode mode);

        SystemInterface.SystemRes ModifyCommunicatorLocation(string serial_number, SystemInterface.CommunicatorLocation location);

        SystemInterface.SystemRes ModifyCommunicatorEnable(string serial_number, bool enabled);

        SystemInterface.SystemRes ModifyCommunicatorName(string serial_number, string name);

        SystemInterface.SystemRes GetCommunicatorSettings(string serial_number, ref SystemInterface.CommunicatorSettings settings);

        SystemInterface.SystemRes GetAllCommunicators(ref List<SystemInterface.CommunicatorSettings> communicators);

        SystemInterface.SystemRes GetMaxPagesSupported(ref int max_pages_supported);

        SystemInterface.SystemRes SetMaxPagesSupported(int max_pages_supported);

        /// <summary>
        /// The licence is passed as a string named license_file; CurrentLicenses returns
        /// LicenceKey.Licence records from LicenceKeyLib.
        /// </summary>
        SystemInterface.SystemRes ApplyLicense(string license_file);

        SystemInterface.SystemRes CurrentLicenses(ref List<LicenceKey.Licence> current_licenses);


    }
}
