namespace CALDEZO.Bounce
{
    using System;
    using System.Threading;
    using System.IO;
    using System.IO.Compression;

    /**
     * The debug logger provides a singleton class to abstract the use of the 
     * LoggerLib. The logger can be used to tune the level of debugging at runtime.
     * 
     * To log some data:
     * 
     * <code>
     * 	Logger _logger = Logger.Instance;
     *  _logger.appendDebug("a message");
     * </code>
     * 
     * The logger configuration is read from the configured logging configuration
     * file in the logging configuration path.
     */
    public sealed class Logger
    {
        /// <summary>
        /// Volatile so a thread that sees a non-null instance also sees the fully constructed
        /// logger in the double-checked lock.
        /// </summary>
        private static volatile Logger instance;
        private LoggerLib.LoggerLib dbgLogger;
        /// <summary>
        /// One lock serves both singleton creation and every append call, so all logging from all
        /// threads is serialised.
        /// </summary>
        private static object DbLock = new object();

        private Logger()
        {
            this.initialise_logging();
        }
        
        // singleton pattern from http://msdn.microsoft.com/en-us/library/ms995349.aspx
        public static Logger Instance
        {
            get
            {
                if (instance == null)
                {
                    lock (DbLock)
                    {
                        // Checked again inside the lock because another thread may have created
                        // the instance while this one waited.
                        if (instance == null)
                        {
                            instance = new Logger();
                        }
                    }
                }
                return instance;
            }
        }
        
        /*
         * Initialise the LoggerLib instance to be used by the calling program. The logger configuration file is
         * expected in the logging configuration path; the log is kept under the common application data folder.
         * If the configuration file is missing a validation failure is raised.
         */
        void initialise_logging()
        {
            try
            {
                // The existence check uses the same path and file name that are passed to
                // LoggerLib below.
                string logging_config_file_path = Bounce.logging_configuration_path
                    + System.IO.Path.DirectorySeparatorChar + Bounce.logging_configuration_file;
                
                if (System.IO.File.Exists(logging_config_file_path))
                {
                    dbgLogger = new LoggerLib.LoggerLib(Bounce.logging_configuration_path, Bounce.logging_configuration_file, Environment.SpecialFolder.CommonApplicationData);
                }
                else
                {
                    // Caught by the handler below, printed to the console and rethrown, so the
                    // constructor fails and the instance stays null.
                    throw new FailedValidation(string.Format("No API configuration file found in {0}", logging_config_file_path));
                }
            }
            catch (Exception e)
            {
                Console.WriteLine("Failed to create the API logging directory => " + e.Message);
                // "throw e" resets the stack trace to this point; the original throw site is lost
                // from the exception.
                throw e;
            }
        }

        /*
         * Builds the prefix for each log message from the application name, the current thread's hash code and,
         * when set, the current thread's name.
         */
        string GetMessagePrefix()
        {
            // Unnamed threads get only the hash code, e.g. "App-12"; named ones add the name, e.g.
            // "App-12-Worker".
            if (Thread.CurrentThread.Name == null)
            {
                return String.Concat(Bounce.ApplicationName, "-", Thread.CurrentThread.GetHashCode());
            }
            else
            {
                return String.Concat(Bounce.ApplicationName, "-", Thread.CurrentThread.GetHashCode(), "-", Thread.CurrentThread.Name);
            }
        }

        /*
         * Wrapper for logger implementation that provides thread safety, i.e. we block access to appendXYZ
         */
        public void appendDebug(string msg)
        {
            // Held across prefix building and the write so lines from different threads are never
            // interleaved.
            lock (DbLock)
            {
                string prefix = this.GetMessagePrefix();
                msg = prefix + ": " + msg;
                dbgLogger.appendDebug(msg);
            }
        }

        /*
         * Wrapper for logger implementation that provides thread safety, i.e. we block access to appendXYZ
         */
		public void appendInfo(string msg)
        {
            lock (DbLock)
            {
                string prefix = this.GetMessagePrefix();
                msg = prefix + ": " + msg;
                dbgLogger.appendInfo(msg);
            }
        }

        /*
         * Wrapper for logger implementation that provides thread safety, i.e. we block access to appendXYZ
         */
        public void appendWarn(string msg)
        {
            lock (DbLock)
            {
                string prefix = this.GetMessagePrefix();
                msg = prefix + ": " + msg;
                dbgLogger.appendWarn(msg);
            }
        }

        /*
         * Wrapper for logger implementation that provides thread safety, i.e. we block access to appendXYZ
         */
        public void appendError(string msg)
        {
            lock (DbLock)
            {
                string prefix = this.GetMessagePrefix();
                msg = prefix + ": " + msg;
                dbgLogger.appendError(msg);
            }
        }

        /// <summary>
        /// These members use dbgLogger without taking DbLock, so they are not serialised with the
        /// append calls.
        /// </summary>
        public Boolean MirrorOutputToConsole
        {
            get { return dbgLogger.MirrorOutputToConsole; }
            set { dbgLogger.MirrorOutputToConsole = value; }
        }

        public string FileNameModifier
        {
            set { dbgLogger.FileNameModifier = value; }
        }

        public string CurrentLogLevel
        {
            get { return dbgLogger.CurrentLogLevel; }
        }
    }
}
