using System;
using System.Reflection;
using System.ServiceProcess;
using System.IO;

namespace CALDEZO.Bounce
{
    /// <summary>
    /// public interface for accessing, retieved data functions and adding 
    /// updating  targets and, pallets by object or seperate id number. It 
    /// assumes the software is acess by a single location. 
    /// </summary>
    public class Bounce : IBounce
    {
        // Mask values to be compared against the update_config property.
        // 'AutoProductCreation' mask scan be used to determine whether
        // items being processed should be created if they don't already
        // exist.
        public const UInt32 AutoProductCreationMask = 1;
        // 'AutoEpopAssignment' mask can be used to determine whether an
        // epopDevice should be assigned to a target automatically based
        // on the position it is assigned to when performing "AssignEpopToTargetBy..."
        // methods.
        public const UInt32 AutoEpopAssignmentMask = 2;
        /// <summary>
        /// These fields are static, so they are shared by every instance in the AppDomain.
        /// </summary>
        internal static string logging_configuration_file = "APIconfiguration.xml";
        internal static string logging_configuration_path = ".";  //default to current 
        internal static string ApplicationName = "";
        private ProductInterface _productInterface;
        private UpdateInterface _updateInterface;
        private SystemInterface _systemInterface;

        /// <summary>
        /// constructor for Bounce class using defaulted database connection string.
        /// </summary>
        public Bounce( string app_name , UInt32 update_config )
        {
            try
            {
                // Each construction adds another handler to the process-wide event, and that
                // handler keeps this instance reachable for the life of the AppDomain.
                AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler( CurrentDomain_UnhandledException );
                // ApplicationName is static, so every Bounce instance shares it and the most
                // recently constructed one sets the value.
                ApplicationName = app_name;
                // This runs before the first log line below, so logging_configuration_path already
                // points at the entry assembly's directory when logging starts.
                setup_logging_configuration_file();
                Assembly assembly = Assembly.GetExecutingAssembly();
                Logger.Instance.appendInfo( String.Format( "version = {0}" , assembly.GetName().Version.ToString() ) );
                Logger.Instance.appendInfo( "Bounce api construction: app_name = " + app_name + " , update_config = " + update_config );
                // UpdateInterface receives this before _productInterface and _systemInterface are
                // assigned, so both of them are still null at that point.
                _updateInterface = new UpdateInterface( app_name , update_config , this );
                _productInterface = new ProductInterface( this );
                _systemInterface = new SystemInterface();
            }
            catch (Exception exc)
            {
                Console.WriteLine( "Bounce Constructor-> {0}" , exc.Message );
                throw;
            }
        }

        /// <summary>
        /// constructor for Bounce class .
        /// </summary>
        public Bounce( string app_name , string db_con_string , UInt32 update_config )
        {
            try
            {
                Database _database = new Database();
                AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler( CurrentDomain_UnhandledException );
                ApplicationName = app_name;
                setup_logging_configuration_file();
                Assembly assembly = Assembly.GetExecutingAssembly();
                Logger.Instance.appendInfo( String.Format( "version = {0}" , assembly.GetName().Version.ToString() ) );
                Logger.Instance.appendInfo( "Bounce api construction: app_name = " + app_name
                    + " , update_config = " + update_config );
                // The connect string is set before UpdateInterface is created, so it is in place
                // for any database work that UpdateInterface starts.
                _database.SetConnectString( db_con_string );
                _updateInterface = new UpdateInterface( app_name , update_config , this );
                _productInterface = new ProductInterface( this );
                _systemInterface = new SystemInterface();
            }
            catch (Exception exc)
            {
                Console.WriteLine( "Bounce Constructor-> {0}" , exc.Message );
                // The message goes to the console first, because logging may not have been set up
                // when the failure happened.
                throw exc;
            }
        }

        /// <summary>
        /// constructor for Bounce class where database connect string and logging path are explicitly defined.
        /// </summary>
        /// <param name="log_config_file_path">file path includes the initial part of the file name</param>
        public Bounce( string app_name , string db_con_string , UInt32 update_config , string log_config_file_path )
        {
            try
            {
                Database _database = new Database();
                AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler( CurrentDomain_UnhandledException );
                ApplicationName = app_name;
                // The path is used exactly as given, and the entry assembly's directory is never
                // looked up here.
                logging_configuration_path = log_config_file_path;
                Assembly assembly = Assembly.GetExecutingAssembly();
                Logger.Instance.appendInfo( String.Format( "version = {0}" , assembly.GetName().Version.ToString() ) );
                Logger.Instance.appendInfo( "Bounce api construction: app_name = " + app_name
                    + " , update_config = " + update_config );
                _database.SetConnectString( db_con_string );
                _updateInterface = new UpdateInterface( app_name , update_config , this );
                _productInterface = new ProductInterface( this );
                _systemInterface = new SystemInterface();
            }
            catch (Exception exc)
            {
                Console.WriteLine( "Bounce Constructor-> {0}" , exc.Message );
                throw;
            }
        }

        // I have not used these exceptions because there is no user IO so all problems are virtually unhandleable 
        /// <summary>
        /// Handles global uncatched error exceptions
        /// </summary>
        /// <param name="o"></param>
        /// <param name="e"></param>
        private void CurrentDomain_UnhandledException( Object o , UnhandledExceptionEventArgs e )
        {
        }

        /// <summary>
        /// sets up or error handling logging to the path to the file that was used 
        /// to invoke the assembly - so configuration file is assumed to lie in the same directory as the
        /// entry point assembly
        /// </summary>
        private void setup_logging_configuration_file()
        {
            // setup path to configuration file.
            Assembly entry_asm = Assembly.GetEntryAssembly();
            // GetEntryAssembly returns null when the process was started from unmanaged code. The
            // path then keeps its earlier value, which is "." or whatever an earlier instance set
            // in the shared static.
            if (entry_asm != null)
            {
                logging_configuration_path = Path.GetDirectoryName( entry_asm.Location );
            }
        }

        /// <summary>
        /// Logs the database connection state each time the function is called
        /// </summary>
        /// <returns>True if open Database connection, false otherwise</returns>
        public bool DbConnectionOK()
        {
            // The result stays false when the state check throws, including when _updateInterface
            // was never created.
            bool ret = false;
            try
            {
                // The state is logged on every call, so frequent polling adds one log line per
                // call.
                ret = _updateInterface.CurrentDbConnectionState();
                Logger.Instance.appendInfo( "DbConnectionOK(): ret = " + ret );
            }
            catch
            {
            }
            return ret;
        }

        /// <summary>
        /// attribute for the productInterface class
        /// </summary>
        public ProductInterface productInterface
        {
            get
            {
                return _productInterface;
            }
        }

        /// <summary>
        /// attribute for the updateInterface class
        /// </summary>
        public UpdateInterface updateInterface
        {
            get
            {
                return _updateInterface;
            }
        }

        /// <summary>
        /// attribute for the systemInterface class
        /// </summary>
        public SystemInterface systemInterface
        {
            get
            {
                return _systemInterface;
            }
        }

        /// <summary>
        /// enum for state of serivce
        /// </summary>
        public enum BounceCommsServiceState : Int32
        {
            /// <summary>
            /// Unknown is 0, which makes it the default for an unassigned BounceCommsServiceState.
            /// </summary>
            Unknown,
            Running,
            Stopped
        };
    }
}
