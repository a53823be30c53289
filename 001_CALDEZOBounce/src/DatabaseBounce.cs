/*
 * Holds the shared SQL Server connection string and a small data-access helper, plus a check of
 * which communicator services are installed and running. DatabaseSettings keeps one process-wide
 * connection string behind a lock. Each Database instance reads that string whenever it opens a
 * connection, builds commands and parameters through a System.Data.SqlClient provider factory, and
 * is closed by its caller. LogDatabaseStats runs sp_spaceused from time to time and raises a
 * DatabaseSize alert. ServiceManager reports one state per known service and queries antenna_tbl
 * through a fresh Database for each running one.
 */
using System;
using System.Data;
using System.Data.Common;


using System.Globalization;
using System.Collections.Generic;
using CALDEZO.BounceCommunicate.Constants;
using System.ServiceProcess;
using Microsoft.SqlServer.Management.Common;
namespace CALDEZO.Bounce
{
    /// <summary>
    /// Static holder, so every Database instance in the process shares the same connection string.
    /// </summary>
    public class DatabaseSettings
    {
        /// <summary>
        /// Serialises reads and writes of source across threads.
        /// </summary>
        private static object DSLock;
        private static string source;

        static DatabaseSettings()
        {
            DSLock = new object();
            // Default used until SetConnectString replaces it; it names a local named SQL Server
            // instance and the bounce catalog, with SQL authentication.
            source = "Data Source=(local)\\SQLBOUNCE; Initial Catalog=bounce; User ID = CALDEZOBounce; Password = <password>";
        }

        /// <summary>
        /// Replaces the string for every later connection in the process; a connection already
        /// opened keeps the string it was given.
        /// </summary>
        public static  void SetConnectString(string db_con_str)
        {
            lock (DSLock)
            {
                source = db_con_str;
            }
        }
        public static string GetConnectionString()
        {
            lock (DSLock)
            {
                // Trimmed on every read, so leading or trailing whitespace in a configured value
                // never reaches the provider.
                return source.Trim();
            }
        }
    }

    /// <summary>
    /// Holds at most one connection at a time, in conn. Callers create an instance, call
    /// InitialiseDbConnection to get a command, run the command, then call Close to release the
    /// connection.
    /// </summary>
    public class Database
    {
        /// <summary>
        /// Threshold used by both paths of LogDatabaseStats: a counter limit in normal processes,
        /// and the upper bound of a random draw in SOAP-hosted ones.
        /// </summary>
        private const int LogDatabaseStatsAfterEveryNAccesses = 10000;
 
        private string Provider = "System.Data.SqlClient";
        private DbConnection conn;
        private DbProviderFactory factory;

        public Database()
        {
            factory = DbProviderFactories.GetFactory(Provider);
        }

        public void SetConnectString(string db_con_str)
        {
            DatabaseSettings.SetConnectString(db_con_str);
        }

        public string GetConnectionString()
        {
            return DatabaseSettings.GetConnectionString();
        }

