/*
 * Provides system-wide administration over a SQL database. It covers built-in placeholder images,
 * template collection files, service restarts, compressed backups, service and communicator state,
 * log folder lookup, settings kept in system_tbl, communicator rows in antenna_tbl, queue retry
 * settings and license keys. Nearly every method creates a Database, calls InitialiseDbConnection
 * to get a DbCommand, sets SQL text and parameters, executes, maps the outcome to a SystemRes code
 * and closes the Database in finally. Caught exceptions are logged through Logger.Instance, and
 * most paths also copy the message into the static _last_sql_error shared by all instances. Public
 * methods check their input before private helpers run the SQL, and ApplyLicense chains several
 * helpers that read, compare and then write license and system settings.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;

using System.Text.RegularExpressions;

using System.Collections;
using System.Data.SqlClient;

using System.Drawing;
using System.Drawing.Imaging;

using System.IO;

using Microsoft.SqlServer.Management.Common;
using System.IO.Compression;

using System.ServiceProcess;

namespace CALDEZO.Bounce
{
    /// <summary>
    /// Has no instance fields, so every call opens and closes its own Database and calls need no
    /// particular order. The static error text is the only state shared between calls. Results are
    /// reported as SystemRes codes or bools rather than exceptions, except where an argument such
    /// as a null list is dereferenced before any try block.
    /// </summary>
    public class SystemInterface : ISystemInterface
    {
        /// <summary>
        /// Holds the message of the most recent exception caught by any instance. Nothing resets it
        /// after a later success, so it describes the last failure seen, not necessarily the last
        /// call made.
        /// </summary>
        private static string _last_sql_error = "";

        /// <summary>
        /// Read-only view of the shared error text. It should be read straight after a failed call,
        /// because any later caught failure, from any instance, replaces it.
        /// </summary>
        public static string last_sql_error
        {
            get { return _last_sql_error; }
        }

        /// <summary>
        /// Names of the two Windows services that RestartServices stops and starts. A service with
        /// either name that is not installed is treated as restarted, so a machine may have only
        /// one of them.
        /// </summary>
        private const string V2Service = "BounceCommV2";
        private const string V3Service = "BounceCommV3";

        /// <summary>
        /// Sizes passed to AddParameter for string columns. The antenna values apply to antenna_tbl
        /// serial numbers, names and hostnames, and the license values apply to license_tbl keys
        /// and company names.
        /// </summary>
        internal const int AntennaSerialNumberSize = 30;
        internal const int AntennaNameSize = 100;
        internal const int AntennaHostnameSize = 50;
        internal const int LicenseKeySize = 50;
        internal const int LicenseCompanyNameSize = 255;

        /// <summary>
        /// Result codes returned by the public methods. Success is the only positive value.
        /// FailedUndefined (0) is what a method returns when it ends without setting a more
        /// specific code, and every specific failure has its own negative value, so callers should
        /// compare against Success rather than test the sign.
        /// </summary>
        public enum SystemRes
        {
            FailedToRetrieveCurrentSystemLicenseKeys = -20,
            FailedToApplyLicense = -19,
            FailedToFindLicenseFile = -18,
            FailedInvalidLicenseFile = -17,
            FailedMaxPagesGreaterThanThatSupportedByTheLicenseKey = -16,
            FailedCommunicatorNameAlreadyExists = -15,
            FailedCommunicatorAlreadyExists = -14,
            FailedInvalidAction = -13,
            FailedCommunicatorDoesNotExist = -12,
            FailedInvalidPowerLevel = -11,
            FailedInvalidCommunicatorSerialNumber = -10,
            FailedSystemBackup = -9,
            FailedServiceRestart = -8,
            FailedDatabaseError = -7,
            FailedFileNotFound = -6,
            FailedNoImagesInImageSet = -5,
            FailedToRestoreImages = -4,
            FailedInvalidImageSize = -3,
            FailedInvalidImageFormat = -2,
            FailedInternalFault = -1,
            FailedUndefined = 0,
            Success = 1
        }


        #region Modification Routines



        #region Images
        /// <summary>
        /// Chooses which of the three built-in image families ReplaceSystemImages overwrites. In
        /// ProcessNewSystemImages, Configured and NoImageAvailable are tested explicitly, and every
        /// other value, including UnAssigned, selects the Unassigned rows.
        /// </summary>
        public enum SystemImage
        {
            UnAssigned = 0,
            NoImageAvailable = 1,
            Configured = 2
        }

        /// <summary>
        /// Wraps each bitmap as a BitmapImage and validates the whole set with
        /// ProductImageCollection.ImagesValid. Only a set that passes is written into
        /// api_image_tbl. A null or empty list gives FailedNoImagesInImageSet. Bad format and bad
        /// size have their own codes, and any other validation result or a failed write leaves
        /// FailedInternalFault.
        /// </summary>
        public SystemRes ReplaceSystemImages(SystemImage sys_image, List<Bitmap> internal_images_list)
        {
            SystemRes RetVal = SystemRes.FailedInternalFault;
            ProductImageCollection.ImageCheckRes check_result;

            // The wrapper list is built before the count check, so a null input simply leaves it
            // empty instead of throwing.
            List<UpdateInterface.BounceImageInternal> images_for_check = new List<UpdateInterface.BounceImageInternal>();

            if (internal_images_list != null)
            {
                foreach (Bitmap bmp in internal_images_list)
                {
                    images_for_check.Add(new UpdateInterface.BounceImageInternal(UpdateInterface.ImageType.BitmapImage, bmp));
                }
            }

            // Null and empty lists are both reported as FailedNoImagesInImageSet. Neither reaches
            // ImagesValid or the database.
            if ((internal_images_list != null) && (internal_images_list.Count > 0))
            {
                check_result = ProductImageCollection.ImagesValid(images_for_check);
                if (check_result == ProductImageCollection.ImageCheckRes.ImageOK)
                {
                    // Images are written one at a time. If a later image fails, the ones written
                    // before it stay in the database and the result is still FailedInternalFault.
                    if (ProcessNewSystemImages(sys_image, images_for_check))
                    {
                        RetVal = SystemRes.Success;
                    }
                }
                else if (check_result == ProductImageCollection.ImageCheckRes.ImageFormatInvalid)
                {
                    RetVal = SystemRes.FailedInvalidImageFormat;
                }
                else if (check_result == ProductImageCollection.ImageCheckRes.ImageSizeInvalid)
                {
                    RetVal = SystemRes.FailedInvalidImageSize;
                }
            }
            else
            {
                RetVal = SystemRes.FailedNoImagesInImageSet;
            }

            return RetVal;
        }

        /// <summary>
        /// Delegates to RestoreDefaultImages, which runs a stored procedure. Any exception there
        /// becomes FailedToRestoreImages rather than a database error code.
        /// </summary>
        public SystemRes RestoreAllSystemImagesToDefault()
        {
            SystemRes RetVal = SystemRes.FailedToRestoreImages;
            if (RestoreDefaultImages())
            {
                RetVal = SystemRes.Success;
            }
            return RetVal;
        }

        /// <summary>
        /// Each numeric value is the image_id of the api_image_tbl row that put_image_into_database
        /// updates, so renumbering a member changes which row is written. Rows are grouped by
        /// family (Configured 2 to 8, NoImageAvailable 9 to 15, Unassigned 16 to 22) with one row
        /// per product size.
        /// </summary>
        private enum InternalImagePosition
        {
            Unknown = -1,
            NullImage = 1,
            SuccessfullyConfiguredEPOP300 = 2,
            SuccessfullyConfiguredEPOP500 = 3,
            SuccessfullyConfiguredEPOP700 = 4,
            SuccessfullyConfiguredEPOP50 = 5,
            SuccessfullyConfiguredEPOP55 = 6,
            SuccessfullyConfiguredEPOP900 = 7,
            SuccessfullyConfiguredSM = 8,
            NoImageAvailableEPOP300 = 9,
            NoImageAvailableEPOP500 = 10,
            NoImageAvailableEPOP700 = 11,
            NoImageAvailableEPOP50 = 12,
            NoImageAvailableEPOP55 = 13,
            NoImageAvailableEPOP900 = 14,
            NoImageAvailableEPOPSM = 15,
            UnassignedEPOP300 = 16,
            UnassignedEPOP500 = 17,
            UnassignedEPOP700 = 18,
            UnassignedEPOP50 = 19,
            UnassignedEPOP55 = 20,
            UnassignedEPOP900 = 21,
            UnassignedEPOPSM = 22
        }

        /// <summary>
        /// DetermineEpopType classifies each image by its type and pixel size, which picks the
        /// product column. sys_image then picks the Configured, NoImageAvailable or Unassigned row.
        /// For example, an image reported as epop320x240 with Configured maps to
        /// SuccessfullyConfiguredEPOP500, image_id 3, and with NoImageAvailable it maps to image_id
        /// 10. The first unrecognised type or the first failed write returns false at once.
        /// </summary>
        private bool ProcessNewSystemImages(SystemImage sys_image, List<UpdateInterface.BounceImageInternal> internal_image_list)
        {
            InternalImagePosition image_pos = InternalImagePosition.Unknown;

            foreach (UpdateInterface.BounceImageInternal bi in internal_image_list)
            {
                Bitmap bmap = bi.bmap_data;

                // The display type comes from the bitmap's own Width and Height, so a set may mix
                // sizes, and each image lands in the row for its own size.
                switch (ProductImageCollection.DetermineEpopType(bi.type, bmap.Width, bmap.Height))
                {
                    case ProductImageCollection.DisplayType.epop400x160:
                        if (sys_image == SystemImage.Configured)
                        {
                            image_pos = InternalImagePosition.SuccessfullyConfiguredEPOP300;
                        }
                        else if (sys_image == SystemImage.NoImageAvailable)
                        {
                            image_pos = InternalImagePosition.NoImageAvailableEPOP300;
                        }
                        else
                        {
                            image_pos = InternalImagePosition.UnassignedEPOP300;
                        }
                        break;
                    case ProductImageCollection.DisplayType.epop320x240:
                        if (sys_image == SystemImage.Configured)
                        {
                            image_pos = InternalImagePosition.SuccessfullyConfiguredEPOP500;
                        }
                        else if (sys_image == SystemImage.NoImageAvailable)
                        {
                            image_pos = InternalImagePosition.NoImageAvailableEPOP500;
                        }
                        else
                        {
                            image_pos = InternalImagePosition.UnassignedEPOP500;
                        }
                        break;
                    case ProductImageCollection.DisplayType.epop640x240:
                        if (sys_image == SystemImage.Configured)
                        {
                            image_pos = InternalImagePosition.SuccessfullyConfiguredEPOP700;
                        }
                        else if (sys_image == SystemImage.NoImageAvailable)
                        {
                            image_pos = InternalImagePosition.NoImageAvailableEPOP700;
                        }
                        else
                        {
                            image_pos = InternalImagePosition.UnassignedEPOP700;
                        }
                        break;
                    case ProductImageCollection.DisplayType.epop224x90:
                        if (sys_image == SystemImage.Configured)
                        {
                            image_pos = InternalImagePosition.SuccessfullyConfiguredEPOP50;
                        }
                        else if (sys_image == SystemImage.NoImageAvailable)
                        {
                            image_pos = InternalImagePosition.NoImageAvailableEPOP50;
                        }
                        else
                        {
                            image_pos = InternalImagePosition.UnassignedEPOP50;
                        }
                        break;
                    case ProductImageCollection.DisplayType.epop240x96:
                        if (sys_image == SystemImage.Configured)
                        {
                            image_pos = InternalImagePosition.SuccessfullyConfiguredEPOP55;
                        }
                        else if (sys_image == SystemImage.NoImageAvailable)
                        {
                            image_pos = InternalImagePosition.NoImageAvailableEPOP55;
                        }
                        else
                        {
                            image_pos = InternalImagePosition.UnassignedEPOP55;
                        }
                        break;
                    case ProductImageCollection.DisplayType.epop480x360:
                        if (sys_image == SystemImage.Configured)
                        {
                            image_pos = InternalImagePosition.SuccessfullyConfiguredEPOP900;
                        }
                        else if (sys_image == SystemImage.NoImageAvailable)
                        {
                            image_pos = InternalImagePosition.NoImageAvailableEPOP900;
                        }
                        else
                        {
                            image_pos = InternalImagePosition.UnassignedEPOP900;
                        }
                        break;
                    // A display type with no case here stops the batch and returns false, and
                    // images already written in this call remain.
                    default:
                        return false;
                }
                // Each image opens its own connection and runs one UPDATE, so a batch of six
                // images makes six round trips.
                if (!put_image_into_database(bmap, image_pos))
                {
                    return false;
                }
            }

            return true;
        }


        /// <summary>
        /// Serialises the bitmap to BMP bytes in memory and stores them in api_image_tbl.image for
        /// the row whose image_id equals the enum value. It returns true once ExecuteNonQuery
        /// completes. Any exception is logged, kept in _last_sql_error and gives false.
        /// </summary>
        private bool put_image_into_database(Bitmap bmap, InternalImagePosition image_idx)
        {
            bool RetVal = false;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                MemoryStream stream = new MemoryStream();
                // ImageFormat.Bmp re-encodes the image as a BMP file, so the stored bytes are BMP
                // whatever the bitmap was loaded from.
                bmap.Save(stream, ImageFormat.Bmp);
                byte[] b = stream.ToArray();

                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE api_image_tbl SET image = @p_image WHERE image_id = @p_image_id";
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_image", DbType.Binary, b));
                // The enum is converted to its integer value for the WHERE clause. For example,
                // NoImageAvailableEPOP700 becomes 11 and UnassignedEPOP55 becomes 20.
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_image_id", DbType.Int32, Convert.ToInt32(image_idx)));
                dbCommand.ExecuteNonQuery();
                RetVal = true;
            }
            catch (Exception e)
            {
                _last_sql_error = e.Message;
                Logger.Instance.appendError("put_image_into_database(): ->" + e.Message);
            }
            finally
            {
                // db is still null only if the Database constructor threw, and in every other case
                // the connection is closed whether or not the update succeeded.
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// Runs the BounceAPIRestoreDefaultImages stored procedure and logs the affected-row count
        /// it reports. The result is true whenever no exception occurred, so a reported count of
        /// zero still counts as restored.
        /// </summary>
        private bool RestoreDefaultImages()
        {
            bool RetVal = false;
            int images_restored = 0;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                // Without CommandType.StoredProcedure the text would be sent as SQL, and the bare
                // procedure name would only work if the server accepted it as an EXEC.
                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;
                dbCommand.CommandText = "BounceAPIRestoreDefaultImages";
                images_restored = dbCommand.ExecuteNonQuery();

                Logger.Instance.appendInfo("RestoreDefaultImages(): -> images_restored = " + images_restored);

                RetVal = true;
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("RestoreDefaultImages(): -> " + e.Message);
                _last_sql_error = e.Message;
            }
            finally
            {
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// A non-null path stores the file's contents as a new template_collection_tbl row. A null
        /// path means remove, which deletes every template row. A path that does not exist, or one
        /// that FileInfo rejects such as a string with invalid path characters, gives
        /// FailedFileNotFound before the database is touched.
        /// </summary>
        public SystemRes SetTemplateCollectionFile(string template_file)
        {
            SystemRes RetVal = SystemRes.FailedInternalFault;

            try
            {
                if (template_file != null)
                {
                    try
                    {
                        FileInfo fi = new FileInfo(template_file);
                        if ((fi != null) && (fi.Exists))
                        {
                            // The file is only opened inside AddTemplateCollectionFile, so a file
                            // that disappears after the Exists check is reported there as
                            // FailedDatabaseError, not FailedFileNotFound.
                            RetVal = AddTemplateCollectionFile(fi);
                        }
                        else
                        {
                            RetVal = SystemRes.FailedFileNotFound;
                        }
                    }
                    catch
                    {
                        RetVal = SystemRes.FailedFileNotFound;
                    }
                }
                else
                {
                    RetVal = DeleteTemplateCollectionFile();
                }
            }
            catch { }

            return RetVal;
        }

        /// <summary>
        /// Reads the whole file into a byte array sized from FileInfo.Length and inserts it with
        /// the file's full path as its name. Convert.ToInt32 throws for files over int.MaxValue
        /// bytes. That exception, like any read or SQL error, is logged and reported as
        /// FailedDatabaseError. Each call adds another row and does not replace earlier ones.
        /// </summary>
        private SystemRes AddTemplateCollectionFile(FileInfo fi)
        {
            SystemRes RetVal = SystemRes.FailedInternalFault;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                int iBytes = Convert.ToInt32(fi.Length);

                byte[] b = new byte[iBytes];
                fi.OpenRead().Read(b, 0, iBytes);

                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "INSERT INTO template_collection_tbl (data, name) VALUES (@p_data, @p_name)";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_data", DbType.Binary, b));
                // The stored name is FullName, the absolute path, so the same file added from two
                // locations is stored under two different names.
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_name", DbType.String, 300, fi.FullName));

                dbCommand.ExecuteNonQuery();
                RetVal = SystemRes.Success;
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("AddTemplateCollectionFile() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }

            return RetVal;
        }

        /// <summary>
        /// Deletes every template_collection_tbl row with no filter. Success is reported even when
        /// the table was already empty, and any exception becomes FailedDatabaseError.
        /// </summary>
        public SystemRes DeleteTemplateCollectionFile()
        {
            SystemRes RetVal = SystemRes.FailedInternalFault;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "DELETE FROM template_collection_tbl";
                dbCommand.ExecuteNonQuery();
                RetVal = SystemRes.Success;
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("AddTemplateCollectionFile() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }

            return RetVal;
        }
        #endregion

        #region Services
        /// <summary>
        /// Both services are always attempted, V2 first and then V3, even when the first restart
        /// fails. The result is Success only when both report true, and an uninstalled service
        /// counts as true in RestartService.
        /// </summary>
        public SystemRes RestartServices(bool clear_queues)
        {
            bool V2ok = RestartService(V2Service, clear_queues);
            bool V3ok = RestartService(V3Service, clear_queues);

            if (V2ok && V3ok)
            {
                return SystemRes.Success;
            }

            return SystemRes.FailedServiceRestart;
        }

        /// <summary>
        /// Stops the service if it is running and waits up to ten seconds for Stopped, then starts
        /// it and waits up to ten seconds for Running. When clear_queues is set, Start receives a
        /// single ClearQueues argument. WaitForStatus throws a timeout exception if the wait runs
        /// out, and the catch logs that and returns false.
        /// </summary>
        private bool RestartService(string service_name, bool clear_queues)
        {
            bool RetVal = false;
            // The array always has one slot but is filled and passed to Start only when
            // clear_queues is true, so the service sees either exactly one argument or none.
            string[] args = new string[1];
            try
            {
                if (clear_queues)
                {
                    args[0] = "ClearQueues";
                }
                ServiceController service_controller = new ServiceController(service_name);
                if (service_controller != null)
                {
                    // TimeSpan(0, 0, 10) is ten seconds, and the same value bounds both the stop
                    // wait and the start wait, so a restart can block for up to twenty seconds.
                    TimeSpan timeout = new TimeSpan(0, 0, 10);
                    // Only a Running service is stopped first. A service found in any other state
                    // goes straight to Start.
                    if (service_controller.Status == ServiceControllerStatus.Running)
                    {
                        service_controller.Stop();
                        service_controller.WaitForStatus(ServiceControllerStatus.Stopped, timeout);
                    }

                    if (clear_queues)
                    {
                        service_controller.Start(args);
                    }
                    else
                    {
                        service_controller.Start();
                    }

                    service_controller.WaitForStatus(ServiceControllerStatus.Running, timeout);
                    // Close releases the controller's handle on success. On an exception the
                    // controller is left for the garbage collector.
                    service_controller.Close();
                }
                else
                {
                    Logger.Instance.appendWarn("RestartService() ->" + service_name + ": Not present");
                }
                RetVal = true;
            }
            catch (Exception e)
            {
                // A service that is not installed shows up as an exception from the first
                // ServiceController member that queries it. It is recognised only by this message
                // text, then logged as a warning and treated as successfully restarted.
                if (e.Message.Contains("Service " + service_name + " was not found on computer"))
                {
                    Logger.Instance.appendWarn("RestartService() ->" + service_name + ": Not present");
                    RetVal = true;
                }
                else
                {
                    Logger.Instance.appendError("RestartService() ->" + service_name + ": " + e.Message);
                }
            }
            return RetVal;
        }
        #endregion

        #region System Backup
        /// <summary>
        /// Exports seven tables into one DataSet and writes it as XML with its schema to a file in
        /// destination_directory. It then reads the file back and overwrites it with a
        /// GZip-compressed copy of the same bytes. On either phase's exception, failure_details and
        /// _last_sql_error receive the message and FailedSystemBackup is returned.
        /// </summary>
        public SystemRes SystemBackup(string destination_directory, ref string failure_details)
        {
            SystemRes RetVal = SystemRes.FailedSystemBackup;
            SqlConnection sql_con = null;
            SqlCommand sql_cmd = null;
            StreamWriter sw = null;
            DataSet data_set = null;
            // ToFileTimeUtc returns a Windows file-time tick count, so the name looks like
            // BounceSystemBackup-133000000000000000.gz and two backups in the same tick would
            // share a name. The .gz name is used for the plain XML stage too, and the content
            // becomes compressed only in the second phase.
            string destination = Path.Combine(destination_directory, "BounceSystemBackup-" + DateTime.Now.ToFileTimeUtc() + ".gz");
            // The Database object here only supplies the connection string. The queries run on a
            // direct SqlConnection so that a SqlDataAdapter can fill the DataSet.
            Database db = new Database();

            try
            {
                data_set = new DataSet();
                SqlDataAdapter data_adapter = new SqlDataAdapter();
                sql_cmd = new SqlCommand();

                sql_con = new SqlConnection(db.GetConnectionString());
                sql_con.Open();
                sql_cmd.Connection = sql_con;

                // A single command object is reused. Changing CommandText before each Fill makes
                // the adapter run the new query, and the table name argument stores each result as
                // its own DataTable named after the source table.
                sql_cmd.CommandText = "SELECT * FROM product_tbl";
                data_adapter.SelectCommand = sql_cmd;
                data_adapter.Fill(data_set, "product_tbl");

                sql_cmd.CommandText = "SELECT * FROM display_tbl";
                data_adapter.SelectCommand = sql_cmd;
                data_adapter.Fill(data_set, "display_tbl");

                sql_cmd.CommandText = "SELECT * FROM assigned_display_tbl";
                data_adapter.SelectCommand = sql_cmd;
                data_adapter.Fill(data_set, "assigned_display_tbl");

                sql_cmd.CommandText = "SELECT * FROM system_tbl";
                data_adapter.SelectCommand = sql_cmd;
                data_adapter.Fill(data_set, "system_tbl");

                sql_cmd.CommandText = "SELECT * FROM antenna_tbl";
                data_adapter.SelectCommand = sql_cmd;
                data_adapter.Fill(data_set, "antenna_tbl");

                sql_cmd.CommandText = "SELECT * FROM version_tbl";
                data_adapter.SelectCommand = sql_cmd;
                data_adapter.Fill(data_set, "version_tbl");

                sql_cmd.CommandText = "SELECT * FROM license_tbl";
                data_adapter.SelectCommand = sql_cmd;
                data_adapter.Fill(data_set, "license_tbl");

                data_set.WriteXml(destination, XmlWriteMode.WriteSchema);

                sw = new StreamWriter(destination);
                data_set.WriteXml(sw, XmlWriteMode.WriteSchema);
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("SystemBackup() -> " + e.Message);
                _last_sql_error = e.Message;
                failure_details = e.Message;
                // Returning from inside catch still runs the finally block below, so the writer
                // and connection are closed before the method exits.
                return RetVal;
            }
            finally
            {
                // The writer must be flushed and closed before the compression phase opens the
                // same path. While it still held write access, the FileStream below, which allows
                // only readers to share the file, could not open it.
                if (sw != null)
                {
                    sw.Flush();
                    sw.Close();
                }
                if (sql_con != null)
                {
                    sql_con.Close();
                }
            }

            FileStream inFile = null;
            FileStream outFile = null;
            GZipStream gstream = null;

            try
            {
                // The whole XML file is read into memory in one buffer sized from the file length,
                // which is why the compressed output can be written with a single Write.
                inFile = new FileStream(destination, FileMode.Open, FileAccess.Read, FileShare.Read);
                byte[] fileContents = new byte[inFile.Length];
                int readCount = inFile.Read(fileContents, 0, fileContents.Length);

                // A read that returns fewer bytes than the file length stops the backup with
                // FailedSystemBackup. The finally block still closes inFile on this path.
                if (readCount != fileContents.Length)
                {
                    Logger.Instance.appendError("SystemBackup() -> Unable to read data from file " + destination);
                    return RetVal;
                }
                // inFile has to be closed before File.Create truncates and reopens the same path.
                // File.Create asks for exclusive access and would fail against the open read
                // handle.
                inFile.Close();

                outFile = File.Create(destination);
                // leaveOpen is true, so closing gstream does not close outFile. The finally block
                // closes gstream first, which writes the final compressed block into outFile, and
                // only then flushes and closes outFile. Reversing that order would cut off the end
                // of the archive.
                gstream = new GZipStream(outFile, CompressionMode.Compress, true);
                gstream.Write(fileContents, 0, fileContents.Length);

                RetVal = SystemRes.Success;
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("SystemBackup() -> " + e.Message);
                _last_sql_error = e.Message;
                failure_details = e.Message;
                return RetVal;
            }
            finally
            {
                if (gstream != null)
                {
                    gstream.Close();
                }
                if (inFile != null)
                {
                    inFile.Close();
                }
                if (outFile != null)
                {
                    outFile.Flush();
                    outFile.Close();
                }
            }

            return RetVal;
        }

        #endregion

        #region System State
        /// <summary>
        /// Values that ServiceManager.get_current_service_state writes into the caller's list.
        /// Negative values report a stopped service or an undetected communicator, and
        /// FailedToGetInfoInternalFault marks a state that could not be read at all.
        /// </summary>
        public enum SystemState
        {
            FailedToGetInfoInternalFault = -5,
            V2ServiceRunningCommunciatorNotDetected = -4,
            V3ServiceRunningCommunicatorNotDetected = -3,
            V2ServiceNotRunning = -2,
            V3ServiceNotRunning = -1,
            Undefined = 0,
            V2ServiceRunningCommunicatorDetected = 1,
            V3ServiceRunningCommunicatorDetected = 2,
        }

        /// <summary>
        /// A summary of one antenna_tbl row as read by GetCommunicatorStates. ready_for_work is
        /// taken from the in_use column and detected from communicator_detected.
        /// </summary>
        public struct CommunicatorState
        {
            public string serial_number;
            public string name;
            public bool enabled;
            public bool detected;
            public bool ready_for_work;
        }

        /// <summary>
        /// Every entry already in the caller's list is reset to Undefined before ServiceManager
        /// updates the list. Only an entry equal to FailedToGetInfoInternalFault turns the result
        /// into FailedInternalFault. Other negative states, such as a stopped service, still return
        /// Success and must be read from the list. A null list throws before anything is queried.
        /// </summary>
        public SystemRes GetSystemState(ref List<SystemState> system_state)
        {
            SystemRes RetVal = SystemRes.Success;

            // Set every member to the undefined state
            for (int i = 0; i < system_state.Count; i++)
            {
                system_state[i] = SystemState.Undefined;
            }

            ServiceManager.get_current_service_state(ref system_state);

            if (system_state.Contains(SystemState.FailedToGetInfoInternalFault))
            {
                RetVal = SystemRes.FailedInternalFault;
            }

            return RetVal;
        }

        /// <summary>
        /// Communicator rows are read first. If that query fails, the service state is not queried
        /// at all and FailedInternalFault is returned. The rows are appended to the caller's
        /// communicator list without clearing it, so passing the same list twice repeats entries.
        /// </summary>
        public SystemRes GetSystemState(ref List<SystemState> system_state, ref List<CommunicatorState> communicator_state)
        {
            SystemRes RetVal = SystemRes.Success;

            if (GetCommunicatorStates(ref communicator_state))
            {
                // Set every member to the undefined state
                for (int i = 0; i < system_state.Count; i++)
                {
                    system_state[i] = SystemState.Undefined;
                }

                ServiceManager.get_current_service_state(ref system_state);

                if (system_state.Contains(SystemState.FailedToGetInfoInternalFault))
                {
                    RetVal = SystemRes.FailedInternalFault;
                }
            }
            else
            {
                RetVal = SystemRes.FailedInternalFault;
            }

            return RetVal;
        }

        /// <summary>
        /// Appends one CommunicatorState for each antenna_tbl row with antenna_id above 2, so rows
        /// 1 and 2 never appear here or in GetAllCommunicators. The int columns are unboxed
        /// directly, so a NULL value throws. That exception is caught and logged and gives false,
        /// and rows read before it stay in the list.
        /// </summary>
        private bool GetCommunicatorStates(ref List<CommunicatorState> c_state)
        {
            bool RetVal = false;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                // The filter antenna_id > 2 is the same one GetAllCommunicators uses. Row 1 serves
                // as the settings template that AddCommunicator copies from.
                dbCommand.CommandText = "SELECT serialNumber, name, communicator_detected, in_use, enabled FROM antenna_tbl WHERE antenna_id > 2";

                dataReader = dbCommand.ExecuteReader();

                while (dataReader.Read())
                {
                    CommunicatorState c;
                    c.serial_number = dataReader["serialNumber"].ToString();
                    c.name = dataReader["name"].ToString();
                    // Convert.ToBoolean on an int is true for any non-zero value, so a stored 2
                    // reads as enabled just like 1.
                    c.enabled = Convert.ToBoolean((int)dataReader["enabled"]);
                    c.detected = Convert.ToBoolean((int)dataReader["communicator_detected"]);
                    c.ready_for_work = Convert.ToBoolean((int)dataReader["in_use"]);

                    c_state.Add(c);
                }
                RetVal = true;
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetCommunicatorStates() -> " + e.Message);
                _last_sql_error = e.Message;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }
            return RetVal;
        }

        #endregion

        #region Logging
        /// <summary>
        /// Chooses which component's configuration file GetLoggingDirectory reads to find that
        /// component's log folder.
        /// </summary>
        public enum SupportLog
        {
            BounceCommsV3 = 1,
            BounceCommsV2 = 2,
            BounceAPI = 3,
            BounceSOAP = 4
        }

        /// <summary>
        /// Each case reads a configuration XML from the component's folder and appends the value of
        /// its first Directory element to the common application data folder. For example, a
        /// Directory value of Bounce\Logs gives CommonApplicationData followed by \Bounce\Logs. A
        /// missing file, a file with no Directory element, or an enum value with no case returns an
        /// empty string.
        /// </summary>
        public string GetLoggingDirectory(SupportLog support_log)
        {
            string directory = "";
            try
            {
                switch (support_log)
                {
                    case SupportLog.BounceCommsV3:
                        // The V3 and V2 communication components keep their configuration.xml in
                        // separate RFV3 and RFV2 subfolders under Program Files, so each can name
                        // a different log folder.
                        string path_v3 = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\\CALDEZO Displays\\Bounce\\BounceComms\\RFV3";
                        string subname_v3 = GetLoggingSubDirectoryStructure(path_v3, "configuration.xml");
                        if (subname_v3 != null)
                        {
                            directory = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + subname_v3;
                        }
                        break;
                    case SupportLog.BounceCommsV2:
                        string path_v2 = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\\CALDEZO Displays\\Bounce\\BounceComms\\RFV2";
                        string subname_v2 = GetLoggingSubDirectoryStructure(path_v2, "configuration.xml");
                        if (subname_v2 != null)
                        {
                            directory = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + subname_v2;
                        }
                        break;
                    case SupportLog.BounceAPI:
                        // The API locates its own configuration beside the running assembly
                        // through the AppDomain base directory, and it uses a different file name,
                        // APIconfiguration.xml.
                        string path_api = AppDomain.CurrentDomain.BaseDirectory;

                        string subname_main_config_file = GetLoggingSubDirectoryStructure(path_api, "APIconfiguration.xml");
                        if (subname_main_config_file != null)
                        {
                            directory = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + subname_main_config_file;
                        }
                        break;
                    case SupportLog.BounceSOAP:

                        // The SOAP service is looked up at a fixed folder under the web server
                        // root rather than through a special folder, so it is found only when
                        // installed there.
                        string path_soap = "C:\\Inetpub\\wwwroot\\BounceWebService";
                        string subnamesoap = GetLoggingSubDirectoryStructure(path_soap, "configuration.xml");
                        if (subnamesoap != null)
                        {
                            directory = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + subnamesoap;
                        }
                        break;
                }
            }
            catch
            {
                // Any exception, such as a special folder lookup failing, gives the same empty
                // string a missing file would.
                directory = "";
            }
            return directory;
        }

        /// <summary>
        /// Opens path plus config_file read-only and returns the first Directory element's text
        /// with a leading separator. Directory is matched by name at any depth in the document.
        /// Every exception is swallowed, so unreadable XML behaves like a missing file and returns
        /// null.
        /// </summary>
        private string GetLoggingSubDirectoryStructure(string path, string config_file)
        {
            string RetVal = null;
            FileStream fstream = null;
            System.Xml.XmlReader xmlConfigReader = null;
            try
            {
                fstream = new FileStream(Path.Combine(path, config_file), FileMode.Open, FileAccess.Read, FileShare.Read);
                if (fstream != null)
                {
                    xmlConfigReader = System.Xml.XmlReader.Create(fstream);

                    while (!xmlConfigReader.EOF)
                    {
                        if (xmlConfigReader.MoveToContent() == System.Xml.XmlNodeType.Element && xmlConfigReader.Name.Equals("Directory"))
                        {
                            // The value of the first Directory element is returned with a leading
                            // directory separator, so it can be appended straight to the common application
                            // data folder. A missing file or missing element yields null, and the
                            // caller then returns "".
                            RetVal = Path.DirectorySeparatorChar + xmlConfigReader.ReadElementString();
                            break;
                        }
                        else
                        {
                            // When the current node is not Directory, Read must advance by one
                            // node. Otherwise MoveToContent would return the same node again and
                            // the loop would never progress.
                            xmlConfigReader.Read();
                        }
                    }
                }
            }
            catch { }
            finally
            {
                // The reader is closed before the stream it was created over, and both are closed
                // whether or not an element was found.
                if (xmlConfigReader != null) xmlConfigReader.Close();
                if (fstream != null) fstream.Close();
            }

            return RetVal;
        }

        #endregion

        /// <summary>
        /// Writes the flag to the auditLogs column of the system_tbl row with system_id 1. Success
        /// is returned once the update runs without an exception, and any exception leaves
        /// FailedDatabaseError.
        /// </summary>
        public SystemRes ModifyAuditLoggingSetting(bool enable)
        {
            SystemRes RetVal = SystemRes.FailedDatabaseError;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE system_tbl SET auditLogs = @p_audit_logs WHERE system_id = 1";
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_audit_logs", DbType.Int32, enable));
                dbCommand.ExecuteNonQuery();
                RetVal = SystemRes.Success;
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("ModifyAuditLoggingSetting() -> " + e.Message);
                _last_sql_error = e.Message;
            }
            finally
            {
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// Same shape as ModifyAuditLoggingSetting, but it targets the imageHistory column of
        /// system row 1, and success likewise needs only that no exception occurred.
        /// </summary>
        public SystemRes ModifyImageHistorySetting(bool enable)
        {
            SystemRes RetVal = SystemRes.FailedDatabaseError;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE system_tbl SET imageHistory = @p_image_history WHERE system_id = 1";
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_image_history", DbType.Int32, enable));
                dbCommand.ExecuteNonQuery();
                RetVal = SystemRes.Success;
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("ModifyImageHistorySetting() -> " + e.Message);
                _last_sql_error = e.Message;
            }
            finally
            {
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// Returns the LockDb flag of system row 1, where any non-zero value means locked. A
        /// missing row or any database error returns false, so a failed read looks the same as an
        /// unlocked database.
        /// </summary>
        internal bool DatabaseIsLocked()
        {
            bool RetVal = false;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "SELECT LockDb FROM system_tbl WHERE system_id = 1";

                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                    RetVal = Convert.ToBoolean((int)dataReader["LockDb"]);
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("DatabaseIsLocked() -> " + e.Message);
                _last_sql_error = e.Message;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }

            return RetVal;
        }
        #endregion



        #region Query Routines
        /// <summary>
        /// Counts returned by the BounceAPI_CurrentWorkQueueInfo procedure for either the whole
        /// system or one communicator. The fields are copied from columns of the same names.
        /// </summary>
        public struct CurrentQueueInfo
        {
            public int EPOPs_processing;
            public int EPOPs_retrying;
            public int EPOPs_queued;
            public int EPOPs_roaming;
            public int API_jobs_queued;
            public int API_jobs_processing;
        }

        /// <summary>
        /// Passes null, which reaches the procedure as DBNull instead of a serial number. With no
        /// serial number, a missing result row is reported as FailedDatabaseError.
        /// </summary>
        public SystemRes GetCurrentWorkQueueInfo(ref CurrentQueueInfo cqi)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;
            RetVal = GetCurrentWorkQueueInfoInternal(null, ref cqi);
            return RetVal;
        }

        /// <summary>
        /// The serial number must match the USB or Ethernet pattern before the database is queried.
        /// Otherwise the result is FailedInvalidCommunicatorSerialNumber.
        /// </summary>
        public SystemRes GetCurrentWorkQueueInfo(string communicator, ref CurrentQueueInfo cqi)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            if (!IsValidCommunicator(communicator))
            {
                RetVal = SystemRes.FailedInvalidCommunicatorSerialNumber;
            }
            else
            {
                RetVal = GetCurrentWorkQueueInfoInternal(communicator, ref cqi);
            }
            return RetVal;
        }

        /// <summary>
        /// Only the first result row is read. When no row comes back, the failure depends on the
        /// query: a named serial number gives FailedCommunicatorDoesNotExist and the system-wide
        /// query gives FailedDatabaseError. cqi is changed only when a row is read, and a non-int
        /// column throws and is reported as FailedDatabaseError.
        /// </summary>
        private SystemRes GetCurrentWorkQueueInfoInternal(string serial_number, ref CurrentQueueInfo cqi)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "BounceAPI_CurrentWorkQueueInfo";
                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;

                if (serial_number == null)
                {
                    // DBNull.Value, not a C# null, is what sends SQL NULL to the procedure.
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@communicator_serial_number", DbType.String, AntennaSerialNumberSize, DBNull.Value));
                }
                else
                {
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@communicator_serial_number", DbType.String, AntennaSerialNumberSize, serial_number));
                }

                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                    cqi.EPOPs_processing = (int)dataReader["EPOPs_processing"];
                    cqi.EPOPs_retrying = (int)dataReader["EPOPs_retrying"];
                    cqi.EPOPs_queued = (int)dataReader["EPOPs_queued"];
                    cqi.EPOPs_roaming = (int)dataReader["EPOPs_roaming"];
                    cqi.API_jobs_queued = (int)dataReader["API_jobs_queued"];
                    cqi.API_jobs_processing = (int)dataReader["API_jobs_processing"];
                    RetVal = SystemRes.Success;
                }
                else if (serial_number == null)
                {
                    RetVal = SystemRes.FailedDatabaseError;
                }
                else
                {
                    RetVal = SystemRes.FailedCommunicatorDoesNotExist;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetCurrentWorkQueueInfoInternal() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// A valid serial number is ZR or ZE followed by exactly eight digits and nothing else, for
        /// example ZR12345678 for USB or ZE00000042 for Ethernet. Matching is case-sensitive, so
        /// zr12345678 and ZR1234567 both fail.
        /// </summary>
        private static string USBCommunicatorSerialNumberPattern = @"^ZR[0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9]$";
        private static string EthernetCommunicatorSerialNumberPattern = @"^ZE[0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9]$";

        /// <summary>
        /// Tries the USB pattern and then the Ethernet pattern, returning true on the first match.
        /// Because both patterns are anchored at start and end, each count is 0 or 1. A null serial
        /// number makes Regex.Matches throw, and the empty catch turns that into false.
        /// </summary>
        internal static bool IsValidCommunicator(string serial_number)
        {
            bool RetVal = false;
            try
            {
                MatchCollection mc_usb = Regex.Matches(serial_number, SystemInterface.USBCommunicatorSerialNumberPattern, RegexOptions.ExplicitCapture);
                if (mc_usb.Count > 0)
                {
                    return true;
                }
                MatchCollection mc_eth = Regex.Matches(serial_number, SystemInterface.EthernetCommunicatorSerialNumberPattern, RegexOptions.ExplicitCapture);
                if (mc_eth.Count > 0)
                {
                    return true;
                }
            }
            catch { }
            return RetVal;

        }
        #region Comms - EPOP Queue
        /// <summary>
        /// Public names for queued EPOP work. ConvertToInternalCAction and the reader in
        /// GetWorkQueueEpopDetailsInternal translate between these and the cAction numbers stored
        /// in the queue and retry tables.
        /// </summary>
        public enum QueueAction
        {
            Undefined = 0,
            EPOPNetworkConfigure = 1,
            EPOPSystemConfigure = 2,
            EPOPImageUpdateAPI = 3,
            EPOPImageUpdateConfigure = 4,
            EPOPImageUpdateUnassign = 5,
            EPOPImageUpdateAssign = 6,
            EPOPPageInvalidation = 7,
            EPOPDisplayImage = 8,
            EPOPUnconfigure = 9,
            EPOPBroadcastUpdate = 10,
            EPOPFirmwareUpgrade = 11
        }

        /// <summary>
        /// The integer cAction values stored in bounce_manager_queue_tbl and
        /// cAction_retry_configuration_tbl, so existing members must not be renumbered. Eleven of
        /// them map to a QueueAction, and the rest are read back as QueueAction.Undefined.
        /// </summary>
        internal enum InternalcActions
        {
            Undefined = -1,
            NetworkConfigure = 0,
            GetAntennaDongleStats = 1,
            GetAntennaEPOPStats = 2,
            AntennaFirmwareUpgrade = 3,
            MulticastResync = 4,
            EpopAPIImageUpdate = 10,
            EpopUnconfigure = 11,
            EpopReconfigure = 12,
            EpopPing = 13,
            EpopFirmwareUpgrade = 14,
            EpopGetFirmwareVersion = 15,
            EpopSystemConfigure = 16,
            EpopGroupUpdate = 17,
            EpopGroupChange = 18,
            EpopDisplayImage = 19,
            EpopUnassignUpdate = 20,
            EpopAssignUpdate = 21,
            EpopConfigureUpdate = 22,
            EpopInvalidatePage = 23,
            EpopChangeRfPower = 24
        }

        public enum QueueStatus
        {
            undefined = 0,
            queued = 1,
            retry = 2,
            processing = 3
        }

        /// <summary>
        /// Computed in GetWorkQueueEpopDetailsInternal from the processing column together with
        /// retries and possible_roam, so it gives more detail than the raw column does.
        /// </summary>
        public enum EPOPQueueStatus
        {
            Unknown = 0,
            Queued = 1,
            ProcessingNew = 2,
            ProcessingRoam = 3,
            ProcessingRetry = 4,
            Retry = 5
        }

        /// <summary>
        /// One queue row as returned to callers. product_update_handle is -1 when the row has no
        /// api_product_update_id, and page is Page.undefined when update_page is NULL.
        /// </summary>
        public struct QueueDetails
        {
            public DateTime queue_time;
            public DateTime schedule_time;
            public int retries;
            public QueueAction action;
            public EPOPQueueStatus status;

            public UpdateInterface.Page page;

            public string epop_serial_number;
            public string communicator_serial_number;

            public bool possible_roam;
            public string roam_id;

            public int product_update_handle;
        }

        /// <summary>
        /// Upper-cases the serial number before querying so that lower-case input matches. The
        /// parameterless overload lists every queued EPOP.
        /// </summary>
        public SystemRes GetWorkQueueEpopDetails(string epop_serial_number, ref List<QueueDetails> queue_details)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;
            RetVal = GetWorkQueueEpopDetailsInternal(epop_serial_number.ToUpper(), ref queue_details);
            return RetVal;
        }

        public SystemRes GetWorkQueueEpopDetails(ref List<QueueDetails> queue_details)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;
            RetVal = GetWorkQueueEpopDetailsInternal(null, ref queue_details);
            return RetVal;
        }

        /// <summary>
        /// Reads the queue as a UNION ALL of two selects. Rows whose cAction is not 11 take the
        /// EPOP serial number from the joined display_tbl. Rows with cAction 11 (EpopUnconfigure)
        /// take it from params2 and are filtered on params2, with no display_tbl join. Each row
        /// becomes a QueueDetails appended to the caller's list. On an exception, rows already
        /// added stay in the list and FailedDatabaseError is returned.
        /// </summary>
        private SystemRes GetWorkQueueEpopDetailsInternal(string epop_serial_number, ref List<QueueDetails> queue_details)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                if (epop_serial_number == null)
                {
                    // LEFT JOINs keep queue rows whose display or antenna row is missing. Their
                    // serial number columns come back as DBNull, which ToString turns into an
                    // empty string.
                    dbCommand.CommandText = "SELECT queueTime, scheduleTime, retries, cAction, processing, update_page, " +
                        "display_tbl.serialNumber AS epop_serial_number, ISNULL(api_product_update_id, -1) AS product_update_handle, antenna_tbl.serialNumber AS " +
                        "communicator_serial_number, possible_roam, roam_id FROM bounce_manager_queue_tbl " +
                        "LEFT JOIN display_tbl ON display_tbl.display_id = bounce_manager_queue_tbl.display_id " +
                        "LEFT JOIN antenna_tbl ON antenna_tbl.antenna_id = bounce_manager_queue_tbl.antenna_id " +
                                                "WHERE cAction <> 11 UNION ALL " +
                        "SELECT queueTime, scheduleTime, retries, cAction, processing, update_page, " +
                        "params2 AS epop_serial_number, ISNULL(api_product_update_id, -1) AS product_update_handle, antenna_tbl.serialNumber AS " +
                        "communicator_serial_number, possible_roam, roam_id FROM bounce_manager_queue_tbl " +
                        "LEFT JOIN antenna_tbl ON antenna_tbl.antenna_id = bounce_manager_queue_tbl.antenna_id " +
                        "WHERE cAction = 11";
                }
                else
                {
                    dbCommand.CommandText = "SELECT queueTime, scheduleTime, retries, cAction, processing, update_page, " +
                        "display_tbl.serialNumber AS epop_serial_number, ISNULL(api_product_update_id, -1) AS product_update_handle, antenna_tbl.serialNumber AS " +
                        "communicator_serial_number, possible_roam, roam_id FROM bounce_manager_queue_tbl " +
                        "LEFT JOIN display_tbl ON display_tbl.display_id = bounce_manager_queue_tbl.display_id " +
                        "LEFT JOIN antenna_tbl ON antenna_tbl.antenna_id = bounce_manager_queue_tbl.antenna_id " +
                        "WHERE display_tbl.serialNumber = @epop_serial_number AND cAction <> 11 UNION ALL " +
                        "SELECT queueTime, scheduleTime, retries, cAction, processing, update_page, " +
                        "params2 AS epop_serial_number, ISNULL(api_product_update_id, -1) AS product_update_handle, antenna_tbl.serialNumber AS " +
                        "communicator_serial_number, possible_roam, roam_id FROM bounce_manager_queue_tbl " +
                        "LEFT JOIN antenna_tbl ON antenna_tbl.antenna_id = bounce_manager_queue_tbl.antenna_id " +
                        "WHERE params2 = @epop_serial_number AND cAction = 11";

                    // Display serials longer than 50 characters would be cut to that length.
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@epop_serial_number", DbType.String, ProductInterface.DisplayIIDSize, epop_serial_number));
                }

                dataReader = dbCommand.ExecuteReader();

                while (dataReader.Read())
                {
                    QueueDetails q;

                    q.queue_time = (DateTime)dataReader["queueTime"];
                    q.schedule_time = (DateTime)dataReader["scheduleTime"];
                    q.retries = (int)dataReader["retries"];

                    // A cAction with no public counterpart, such as EpopPing (13) or
                    // EpopChangeRfPower (24), becomes QueueAction.Undefined rather than being
                    // skipped.
                    switch ((int)dataReader["cAction"])
                    {
                        case (int)InternalcActions.NetworkConfigure:
                            q.action = QueueAction.EPOPNetworkConfigure;
                            break;
                        case (int)InternalcActions.EpopAPIImageUpdate:
                            q.action = QueueAction.EPOPImageUpdateAPI;
                            break;
                        case (int)InternalcActions.EpopUnconfigure:
                            q.action = QueueAction.EPOPUnconfigure;
                            break;
                        case (int)InternalcActions.EpopFirmwareUpgrade:
                            q.action = QueueAction.EPOPFirmwareUpgrade;
                            break;
                        case (int)InternalcActions.EpopSystemConfigure:
                            q.action = QueueAction.EPOPSystemConfigure;
                            break;
                        case (int)InternalcActions.EpopGroupUpdate:
                            q.action = QueueAction.EPOPBroadcastUpdate;
                            break;
                        case (int)InternalcActions.EpopDisplayImage:
                            q.action = QueueAction.EPOPDisplayImage;
                            break;
                        case (int)InternalcActions.EpopUnassignUpdate:
                            q.action = QueueAction.EPOPImageUpdateUnassign;
                            break;
                        case (int)InternalcActions.EpopAssignUpdate:
                            q.action = QueueAction.EPOPImageUpdateAssign;
                            break;
                        case (int)InternalcActions.EpopConfigureUpdate:
                            q.action = QueueAction.EPOPImageUpdateConfigure;
                            break;
                        case (int)InternalcActions.EpopInvalidatePage:
                            q.action = QueueAction.EPOPPageInvalidation;
                            break;
                        default:
                            q.action = QueueAction.Undefined;
                            break;
                    }

                    if (dataReader["update_page"] == DBNull.Value)
                    {
                        q.page = UpdateInterface.Page.undefined;
                    }
                    else
                    {
                        // Unboxing straight to Page requires update_page to hold an int whenever
                        // it is not NULL. Any other column type throws and ends the whole read.
                        q.page = (UpdateInterface.Page)dataReader["update_page"];
                    }

                    q.epop_serial_number = dataReader["epop_serial_number"].ToString();
                    q.communicator_serial_number = dataReader["communicator_serial_number"].ToString();
                    q.possible_roam = Convert.ToBoolean((int)dataReader["possible_roam"]);
                    q.roam_id = dataReader["roam_id"].ToString();
                    // ISNULL in both selects substitutes -1, so this unboxing never meets DBNull.
                    q.product_update_handle = (int)dataReader["product_update_handle"];

                    // processing 0 means Queued and 5 means Retry. For 1, possible_roam is checked
                    // before retries: a row with possible_roam 1 is always ProcessingRoam, and
                    // otherwise retries above zero give ProcessingRetry and zero retries give
                    // ProcessingNew. For example, processing 1, retries 3 and possible_roam 0
                    // gives ProcessingRetry. Any other processing code gives Unknown.
                    switch ((int)dataReader["processing"])
                    {
                        case 0:
                            q.status = EPOPQueueStatus.Queued;
                            break;
                        case 1:
                            if (q.retries > 0)
                            {
                                if (q.possible_roam)
                                {
                                    q.status = EPOPQueueStatus.ProcessingRoam;
                                }
                                else
                                {
                                    q.status = EPOPQueueStatus.ProcessingRetry;
                                }
                            }
                            else
                            {
                                if (q.possible_roam)
                                {
                                    q.status = EPOPQueueStatus.ProcessingRoam;
                                }
                                else
                                {
                                    q.status = EPOPQueueStatus.ProcessingNew;
                                }
                            }
                            break;
                        case 5:
                            q.status = EPOPQueueStatus.Retry;
                            break;
                        default:
                            q.status = EPOPQueueStatus.Unknown;
                            break;
                    }
                    queue_details.Add(q);
                }
                RetVal = SystemRes.Success;
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetWorkQueueEpopDetailsInternal() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// Five retry periods, each a time span and an attempt count, mapped one to one onto the
        /// PeriodNTimeSpan and PeriodNAttempts columns of both retry tables.
        /// </summary>
        public struct RetryConfiguration
        {
            public int Period1TimeSpan;
            public int Period1Attempts;
            public int Period2TimeSpan;
            public int Period2Attempts;
            public int Period3TimeSpan;
            public int Period3Attempts;
            public int Period4TimeSpan;
            public int Period4Attempts;
            public int Period5TimeSpan;
            public int Period5Attempts;
        }

        /// <summary>
        /// Pairs a QueueAction with its retry periods. EPOPImageUpdateAPI is stored in
        /// display_retry_configuration_tbl, and every other action in
        /// cAction_retry_configuration_tbl under its cAction number.
        /// </summary>
        public struct RetrySettings
        {
            public QueueAction action;
            public RetryConfiguration config;
        }
        #endregion

        /// <summary>
        /// Checks the serial number format, then reads txPower from the matching antenna_tbl row.
        /// power_level is written only when a row is found, and otherwise keeps whatever value the
        /// caller passed in.
        /// </summary>
        public SystemRes GetCommunicatorPowerLevel(string serial_number, ref int power_level)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;
            if (!IsValidCommunicator(serial_number))
            {
                RetVal = SystemRes.FailedInvalidCommunicatorSerialNumber;
            }
            else
            {
                DbCommand dbCommand = null;
                DbDataReader dataReader = null;
                Database db = null;

                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref dbCommand);

                    dbCommand.CommandText = "SELECT txPower FROM antenna_tbl WHERE serialNumber = @p_serialNumber";

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_serialNumber", DbType.String, AntennaSerialNumberSize, serial_number));

                    dataReader = dbCommand.ExecuteReader();

                    if (dataReader.Read())
                    {
                        power_level = (int)dataReader["txPower"];
                        RetVal = SystemRes.Success;
                    }
                    else
                    {
                        RetVal = SystemRes.FailedCommunicatorDoesNotExist;
                    }
                }
                catch (Exception e)
                {
                    Logger.Instance.appendError("GetCommunicatorPowerLevel() -> " + e.Message);
                    _last_sql_error = e.Message;
                    RetVal = SystemRes.FailedDatabaseError;
                }
                finally
                {
                    if (dataReader != null) dataReader.Close();
                    if (db != null) db.Close();
                }
            }

            return RetVal;
        }

        /// <summary>
        /// Checks the serial number format first, then the power level against the system region,
        /// and updates only when both pass. Each check has its own failure code, so an invalid
        /// serial number is reported even when the level is also invalid.
        /// </summary>
        public SystemRes SetCommunicatorPowerLevel(string serial_number, int power_level)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            if (!IsValidCommunicator(serial_number))
            {
                RetVal = SystemRes.FailedInvalidCommunicatorSerialNumber;
            }
            else if (ValidatePowerLevel(power_level))
            {
                RetVal = SetCommunicatorPowerLevelInternal(serial_number, power_level);
            }
            else
            {
                RetVal = SystemRes.FailedInvalidPowerLevel;
            }

            return RetVal;
        }

        /// <summary>
        /// Validates the level against the region, then applies it to every antenna_tbl row with
        /// rfVersion 3 by passing a null serial number to the shared update.
        /// </summary>
        public SystemRes SetGlobalCommunicatorPowerLevel(int power_level)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            if (ValidatePowerLevel(power_level))
            {
                RetVal = SetCommunicatorPowerLevelInternal(null, power_level);
            }
            else
            {
                RetVal = SystemRes.FailedInvalidPowerLevel;
            }
            return RetVal;
        }

        /// <summary>
        /// Reads the region from the database on every call. EU allows 1 to 10 and US allows 1 to
        /// 9, so 10 is accepted for EU but rejected for US, and 0 is always rejected. An unknown
        /// region, including one left unknown by a failed read, rejects every level.
        /// </summary>
        private bool ValidatePowerLevel(int power_level)
        {
            bool RetVal = false;
            Region region = Region.Unknown;
            GetRegion(ref region);
            switch (region)
            {
                case Region.EU:
                    if (power_level > 0 && power_level <= 10)
                    {
                        RetVal = true;
                    }
                    break;
                case Region.US:
                    if (power_level > 0 && power_level <= 9)
                    {
                        RetVal = true;
                    }
                    break;
            }

            return RetVal;
        }

        private enum Region
        {
            Unknown = 0,
            EU = 1,
            US = 2
        }

        /// <summary>
        /// Sets region only when the country column of system row 1 is eu or us in any letter case.
        /// Any other value, a missing row or an error leaves region as the caller set it, which
        /// ValidatePowerLevel starts at Unknown.
        /// </summary>
        private void GetRegion(ref Region region)
        {
            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "SELECT country FROM system_tbl WHERE system_id = 1";

                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                    string enum_str = dataReader["country"].ToString();
                    if (enum_str.ToLower().Equals("eu"))
                    {
                        region = Region.EU;
                    }
                    else if (enum_str.ToLower().Equals("us"))
                    {
                        region = Region.US;
                    }
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetRegion() -> " + e.Message);
                _last_sql_error = e.Message;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }
        }

        /// <summary>
        /// A null serial number updates every rfVersion 3 row, and otherwise only the named row.
        /// When no row is affected, the global update returns FailedDatabaseError and a single
        /// serial number returns FailedCommunicatorDoesNotExist. Exceptions give
        /// FailedDatabaseError.
        /// </summary>
        private SystemRes SetCommunicatorPowerLevelInternal(string serial_number, int power_level)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                if (serial_number == null)
                {
                    dbCommand.CommandText = "UPDATE antenna_tbl SET txPower = @p_txPower WHERE rfVersion = 3";
                }
                else
                {
                    dbCommand.CommandText = "UPDATE antenna_tbl SET txPower = @p_txPower WHERE serialNumber = @p_serialNumber";
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_serialNumber", DbType.String, AntennaSerialNumberSize, serial_number));
                }
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_txPower", DbType.Int32, power_level));
                int rows_affected = dbCommand.ExecuteNonQuery();
                if (rows_affected > 0)
                {
                    RetVal = SystemRes.Success;
                }
                else
                {
                    Logger.Instance.appendWarn("SetCommunicatorPowerLevelInternal() -> No antenna_tbl rows affected!");
                    if (serial_number == null)
                    {
                        RetVal = SystemRes.FailedDatabaseError;
                    }
                    else
                    {
                        RetVal = SystemRes.FailedCommunicatorDoesNotExist;
                    }
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("SetCommunicatorPowerLevelInternal() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// Writes ts as given to multicastResyncPeriod of system row 1. Success requires that row
        /// to exist, since an update touching no rows returns FailedDatabaseError.
        /// </summary>
        public SystemRes SetMulticastResyncPeriod(int ts)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE system_tbl SET multicastResyncPeriod = @p_multicastResyncPeriod WHERE system_id = 1";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_multicastResyncPeriod", DbType.Int32, ts));

                int rows_affected = dbCommand.ExecuteNonQuery();
                if (rows_affected > 0)
                {
                    RetVal = SystemRes.Success;
                }
                else
                {
                    Logger.Instance.appendWarn("SetMulticastResyncPeriod() -> No system_tbl rows affected!");
                    RetVal = SystemRes.FailedDatabaseError;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("SetMulticastResyncPeriod() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// ts keeps its incoming value unless the row is read. A missing row and an exception both
        /// give FailedDatabaseError.
        /// </summary>
        public SystemRes GetMulticastResyncPeriod(ref int ts)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "SELECT multicastResyncPeriod FROM system_tbl WHERE system_id = 1";

                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                    ts = (int)dataReader["multicastResyncPeriod"];
                    RetVal = SystemRes.Success;
                }
                else
                {
                    RetVal = SystemRes.FailedDatabaseError;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetMulticastResyncPeriod() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }

            return RetVal;
        }

        /// <summary>
        /// This overload checks the serial number format before queuing the request. The
        /// parameterless overload skips the check and sends an empty string as the serial number.
        /// </summary>
        public SystemRes RequestMulticastResync(string serial_number)
        {
            if (IsValidCommunicator(serial_number))
            {
                return InternalRequestMulticastResync(serial_number);
            }

            return SystemRes.FailedInvalidCommunicatorSerialNumber;
        }

        public SystemRes RequestMulticastResync()
        {
            return InternalRequestMulticastResync(null);
        }

        /// <summary>
        /// Calls the BounceAPI_InsertMutlicastRequest procedure with this application's id and the
        /// serial number. Success depends on the affected-row count the procedure reports. Zero
        /// rows gives FailedCommunicatorDoesNotExist, including for the empty-serial request.
        /// </summary>
        private SystemRes InternalRequestMulticastResync(string serialNumber)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;
                dbCommand.CommandText = "BounceAPI_InsertMutlicastRequest";
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@application_id", DbType.Int32, UpdateInterface.ApplicationId));
                if (serialNumber == null)
                {
                    // The empty string, not DBNull, is what the procedure receives when no
                    // communicator is named.
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@serial_number", DbType.String, AntennaSerialNumberSize, ""));
                }
                else
                {
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@serial_number", DbType.String, AntennaSerialNumberSize, serialNumber));
                }

                int rows_affected = dbCommand.ExecuteNonQuery();
                if (rows_affected > 0)
                {
                    RetVal = SystemRes.Success;
                }
                else
                {
                    RetVal = SystemRes.FailedCommunicatorDoesNotExist;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("InternalRequestMulticastResync() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }
            return RetVal;
        }


        /// <summary>
        /// Same as RequestMulticastResync, but it queues a sync storm request. The serial number
        /// format is checked here, and the parameterless overload sends an empty serial number.
        /// </summary>
        public SystemRes RequestSyncStorm(string serial_number)
        {
            if (IsValidCommunicator(serial_number))
            {
                return InternalRequestSyncStorm(serial_number);
            }

            return SystemRes.FailedInvalidCommunicatorSerialNumber;
        }

        public SystemRes RequestSyncStorm()
        {
            return InternalRequestSyncStorm(null);
        }

        /// <summary>
        /// Calls BounceAPI_InsertSyncStormRequest with the application id and serial number. Zero
        /// affected rows is reported as FailedCommunicatorDoesNotExist and an exception as
        /// FailedDatabaseError.
        /// </summary>
        private SystemRes InternalRequestSyncStorm(string serialNumber)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandType = System.Data.CommandType.StoredProcedure;
                dbCommand.CommandText = "BounceAPI_InsertSyncStormRequest";
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@application_id", DbType.Int32, UpdateInterface.ApplicationId));
                if (serialNumber == null)
                {
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@serial_number", DbType.String, AntennaSerialNumberSize, ""));
                }
                else
                {
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@serial_number", DbType.String, AntennaSerialNumberSize, serialNumber));
                }

                int rows_affected = dbCommand.ExecuteNonQuery();
                if (rows_affected > 0)
                {
                    RetVal = SystemRes.Success;
                }
                else
                {
                    RetVal = SystemRes.FailedCommunicatorDoesNotExist;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("InternalRequestSyncStorm() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// Reads the group update retransmission total and delay from system row 1. Both outputs
        /// are set together and only when the row is read, and otherwise both keep their incoming
        /// values.
        /// </summary>
        public SystemRes GetBroadcastRetryLevel(ref int number, ref int delay)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "SELECT groupUpdateRetransTotal, groupUpdateRetransDelay FROM system_tbl WHERE system_id = 1";

                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                    delay = (int)dataReader["groupUpdateRetransDelay"];
                    number = (int)dataReader["groupUpdateRetransTotal"];
                    RetVal = SystemRes.Success;
                }
                else
                {
                    RetVal = SystemRes.FailedDatabaseError;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetBroadcastRetryLevel() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }

            return RetVal;
        }

        /// <summary>
        /// Writes both values in one UPDATE, so the row never holds a new total with an old delay.
        /// No affected row means system row 1 is missing and gives FailedDatabaseError.
        /// </summary>
        public SystemRes SetBroadcastRetryLevel(int number, int delay)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE system_tbl SET groupUpdateRetransTotal = @p_groupUpdateRetransTotal, groupUpdateRetransDelay = @p_groupUpdateRetransDelay WHERE system_id = 1";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_groupUpdateRetransTotal", DbType.Int32, number));
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_groupUpdateRetransDelay", DbType.Int32, delay));

                int rows_affected = dbCommand.ExecuteNonQuery();
                if (rows_affected > 0)
                {
                    RetVal = SystemRes.Success;
                }
                else
                {
                    RetVal = SystemRes.FailedDatabaseError;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("SetBroadcastRetryLevel() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }

            return RetVal;
        }

        /// <summary>
        /// Updates the database first and changes the in-memory
        /// UpdateInterface.SystemAllowDuplicateImageUpdates flag only after a row is affected. A
        /// failed update therefore leaves the cached flag matching the stored value.
        /// </summary>
        public SystemRes SetDuplicateImageMode(bool enabled)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE system_tbl SET allowDuplicateImageUpdates = @allowDuplicateImageUpdates WHERE system_id = 1";

                // The bool is converted to 0 or 1 before being sent as an Int32.
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@allowDuplicateImageUpdates", DbType.Int32, Convert.ToInt32(enabled)));

                int rows_affected = dbCommand.ExecuteNonQuery();
                if (rows_affected > 0)
                {
                    RetVal = SystemRes.Success;
                    UpdateInterface.SystemAllowDuplicateImageUpdates = enabled;
                }
                else
                {
                    RetVal = SystemRes.FailedDatabaseError;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("SetDuplicateImageMode() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }

            return RetVal;
        }

        /// <summary>
        /// Reads the stored flag, not the cached UpdateInterface value. A missing row is logged and
        /// returns FailedUndefined, while an exception returns FailedDatabaseError.
        /// </summary>
        public SystemRes GetDuplicateImageMode(ref bool enabled)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "SELECT allowDuplicateImageUpdates FROM system_tbl WHERE system_id = 1";

                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                    enabled = Convert.ToBoolean((int)dataReader["allowDuplicateImageUpdates"]);
                    RetVal = SystemRes.Success;
                }
                else
                {
                    Logger.Instance.appendError("GetDuplicateImageMode() -> system_tbl read failed");
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetDuplicateImageMode() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }

            return RetVal;
        }

        #region Comms - Commmunicator
        /// <summary>
        /// Stores the flag as 0 or 1 in autoEnableAntenna of system row 1. No affected row or an
        /// exception gives FailedDatabaseError.
        /// </summary>
        public SystemRes SetCommunicatorAutoEnableMode(bool enabled)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE system_tbl SET autoEnableAntenna = @autoEnableAntenna WHERE system_id = 1";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@autoEnableAntenna", DbType.Int32, Convert.ToInt32(enabled)));

                int rows_affected = dbCommand.ExecuteNonQuery();
                if (rows_affected > 0)
                {
                    RetVal = SystemRes.Success;
                }
                else
                {
                    RetVal = SystemRes.FailedDatabaseError;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("SetCommunicatorAutoEnableMode() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }

            return RetVal;
        }

        /// <summary>
        /// enabled changes only when system row 1 is read. A missing row returns FailedUndefined
        /// after logging, and an exception returns FailedDatabaseError.
        /// </summary>
        public SystemRes GetCommunicatorAutoEnableMode(ref bool enabled)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "SELECT autoEnableAntenna FROM system_tbl WHERE system_id = 1";

                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                    enabled = Convert.ToBoolean((int)dataReader["autoEnableAntenna"]);
                    RetVal = SystemRes.Success;
                }
                else
                {
                    Logger.Instance.appendError("GetCommunicatorAutoEnableMode() -> system_tbl read failed");
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetCommunicatorAutoEnableMode() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }

            return RetVal;
        }

        /// <summary>
        /// The inverse of the mapping in GetWorkQueueEpopDetailsInternal. For example,
        /// EPOPBroadcastUpdate gives 17 (EpopGroupUpdate) and EPOPNetworkConfigure gives 0.
        /// Undefined, or any value outside the eleven listed actions, returns false and leaves
        /// cAction unchanged.
        /// </summary>
        private bool ConvertToInternalCAction(QueueAction qa, ref int cAction)
        {
            bool RetVal = true;

            switch (qa)
            {
                case QueueAction.EPOPNetworkConfigure:
                    cAction = (int)InternalcActions.NetworkConfigure;
                    break;
                case QueueAction.EPOPSystemConfigure:
                    cAction = (int)InternalcActions.EpopSystemConfigure;
                    break;
                case QueueAction.EPOPImageUpdateAPI:
                    cAction = (int)InternalcActions.EpopAPIImageUpdate;
                    break;
                case QueueAction.EPOPImageUpdateConfigure:
                    cAction = (int)InternalcActions.EpopConfigureUpdate;
                    break;
                case QueueAction.EPOPImageUpdateUnassign:
                    cAction = (int)InternalcActions.EpopUnassignUpdate;
                    break;
                case QueueAction.EPOPImageUpdateAssign:
                    cAction = (int)InternalcActions.EpopAssignUpdate;
                    break;
                case QueueAction.EPOPPageInvalidation:
                    cAction = (int)InternalcActions.EpopInvalidatePage;
                    break;
                case QueueAction.EPOPDisplayImage:
                    cAction = (int)InternalcActions.EpopDisplayImage;
                    break;
                case QueueAction.EPOPUnconfigure:
                    cAction = (int)InternalcActions.EpopUnconfigure;
                    break;
                case QueueAction.EPOPBroadcastUpdate:
                    cAction = (int)InternalcActions.EpopGroupUpdate;
                    break;
                case QueueAction.EPOPFirmwareUpgrade:
                    cAction = (int)InternalcActions.EpopFirmwareUpgrade;
                    break;
                default:
                    RetVal = false;
                    break;
            }
            return RetVal;
        }

        /// <summary>
        /// EPOPImageUpdateAPI updates the single display retry row with retry_configuration_id 1.
        /// Every other action is converted to its cAction and updates that action's row. An action
        /// that cannot be converted returns FailedInvalidAction before any SQL runs. An update that
        /// touches no row also returns FailedInvalidAction, because the table has no row for that
        /// action.
        /// </summary>
        public SystemRes SetRetryConfiguration(RetrySettings new_setting)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                if (new_setting.action == QueueAction.EPOPImageUpdateAPI)
                {
                    dbCommand.CommandText = "UPDATE display_retry_configuration_tbl SET Period1TimeSpan = @Period1TimeSpan, Period1Attempts = @Period1Attempts, Period2TimeSpan = @Period2TimeSpan, Period2Attempts = @Period2Attempts, Period3TimeSpan = @Period3TimeSpan, Period3Attempts = @Period3Attempts, Period4TimeSpan = @Period4TimeSpan, Period4Attempts = @Period4Attempts, Period5TimeSpan = @Period5TimeSpan, Period5Attempts = @Period5Attempts WHERE retry_configuration_id = 1";

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period1TimeSpan", DbType.Int32, new_setting.config.Period1TimeSpan));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period1Attempts", DbType.Int32, new_setting.config.Period1Attempts));

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period2TimeSpan", DbType.Int32, new_setting.config.Period2TimeSpan));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period2Attempts", DbType.Int32, new_setting.config.Period2Attempts));

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period3TimeSpan", DbType.Int32, new_setting.config.Period3TimeSpan));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period3Attempts", DbType.Int32, new_setting.config.Period3Attempts));

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period4TimeSpan", DbType.Int32, new_setting.config.Period4TimeSpan));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period4Attempts", DbType.Int32, new_setting.config.Period4Attempts));

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period5TimeSpan", DbType.Int32, new_setting.config.Period5TimeSpan));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period5Attempts", DbType.Int32, new_setting.config.Period5Attempts));
                }
                else
                {
                    int cAction = -1;

                    if (!ConvertToInternalCAction(new_setting.action, ref cAction))
                    {
                        // Returning here still runs finally, so the connection opened above is
                        // closed.
                        return SystemRes.FailedInvalidAction;
                    }

                    dbCommand.CommandText = "UPDATE cAction_retry_configuration_tbl SET Period1TimeSpan = @Period1TimeSpan, Period1Attempts = @Period1Attempts, Period2TimeSpan = @Period2TimeSpan, Period2Attempts = @Period2Attempts, Period3TimeSpan = @Period3TimeSpan, Period3Attempts = @Period3Attempts, Period4TimeSpan = @Period4TimeSpan, Period4Attempts = @Period4Attempts, Period5TimeSpan = @Period5TimeSpan, Period5Attempts = @Period5Attempts WHERE cAction = @cAction";

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period1TimeSpan", DbType.Int32, new_setting.config.Period1TimeSpan));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period1Attempts", DbType.Int32, new_setting.config.Period1Attempts));

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period2TimeSpan", DbType.Int32, new_setting.config.Period2TimeSpan));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period2Attempts", DbType.Int32, new_setting.config.Period2Attempts));

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period3TimeSpan", DbType.Int32, new_setting.config.Period3TimeSpan));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period3Attempts", DbType.Int32, new_setting.config.Period3Attempts));

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period4TimeSpan", DbType.Int32, new_setting.config.Period4TimeSpan));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period4Attempts", DbType.Int32, new_setting.config.Period4Attempts));

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period5TimeSpan", DbType.Int32, new_setting.config.Period5TimeSpan));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@Period5Attempts", DbType.Int32, new_setting.config.Period5Attempts));

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@cAction", DbType.Int32, cAction));
                }

                if (dbCommand.ExecuteNonQuery() > 0)
                {
                    RetVal = SystemRes.Success;
                }
                else
                {
                    RetVal = SystemRes.FailedInvalidAction;
                }

            }
            catch (Exception e)
            {
                Logger.Instance.appendError("SetRetryConfiguration() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// The action is converted before a connection opens, so Undefined fails without any
        /// database work. For EPOPImageUpdateAPI the converted value is not used and the display
        /// retry row is read instead. A missing row gives FailedInvalidAction, and current_setting
        /// is filled only on success.
        /// </summary>
        public SystemRes GetRetryConfiguration(QueueAction action, ref RetrySettings current_setting)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                int cAction = -1;

                if (!ConvertToInternalCAction(action, ref cAction))
                {
                    return SystemRes.FailedInvalidAction;
                }

                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);
                if (action == QueueAction.EPOPImageUpdateAPI)
                {
                    dbCommand.CommandText = "SELECT Period1TimeSpan, Period1Attempts,  Period2TimeSpan, Period2Attempts, Period3TimeSpan, Period3Attempts,  Period4TimeSpan, Period4Attempts, Period5TimeSpan, Period5Attempts FROM display_retry_configuration_tbl WHERE retry_configuration_id = 1";
                }
                else
                {
                    dbCommand.CommandText = "SELECT Period1TimeSpan, Period1Attempts,  Period2TimeSpan, Period2Attempts, Period3TimeSpan, Period3Attempts,  Period4TimeSpan, Period4Attempts, Period5TimeSpan, Period5Attempts FROM cAction_retry_configuration_tbl WHERE cAction = @cAction";

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@cAction", DbType.Int32, cAction));
                }

                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                    // Both the action and all ten period fields are overwritten together, so a
                    // caller never receives a mix of old and new values.
                    current_setting.action = action;
                    current_setting.config.Period1Attempts = (int)dataReader["Period1Attempts"];
                    current_setting.config.Period1TimeSpan = (int)dataReader["Period1TimeSpan"];
                    current_setting.config.Period2Attempts = (int)dataReader["Period2Attempts"];
                    current_setting.config.Period2TimeSpan = (int)dataReader["Period2TimeSpan"];
                    current_setting.config.Period3Attempts = (int)dataReader["Period3Attempts"];
                    current_setting.config.Period3TimeSpan = (int)dataReader["Period3TimeSpan"];
                    current_setting.config.Period4Attempts = (int)dataReader["Period4Attempts"];
                    current_setting.config.Period4TimeSpan = (int)dataReader["Period4TimeSpan"];
                    current_setting.config.Period5Attempts = (int)dataReader["Period5Attempts"];
                    current_setting.config.Period5TimeSpan = (int)dataReader["Period5TimeSpan"];
                    RetVal = SystemRes.Success;
                }
                else
                {
                    RetVal = SystemRes.FailedInvalidAction;
                }

            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetRetryConfiguration() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }

            return RetVal;
        }
        #endregion

        #region Comms - General
        /// <summary>
        /// Stores the flag as 0 or 1 in epopStats of system row 1. No affected row or an exception
        /// gives FailedDatabaseError.
        /// </summary>
        public SystemRes SetEPOPStatsCollection(bool enabled)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE system_tbl SET epopStats = @epopStats WHERE system_id = 1";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@epopStats", DbType.Int32, Convert.ToInt32(enabled)));

                int rows_affected = dbCommand.ExecuteNonQuery();
                if (rows_affected > 0)
                {
                    RetVal = SystemRes.Success;
                }
                else
                {
                    RetVal = SystemRes.FailedDatabaseError;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("SetEPOPStatsCollection() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }

            return RetVal;
        }

        /// <summary>
        /// enabled changes only when the row is read. A missing row returns FailedUndefined after
        /// logging, and an exception returns FailedDatabaseError.
        /// </summary>
        public SystemRes GetEPOPStatsCollection(ref bool enabled)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "SELECT epopStats FROM system_tbl WHERE system_id = 1";

                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                    enabled = Convert.ToBoolean((int)dataReader["epopStats"]);
                    RetVal = SystemRes.Success;
                }
                else
                {
                    Logger.Instance.appendError("GetEPOPStatsCollection() -> system_tbl read failed");
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetEPOPStatsCollection() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }

            return RetVal;
        }

        /// <summary>
        /// True when an antenna_tbl row has exactly this serial number. The format is not checked.
        /// A missing row is logged and a database error is swallowed, and both return false.
        /// </summary>
        bool CommunicatorExists(string serial_number)
        {
            bool RetVal = false;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "SELECT antenna_id FROM antenna_tbl WHERE serialNumber = @p_serial_number";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_serial_number", DbType.String, AntennaSerialNumberSize, serial_number));

                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                    RetVal = true;
                }
                else
                {
                    Logger.Instance.appendError("CommunicatorExists() -> antenna_tbl read failed");
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("CommunicatorExists() -> " + e.Message);
                _last_sql_error = e.Message;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// Deletes by serial number without checking its format. Zero deleted rows gives
        /// FailedCommunicatorDoesNotExist and an exception gives FailedDatabaseError.
        /// </summary>
        public SystemRes RemoveCommunicator(string serial_number)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                Logger.Instance.appendInfo("RemoveCommunicator()-> "+serial_number);

                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "DELETE FROM antenna_tbl WHERE serialNumber = @p_serial_number";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_serial_number", DbType.String, AntennaSerialNumberSize, serial_number));
                int rows_affected = dbCommand.ExecuteNonQuery();
                if (rows_affected > 0)
                {
                    RetVal = SystemRes.Success;
                }
                else
                {
                    RetVal = SystemRes.FailedCommunicatorDoesNotExist;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("RemoveCommunicator() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }

            return RetVal;
        }

        /// <summary>
        /// The integer values are stored directly in antenna_tbl.updateChannel and cast back on
        /// read. Values 1 to 10 are the EU channels and 11 to 61 the US channels, and 5, 26, 36 and
        /// 52 have no member.
        /// </summary>
        public enum CommunicatorChannel
        {
            EU_channel_1 = 1,
            EU_channel_2 = 2,
            EU_channel_3 = 3,
            EU_channel_4 = 4,
            EU_channel_6 = 6,
            EU_channel_7 = 7,
            EU_channel_8 = 8,
            EU_channel_9 = 9,
            EU_channel_10 = 10,
            US_channel_11 = 11,
            US_channel_12 = 12,
            US_channel_13 = 13,
            US_channel_14 = 14,
            US_channel_15 = 15,
            US_channel_16 = 16,
            US_channel_17 = 17,
            US_channel_18 = 18,
            US_channel_19 = 19,
            US_channel_20 = 20,
            US_channel_21 = 21,
            US_channel_22 = 22,
            US_channel_23 = 23,
            US_channel_24 = 24,
            US_channel_25 = 25,
            US_channel_27 = 27,
            US_channel_28 = 28,
            US_channel_29 = 29,
            US_channel_30 = 30,
            US_channel_31 = 31,
            US_channel_32 = 32,
            US_channel_33 = 33,
            US_channel_34 = 34,
            US_channel_35 = 35,
            US_channel_37 = 37,
            US_channel_38 = 38,
            US_channel_39 = 39,
            US_channel_40 = 40,
            US_channel_41 = 41,
            US_channel_42 = 42,
            US_channel_43 = 43,
            US_channel_44 = 44,
            US_channel_45 = 45,
            US_channel_46 = 46,
            US_channel_47 = 47,
            US_channel_48 = 48,
            US_channel_49 = 49,
            US_channel_50 = 50,
            US_channel_51 = 51,
            US_channel_53 = 53,
            US_channel_54 = 54,
            US_channel_55 = 55,
            US_channel_56 = 56,
            US_channel_57 = 57,
            US_channel_58 = 58,
            US_channel_59 = 59,
            US_channel_60 = 60,
            US_channel_61 = 61,
        }

        /// <summary>
        /// Stored in the antenna_tbl type column, where 0 is read back as UpdateAndConfigure and
        /// any other value as UpdateOnly.
        /// </summary>
        public enum CommunicatorOpMode
        {
            Unknown = 0,
            UpdateOnly = 1,
            UpdateAndConfigure = 2
        }

        /// <summary>
        /// Stored in antenna_tbl.location, where 2 means RemoteEthernet. Any other stored value
        /// reads back as localUSB with an empty hostname.
        /// </summary>
        public enum CommunicatorType
        {
            Unknown = 0,
            localUSB = 1,
            RemoteEthernet = 2
        }

        /// <summary>
        /// hostname is stored only for RemoteEthernet. The other types write an empty hostname.
        /// </summary>
        public struct CommunicatorLocation
        {
            public CommunicatorType type;
            public string hostname;
        }

        /// <summary>
        /// Checks the serial number first and the name second, treating a null name as empty, and
        /// stops at the first one already present. It then inserts a row whose RF settings
        /// (rfVersion, the four power columns and the three retry counts) are copied from the
        /// antenna_tbl row with antenna_id 1 and rfVersion 3. That template row must exist for
        /// INSERT ... SELECT to produce a row.
        /// </summary>
        public SystemRes AddCommunicator(string serial_number, CommunicatorChannel channel, CommunicatorOpMode mode, bool enabled, CommunicatorLocation location, string name)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            if (name == null)
            {
                name = "";
            }

            if (!CommunicatorExists(serial_number))
            {
                if (!CommunicatorNameAlreadyExists(name))
                {
                    DbCommand dbCommand = null;
                    Database db = null;

                    try
                    {
                        db = new Database();
                        db.InitialiseDbConnection(ref dbCommand);

                        dbCommand.CommandText = "INSERT INTO antenna_tbl (name, serialNumber, updateChannel, type, enabled, location, hostname, rfVersion, txPower, txConfigPower, txEPOPPower, txEPOPConfigPower, packetRetries, timeslotRetries, waitingforDataRetries, model) SELECT @p_name, @p_serial_number, @p_channel, @p_type, @p_enabled, @p_location, @p_hostname, rfVersion,txPower, txConfigPower, txEPOPPower, txEPOPConfigPower, packetRetries, timeslotRetries, waitingforDataRetries, @p_model  FROM antenna_tbl WHERE rfVersion = 3 AND antenna_id = 1";

                        dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_name", DbType.String, AntennaNameSize, name));
                        dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_serial_number", DbType.String, AntennaSerialNumberSize, serial_number));
                        dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_channel", DbType.Int32, (int)channel));
                        // Matches the type column encoding: UpdateAndConfigure writes 0 and every
                        // other mode writes 1.
                        int type = 1;
                        if (mode == CommunicatorOpMode.UpdateAndConfigure)
                        {
                            type = 0;
                        }
                        dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_type", DbType.Int32, type));
                        dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_enabled", DbType.Int32, Convert.ToInt32(enabled)));
                        int location_type = 0;
                        string hostname = "";
                        // A RemoteEthernet communicator gets location 2, the supplied hostname and
                        // model 1. All other types get location 0, an empty hostname and model 0.
                        if (location.type == CommunicatorType.RemoteEthernet)
                        {
                            location_type = 2;
                            hostname = location.hostname;
                            dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_model", DbType.Int32, 1));
                        }
                        else
                        {
                            dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_model", DbType.Int32, 0));
                        }
                        dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_location", DbType.Int32, location_type));
                        dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_hostname", DbType.String, AntennaHostnameSize, hostname));

                        dbCommand.ExecuteNonQuery();
                        RetVal = SystemRes.Success;
                    }
                    catch (Exception e)
                    {
                        Logger.Instance.appendError("AddCommunicator() -> " + e.Message);
                        _last_sql_error = e.Message;
                        RetVal = SystemRes.FailedDatabaseError;
                    }
                    finally
                    {
                        if (db != null) db.Close();
                    }
                }
                else
                {
                    RetVal = SystemRes.FailedCommunicatorNameAlreadyExists;
                }
            }
            else
            {
                RetVal = SystemRes.FailedCommunicatorAlreadyExists;
            }

            return RetVal;
        }

        /// <summary>
        /// An unknown serial number returns FailedCommunicatorDoesNotExist before any update. The
        /// channel is then written as its integer value, and any exception gives
        /// FailedDatabaseError.
        /// </summary>
        public SystemRes ModifyCommunicatorChannel(string serial_number, CommunicatorChannel channel)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            if (CommunicatorExists(serial_number))
            {
                DbCommand dbCommand = null;
                Database db = null;

                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref dbCommand);

                    dbCommand.CommandText = "UPDATE antenna_tbl SET updateChannel = @p_channel WHERE serialNumber = @p_serial_number";

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_serial_number", DbType.String, AntennaSerialNumberSize, serial_number));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_channel", DbType.Int32, (int)channel));
                    dbCommand.ExecuteNonQuery();
                    RetVal = SystemRes.Success;
                }
                catch (Exception e)
                {
                    Logger.Instance.appendError("ModifyCommunicatorChannel() -> " + e.Message);
                    _last_sql_error = e.Message;
                    RetVal = SystemRes.FailedDatabaseError;
                }
                finally
                {
                    if (db != null) db.Close();
                }
            }
            else
            {
                RetVal = SystemRes.FailedCommunicatorDoesNotExist;
            }

            return RetVal;
        }

        /// <summary>
        /// Here UpdateOnly writes 1 and every other mode, including Unknown, writes 0.
        /// </summary>
        public SystemRes ModifyCommunicatorMode(string serial_number, CommunicatorOpMode mode)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            if (CommunicatorExists(serial_number))
            {
                DbCommand dbCommand = null;
                Database db = null;

                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref dbCommand);

                    dbCommand.CommandText = "UPDATE antenna_tbl SET type = @p_type WHERE serialNumber = @p_serial_number";

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_serial_number", DbType.String, AntennaSerialNumberSize, serial_number));
                    int type = 0;
                    if (mode == CommunicatorOpMode.UpdateOnly)
                    {
                        type = 1;
                    }
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_type", DbType.Int32, type));
                    dbCommand.ExecuteNonQuery();
                    RetVal = SystemRes.Success;
                }
                catch (Exception e)
                {
                    Logger.Instance.appendError("ModifyCommunicatorMode() -> " + e.Message);
                    _last_sql_error = e.Message;
                    RetVal = SystemRes.FailedDatabaseError;
                }
                finally
                {
                    if (db != null) db.Close();
                }
            }
            else
            {
                RetVal = SystemRes.FailedCommunicatorDoesNotExist;
            }

            return RetVal;
        }

        /// <summary>
        /// A non-Ethernet type clears the hostname to an empty string and writes location 0. The
        /// model column set by AddCommunicator is left unchanged.
        /// </summary>
        public SystemRes ModifyCommunicatorLocation(string serial_number, CommunicatorLocation location)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            if (CommunicatorExists(serial_number))
            {
                DbCommand dbCommand = null;
                Database db = null;

                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref dbCommand);

                    dbCommand.CommandText = "UPDATE antenna_tbl SET location = @p_location, hostname = @p_hostname WHERE serialNumber = @p_serial_number";

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_serial_number", DbType.String, AntennaSerialNumberSize, serial_number));
                    int location_type = 0;
                    string hostname = "";
                    if (location.type == CommunicatorType.RemoteEthernet)
                    {
                        location_type = 2;
                        hostname = location.hostname;
                    }
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_location", DbType.Int32, location_type));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_hostname", DbType.String, AntennaHostnameSize, hostname));
                    dbCommand.ExecuteNonQuery();
                    RetVal = SystemRes.Success;
                }
                catch (Exception e)
                {
                    Logger.Instance.appendError("ModifyCommunicatorLocation() -> " + e.Message);
                    _last_sql_error = e.Message;
                    RetVal = SystemRes.FailedDatabaseError;
                }
                finally
                {
                    if (db != null) db.Close();
                }
            }
            else
            {
                RetVal = SystemRes.FailedCommunicatorDoesNotExist;
            }

            return RetVal;
        }

        /// <summary>
        /// Checks existence first, then writes the enabled flag for that serial number. An unknown
        /// serial number returns FailedCommunicatorDoesNotExist.
        /// </summary>
        public SystemRes ModifyCommunicatorEnable(string serial_number, bool enabled)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            if (CommunicatorExists(serial_number))
            {
                DbCommand dbCommand = null;
                Database db = null;

                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref dbCommand);

                    dbCommand.CommandText = "UPDATE antenna_tbl SET enabled = @p_enabled WHERE serialNumber = @p_serial_number";

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_serial_number", DbType.String, AntennaSerialNumberSize, serial_number));
                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_enabled", DbType.Int32, enabled));
                    dbCommand.ExecuteNonQuery();
                    RetVal = SystemRes.Success;
                }
                catch (Exception e)
                {
                    Logger.Instance.appendError("ModifyCommunicatorEnable() -> " + e.Message);
                    _last_sql_error = e.Message;
                    RetVal = SystemRes.FailedDatabaseError;
                }
                finally
                {
                    if (db != null) db.Close();
                }
            }
            else
            {
                RetVal = SystemRes.FailedCommunicatorDoesNotExist;
            }

            return RetVal;
        }

        /// <summary>
        /// The duplicate-name check also sees the communicator's own row. Renaming a communicator
        /// to its current name therefore returns FailedCommunicatorNameAlreadyExists.
        /// </summary>
        public SystemRes ModifyCommunicatorName(string serial_number, string name)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            if (CommunicatorExists(serial_number))
            {
                if (!CommunicatorNameAlreadyExists(name))
                {
                    DbCommand dbCommand = null;
                    Database db = null;

                    try
                    {
                        db = new Database();
                        db.InitialiseDbConnection(ref dbCommand);

                        dbCommand.CommandText = "UPDATE antenna_tbl SET name = @p_name WHERE serialNumber = @p_serial_number";

                        dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_serial_number", DbType.String, AntennaSerialNumberSize, serial_number));
                        dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_name", DbType.String, AntennaNameSize, name));
                        dbCommand.ExecuteNonQuery();
                        RetVal = SystemRes.Success;
                    }
                    catch (Exception e)
                    {
                        Logger.Instance.appendError("ModifyCommunicatorName() -> " + e.Message);
                        _last_sql_error = e.Message;
                        RetVal = SystemRes.FailedDatabaseError;
                    }
                    finally
                    {
                        if (db != null) db.Close();
                    }
                }
                else
                {
                    RetVal = SystemRes.FailedCommunicatorNameAlreadyExists;
                }
            }
            else
            {
                RetVal = SystemRes.FailedCommunicatorDoesNotExist;
            }

            return RetVal;
        }

        /// <summary>
        /// Firmware version read from the fw_major, fw_minor and fw_build columns.
        /// </summary>
        public struct CommunicatorFirmware
        {
            public int major;
            public int minor;
            public int build;
        }

        /// <summary>
        /// Filled by GetCommunicatorSettings and GetAllCommunicators from one antenna_tbl row,
        /// using the same decoding for channel, mode and location.
        /// </summary>
        public struct CommunicatorSettings
        {
            public string serialNumber;
            public CommunicatorChannel channel;
            public CommunicatorOpMode mode;
            public CommunicatorLocation location;
            public bool enabled;
            public string name;
            public CommunicatorFirmware firmware;
            public int txPower;
            public bool in_use;
        }

        /// <summary>
        /// Checks existence with one query, then reads the row again for its settings. If the
        /// second read finds no row, RetVal stays FailedUndefined. Columns read through ToString
        /// and Convert.ToInt32 accept any numeric column type, whereas enabled and in_use are
        /// unboxed straight to int and throw for other types or NULL.
        /// </summary>
        public SystemRes GetCommunicatorSettings(string serial_number, ref CommunicatorSettings settings)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;
            if (CommunicatorExists(serial_number))
            {
                DbCommand dbCommand = null;
                DbDataReader dataReader = null;
                Database db = null;

                try
                {
                    db = new Database();
                    db.InitialiseDbConnection(ref dbCommand);

                    dbCommand.CommandText = "SELECT serialNumber, updateChannel, type, location, hostname, enabled, name, in_use, txPower, fw_major, fw_minor, fw_build FROM antenna_tbl WHERE serialNumber = @p_serial_number";

                    dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_serial_number", DbType.String, AntennaSerialNumberSize, serial_number));

                    dataReader = dbCommand.ExecuteReader();

                    if (dataReader.Read())
                    {
                        settings.serialNumber = dataReader["serialNumber"].ToString();
                        // updateChannel is unboxed straight into the enum, so the column must hold
                        // an int. A stored number with no named channel is kept as that number.
                        settings.channel = (CommunicatorChannel)dataReader["updateChannel"];
                        int iMode = System.Convert.ToInt32(dataReader["type"].ToString());
                        if (iMode == 0)
                        {
                            settings.mode = CommunicatorOpMode.UpdateAndConfigure;
                        }
                        else
                        {
                            settings.mode = CommunicatorOpMode.UpdateOnly;
                        }
                        int iLocationMode = System.Convert.ToInt32(dataReader["location"].ToString());
                        if (iLocationMode == 2)
                        {
                            settings.location.type = CommunicatorType.RemoteEthernet;
                            settings.location.hostname = dataReader["hostname"].ToString();
                        }
                        else
                        {
                            settings.location.type = CommunicatorType.localUSB;
                            settings.location.hostname = "";
                        }
                        settings.enabled = Convert.ToBoolean((int)dataReader["enabled"]);
                        settings.name = dataReader["name"].ToString();
                        settings.in_use = Convert.ToBoolean((int)dataReader["in_use"]);
                        // txPower and the firmware parts go through ToString and Convert.ToInt32,
                        // so a NULL column becomes an empty string and throws a FormatException,
                        // which is reported as FailedDatabaseError.
                        settings.txPower = System.Convert.ToInt32(dataReader["txPower"].ToString());

                        settings.firmware.major = System.Convert.ToInt32(dataReader["fw_major"].ToString());
                        settings.firmware.minor = System.Convert.ToInt32(dataReader["fw_minor"].ToString());
                        settings.firmware.build = System.Convert.ToInt32(dataReader["fw_build"].ToString());
                        RetVal = SystemRes.Success;
                    }
                }
                catch (Exception e)
                {
                    Logger.Instance.appendError("GetCommunicatorSettings() -> " + e.Message);
                    _last_sql_error = e.Message;
                    RetVal = SystemRes.FailedDatabaseError;
                }
                finally
                {
                    if (dataReader != null) dataReader.Close();
                    if (db != null) db.Close();
                }
            }
            else
            {
                RetVal = SystemRes.FailedCommunicatorDoesNotExist;
            }
            return RetVal;
        }

        /// <summary>
        /// Appends each antenna_tbl row with antenna_id above 2 to the caller's list without
        /// clearing it. A failure partway through returns FailedDatabaseError with the earlier rows
        /// already appended.
        /// </summary>
        public SystemRes GetAllCommunicators(ref List<CommunicatorSettings> communicators)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "SELECT serialNumber, updateChannel, type, location, hostname, enabled, name, in_use, txPower, fw_major, fw_minor, fw_build FROM antenna_tbl WHERE antenna_id > 2";

                dataReader = dbCommand.ExecuteReader();

                while (dataReader.Read())
                {
                    CommunicatorSettings s;
                    s.serialNumber = dataReader["serialNumber"].ToString();
                    s.channel = (CommunicatorChannel)dataReader["updateChannel"];
                    int iMode = System.Convert.ToInt32(dataReader["type"].ToString());
                    if (iMode == 0)
                    {
                        s.mode = CommunicatorOpMode.UpdateAndConfigure;
                    }
                    else
                    {
                        s.mode = CommunicatorOpMode.UpdateOnly;
                    }
                    int iLocationMode = System.Convert.ToInt32(dataReader["location"].ToString());
                    if (iLocationMode == 2)
                    {
                        s.location.type = CommunicatorType.RemoteEthernet;
                        s.location.hostname = dataReader["hostname"].ToString();
                    }
                    else
                    {
                        s.location.type = CommunicatorType.localUSB;
                        s.location.hostname = "";
                    }
                    s.enabled = Convert.ToBoolean((int)dataReader["enabled"]);
                    s.name = dataReader["name"].ToString();
                    s.in_use = Convert.ToBoolean((int)dataReader["in_use"]);
                    s.txPower = System.Convert.ToInt32(dataReader["txPower"].ToString());

                    s.firmware.major = System.Convert.ToInt32(dataReader["fw_major"].ToString());
                    s.firmware.minor = System.Convert.ToInt32(dataReader["fw_minor"].ToString());
                    s.firmware.build = System.Convert.ToInt32(dataReader["fw_build"].ToString());

                    communicators.Add(s);
                }
                RetVal = SystemRes.Success;
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetAllCommunicators() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }

            return RetVal;
        }

        /// <summary>
        /// Exact match on name, including the empty name. Once one communicator has no name, adding
        /// a second unnamed one fails. A database error returns false.
        /// </summary>
        bool CommunicatorNameAlreadyExists(string name)
        {
            bool RetVal = false;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "SELECT name FROM antenna_tbl WHERE name = @p_name";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_name", DbType.String, AntennaNameSize, name));

                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                   RetVal = true;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("CommunicatorNameAlreadyExists() -> " + e.Message);
                _last_sql_error = e.Message;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }
            return RetVal;
        }
        #endregion

        #region Comms Misc.

        /// <summary>
        /// Reads maxPagesSupported from the first system_tbl row and clamps it to
        /// License.MaxSupportedPages, logging a warning when it does. For example, a stored 8 with
        /// a license limit of 6 returns 6 while the stored value stays 8. With no row, the result
        /// is FailedUndefined.
        /// </summary>
        public SystemRes GetMaxPagesSupported(ref int max_pages_supported)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "SELECT maxPagesSupported FROM system_tbl";

                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                    max_pages_supported = (int)dataReader["maxPagesSupported"];
                    if (max_pages_supported > License.MaxSupportedPages)
                    {
                        Logger.Instance.appendWarn(string.Format("Maximum pages supported is limited by the license key to {0}", License.MaxSupportedPages));
                        max_pages_supported = License.MaxSupportedPages;
                    }
                    RetVal = SystemRes.Success;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetMaxPagesSupported() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// Rejects values above the license limit before touching the database. The UPDATE has no
        /// WHERE clause, so every system_tbl row receives the value, and success needs at least one
        /// row affected.
        /// </summary>
        public SystemRes SetMaxPagesSupported(int max_pages_supported)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            if (max_pages_supported > License.MaxSupportedPages)
            {
                Logger.Instance.appendError(string.Format("SetMaxPagesSupported() -> Maximum pages supported is limited by the license key to {0}, attempt to set it to {1} has failed.", License.MaxSupportedPages, max_pages_supported));
                return SystemRes.FailedMaxPagesGreaterThanThatSupportedByTheLicenseKey;
            }


            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE system_tbl SET maxPagesSupported=@p_maxPagesSupported";
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_maxPagesSupported", DbType.Int32, max_pages_supported));

                int rows_affected = dbCommand.ExecuteNonQuery();
                if (rows_affected > 0)
                {
                    RetVal = SystemRes.Success;
                }
                else
                {
                    RetVal = SystemRes.FailedDatabaseError;
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("SetMaxPagesSupported() -> " + e.Message);
                _last_sql_error = e.Message;
                RetVal = SystemRes.FailedDatabaseError;
            }
            finally
            {
                if (db != null) db.Close();
            }

            return RetVal;
        }
        #endregion

        #region Licensing
        /// <summary>
        /// Requires the file to exist and the current keys to decode, then decodes the file and
        /// walks its keys in order. Each decoded key must carry the system's company name. Keys
        /// already present are counted as skipped, new Base keys replace the base row once
        /// CanApplyBaseLicense agrees, and new VAP keys are inserted. The first failure raises a
        /// critical alert and stops the loop, and keys applied before it stay applied. The finally
        /// block then decides the final result.
        /// </summary>
        public SystemRes ApplyLicense(string license_file)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;
            bool license_applied = false;
            int skipped_keys = 0;
            // Declared outside the try so that the finally block can compare its key count with
            // skipped_keys even after an early return or an exception.
            LicenceKeyLib.LicenceKey new_license_set = new LicenceKeyLib.LicenceKey();
            try
            {
                if (!File.Exists(license_file))
                {
                    Logger.Instance.appendError(string.Format("Failed to find license file {0}", license_file));
                    return SystemRes.FailedToFindLicenseFile;
                }

                LicenceKeyLib.LicenceKey current_license_set = new LicenceKeyLib.LicenceKey();

                // Without readable current keys, the new file is never decoded and nothing is
                // changed.
                if (!CurrentSystemLicenseKeys(ref current_license_set))
                {
                    return SystemRes.FailedToRetrieveCurrentSystemLicenseKeys;
                }

                LicenceKeyLib.LicenceKey.LicenceState retVal = new_license_set.Decode(license_file);

                // Partial success still proceeds, and the individual keys that failed are caught
                // by the per-key state check below.
                if ((retVal == LicenceKeyLib.LicenceKey.LicenceState.DecodeSuccess) || (retVal == LicenceKeyLib.LicenceKey.LicenceState.DecodePartialSuccess))
                {
                    foreach (LicenceKeyLib.LicenceKey.KeyState license in new_license_set.Keys)
                    {
                        if (license.state == LicenceKeyLib.LicenceKey.LicenceState.DecodeSuccess)
                        {
                            // A key for a company other than the one on the first current key is
                            // refused. This stops the loop, so any keys after it are not
                            // considered.
                            if (!license.companyName.Equals(current_license_set.Keys[0].companyName))
                            {
                                RetVal = SystemRes.FailedToApplyLicense;

                                Alerts.InsertAlert(
                                    CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertType.LicenseFailedToApply,
                                    CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertLevel.Critical,
                                    string.Format("Failed to apply license {0}|{1}", license.companyName, license.key),
                                    license.key, 
                                    "SYS_ALERT_FAILED_TO_APPLY_LICENSE",
                                    license.companyName,
                                    license.key 
                                    );

                                break;
                            }

                            // Keys are compared only by their key string, so a key already on the
                            // system is skipped whatever its type.
                            if (LicenseAlreadyExistsOnSystem(current_license_set, license))
                            {
                                skipped_keys++;
                            }
                            else
                            {
                                // new key
                                if (license.type == LicenceKeyLib.LicenceKey.LicenceType.Base)
                                {
                                    // CanApplyBaseLicense sets these flags, and UpdateBaseLicense
                                    // then uses them to decide whether to also write the network
                                    // id and the default channel.
                                    bool change_network_id = false;
                                    bool change_update_channel = false;

                                    if (CanApplyBaseLicense(new_license_set, ref change_network_id, ref change_update_channel))
                                    {
                                        if (!UpdateBaseLicense(license, change_network_id, change_update_channel, new_license_set))
                                        {
                                            RetVal = SystemRes.FailedToApplyLicense;

                                            Alerts.InsertAlert(
                                                CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertType.LicenseFailedToApply,
                                                CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertLevel.Critical,
                                                string.Format("Failed to apply license {0}|{1}", license.companyName, license.key),
                                                license.key, 
                                                "SYS_ALERT_FAILED_TO_APPLY_LICENSE",
                                                license.companyName,
                                                license.key
                                                );

                                            break;
                                        }

                                        Alerts.InsertAlert(
                                                   CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertType.LicenseSuccessullyApplied,
                                                   CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertLevel.Critical,
                                                   string.Format("Successfully applied license {0}|{1}", license.companyName, license.key),
                                                   license.key,
                                                   "SYS_ALERT_SUCCESSFULLY_APPLIED_NEW_LICENSE",
                                                   license.companyName, license.key);
                                        license_applied = true;
                                    }
                                    else
                                    {
                                        RetVal = SystemRes.FailedToApplyLicense;

                                        Alerts.InsertAlert(
                                                CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertType.LicenseFailedToApply,
                                                CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertLevel.Critical,
                                                string.Format("Failed to apply license {0}|{1}", license.companyName, license.key),
                                                license.key ,
                                                "SYS_ALERT_FAILED_TO_APPLY_LICENSE",
                                                license.companyName,
                                                license.key);

                                        break;
                                    }
                                }
                                else if (license.type == LicenceKeyLib.LicenceKey.LicenceType.VAP)
                                {
                                    if (InsertVapLicense(license))
                                    {
                                        Alerts.InsertAlert(
                                            CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertType.LicenseSuccessullyApplied,
                                            CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertLevel.Critical,
                                            string.Format("Successfully applied license {0}|{1}", license.companyName, license.key),
                                            license.key, 
                                            "SYS_ALERT_SUCCESSFULLY_APPLIED_NEW_LICENSE",
                                            license.companyName,
                                            license.key);

                                        license_applied = true;
                                    }
                                    else
                                    {
                                        Alerts.InsertAlert(
                                            CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertType.LicenseFailedToApply,
                                            CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertLevel.Critical,
                                            string.Format("Failed to apply license {0}|{1}", license.companyName, license.key),
                                            license.key, 
                                            "SYS_ALERT_FAILED_TO_APPLY_LICENSE",
                                            license.companyName,
                                            license.key);
                                        RetVal = SystemRes.FailedToApplyLicense;

                                        break;
                                    }
                                }
                                else
                                {
                                    // A key of any other type is logged and skipped. It changes
                                    // neither RetVal nor the counters, so it also stops the
                                    // all-skipped case from counting as Success.
                                    Logger.Instance.appendWarn(string.Format("Unknown license key type - {0}", license.type));
                                }
                            }
                        }
                        else
                        {
                            // A key that failed to decode stops processing of the whole file, even
                            // though the file as a whole decoded partially.
                            Logger.Instance.appendError(string.Format("Failed to decode license {0} {1} {2} {3} | {4}", license.companyName, license.key, license.type.ToString(), license.vapType.ToString(), license.state.ToString()));
                            RetVal = SystemRes.FailedToApplyLicense;

                            Alerts.InsertAlert(
                                CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertType.LicenseFailedToApply,
                                CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertLevel.Critical,
                                string.Format("Failed to apply license {0}|{1}", license.companyName, license.key),
                                license.key, 
                                "SYS_ALERT_FAILED_TO_APPLY_LICENSE",
                                license.companyName,
                                license.key
                                );


                            break;
                        }
                    }
                }
                else
                {
                    Logger.Instance.appendError(string.Format("Failed to decode license key file {0}", license_file));
                    RetVal = SystemRes.FailedInvalidLicenseFile;
                }
            }
            catch (Exception e)
            {
                // An exception leaves RetVal as it was set so far. The finally block can still
                // turn it into Success if an earlier key was applied.
                Logger.Instance.appendError(string.Format("ApplyLicense() -> {0}", e.Message));
            }
            finally
            {
                // Any applied key makes the result Success and refreshes License, even if a later
                // key failed. Otherwise Success requires every key in the file to have been
                // skipped. For example, three keys where two already exist and the third fails to
                // decode give FailedToApplyLicense, because skipped_keys (2) is not equal to the
                // key count (3).
                if (license_applied)
                {
                    RetVal = SystemRes.Success;
                    License.RecalculateLicenseInfo();
                }
                else
                {
                    if ((skipped_keys > 0) && (new_license_set.Keys.Count == skipped_keys))
                    {
                        RetVal = SystemRes.Success;
                    }
                }
            }
            return RetVal;
        }

        /// <summary>
        /// Searches the current keys in order, comparing key strings with ==, which for strings is
        /// an ordinal, case-sensitive comparison.
        /// </summary>
        private bool LicenseAlreadyExistsOnSystem(LicenceKeyLib.LicenceKey current_license_set, LicenceKeyLib.LicenceKey.KeyState new_license)
        {
            foreach (LicenceKeyLib.LicenceKey.KeyState key in current_license_set.Keys)
            {
                if (key.key == new_license.key)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Replaces company name and key in the license_tbl row or rows with ltype 1, then updates
        /// the network id and default channel when their flags are set. A failed follow-up makes
        /// the result false even though the license row was already rewritten.
        /// </summary>
        private bool UpdateBaseLicense(LicenceKeyLib.LicenceKey.KeyState base_license, bool change_network_id, bool change_update_channel, LicenceKeyLib.LicenceKey license_set)
        {
            bool RetVal = false;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE license_tbl SET company_name = @p_company_name, lkey = @p_lkey WHERE ltype = 1";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_company_name", DbType.String, LicenseCompanyNameSize, base_license.companyName));
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_lkey", DbType.String, LicenseKeySize, base_license.key));

                int rows_affected = dbCommand.ExecuteNonQuery();

                if (rows_affected > 0)
                {
                    RetVal = true;
                }
                else
                {
                    Logger.Instance.appendWarn(string.Format("Failed to update the base license {0} {1}", base_license.companyName, base_license.key));
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("UpdateBaseLicense() -> " + e.Message);
                _last_sql_error = e.Message;
            }
            finally
            {
                if (db != null) db.Close();
            }

            // The network id is written only when its flag is set and its value passes the range
            // check below, and a value that fails the check is skipped silently without turning
            // the result false.
            if (change_network_id)
            {
                if ((license_set.NetworkID > 0) && (license_set.NetworkID < LicenseCompanyNameSize))
                {
                    if (!UpdateNetworkID(license_set.NetworkID))
                    {
                        RetVal = false;
                    }
                }
            }

            if (change_update_channel)
            {
                // A channel of zero or less leaves the default channel unchanged without turning
                // the result false.
                if (license_set.Channel > 0)
                {
                    if (!UpdateDefaultChannel(license_set.Channel))
                    {
                        RetVal = false;
                    }
                }
            }
            return RetVal;
        }

        /// <summary>
        /// Inserts a new license_tbl row for the VAP key, then applies its side effect. MaxPages6
        /// sets maxPagesSupported to 6 on every system_tbl row, and EnableAntennaDiversity sets
        /// radiosEnabled to 0. A failed side effect returns false while the inserted license row
        /// remains.
        /// </summary>
        private bool InsertVapLicense(LicenceKeyLib.LicenceKey.KeyState vap_license)
        {
            bool RetVal = false;

            DbCommand dbCommand = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "INSERT INTO license_tbl (company_name, lkey, ltype, vtype) VALUES(@p_company_name, @p_lkey, @p_ltype, @p_vtype)";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_company_name", DbType.String, LicenseCompanyNameSize, vap_license.companyName));
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_lkey", DbType.String, LicenseKeySize, vap_license.key));

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_ltype", DbType.Int32, (int)vap_license.type));
                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_vtype", DbType.Int32, (int)vap_license.vapType));

                int rows_affected = dbCommand.ExecuteNonQuery();

                if (rows_affected > 0)
                {
                    RetVal = true;
                }
                else
                {
                    Logger.Instance.appendWarn(string.Format("Failed to insert the vap license {0} {1} {2} {3}", vap_license.companyName, vap_license.key, vap_license.type, vap_license.vapType));
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("InsertVapLicense() -> " + e.Message);
                _last_sql_error = e.Message;
            }
            finally
            {
                if (db != null) db.Close();
            }

            // Side effects run only after the row was inserted. Any other VAP type needs no extra
            // setting and returns true.
            if (RetVal)
            {
                if (vap_license.vapType == LicenceKeyLib.LicenceKey.VAPType.MaxPages6)
                {
                    if (!LicenseKey_SetMaxPagesSupported(6))
                    {
                        RetVal = false;
                    }
                }
                else if (vap_license.vapType == LicenceKeyLib.LicenceKey.VAPType.EnableAntennaDiversity)
                {
                    if (!LicenseKey_SetRadiosEnabled(0))
                    {
                        RetVal = false;
                    }
                }
            }
            return RetVal;
        }

        /// <summary>
        /// Loads company name and key from every license_tbl row and has LicenceKey.Decode rebuild
        /// current_keys from them. Partial success, meaning an invalid VAP key, still returns true
        /// after logging. An empty table or a full decode failure returns false, and ApplyLicense
        /// then stops before reading the new file.
        /// </summary>
        private bool CurrentSystemLicenseKeys(ref LicenceKeyLib.LicenceKey current_keys)
        {
            bool RetVal = false;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            List<LicenceKeyLib.LicenceKey.Licence> lkey_list = new List<LicenceKeyLib.LicenceKey.Licence>();

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);


                dbCommand.CommandText = "SELECT * FROM license_tbl";
                dataReader = dbCommand.ExecuteReader();

                while (dataReader.Read())
                {
                    LicenceKeyLib.LicenceKey.Licence lkey;
                    lkey.companyName = dataReader["company_name"].ToString();
                    lkey.key = dataReader["lkey"].ToString();
                    lkey_list.Add(lkey);
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("CurrentSystemLicenseKeys(1) -> " + e.Message);
                _last_sql_error = e.Message;
                // Returning from catch still runs finally, which closes the reader before the
                // connection.
                return false;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }

            try
            {
                if (lkey_list.Count > 0)
                {
                    LicenceKeyLib.LicenceKey.LicenceState decoderes = current_keys.Decode(lkey_list);
                    if ((decoderes == LicenceKeyLib.LicenceKey.LicenceState.DecodeSuccess) || (decoderes == LicenceKeyLib.LicenceKey.LicenceState.DecodePartialSuccess))
                    {
                        if (decoderes == LicenceKeyLib.LicenceKey.LicenceState.DecodePartialSuccess)
                        {
                            Logger.Instance.appendError("Invalid license key (VAP) in the system");
                        }
                        RetVal = true;
                    }
                    else
                    {
                        Logger.Instance.appendError("Invalid license key(s) in the system");
                    }
                }
                else
                {
                    Logger.Instance.appendWarn("No licenses found in the system");
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("CurrentSystemLicenseKeys(2) -> " + e.Message);
            }

            return RetVal;
        }

        /// <summary>
        /// Refuses a base license whose region differs from the system country unless its base type
        /// is NAorKorea. It also refuses a different positive network id while any EPOP exists in
        /// display_tbl, and with no EPOPs it flags the network id for change instead. When
        /// GetSystemSettingsDefinedByBaseLicense returns false, no checks are made and the method
        /// returns true.
        /// </summary>
        private bool CanApplyBaseLicense(LicenceKeyLib.LicenceKey new_license_set, ref bool change_network_id, ref bool change_default_update_channel)
        {
            int networkID = -1;
            LicenceKeyLib.LicenceKey.Country country = 0;
            int update_channel = -1;
            int epop_count = -1;

            if (GetSystemSettingsDefinedByBaseLicense(ref networkID, ref country, ref update_channel, ref epop_count))
            {
                // For example, a system with country EU refuses a US license of an ordinary base
                // type, while an NAorKorea base license is accepted whatever the country.
                if (new_license_set.Region != country && new_license_set.BaseType != LicenceKeyLib.LicenceKey.BaseLicenceType.NAorKorea)
                {
                    Logger.Instance.appendError(string.Format("Not apply to apply the base license as the country/region does not match system:{0} new_license:{1}", country, new_license_set.Region));
                    return false;
                }

                // A license network id of zero or less leaves the system network id alone and
                // passes this check.
                if (new_license_set.NetworkID > 0)
                {
                    if (new_license_set.NetworkID != networkID)
                    {
                        if (epop_count > 0)
                        {
                            Logger.Instance.appendError(string.Format("Not able to apply the base license as the network id's are different system:{0} new_license:{1} and there are {2} epops on the system", networkID, new_license_set.NetworkID, epop_count));
                            return false;
                        }
                        else
                        {
                            change_network_id = true;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Writes networkID to every system_tbl row, since there is no WHERE clause. It returns
        /// true when at least one row changed, and errors are logged at info level.
        /// </summary>
        bool UpdateNetworkID(int network_id)
        {
            DbCommand dbCommand = null;
            Database db = null;
            bool RetVal = false;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE system_tbl SET networkID = @p_networkID";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_networkID", DbType.Int32, network_id));
                int rows_updated = (int)dbCommand.ExecuteNonQuery();
                if (rows_updated > 0)
                {
                    RetVal = true;
                }
            }
            catch (Exception e)
            {
                _last_sql_error = e.Message;
                Logger.Instance.appendInfo("UpdateNetworkID(): _last_sql_error = " + _last_sql_error);
            }
            finally
            {
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// Writes radiosEnabled to every system_tbl row. It returns true when at least one row
        /// changed, and errors are logged at info level.
        /// </summary>
        bool LicenseKey_SetRadiosEnabled(int mode)
        {
            DbCommand dbCommand = null;
            Database db = null;
            bool RetVal = false;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE system_tbl SET radiosEnabled = @p_radiosEnabled";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_radiosEnabled", DbType.Int32, mode));
                int rows_updated = (int)dbCommand.ExecuteNonQuery();
                if (rows_updated > 0)
                {
                    RetVal = true;
                }
            }
            catch (Exception e)
            {
                _last_sql_error = e.Message;
                Logger.Instance.appendInfo("LicenseKey_SetRadiosEnabled(): _last_sql_error = " + _last_sql_error);
            }
            finally
            {
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// Writes maxPagesSupported to every system_tbl row without the license check that
        /// SetMaxPagesSupported applies. InsertVapLicense calls it with 6.
        /// </summary>
        bool LicenseKey_SetMaxPagesSupported(int pages)
        {
            DbCommand dbCommand = null;
            Database db = null;
            bool RetVal = false;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE system_tbl SET maxPagesSupported = @p_maxPagesSupported";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_maxPagesSupported", DbType.Int32, pages));
                int rows_updated = (int)dbCommand.ExecuteNonQuery();
                if (rows_updated > 0)
                {
                    RetVal = true;
                }
            }
            catch (Exception e)
            {
                _last_sql_error = e.Message;
                Logger.Instance.appendInfo("LicenseKey_SetMaxPagesSupported(): _last_sql_error = " + _last_sql_error);
            }
            finally
            {
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// Changes updateChannel only on the row with antenna_id 1, the same row
        /// GetSystemSettingsDefinedByBaseLicense reads the channel from. No affected row is logged
        /// as an error and returns false.
        /// </summary>
        bool UpdateDefaultChannel(int update_channel)
        {
            DbCommand dbCommand = null;
            Database db = null;
            bool RetVal = false;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "UPDATE antenna_tbl SET updateChannel = @p_updateChannel WHERE antenna_id = 1";

                dbCommand.Parameters.Add(db.AddParameter(dbCommand, "@p_updateChannel", DbType.Int32, update_channel));
                int rows_updated = (int)dbCommand.ExecuteNonQuery();
                if (rows_updated > 0)
                {
                    RetVal = true;
                }
                else
                {
                    Logger.Instance.appendError("UpdateDefaultChannel() -> No change made to the database");
                }
            }
            catch (Exception e)
            {
                _last_sql_error = e.Message;
                Logger.Instance.appendInfo("UpdateDefaultChannel(): _last_sql_error = " + _last_sql_error);
            }
            finally
            {
                if (db != null) db.Close();
            }
            return RetVal;
        }

        /// <summary>
        /// Runs two queries on separate connections. The first reads networkID and country from
        /// system_tbl paired with the updateChannel of antenna row 1, and only its first row is
        /// used. The second counts display_tbl rows. The return value reflects only the count
        /// query, so a failed or empty first query leaves the first three outputs at their incoming
        /// values and still returns true.
        /// </summary>
        bool GetSystemSettingsDefinedByBaseLicense(ref int networkID, ref LicenceKeyLib.LicenceKey.Country country, ref int update_channel, ref int epop_count)
        {
            bool RetVal = false;

            DbCommand dbCommand = null;
            DbDataReader dataReader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "select A.networkID, A.country, B.updateChannel FROM system_tbl A, antenna_tbl B WHERE B.antenna_id = 1";
                dataReader = dbCommand.ExecuteReader();

                if (dataReader.Read())
                {
                    networkID = (int)dataReader["networkID"];
                    string enum_str = dataReader["country"].ToString();
                    if (enum_str.ToUpper().Equals("US"))
                    {
                        country = LicenceKeyLib.LicenceKey.Country.US;
                    }
                    else if (enum_str.ToUpper().Equals("EU"))
                    {
                        country = LicenceKeyLib.LicenceKey.Country.EU;
                    }
                    else
                    {
                        Logger.Instance.appendError("GetSystemSettingsDefinedByBaseLicense() -> error decoding the country from the database");
                        // Returning here still runs finally for this connection, but it skips the
                        // count query, so epop_count keeps its incoming value.
                        return false;
                    }
                    update_channel = (int)dataReader["updateChannel"];
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetSystemSettingsDefinedByBaseLicense(1) -> " + e.Message);
                _last_sql_error = e.Message;
            }
            finally
            {
                if (dataReader != null) dataReader.Close();
                if (db != null) db.Close();
            }

            // db is reset so that the finally below does not close the first Database again if the
            // new constructor throws. InitialiseDbConnection then supplies a fresh dbCommand.
            db = null;
            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref dbCommand);

                dbCommand.CommandText = "SELECT COUNT(*) FROM display_tbl";
                // SQL Server returns COUNT(*) as an int, so the direct cast from the boxed scalar
                // works.
                epop_count = (int)dbCommand.ExecuteScalar();
                RetVal = true;
            }
            catch (Exception e)
            {
                _last_sql_error = e.Message;
                Logger.Instance.appendInfo("GetSystemSettingsDefinedByBaseLicense(): _last_sql_error = " + _last_sql_error);
            }
            finally
            {
                if (db != null) db.Close();
            }

            return RetVal;
        }

        /// <summary>
        /// Appends the company name and key of each decoded current key to the caller's list
        /// without clearing it. On a read or decode failure nothing is appended and the failure is
        /// logged.
        /// </summary>
        public SystemRes CurrentLicenses(ref List<LicenceKeyLib.LicenceKey.Licence> current_licenses)
        {
            SystemRes RetVal = SystemRes.FailedUndefined;

            try
            {
                LicenceKeyLib.LicenceKey current_license_set = new LicenceKeyLib.LicenceKey();
                if (CurrentSystemLicenseKeys(ref current_license_set))
                {
                    foreach (LicenceKeyLib.LicenceKey.KeyState key in current_license_set.Keys)
                    {
                        LicenceKeyLib.LicenceKey.Licence license;
                        license.companyName = key.companyName;
                        license.key = key.key;
                        current_licenses.Add(license);
                    }
                }
                else
                {
                    Logger.Instance.appendError("CurrentLicenses() -> Failed to get the current system license keys");
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError(string.Format("CurrentLicenses() -> {0}", e.Message));
            }
            return RetVal;
        }
        #endregion
    }
    #endregion
}