        /// <summary>
        /// Every read closes and disposes any connection this instance already holds and opens a
        /// new one, so reading it twice leaves only the second connection alive. It returns null
        /// instead of throwing when creating or opening the connection fails.
        /// </summary>
        private DbConnection db_conn
        {
            get
            {
                try
                {
                    if (conn != null)
                    {
                        conn.Close();
                        conn.Dispose();
                        conn = null;
                    }
                    conn = factory.CreateConnection();
                    conn.ConnectionString = GetConnectionString();
                    conn.Open();
                    return conn;
                }
                catch
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// Does nothing when no connection is held, so it can run twice, or in a finally block
        /// after a failed InitialiseDbConnection. A failure while closing is logged rather than
        /// thrown.
        /// </summary>
        public void Close()
        {
            try
            {
                if (conn != null)
                {
                    conn.Close();
                    conn.Dispose();
                    conn = null;
                }
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError("Close() ->" + ex.Message);
            }
        }

        /// <summary>
        /// Parses the current connection string and drops the Password and Pwd keys so the result
        /// can go into log text. If the string cannot be parsed, it returns an empty string instead
        /// of throwing inside an error handler.
        /// </summary>
        private static string ConnectionStringForLog()
        {
            try
            {
                DbConnectionStringBuilder csb = new DbConnectionStringBuilder();
                csb.ConnectionString = DatabaseSettings.GetConnectionString();
                csb.Remove("Password");
                csb.Remove("Pwd");
                return csb.ConnectionString;
            }
            catch
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Replaces cmd with a new text command bound to a freshly opened connection obtained
        /// through db_conn.
        /// </summary>
        public void InitialiseDbConnection(ref DbCommand cmd)
        {
            try
            {
                cmd = factory.CreateCommand();
                cmd.Connection = db_conn;

                // The command reuses the connection's timeout; for example, a ConnectionTimeout of
                // 15 makes commands also time out after 15 seconds.
                cmd.CommandTimeout = cmd.Connection.ConnectionTimeout;
                cmd.CommandType = CommandType.Text;
            }
            catch(Exception ex)
            {
                // When db_conn has returned null, the failure appears on the timeout read above.
                // In every case the exception is logged with the password-free connection string
                // and then reaches the caller.
                Logger.Instance.appendError(string.Format("InitialiseDbConnection() -> Unable to initialise the database connection {0}", ConnectionStringForLog()));
                throw ex;
            }
        }

        /// <summary>
        /// Creates a parameter from cmd's provider but does not add it to cmd.Parameters. The
        /// caller must pass the result to cmd.Parameters.Add, as CommunicatorDetected does, and the
        /// same holds for the other three helpers.
        /// </summary>
        public DbParameter AddParameter(DbCommand cmd, string name, DbType type, int size, object value)
        {
            DbParameter p = cmd.CreateParameter();

            p.ParameterName = name;
            p.DbType = type;
            p.Size = size;
            p.Value = value;

            return p;
        }

        /// <summary>
        /// Same as the sized overload, except that Size keeps the provider's default.
        /// </summary>
        public DbParameter AddParameter(DbCommand cmd, string name, DbType type, object value)
        {
            DbParameter p = cmd.CreateParameter();

            p.ParameterName = name;
            p.DbType = type;
            p.Value = value;

            return p;
        }

        /// <summary>
        /// Marks the parameter as the command's return value, so its Value is filled in only after
        /// the command executes; no input value is set.
        /// </summary>
        public DbParameter AddReturnParameter(DbCommand cmd, string name, System.Data.DbType type, int size)
        {
            DbParameter p = cmd.CreateParameter();

            p.ParameterName = name;
            p.DbType = type;
            p.Size = size;
            p.Direction = System.Data.ParameterDirection.ReturnValue;

            return p;
        }

        public DbParameter AddReturnParameter(DbCommand cmd, string name, System.Data.DbType type)
        {
            DbParameter p = cmd.CreateParameter();

            p.ParameterName = name;
            p.DbType = type;
            p.Direction = System.Data.ParameterDirection.ReturnValue;

            return p;
        }
        /// <summary>
        /// Opens its own SqlConnection instead of using conn, wraps it in an SMO ServerConnection
        /// and runs sp_spaceused. Each result row becomes one DatabaseSize alert and one log line;
        /// soap changes only the log prefix.
        /// </summary>
        private void CurrentDatabaseStatistics(bool soap)
        {
            System.Data.SqlClient.SqlConnection sqlconn = null;
            
            try
            {
                sqlconn = new System.Data.SqlClient.SqlConnection(GetConnectionString());
                
                //open sql connection
                sqlconn.Open();

                ServerConnection server_conn = new ServerConnection(sqlconn);
                if (server_conn.IsOpen)
                {
                    // get info
                    DataSet ds = server_conn.ExecuteWithResults("exec dbo.sp_spaceused");
                    // The first result set of sp_spaceused has one row for the current database,
                    // so this loop normally runs once.
                    foreach (DataRow dr in ds.Tables[0].Rows)
                    {
                        string info = "Database stats: name = " + dr["database_name"].ToString() + " , size = " + dr["database_size"].ToString();

                        // determine size 
                        double database_size = -1;
                        double unallocate_free_space = -1;
                        try
                        {
                            // Sizes arrive as text such as "3500.00 MB". The part before the first
                            // space is parsed with the invariant culture, so a host locale that
                            // uses a comma as the decimal separator does not break the parse.
                            database_size = Double.Parse(dr["database_size"].ToString().Split(' ')[0], NumberFormatInfo.InvariantInfo);
                            unallocate_free_space = Double.Parse(dr["unallocated space"].ToString().Split(' ')[0], NumberFormatInfo.InvariantInfo);

                            // if used space (database size less unallocated space) > 3000
                            if (database_size - unallocate_free_space > 3000)
                            {
                                // Example: a database_size of 3500.00 MB with 400.00 MB
                                // unallocated gives 3100 MB used, which is above 3000, so the
                                // alert is Critical; 2800 MB used would give Information. Both
                                // alerts carry the database name and the reported size as key
                                // arguments.
                                Alerts.InsertAlert(AlertDefinitions.AlertType.DatabaseSize,
                                                    AlertDefinitions.AlertLevel.Critical,
                                                    info
                                                    , null
                                                    , AlertDefinitions.Localisation.SYS_ALERT_DATABASE_SIZE
                                                    , dr["database_name"].ToString(), dr["database_size"].ToString());
                            }
                            else
                            {
                                Alerts.InsertAlert(AlertDefinitions.AlertType.DatabaseSize,
                                                    AlertDefinitions.AlertLevel.Information,
                                                    info
                                                    , null
                                                    , AlertDefinitions.Localisation.SYS_ALERT_DATABASE_SIZE
                                                    , dr["database_name"].ToString(), dr["database_size"].ToString());
                            }
                        }
                        catch
                        {
                            // could not work out the size so raise an information alert
                             Alerts.InsertAlert(AlertDefinitions.AlertType.DatabaseSize,
                                                    AlertDefinitions.AlertLevel.Information,
                                                    info
                                                    , null, 
                                                        AlertDefinitions.Localisation.SYS_ALERT_DATABASE_SIZE
                                                        , dr["database_name"].ToString(), dr["database_size"].ToString());
                        }
                        if (soap)
                        {
                            Logger.Instance.appendInfo("(SOAP call) Database stats: " + info);
                        }
                        else
                        {
                            Logger.Instance.appendInfo("Database stats: " + info);
                        }
                    }
                }

                
            }
            catch (Exception ex)
            {
                // A failure anywhere, including while opening the connection, is logged and not
                // rethrown.
                if (soap)
                {
                    Logger.Instance.appendError("(SOAP call) CurrentDatabaseStatistics() ->" + ex.Message);
                }
                else
                {
                    Logger.Instance.appendError("CurrentDatabaseStatistics() ->" + ex.Message);
                }
            }
            finally
            {
                // Closed in finally, so the connection opened at the top is released even after an
                // exception.
                if(sqlconn != null)
                {
                    // close the connection
                    sqlconn.Close();
                }
            }
        }
        /// <summary>
        /// Static, so all Database instances in the process share one count.
        /// </summary>
        private static int NumberOfDatabaseAccesses = 0;
        /// <summary>
        /// In a SOAP-hosted process it runs the statistics with a probability of 1 in 9,999,
        /// because Next(1, 10000) yields 1 to 9,999. Otherwise it counts calls and runs the
        /// statistics once the count reaches the threshold.
        /// </summary>
        internal void LogDatabaseStats()
        {
            if (UpdateInterface.soapAPIInstance == true)
            {
                Random r = new Random();
                int r_ = r.Next(1, LogDatabaseStatsAfterEveryNAccesses);
                if (r_ == 1)
                {
                    CurrentDatabaseStatistics(true);
                }
            }
            else if (NumberOfDatabaseAccesses == -1 || (NumberOfDatabaseAccesses++) >= LogDatabaseStatsAfterEveryNAccesses)
            {
                // The comparison uses the value from before the increment. Starting from 0, calls
                // 1 to 10,000 only count up; call 10,001 sees 10000, resets the counter to 0 and
                // runs the statistics. A counter of -1 triggers on the next call.
                NumberOfDatabaseAccesses = 0;

                CurrentDatabaseStatistics(false);
            }
        }
    }

    /// <summary>
    /// Tracks two service names and turns their installed status, together with the antenna table,
    /// into SystemState values, using rfVersion 2 or 3 per service.
    /// </summary>
    public static class ServiceManager
    {
        static List<string> service_names;

        static ServiceManager()
        {
            service_names = new List<string>(10);
            service_names.Add("BounceCommV2");
            service_names.Add("BounceCommV3");
        }

        private static bool known_service(string service_to_stop)
        {
            bool found_service = false;

            if (service_names.Contains(service_to_stop))
            {
                found_service = true;
            }

            return found_service;
        }

        /// <summary>
        /// Appends to the caller's list rather than replacing it. For each known name, the first
        /// installed service whose ServiceName matches exactly adds one state; a name with no
        /// installed service adds nothing.
        /// </summary>
        public static void get_current_service_state(ref List<SystemInterface.SystemState> service_states)
        {
            try
            {
                ServiceController[] sc = ServiceController.GetServices();

                // look for running and not running

                // look at v2 and v3
                foreach (string s in service_names)
                {
                    for (int i = 0; i < sc.Length; i++)
                    {
                        if (s.Equals(sc[i].ServiceName))
                        {
                            ServiceControllerStatus st = sc[i].Status;
                            if (st == ServiceControllerStatus.Running)
                            {
                                // we now know that a service is running
                                // next make sure that the service has detected it's communicator by looking in the antenna table
                                int rfVersion = 3;
                                // Any name containing "V2" (case-sensitive) counts as rfVersion 2;
                                // every other known name is treated as 3.
                                if (IsServiceV2(sc[i].ServiceName))
                                {
                                    rfVersion = 2;
                                }
                                int commDetected = CommunicatorDetected(rfVersion);

                                if (commDetected == 1)
                                {
                                    if (rfVersion == 2)
                                    {
                                        service_states.Add(SystemInterface.SystemState.V2ServiceRunningCommunicatorDetected);
                                    }
                                    else
                                    {
                                        service_states.Add(SystemInterface.SystemState.V3ServiceRunningCommunicatorDetected);
                                    }
                                }
                                else if (commDetected == 0)
                                {
                                    if (rfVersion == 2)
                                    {
                                        service_states.Add(SystemInterface.SystemState.V2ServiceRunningCommunciatorNotDetected);
                                    }
                                    else
                                    {
                                        service_states.Add(SystemInterface.SystemState.V3ServiceRunningCommunicatorNotDetected);
                                    }
                                }
                                else
                                {
                                    // A -1 from CommunicatorDetected, meaning a database error,
                                    // becomes FailedToGetInfoInternalFault for that service.
                                    service_states.Add(SystemInterface.SystemState.FailedToGetInfoInternalFault);
                                }
                            }
                            else
                            {
                                if (IsServiceV2(sc[i].ServiceName))
                                {
                                    service_states.Add(SystemInterface.SystemState.V2ServiceNotRunning);
                                }
                                else
                                {
                                    service_states.Add(SystemInterface.SystemState.V3ServiceNotRunning);
                                }
                            }
                            break;
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // Errors while listing services are logged and also written to the console; states
                // added before the failure stay in the list.
                Logger.Instance.appendWarn(string.Format("get_current_service_state(): -> {0}", ex.Message));
                System.Console.WriteLine("get_current_service_state(): ex -> {0}", ex.Message);
            }

            // Checked after the catch, so the fallback covers both the case of no installed known
            // services and an early failure. A caller that passes a non-empty list never receives
            // it.
            if (service_states.Count == 0)
            {
                // use FailedToGetInfoInternalFault
                service_states.Add(SystemInterface.SystemState.FailedToGetInfoInternalFault);
            }
        }
        private static bool IsServiceV2(string name)
        {
            bool isV2 = false;
            if (name.Contains("V2"))
            {
                isV2 = true;
            }
            return isV2;
        }

        // returns 1 for true
        // returns 0 for false
        // returns -1 for error
        public static int CommunicatorDetected(int rfVersion)
        {
            // Stays -1 if anything before the assignment throws; this is how a database error
            // reaches the caller.
            int comm_detected = -1;
            Database db = null;
            DbCommand cmd = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                // COUNT(*) without GROUP BY returns exactly one integer row, so casting
                // ExecuteScalar's result to int holds.
                cmd.CommandText = "SELECT COUNT(*) FROM antenna_tbl WHERE rfVersion = @p_rfVersion AND communicator_detected = 1";
                cmd.Parameters.Add(db.AddParameter(cmd, "@p_rfVersion", DbType.Int32, rfVersion));

                int num_detected = (int)cmd.ExecuteScalar();

                if (num_detected > 0)
                {
                    comm_detected = 1;
                }
                else
                {
                    // none detected...communicator not detected
                    comm_detected = 0;
                }
            }
            catch (Exception ex)
            {
                Logger.Instance.appendError("CommunicatorDetected(): Database error = "+ex.Message);
            }
            finally
            {
                // Runs even after an exception, so the connection opened by InitialiseDbConnection
                // is closed.
                if (db != null)
                {
                    db.Close();
                }
            }

            return comm_detected;
        }
    }
}
