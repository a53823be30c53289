/*
 * Stores and reads products and electronic shelf-label displays ("Epops") in a SQL database. It
 * adds, changes and deletes products, registers and removes displays, and links displays to
 * products. It also reads back a display's configuration state, type, firmware and stored images.
 * Most public methods open their own Database object, run one parameterised command or stored
 * procedure, turn the outcome into a ProductRes code instead of throwing, and close the connection
 * in a finally block. Display serial numbers go through ValidateEpop, which checks the format and
 * the license for the display's RF version, and ProductExists and EpopExists run on separate
 * connections before the main statement. Exception messages land in one static last-error string
 * shared by every instance.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Collections;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Drawing;
using System.IO;
using System.Diagnostics;
using LicenceKeyLib;

namespace CALDEZO.Bounce
{
    /// <summary>
    /// Product interface class
    /// </summary>
    public class ProductInterface : IProductInterface
    {
        #region Enumerations
        /// <summary>
        /// The results of an getting a products details.
        /// </summary>
        public enum ProductRes : int
        {
            /// <summary>
            /// Failed the item probably exists already.
            /// </summary>
            ProbableAlreadyExists = -21,
            /// <summary>
            /// A maximum number of Epops reached check license key.
            /// </summary>
            FailedMaxEpopLimitReached = -20,
            /// <summary>
            /// Failed the page is not supported by this system check the license key
            /// </summary>
            FailedPageNotSupportedBySystem = -19,
            /// <summary>
            /// Failed epop has no last server
            /// </summary>
            FailedEpopHasNoLastServer = -18,
            /// <summary>
            /// Failed not Valid characters in Product name
            /// </summary>
            FailedInvalidCharactersInProductName = -17,
            /// <summary>
            /// Failed not Valid characters in Details
            /// </summary>
            FailedInvalidCharactersInDetails = -16,
            /// <summary>
            /// Failed not Valid characters in Description
            /// </summary>
            FailedInvalidCharactersInDescription = -15,
            /// <summary>
            /// Failed  database locked
            /// </summary>
            FailedDatabaseIsLocked = -14,
            /// <summary>
            /// Failed not possible for v2 Epops.
            /// </summary>
            FailedUnsupportedForV2Epop = -13,
            /// <summary>
            /// Failed license key check
            /// </summary>
            FailedInvalidLicense = -12,
            /// <summary>
            /// Failed EPOP does no exist
            /// </summary>
            FailedEpopDoesNotExist = -11,
            /// <summary>
            /// Failed because the product id does not represent an existing product.
            /// </summary>
            FailedProductDoesNotExist = -10,
            /// <summary>
            /// Returned by AddEpop when EpopExists already finds the serial number; nothing is
            /// written in that case.
            /// </summary>
            FailedEpopAlreadyExists = -8,
            /// <summary>
            /// Sorry, internal fault.
            /// </summary>
            FailedInternalFault = -7,
            /// <summary>
            /// Function failed because one or more arguments are invalid.
            /// </summary>
            FailedInvalidArguments = -6,
            /// <summary>
            /// Undefined failure.
            /// </summary>
            FailedUndefined = -5,
            /// <summary>
            /// Function failed because because of invalid arguments.
            /// </summary>
            FailedArgumentValidation = -4,
            /// <summary>
            /// Function failed because of no connection to database.
            /// </summary>
            FailedDatabaseAccess = -3,
            /// <summary>
            /// Function failed because because product details are not valid.
            /// </summary>
            FailedProductNotValid = -2,
            /// <summary>
            /// Function failed because because epop details are not valid.
            /// </summary>
            FailedEpopNotValid = -1,
            /// <summary>
            /// Success.
            /// </summary>
            Success = 1,
            /// <summary>
            /// Success, the update package has been queued for dispatch to communicators later.
            /// </summary>
            SuccessAutoUpdateQueued = 2,
            /// <summary>
            /// Returned, like SuccessProductModified, by ModifyProduct, which AddProduct calls when
            /// the external identifier is already stored; AddProduct passes either value straight
            /// back to its caller.
            /// </summary>
            SuccessProductAlreadyExists = 3,
            SuccessProductModified = 4,
            /// <summary>
            /// Returned by UnassignEpop when the delete matched no assignment rows, and by
            /// GetEpopsProduct when the join finds no product row for an existing display.
            /// </summary>
            SuccessEpopNotAssignedToProduct = 5,
            /// <summary>
            /// Success, the product will be deleted once pending work is done.
            /// </summary>
            DeletePending = 6,
            /// <summary>
            /// Success, the Epop will be deleted once pending work is done.
            /// </summary>
            EpopDeletelPending = 7
        }

        /// <summary>
        /// The type of an electronic shelf label
        /// </summary>
        public enum EPOPType : int
        {
            /// <summary>
            /// These are this API's own numbers, not the dtype codes stored in display_tbl.
            /// GetEpopType translates dtype 1, 2, 4, 5, 6 and 7 onto them (for example dtype 1
            /// becomes EPOP300 = 2) and uses Unknown for any other code. GetProductImageSet casts
            /// its EPOPType column straight to this enum, so that column has to hold these numbers.
            /// </summary>
            Unknown = 0,
            EPOP50 = 1,
            EPOP300 = 2,
            EPOP500 = 3,
            EPOP55 = 4,
            EPOP900 = 5,
            EPOPSM = 6
        }

        /// <summary>
        /// Retrieve results of product group request
        /// </summary>
        public enum GroupRes : int
        {
            ProductDoesNotExist = -3,
            GroupDoesNotExist = -2,
            Failed = -1,
            Undefined = 0,
            Success = 1
        }
        
        /// <summary>
        /// A display's configuration state
        /// </summary>
        /// 
        public enum EpopConfigurationState : int
        {
            /// <summary>
            /// GetEpopConfiguredState casts the EpopConfigurationState procedure's integer output
            /// directly to this enum. If that gives Unknown, the method reads the newest
            /// unconfigure audit row instead and reports SuccessfullyUnconfigured,
            /// SuccessfullyUnconfiguredLowBattery or FailedUnconfigure.
            /// </summary>
            FailedUnconfigure = -3,
            FailedSystemConfiguration = -2,
            FailedNetworkConfiguration = -1,
            Unknown = 0,
            AttemptingToNetworkConfigure = 1,
            AttemptingToSystemConfigure = 2,
            FullyConfigured = 3,
            SuccessfullyUnconfigured = 4,
            SuccessfullyUnconfiguredLowBattery = 5,
            AttemptingToUnconfigure = 6
        }

        public enum EpopFullyConfiguredInfo : int
        {
            FullyConfigured_FailedConfigurationImageRFComms = -4,
            FullyConfigured_FailedConfigurationImageFault = -3,
            FullyConfigured_FailedConfigurationImageLowBattery = -2,
            FullyConfigured_FailedConfigurationImageNotLut = -1,
            Not_FullyConfigured = 0,
            FullyConfigured_ConfigurationImageInProgress = 1,
            FullyConfigured_ConfigurationImageSuccess = 2,
            FullyConfigured_ConfigurationImageCancelled = 3
        }
        #endregion

        #region Structures
        /// <summary>
        /// Details of a product.
        /// </summary>
        public struct ProductDetails
        {
            /// <summary>
            /// Filled by GetAllProducts, one struct per product_tbl row. Each column goes through
            /// ToString, so a database NULL arrives here as an empty string, not null.
            /// </summary>
            public string external_product_id;
            public string description;
            public string details;
        }

        /// <summary>
        /// An image of a product page.
        /// </summary>
        public struct ProductImageSet
        {
            /// <summary>
            /// Built by GetProductImageSet. The image is a new Bitmap decoded from the stored
            /// bytes, and the caller receives it. page, image_type and displayed come from the
            /// first procedure row that names the image's id.
            /// </summary>
            public Bitmap image;
            public EPOPType image_type;
            public UpdateInterface.Page page;
            public bool displayed;
        }

        /// <summary>
        /// Same layout as ProductImageSet, but it holds the encoded image bytes rather than a
        /// decoded Bitmap.
        /// </summary>
        public struct ProductImageSet_ba
        {
            public byte[] image;
            public EPOPType image_type;
            public UpdateInterface.Page page;
            public bool displayed;
        }

        public struct AllowedUpdateTime
        {
            public DateTime start_time;
            public DateTime end_time;
        }

        /// <summary>
        /// image_width and image_height are whole-panel sizes: pixels per screen times the number
        /// of screens. For example, pixelWidth 200 with screenCol 2 gives 400, and pixelHeight 96
        /// with screenRow 1 gives 96.
        /// </summary>
        public struct EPOPInfo
        {
            public string serial_number;
            public int image_width;
            public int image_height;
        }

        /// <summary>
        /// Filled by the two-argument GetEpopStatus from two configuration queries and one firmware
        /// query. Each firmware Version is built from three integers, and all three are reset to
        /// 0.0.0 if any part is negative.
        /// </summary>
        public struct EPOPStatus
        {
            public EpopConfigurationState configuration_state;
            public EpopFullyConfiguredInfo fully_configured_additional_info;
            public Version current_firmware;
            public Version expected_firmware;
            public bool extended_roaming_supported;
            public bool extended_roaming_active;
        }

        /// <summary>
        /// Holds the raw fw_major, fw_minor, fw_build and fw_info columns read by
        /// GetEpopFirmwareVersion. Unlike GetEpopStatus, no negative values are clamped here.
        /// </summary>
        public struct EPOPFirmwareInfo
        {
            public int major;
            public int minor;
            public int build;
            public string info;
        }

        /// <summary>
        /// Filled by the EPOPProperties overload of GetEpopType from the dtype, lcmType and
        /// maxPages columns. epop_type uses this API's enum numbering, not the stored dtype code.
        /// </summary>
        public struct EPOPProperties
        {
            public EPOPType epop_type;
            public int lcm_type;
            public int max_pages;
        }
        #endregion

        #region Private  Members
        // Constants
        internal const int DisplayIIDSize = 50;
        /// <summary>
        /// Each size serves twice: as a length limit in ValidateProduct and ValidateEpop, and as
        /// the size given to the matching string parameter. Changing one value changes both the
        /// check and the parameter width.
        /// </summary>
        internal const int ProductIIDSize = 50;
        internal const int ProductDescriptionSize = 100;
        internal const int ProductDetailsSize = 200;
        internal const int BatchIDSize = 100;
        // Default V3 antenna is the USB one.
        internal const int DefaultV3AntennaIndex = 1; // SU000000380_USB.
        // Default V2 antenna is the CC Generic Antenna.
        internal const int DefaultV2AntennaIndex = 2; // SU000000242_CCGENERIC.
            
        /// <summary>
        /// Anchored pattern: "EL" followed by exactly eight digits and nothing else, so
        /// "EL12345678" matches and "EL1234567" or "el12345678" do not. Because ExplicitCapture is
        /// passed, the unnamed group captures nothing and only the overall match matters.
        /// </summary>
        private static string Version2EpopRegex = @"^EL([0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9])$";
        /// <summary>
        /// Anchored pattern: two capital letters, eight digits and a final capital "B", as in
        /// "AB12345678B". A version-2 serial ends in a digit and this one ends in "B", so no string
        /// matches both patterns.
        /// </summary>
        private static string Version3EpopRegex = @"^[A-Z][A-Z]([0-9][0-9][0-9][0-9][0-9][0-9][0-9][0-9])B$";
        // Private storage for last sql error.
        static string _last_sql_error = "";
        // Reference to upper class
        private Bounce buapi = null;
        #endregion

        /// <summary>
        /// ProductInterface Constructor.
        /// </summary>
        public ProductInterface(Bounce parent)
        {
            // The parent object supplies systemInterface, which AddEpop uses to test for a locked
            // database, and updateInterface, which AssignEpop reads for the automatic
            // product-creation mode.
            buapi = parent;
            LicenceKey license = new LicenceKey();
        }

        /// <summary>
        /// Returns true only when the serial matches Version2EpopRegex. Regex.Matches throws
        /// ArgumentNullException for a null input, and the empty catch turns that, like any other
        /// exception, into false.
        /// </summary>
        internal static bool IsV2  (string serial_number)
        {
            bool returnValue = false;
            try
            {
                MatchCollection mc = Regex.Matches  ( serial_number,Version2EpopRegex,RegexOptions.ExplicitCapture   );
                if (mc.Count > 0)
                {
                    returnValue = true;
                }
            }
            catch { }
            return returnValue;
        }

        /// <summary>
        /// Same test as IsV2 but against Version3EpopRegex. ValidateEpop, AddEpop and AssignEpop
        /// rely on it to choose RF version 3 and the version-3 default antenna.
        /// </summary>
        internal static bool IsV3 (string serial_number)
        {
            bool returnValue = false;
            try
            {
                MatchCollection mc = Regex.Matches  ( serial_number,Version3EpopRegex,RegexOptions.ExplicitCapture   );
                if (mc.Count > 0)
                {
                    returnValue = true;
                }
            }
            catch { }
            return returnValue;
        }

        /// <summary>
        /// Checks a product identifier for two rules before any database work: at most
        /// ProductIIDSize (50) characters, and no leading or trailing white space. For example, "
        /// ABC" trims to length 3 against 4, so it fails. A failure throws FailedValidation, which
        /// callers turn into FailedArgumentValidation.
        /// </summary>
        private void ValidateProduct(string externalIdentifier)
        {
            try
            {
                if (externalIdentifier.Length > ProductIIDSize)
                {
                    Logger.Instance.appendError("ValidateProduct(): External Identifier is too large = " + externalIdentifier);
                    throw new FailedValidation("External Identifier is too large");
                }
                if (externalIdentifier.Trim().Length != externalIdentifier.Length)
                {
                    Logger.Instance.appendError("ValidateProduct(): Invalid characters in the product external identifier, leading or trailing white space detected = " + externalIdentifier);
                    throw new FailedValidation("External Identifier contains invalid leading or trailing white space characters");
                }
            }
            catch (NullReferenceException) { }
        }

        /// <summary>
        /// Stricter check for all three product fields: the identifier must be non-null and at most
        /// 50 characters, the description at most 100 and the details at most 200. Any breach is
        /// logged and thrown as FailedValidation.
        /// </summary>
        private void ValidateProduct(string externalIdentifier, string description, string details)
        {
            if (externalIdentifier == null)
            {
                Logger.Instance.appendError("ValidateProduct(): External product id is null");
                throw new FailedValidation("External product id is null");
            }
            if (externalIdentifier.Length > ProductIIDSize)
            {
                Logger.Instance.appendError("ValidateProduct(): Internal Identifier is too large = " + externalIdentifier);
                throw new FailedValidation("Internal Identifier is too large");
            }
            if (description.Length > ProductDescriptionSize)
            {
                Logger.Instance.appendError("ValidateProduct(): description is too large = " + description);
                throw new FailedValidation("Description is too large");
            }
            if (details.Length > ProductDetailsSize)
            {
                Logger.Instance.appendError("ValidateProduct(): details are too large = " + details);
                throw new FailedValidation("Details are too large");
            }
        }

        /// <summary>
        /// Checks a serial number in a fixed order: null, then length up to DisplayIIDSize (50),
        /// then the version-2 or version-3 pattern, then the license for that RF version. The first
        /// three raise FailedValidation and the license check raises FailedLicenseKeyCheck. Callers
        /// map these to FailedArgumentValidation and FailedInvalidLicense, so catching the two
        /// types separately keeps the two results apart.
        /// </summary>
        private void ValidateEpop(string serialNumber)
        {
            if (serialNumber == null)
            {
                Logger.Instance.appendError("ValidateEpop(): Serial Number is null");
                throw new FailedValidation("Serial Number is null");
            }
            if (serialNumber.Length > DisplayIIDSize)
            {
                Logger.Instance.appendError("ValidateEpop(): Serial Number is too large = " + serialNumber);
                throw new FailedValidation("Serial Number is too large");
            }
            if ((!IsV2(serialNumber)   &&   (!IsV3(serialNumber))))
            {
                Logger.Instance.appendError("ValidateEpop(): Unsupported epop type -> " + serialNumber);
                throw new FailedValidation("Unsupported epop type -> " + serialNumber);
            }

            // The pattern check above has passed, so any serial that is not version 3 here is
            // version 2. "AB12345678B" is checked against the version-3 license, and "EL12345678"
            // against the version-2 one.
            int rfVersion = IsV3(serialNumber) ?  3 : 2;
            if (!License.ValidateLicenseKey(rfVersion))
            {
                Logger.Instance.appendError("ValidateEpop(): Invalid license for rfVersion " + rfVersion.ToString());
                throw new FailedLicenseKeyCheck("Invalid license for rfVersion " + rfVersion.ToString());
            }
        }

             
        /// <summary>
        /// Define, Add or overwrite a product.
        /// </summary>
        /// <remarks>
        /// This function adds a new product or over-writes an existing the product details in the system if a product with the same identifier
        /// already exists.
        /// </remarks>
        /// <param name="external_product_id">The unique identifier of the Product.</param>
        /// <param name="description">A short description of the Product.</param>
        /// <param name="details">More information concerning the product.</param>
        /// <returns>The result of the method.</returns>
        public ProductRes AddProduct(string external_product_id,
                                          string description,
                                          string details)
        {
            // Stays FailedUndefined only if something throws outside the inner catches. The flow
            // is: replace null text with "", check the identifier, then either insert a new row or
            // hand an existing identifier to ModifyProduct. The empty outer catch swallows
            // anything the inner handlers themselves throw, so the method always returns a code.
            ProductRes res = ProductRes.FailedUndefined;
            try
            {
                DbCommand dbc = null;
                Database database = null;
                try
                {

                    // Null description and details become empty strings before logging and
                    // binding, so both parameters always carry a string and ModifyProduct also
                    // receives non-null text.
                    if (description == null)
                    {
                        description = "";
                    }

                    if (details == null)
                    {
                        details = "";
                    }

                    Logger.Instance.appendInfo("AddProduct(): external_product_id = " + external_product_id + " , description = " + description + " , details = " + details);

                    // Only the identifier's length and white space are checked here. The
                    // description and details go to the database with the parameter sizes 100 and
                    // 200.
                    ValidateProduct(external_product_id);

                    // ProductExists uses its own connection and returns false if its query fails.
                    // In that case the insert is attempted, and its exception is the one reported
                    // as FailedDatabaseAccess.
                    if (!ProductExists(external_product_id))
                    {
                        // The connection opens only in the insert branch. When ModifyProduct
                        // handles an existing product, database stays null here and the finally
                        // block has nothing to close.
                        database = new Database();
                        database.InitialiseDbConnection(ref dbc);
                        dbc.CommandText = "INSERT INTO product_tbl" +
                                          " (externalIdentifier, description, details)" +
                                          " VALUES (@p_externalIdentifier, @p_description, @p_details)";

                        dbc.Parameters.Add(database.AddParameter(dbc, "@p_externalIdentifier", DbType.String, ProductIIDSize, external_product_id));
                        dbc.Parameters.Add(database.AddParameter(dbc, "@p_description", DbType.String, ProductDescriptionSize, description));
                        dbc.Parameters.Add(database.AddParameter(dbc, "@p_details", DbType.String, ProductDetailsSize, details));
                        // ExecuteNonQuery returns the number of rows inserted, which is 1 for a
                        // new product. Zero rows is reported as FailedProductNotValid.
                        int val = dbc.ExecuteNonQuery();

                        if (val > 0)
                        {
                            res = ProductRes.Success;
                        }
                        else
                        {
                            res = ProductRes.FailedProductNotValid;
                            Logger.Instance.appendError("AddProduct(): ret = " + res);
                        }

                    }
                    else
                    {
                        //
                        // Product exists, make sure that the description and details are updated.
                        //

                        res = ModifyProduct(external_product_id, description, details);
                        // ModifyProduct catches its own exceptions, so its code is passed back
                        // unchanged and none of the catch blocks below handle that path.
                        Logger.Instance.appendInfo("AddProduct(): ret = " + res);
                    }


                }
                catch (FailedValidation)
                {
                    // Reached only when the identifier is too long or has surrounding white space;
                    // no row is inserted or updated in that case.
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("AddProduct(): ret = " + res);
                }
                catch (Exception e)
                {
                    // Every other exception becomes FailedDatabaseAccess, including errors from
                    // the Database layer or the logger. The message goes into the static
                    // _last_sql_error, which every instance shares and which last_sql_error later
                    // returns.
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("AddProduct(): ret = " + res + " ,  _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (database != null)
                    {
                        database.Close();
                    }
                }
            }
            catch 
            { 
            }
            return res;
        }

        private ProductRes ModifyProduct(string external_product_id,
                                                 string description,
                                                 string details)
        {
            // Overwrites description and details for an existing identifier. AddProduct calls it
            // after ProductExists has found the row. The identifier only selects the row; it is
            // never changed.
            ProductRes res = ProductRes.FailedUndefined;
            try
            {
                DbCommand dbc = null;
                Database database = null;
                try
                {

                    Logger.Instance.appendInfo("ModifyProduct(): external_product_id = " + external_product_id + " , description = " + description + " , details = " + details);

                    database = new Database();
                    database.InitialiseDbConnection(ref dbc);
                    dbc.CommandText = "UPDATE product_tbl SET" +
                                      " description=@p_description, details=@p_details" +
                                      " WHERE externalIdentifier=@p_externalIdentifier";

                    dbc.Parameters.Add(database.AddParameter(dbc, "@p_externalIdentifier", DbType.String, ProductIIDSize, external_product_id));
                    dbc.Parameters.Add(database.AddParameter(dbc, "@p_description", DbType.String, ProductDescriptionSize, description));
                    dbc.Parameters.Add(database.AddParameter(dbc, "@p_details", DbType.String, ProductDetailsSize, details));

                    int val = dbc.ExecuteNonQuery();

                    if (val > 1)
                    {
                        res = ProductRes.SuccessProductModified;
                    }
                    else
                    {
                        res = ProductRes.SuccessProductAlreadyExists;
                        Logger.Instance.appendInfo("ModifyProduct(): ret = " + res);
                    }
                }
                catch (Exception e)
                {
                    // Any failure is reported as FailedDatabaseAccess and the message is kept in
                    // the shared last-error string. AddProduct returns that code as is.
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("ModifyProduct(): ret = " + res + " ,  _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (database != null)
                    {
                        database.Close();
                    }
                }
            }
            catch { }
            return res;
        }

        /// <summary>
        /// Delete a  product.
        /// </summary>
        /// <remarks>
        /// This function deletes a product from the system. Any Epops assigned to this product will become
        /// unassigned.
        /// </remarks>
        /// <param name="external_product_id">The unique identifier of the Product.</param>
        /// <returns>The result of the method.</returns>
        public ProductRes DeleteProduct(string external_product_id)
        {
            // Steps: check the identifier, confirm with ProductExists that it is stored, then
            // delete the product_tbl row. An unknown identifier returns FailedProductDoesNotExist
            // without running the delete.
            ProductRes res = ProductRes.FailedUndefined;
            try
            {
                Database database = null;
                try
                {
                    Logger.Instance.appendInfo("DeleteProduct(): external_product_id = " + external_product_id);

                    ValidateProduct(external_product_id);

                    DbCommand dbc = null;
                    if (ProductExists(external_product_id))
                    {
                        database = new Database();
                        database.InitialiseDbConnection(ref dbc);
                        dbc.CommandText = "DELETE FROM product_tbl WHERE externalIdentifier = @p_externalIdentifier";

                        dbc.Parameters.Add(database.AddParameter(dbc, "@p_externalIdentifier", DbType.String, ProductIIDSize, external_product_id));
                        // The existence check and the delete use separate connections. A row
                        // removed by someone else in between gives 0 here, which is reported as
                        // FailedProductNotValid.
                        int val = dbc.ExecuteNonQuery();

                        if (val > 0)
                        {
                            res = ProductRes.Success;
                        }
                        else
                        {
                            res = ProductRes.FailedProductNotValid;
                            Logger.Instance.appendError("DeleteProduct(): ret = " + res);

                        }
                    }
                    else
                    {
                        res = ProductRes.FailedProductDoesNotExist;
                        Logger.Instance.appendError("DeleteProduct(): ret = " + res);
                    }

                }
                catch (FailedValidation)
                {
                    // Raised by the one-argument ValidateProduct before any connection opens, so
                    // database is still null and the finally block closes nothing.
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("DeleteProduct(): ret = " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("DeleteProduct(): ret = " + res + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (database != null)
                    {
                        database.Close();
                    }
                }




            }
            catch
            {

            }

            return res;
        }

        /// <summary>
        /// Get the list of defined products.
        /// </summary>
        /// <remarks>
        /// This function retrieves a list of all the products that are known to the system.
        /// </remarks>
        /// <param name="product_list">The list of products</param>
        /// <param name="only_with_epops">True if only products that have at least one epops assigned to them should be returned</param>
        /// <returns>The result of the method.</returns>
        public ProductRes GetAllProducts(ref List<ProductDetails> product_list, bool only_with_epops)
        {
            // Appends to the caller's list without clearing it, so repeated calls add duplicates.
            // A null list throws NullReferenceException at Add, which is reported as
            // FailedInvalidArguments. If reading fails partway, the rows already added stay in the
            // list.
            ProductRes res = ProductRes.FailedUndefined;
            try
            {
                DbCommand dbc = null;
                DbDataReader reader = null;
                Database database = null;

                try
                {
                    Logger.Instance.appendInfo("GetAllProducts(): product_list = " + product_list + " , only_with_epops = " + only_with_epops);

                    database = new Database();
                    database.InitialiseDbConnection(ref dbc);
                    // With the filter, a product is listed only if its product_id appears at least
                    // once in assigned_display_tbl. A product assigned to several displays still
                    // appears only once because the IN subquery is used rather than a join.
                    if (only_with_epops)
                    {
                        dbc.CommandText = "SELECT externalIdentifier, details, description" +
                                               " FROM product_tbl WHERE " +
                                               "product_id IN (SELECT product_id from assigned_display_tbl)";
                    }
                    else
                    {
                        dbc.CommandText = "SELECT externalIdentifier, details, description" +
                                               " FROM product_tbl";
                    }

                    reader = dbc.ExecuteReader();
                    while (reader.Read())
                    {
                        ProductDetails details = new ProductDetails();
                        // ToString turns a NULL column into an empty string, so every
                        // ProductDetails field holds a non-null value.
                        details.external_product_id = reader["externalIdentifier"].ToString();
                        details.description = reader["description"].ToString();
                        details.details = reader["details"].ToString();
                        product_list.Add(details);
                    }
                    res = ProductRes.Success;
                }
                catch (FailedValidation)
                {
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("GetAllProducts(): ret = " + res);
                }
                catch (NullReferenceException)
                {
                    res = ProductRes.FailedInvalidArguments;
                    Logger.Instance.appendError("GetAllProducts(): ret = " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("GetAllProducts(): ret = " + res + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    // The reader is closed before the connection it reads from.
                    if (reader != null)
                    {
                        reader.Close();
                    }
                    if (database != null)
                    {
                        database.Close();
                    }

                }
            }
            catch
            {
            }
            return res;
        }

        /// <summary>
        /// Define, Add an Epop.
        /// </summary>
        /// <remarks>
        /// This function adds an Epop to the API system.
        /// </remarks>
        /// <param name="epop_serial_number">The unique Serial number of the Epop.</param>
        /// <returns>The result of the method.</returns>
        public ProductRes AddEpop(string epop_serial_number)
        {
            // The order matters: database lock, then Epop limit, then serial validation and
            // license, then the existence check, then the insert. Because of this order, a
            // malformed serial on a full system reports FailedMaxEpopLimitReached, not
            // FailedArgumentValidation.
            ProductRes res = ProductRes.FailedUndefined;

            try
            {
                Database database = null;
                try
                {
                    Logger.Instance.appendInfo("AddEpop(): epop_serial_number = " + epop_serial_number);

                    // Both early returns happen inside the try block, so the finally block still
                    // runs, but database is null at that point and nothing needs closing.
                    if (buapi.systemInterface.DatabaseIsLocked())
                    {
                        return ProductRes.FailedDatabaseIsLocked;
                    }
                    // MIS-153 Check Limits
                    if (EpopLimitReached())
                    {
                        return ProductRes.FailedMaxEpopLimitReached;
                    }
                    // EpopLimitReached counts every row in display_tbl. Once the count reaches the
                    // license maximum, even re-adding an existing serial fails with the limit code
                    // instead of FailedEpopAlreadyExists.
                    ValidateEpop(epop_serial_number);



                    DbCommand dbc = null;
                    if (!EpopExists(epop_serial_number))
                    {
                        database = new Database();
                        database.InitialiseDbConnection(ref dbc);

                        dbc.CommandText = "INSERT INTO display_tbl" +
                                               " (serialNumber, rfVersion, antenna_id)" +
                                               " VALUES (@p_serialNumber, @p_rfVersion, @p_antenna_id)";

                        dbc.Parameters.Add(database.AddParameter(dbc, "@p_serialNumber", DbType.String, DisplayIIDSize, epop_serial_number));
                        // RF version and starting antenna come from the serial's pattern.
                        // "AB12345678B" is stored with rfVersion 3 and antenna_id 1
                        // (DefaultV3AntennaIndex); "EL12345678" with rfVersion 2 and antenna_id 2
                        // (DefaultV2AntennaIndex). GetEpopsLastSuccessfulServer later treats
                        // antenna ids up to 2 as having no last server.
                        if (IsV3(epop_serial_number))
                        {
                            dbc.Parameters.Add(database.AddParameter(dbc, "@p_rfVersion", DbType.Int32, 3));
                            dbc.Parameters.Add(database.AddParameter(dbc, "@p_antenna_id", DbType.Int32, DefaultV3AntennaIndex));
                        }
                        else
                        {
                            dbc.Parameters.Add(database.AddParameter(dbc, "@p_rfVersion", DbType.Int32, 2));
                            dbc.Parameters.Add(database.AddParameter(dbc, "@p_antenna_id", DbType.Int32, DefaultV2AntennaIndex));
                        }

                        // Returns the number of inserted rows, which is 1 on success. Zero is
                        // reported as FailedEpopNotValid.
                        int val = dbc.ExecuteNonQuery();

                        if (val > 0)
                        {
                            res = ProductRes.Success;
                        }
                        else
                        {
                            // nothing added.
                            res = ProductRes.FailedEpopNotValid;
                            Logger.Instance.appendError("AddEpop(): ret = " + res);
                        }

                    }
                    else
                    {
                        // An existing serial leaves the table unchanged. This check runs after
                        // validation, so the license for the serial's RF version must still be
                        // valid.
                        res = ProductRes.FailedEpopAlreadyExists;
                        Logger.Instance.appendError("AddEpop(): ret = " + res);
                    }
                }
                catch (FailedValidation)
                {
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("AddEpop(): ret = " + res);

                }
                catch (FailedLicenseKeyCheck)
                {
                    // ValidateEpop's license check failed for the serial's RF version; no
                    // connection has been opened.
                    res = ProductRes.FailedInvalidLicense;
                    Logger.Instance.appendError("AddEpop(): ret " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;
                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("AddEpop(): ret = " + res + " , _last_sql_error = " + _last_sql_error);

                }
                finally
                {
                    if (database != null)
                    {
                        database.Close();
                    }
                }
            }
            catch
            {

            }
            return res;
        }

        /// <summary>
        /// Delete an Epop.
        /// </summary>
        /// <remarks>
        /// This function deletes an Epop from the bounce system.
        /// </remarks>
        /// <param name="epop_serial_number">The unique Serial number of the Epop.</param>
        /// <returns>The result of the method.</returns>
        public ProductRes DeleteEpop(string epop_serial_number)
        {
            // Validation includes the license check, so removing a version-3 display needs a valid
            // version-3 license. The display must exist; otherwise FailedEpopDoesNotExist is
            // returned before any delete.
            ProductRes res = ProductRes.FailedUndefined;
            try
            {
                Database database = null;
                try
                {
                    Logger.Instance.appendInfo("DeleteEpop(): epop_serial_number = " + epop_serial_number);

                    ValidateEpop(epop_serial_number);

                    DbCommand dbc = null;
                    if (EpopExists(epop_serial_number))
                    {
                        database = new Database();
                        database.InitialiseDbConnection(ref dbc);
                        // T-SQL accepts DELETE without the FROM keyword, so this removes the
                        // display_tbl row whose serialNumber matches.
                        dbc.CommandText = "DELETE display_tbl WHERE serialNumber = @p_serialNumber";

                        dbc.Parameters.Add(database.AddParameter(dbc, "p_serialNumber", DbType.String, DisplayIIDSize, epop_serial_number));
                        int val = dbc.ExecuteNonQuery();

                        if (val > 0)
                        {
                            res = ProductRes.Success;
                        }
                        else
                        {
                            // Zero rows after a successful existence check means the row was gone
                            // by the time this connection ran.
                            res = ProductRes.FailedEpopNotValid;
                            Logger.Instance.appendError("DeleteEpop(): ret = " + res);
                        }
                    }
                    else
                    {
                        res = ProductRes.FailedEpopDoesNotExist;
                        Logger.Instance.appendError("DeleteEpop(): ret = " + res);
                    }

                }
                catch (FailedValidation)
                {
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("DeleteEpop(): ret = " + res);
                }
                catch (FailedLicenseKeyCheck)
                {
                    res = ProductRes.FailedInvalidLicense;
                    Logger.Instance.appendError("DeleteEpop(): ret " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("DeleteEpop(): ret = " + res + " , _last_sql_error = " + _last_sql_error);

                }
                finally
                {
                    if (database != null)
                    {
                        database.Close();
                    }

                }

            }
            catch
            {

            }
            return res;
        }

        /// <summary>
        /// Assigns an Epop to a Product
        /// </summary>
        /// <remarks>
        /// This function assigns a given Epop to a given Product. If the product does not exist and automatic
        /// product creation is on, the product is created first.
        /// </remarks>
        /// <param name="epop_serial_number">The unique Serial number of the Epop.</param>
        /// <param name="external_product_id">The unique identifier of the Product to assign the Epop to.</param>
        /// <returns>The result of the method.</returns>
        public ProductRes AssignEpop(string epop_serial_number,
                                     string external_product_id)
        {
            // Convenience overload that supplies a throwaway handle; the other overload always
            // sets that handle to -1.
            int update_handle = -1;
            return AssignEpop(epop_serial_number, external_product_id, ref update_handle);
        }

        /// <summary>
        /// Assigns an Epop to a Product
        /// </summary>
        /// <remarks>
        /// This function assigns a given Epop to a given Product. If the product does not exist and automatic
        /// product creation is on, the product is created first.
        /// </remarks>
        /// <param name="epop_serial_number">The unique Serial number of the Epop.</param>
        /// <param name="external_product_id">The unique identifier of the Product to assign the Epop to.</param> 
        /// <param name="update_handle">Always set to -1.</param>
        /// <returns>The result of the method.</returns>
        public ProductRes AssignEpop(string epop_serial_number,
                                     string external_product_id,
                                     ref int update_handle)
        {
            // The handle is set to -1 before anything else, so callers get -1 even after early
            // returns or caught exceptions.
            ProductRes res = ProductRes.FailedUndefined;
            update_handle = -1;
            try
            {
                DbCommand dbc = null;
                Database database = null;
                try
                {
                    Logger.Instance.appendInfo("AssignEpop(): epop_serial_number = " + epop_serial_number + " , external_product_id = " + external_product_id);

                    // Both checks run before the limit test. An invalid serial or product
                    // identifier therefore reports FailedArgumentValidation (or
                    // FailedInvalidLicense) even on a full system.
                    ValidateEpop(epop_serial_number);
                    ValidateProduct(external_product_id);
                    // MIS-153 Check Limits
                    if ((EpopLimitReached()) && (EpopExists(epop_serial_number) == false))
                    {
                        // The limit blocks only serials not yet stored, because assigning a known
                        // display adds no display_tbl row. EpopLimitReached runs first (the &&
                        // short-circuits only after it), so its alert is raised even when the
                        // serial already exists.
                        return ProductRes.FailedMaxEpopLimitReached;
                    }

                    // If the product does not exist and automatic creation is on, create it and continue
                    if ((ProductExists(external_product_id) == false)
                        && (buapi.updateInterface.autoProductCreationMode == true))
                    {
                        // The product is created only when it is missing and auto-creation is
                        // switched on, and it gets empty description and details. With the mode
                        // off, a missing product is passed on to the stored procedure, and its
                        // @res value decides the outcome.
                        ProductRes tmpres = AddProduct(external_product_id,
                                                        "",
                                                        "");
                        // Only Success lets the assignment go on. This path is taken only for a
                        // product that did not exist, so AddProduct's insert branch produces the
                        // code; a validation or database failure there is returned as is.
                        if (tmpres != ProductRes.Success)
                        {
                            // Auto create failed,so exit
                            res = tmpres;
                            Logger.Instance.appendError("AssignEpop(): Failed to auto create the product, ret = " + res);
                            return res;
                        }
                    }

                    database = new Database();
                    database.InitialiseDbConnection(ref dbc);


                    // DisplayAssign does the assignment in the database. It receives the serial,
                    // the product identifier, the RF version and the default antenna, all derived
                    // here, and reports its outcome through the @res return parameter.
                    dbc.CommandType = CommandType.StoredProcedure;
                    dbc.CommandText = "DisplayAssign";
                    dbc.Parameters.Add(database.AddParameter(dbc, "@epop_serialNumber", DbType.String, DisplayIIDSize, epop_serial_number));
                    dbc.Parameters.Add(database.AddParameter(dbc, "@product_externalIdentifier", DbType.String, ProductIIDSize, external_product_id));

                    // V3 NG Changes, pass the rfVersion through so the sp doesn't have to lookup the
                    // serialNumber.
                    if (IsV3(epop_serial_number))
                    {
                        dbc.Parameters.Add(database.AddParameter(dbc, "@epop_rfVersion", DbType.Int32, 3));
                        dbc.Parameters.Add(database.AddParameter(dbc, "@antenna_id", DbType.Int32, DefaultV3AntennaIndex));
                    }
                    else
                    {
                        dbc.Parameters.Add(database.AddParameter(dbc, "@epop_rfVersion", DbType.Int32, 2));
                        dbc.Parameters.Add(database.AddParameter(dbc, "@antenna_id", DbType.Int32, DefaultV2AntennaIndex));
                    }

                    dbc.Parameters.Add(database.AddReturnParameter(dbc, "@res", DbType.Int32));

                    dbc.UpdatedRowSource = UpdateRowSource.OutputParameters;

                    dbc.ExecuteNonQuery();

                    // The return parameter is read after execution and unboxed as int. A DBNull
                    // value would throw InvalidCastException and be reported as
                    // FailedDatabaseAccess.
                    int val = (int)dbc.Parameters["@res"].Value;
                    // Only a procedure result of 1 counts as success. Every other value becomes
                    // FailedProductNotValid, so callers cannot tell the procedure's failure
                    // reasons apart.
                    if (val == 1)
                    {
                        res = ProductRes.Success;
                    }
                    else
                    {
                        res = ProductRes.FailedProductNotValid;
                        Logger.Instance.appendError("AssignEpop(): ret = " + res);
                    }

                }
                catch (FailedValidation)
                {
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("AssignEpop(): ret = " + res);
                }
                catch (FailedLicenseKeyCheck)
                {
                    res = ProductRes.FailedInvalidLicense;
                    Logger.Instance.appendError("AssignEpop(): ret " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("AssignEpop(): ret = " + res + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (database != null)
                    {
                        database.Close();
                    }

                }
            }
            catch { }
            return res;
        }

        /// <summary>
        /// Un-assigns a given Epbp
        /// </summary>
        /// <remarks>
        /// This function un-assigns a given Epop from all product/s that it had been assigned to. 
        /// </remarks>
        /// <param name="epop_id">The unique Serial number of the Epop.</param>
        /// <returns>The result of the method.</returns>
        public ProductRes UnassignEpop(string epop_id)
        {
            // Removes every assignment row for the display, whatever product it points to. The
            // display must exist and pass ValidateEpop, including the license check for its RF
            // version.
            ProductRes res = ProductRes.FailedUndefined;
            try
            {
                Database database = null;
                try
                {
                    Logger.Instance.appendInfo("UnassignEpop(): epop_id = " + epop_id);

                    ValidateEpop(epop_id);

                    DbCommand dbc = null;
                    if (EpopExists(epop_id))
                    {
                        database = new Database();
                        database.InitialiseDbConnection(ref dbc);
                        dbc.CommandText = "DELETE FROM assigned_display_tbl WHERE display_id = " +
                                          "(SELECT display_id FROM display_tbl WHERE serialNumber=@p_serialNumber)";

                        dbc.Parameters.Add(database.AddParameter(dbc, "p_serialNumber", DbType.String, DisplayIIDSize, epop_id));
                        // The count is the number of assignment rows deleted. A display linked to
                        // two products gives 2 and still Success; a display with no links gives 0,
                        // which is SuccessEpopNotAssignedToProduct rather than a failure.
                        int val = dbc.ExecuteNonQuery();

                        if (val > 0)
                        {
                            res = ProductRes.Success;
                        }
                        else
                        {
                            res = ProductRes.SuccessEpopNotAssignedToProduct;
                        }
                        Logger.Instance.appendError("UnassignEpop(): ret = " + res);
                    }

                    else
                    {
                        res = ProductRes.FailedEpopDoesNotExist;
                        Logger.Instance.appendError("UnassignEpop(): ret = " + res);
                    }
                }
                catch (FailedValidation)
                {
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("UnassignEpop(): ret = " + res);
                }
                catch (FailedLicenseKeyCheck)
                {
                    res = ProductRes.FailedInvalidLicense;
                    Logger.Instance.appendError("UnassignEpop(): ret " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;
                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("UnassignEpop(): ret = " + res + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (database != null)
                    {
                        database.Close();
                    }

                }
            }
            catch
            {
            }
            return res;
        }

        /// <summary>
        /// Get a list of all the un-assigned Epops.
        /// </summary>
        /// <remarks>
        /// This function retrieves a list of all the Epops that are known to the Bounce API system but are not assigned
        /// to any product.
        /// </remarks>
        /// <param name="uepop_list">The list of epops</param>
        /// <returns>The result of the method.</returns>
        public ProductRes GetAllUnassignedEpops(ref List<string> uepop_list)
        {
            // Lists serials of displays with no row in assigned_display_tbl, appended to the
            // caller's list without clearing it. No validation runs, so the FailedValidation
            // branch is reached only if the Database layer throws that type.
            ProductRes res = ProductRes.FailedUndefined;
            try
            {
                DbCommand dbc = null;
                DbDataReader reader = null;
                Database database = null;


                try
                {
                    database = new Database();
                    database.InitialiseDbConnection(ref dbc);

                    dbc.CommandText = "SELECT serialNumber FROM display_tbl WHERE display_id NOT IN " +
                                          "(SELECT display_id FROM assigned_display_tbl)";

                    reader = dbc.ExecuteReader();
                    while (reader.Read())
                    {
                        uepop_list.Add(reader["serialNumber"].ToString());
                    }
                    res = ProductRes.Success;
                    Logger.Instance.appendInfo("GetAllUnassignedEpops(): ret = " + res + " , #uepop_list = " + uepop_list);
                }
                catch (FailedValidation)
                {
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("GetAllUnassignedEpops(): ret = " + res);
                }
                catch (NullReferenceException)
                {
                    // A null uepop_list throws NullReferenceException at the first Add and is
                    // reported here; with no unassigned displays the list is never touched and the
                    // call succeeds.
                    res = ProductRes.FailedInvalidArguments;
                    Logger.Instance.appendError("GetAllUnassignedEpops(): ret = " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("GetAllUnassignedEpops(): ret = " + res + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (reader != null)
                    {
                        reader.Close();
                    }

                    if (database != null)
                    {
                        database.Close();
                    }

                }
            }
            catch
            {
            }
            return res;
        }

        /// <summary>
        /// Same unassigned-display filter as the string overload, but each entry also carries the
        /// whole-panel pixel size. A null list is reported as FailedInvalidArguments only when at
        /// least one row is read.
        /// </summary>
        public ProductRes GetAllUnassignedEpops(ref List<EPOPInfo> uepop_list)
        {
            ProductRes res = ProductRes.FailedUndefined;
            try
            {
                DbCommand dbc = null;
                DbDataReader reader = null;
                Database database = null;

                try
                {
                    database = new Database();
                    database.InitialiseDbConnection(ref dbc);

                    dbc.CommandText = "SELECT serialNumber, pixelWidth, pixelHeight, screenCol, screenRow FROM display_tbl WHERE display_id NOT IN " +
                                          "(SELECT display_id FROM assigned_display_tbl)";

                    reader = dbc.ExecuteReader();
                    while (reader.Read())
                    {
                        EPOPInfo info = new EPOPInfo();
                        info.serial_number = reader["serialNumber"].ToString();
                        // The columns are unboxed with (int), so they must be stored as 32-bit
                        // integers. A NULL in any of them throws InvalidCastException, and the
                        // call ends as FailedDatabaseAccess with earlier rows already in the list.
                        // For example, pixelHeight 100 and screenRow 3 give an image_height of
                        // 300.
                        info.image_width = ((int)reader["pixelWidth"]) * ((int)reader["screenCol"]);
                        info.image_height = ((int)reader["pixelHeight"]) * ((int)reader["screenRow"]);

                        uepop_list.Add(info);
                    }
                    res = ProductRes.Success;
                    Logger.Instance.appendInfo("GetAllUnassignedEpops(): ret = " + res + " , #uepop_list = " + uepop_list.Count);
                }
                catch (FailedValidation)
                {
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("GetAllUnassignedEpops(): ret = " + res);
                }
                catch (NullReferenceException)
                {
                    res = ProductRes.FailedInvalidArguments;
                    Logger.Instance.appendError("GetAllUnassignedEpops(): ret = " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("GetAllUnassignedEpops(): ret = " + res + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (reader != null)
                    {
                        database.Close();
                    }

                    if (database != null)
                    {
                        database.Close();
                    }

                }
            }
            catch
            {
            }
            return res;
        }

        /// <summary>
        /// Get a list of all the Epops assigned to a product.
        /// </summary>
        /// <remarks>
        /// This function retrieves a list of all the Epops that are assigned to a product.
        /// </remarks>
        /// <param name="external_product_id">The unique identifier of the Product</param>
        /// <param name="epop_list">The list of epops assigned to this product.</param>
        /// <returns>The result of the method.</returns>
        public ProductRes GetAllEpopsAssignedToProduct(string external_product_id, ref List<string> epop_list)
        {
            // ProductExists is asked first so that an unknown identifier gives
            // FailedProductDoesNotExist instead of an empty list. The query then goes from the
            // identifier to product_id, from product_id to assigned display_ids, and from those to
            // serial numbers.
            ProductRes res = ProductRes.FailedUndefined;
            try
            {
                DbCommand dbc = null;
                DbDataReader reader = null;
                Database database = null;

                try
                {
                    Logger.Instance.appendInfo("GetAllEpopsAssignedToProduct(): external_product_id = " + external_product_id + " , epop_list = " + epop_list);

                    if (ProductExists(external_product_id))
                    {
                        database = new Database();
                        database.InitialiseDbConnection(ref dbc);
                        dbc.CommandText = "SELECT serialNumber FROM display_tbl WHERE display_id IN " +
                                              "(SELECT display_id FROM assigned_display_tbl WHERE " +
                                              "product_id = (SELECT product_id FROM product_tbl WHERE externalIdentifier=@p_externalIdentifier))";

                        dbc.Parameters.Add(database.AddParameter(dbc, "@p_externalIdentifier", DbType.String, ProductIIDSize, external_product_id));

                        reader = dbc.ExecuteReader();
                        while (reader.Read())
                        {
                            epop_list.Add(reader["serialNumber"].ToString());
                        }
                        // Success is also returned when the product has no displays; the list is
                        // then left as it was.
                        res = ProductRes.Success;
                    }
                    else
                    {
                        res = ProductRes.FailedProductDoesNotExist;
                        Logger.Instance.appendError("GetAllEpopsAssignedToProduct(): ret = " + res);
                    }
                }
                catch (FailedValidation)
                {
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("GetAllEpopsAssignedToProduct(): ret = " + res);
                }
                catch (NullReferenceException)
                {
                    res = ProductRes.FailedInvalidArguments;
                    Logger.Instance.appendError("GetAllEpopsAssignedToProduct(): ret = " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("GetAllEpopsAssignedToProduct(): ret = " + res + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (reader != null)
                    {
                        reader.Close();
                    }

                    if (database != null)
                    {
                        database.Close();
                    }

                }
            }
            catch
            {
            }
            return res;
        }

        /// <summary>
        /// Get a list of all the Epops assigned to a product.
        /// </summary>
        /// <remarks>
        /// This function retrieves a list of all the Epops that are assigned to a product.
        /// </remarks>
        /// <param name="external_product_id">The unique identifier of the Product</param>
        /// <param name="epop_list">The list of epops assigned to this product.</param>
        /// <returns>The result of the method.</returns>
        public ProductRes GetAllEpopsAssignedToProduct(string external_product_id, ref List<EPOPInfo> epop_list)
        {
            // Same product-to-display lookup as the string overload, with whole-panel width and
            // height computed per display as pixels per screen times screens per row or column.
            ProductRes res = ProductRes.FailedUndefined;
            try
            {
                DbCommand dbc = null;
                DbDataReader reader = null;
                Database database = null;

                try
                {
                    Logger.Instance.appendInfo("GetAllEpopsAssignedToProduct(): external_product_id = " + external_product_id + " , epop_list = " + epop_list);

                    if (ProductExists(external_product_id))
                    {
                        database = new Database();
                        database.InitialiseDbConnection(ref dbc);
                        dbc.CommandText = "SELECT serialNumber, pixelWidth, pixelHeight, screenCol, screenRow FROM display_tbl WHERE display_id IN " +
                                              "(SELECT display_id FROM assigned_display_tbl WHERE " +
                                              "product_id = (SELECT product_id FROM product_tbl WHERE externalIdentifier=@p_externalIdentifier))";

                        dbc.Parameters.Add(database.AddParameter(dbc, "@p_externalIdentifier", DbType.String, ProductIIDSize, external_product_id));

                        reader = dbc.ExecuteReader();
                        while (reader.Read())
                        {
                            EPOPInfo info = new EPOPInfo();
                            info.serial_number = reader["serialNumber"].ToString();
                            info.image_width = ((int)reader["pixelWidth"] * (int)reader["screenCol"]);
                            info.image_height = ((int)reader["pixelHeight"] * (int)reader["screenRow"]);

                            epop_list.Add(info);
                        }
                        res = ProductRes.Success;
                        // The reader is closed here, inside the try, and the finally block below
                        // closes only the connection.
                        reader.Close();
                    }
                    else
                    {
                        res = ProductRes.FailedProductDoesNotExist;
                        Logger.Instance.appendError("GetAllEpopsAssignedToProduct(): ret = " + res);
                    }
                }
                catch (FailedValidation)
                {
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("GetAllEpopsAssignedToProduct(): ret = " + res);
                }
                catch (NullReferenceException)
                {
                    res = ProductRes.FailedInvalidArguments;
                    Logger.Instance.appendError("GetAllEpopsAssignedToProduct(): ret = " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("GetAllEpopsAssignedToProduct(): ret = " + res + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (database != null)
                    {
                        database.Close();
                    }
                }
            }
            catch
            {
            }
            return res;
        }

        /// <summary>
        /// Get the product used by an Epop.
        /// </summary>
        /// <remarks>
        /// This function retrieves the product that an Epop is using.
        /// </remarks>
        /// <param name="epop_serial_number">The unique serial number of the Epop</param>
        /// <param name="external_product_id">The identifier of the Product used; left unchanged if the epop does not use any product.</param>
        /// <returns>The result of the method.</returns>
        public ProductRes GetEpopsProduct(string epop_serial_number, ref string external_product_id)
        {
            // Starts as FailedEpopNotValid. The serial must pass ValidateEpop, including the
            // license check, and EpopExists before the join runs.
            ProductRes res = ProductRes.FailedEpopNotValid;
            try
            {
                DbCommand dbc = null;
                DbDataReader reader = null;
                Database database = null;

                try
                {
                    Logger.Instance.appendInfo("GetEpopsProduct(): epop_serial_number = " + epop_serial_number);

                    ValidateEpop(epop_serial_number);
                    bool epop_exists = EpopExists(epop_serial_number);
                    if (epop_exists)
                    {
                        database = new Database();
                        database.InitialiseDbConnection(ref dbc);
                        // Although written as LEFT JOINs, the WHERE on display_tbl.serialNumber
                        // keeps only rows where a display matched, so a display with no assignment
                        // yields no row. If the display is assigned to several products, only the
                        // first row read is used, and there is no ORDER BY.
                        dbc.CommandText = "SELECT externalIdentifier FROM product_tbl LEFT JOIN assigned_display_tbl ON product_tbl.product_id=assigned_display_tbl.product_id " +
                                          "LEFT JOIN display_tbl ON display_tbl.display_id=assigned_display_tbl.display_id " +
                                          "WHERE display_tbl.serialNumber = @p_serialNumber";

                        dbc.Parameters.Add(database.AddParameter(dbc, "@p_serialNumber", DbType.String, DisplayIIDSize, epop_serial_number));

                        reader = dbc.ExecuteReader();

                        if (reader.Read())
                        {
                            // Written only when a row is read. On SuccessEpopNotAssignedToProduct,
                            // or on any failure, the caller's string keeps its previous value.
                            external_product_id= reader["externalIdentifier"].ToString();
                            res = ProductRes.Success;
                        }
                        else
                        {
                            res = ProductRes.SuccessEpopNotAssignedToProduct;
                        }

                        reader.Close();
                    }
                    else
                    {
                        res = ProductRes.FailedEpopDoesNotExist;
                        Logger.Instance.appendError("GetEpopsProducts(): ret = " + res);
                    }

                }
                catch (FailedValidation)
                {
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("GetEpopsProducts(): ret = " + res);
                }
                catch (FailedLicenseKeyCheck)
                {
                    res = ProductRes.FailedInvalidLicense;
                    Logger.Instance.appendError("GetEpopsProducts(): ret " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("GetEpopsProducts(): ret = " + res + " , _last_sql_error = " + _last_sql_error);


                }
                finally
                {
                    if (database != null)
                    {
                        database.Close();
                    }

                }
            }
            catch
            {
            }
            return res;
        }

        /// <summary>
        /// Reports the serial number of the antenna row linked to a display as its last successful
        /// server. The display must pass ValidateEpop and EpopExists first.
        /// </summary>
        public ProductRes GetEpopsLastSuccessfulServer(string epop_id, ref string communicator_serial_number)
        {
            ProductRes res = ProductRes.FailedEpopNotValid;
            try
            {
                DbCommand dbc = null;
                DbDataReader reader = null;
                Database database = null;

                try
                {
                    Logger.Instance.appendInfo("GetEpopsLastServer(): epop_id = " + epop_id);

                    ValidateEpop(epop_id);
                    bool epop_exists = EpopExists(epop_id);
                    if (epop_exists)
                    {
                        database = new Database();
                        database.InitialiseDbConnection(ref dbc);
                        // Only antenna_tbl.serialNumber is selected, so the "serialNumber" column
                        // read below is the antenna's, not the display's.
                        dbc.CommandText = "SELECT antenna_tbl.serialNumber, antenna_tbl.antenna_id FROM display_tbl LEFT JOIN antenna_tbl ON antenna_tbl.antenna_id=display_tbl.antenna_id " +
                                          "WHERE display_tbl.serialNumber = @p_serialNumber";


                        dbc.Parameters.Add(database.AddParameter(dbc, "@p_serialNumber", DbType.String, DisplayIIDSize, epop_id));

                        reader = dbc.ExecuteReader();

                        // If the row vanished between EpopExists and this query, nothing is read
                        // and res stays FailedEpopNotValid. A NULL antenna_id from the LEFT JOIN
                        // would fail the int unboxing and be reported as FailedDatabaseAccess.
                        if (reader.Read())
                        {
                            communicator_serial_number = reader["serialNumber"].ToString();
                            int antennaId = (int) reader["antenna_id"];
                            // Ids 1 and 2 are the version-3 and version-2 default antennas that
                            // AddEpop and AssignEpop store, so a display still on its default
                            // reports FailedEpopHasNoLastServer and the out string is emptied. For
                            // example, antenna_id 2 gives that failure, while antenna_id 5 gives
                            // Success and the antenna's serial.
                            if (antennaId > 2)
                            {
                                res = ProductRes.Success;
                            }
                            else
                            {
                                res = ProductRes.FailedEpopHasNoLastServer;
                                communicator_serial_number = "";
                            }
                        }
                    }
                    else
                    {
                        res = ProductRes.FailedEpopDoesNotExist;
                        Logger.Instance.appendError("GetEpopsLastServer(): ret = " + res);

                    }

                }
                catch (FailedValidation)
                {
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("GetEpopsLastServer(): ret = " + res);
                }
                catch (FailedLicenseKeyCheck)
                {
                    res = ProductRes.FailedInvalidLicense;
                    Logger.Instance.appendError("GetEpopsLastServer(): ret " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("GetEpopsLastServer(): ret = " + res + " , _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (reader != null)
                    {
                        reader.Close();
                    }

                    if (database != null)
                    {
                        database.Close();
                    }

                }
            }
            catch
            {
            }
            return res;
        }

        /// <summary>
        /// Returns the last sql error details.
        /// </summary>
        /// <remarks>
        /// <para><b>This function is not thread safe.</b></para>
        /// <para>In some cases the functions may return SQL related error details. This function will retrieve these details and so aid in debugging of the client application.</para>
        /// </remarks>
        /// <returns>The last SQL related error message.</returns>
        public static string last_sql_error
        {
            // Returns the message from the most recent caught exception in any instance; every
            // catch in this class writes the same static field, and nothing clears it on success.
            // A value read here may therefore come from an earlier call or from another thread's
            // call. Each read is also logged as a warning.
            get
            {
                try
                {
                    Logger.Instance.appendWarn("last_sel_error = " + _last_sql_error);
                }
                catch
                { }
                return _last_sql_error;
            }

        }

        /// <summary>
        /// Returns the configuration state of an Epop.
        /// </summary>
        public ProductRes GetEpopStatus(string epop_id,
                                        ref EpopConfigurationState cstate)
        {
            // Delegates unchanged. cstate is set to Unknown first and is replaced only when the
            // stored state or the audit history supplies a value.
            return GetEpopConfiguredState(epop_id, ref cstate);
        }

        /// <summary>
        /// Returns more complete details about the display than the original GetEpopStatus call.
        /// </summary>
        /// <param name="epop_id">The epops serial number</param>
        /// <param name="status">The status of the epop</param>
        /// <returns>The result of the method.</returns>
        public ProductRes GetEpopStatus(string epop_id, ref EPOPStatus status)
        {
            // Runs three stages, each only if the one before returned Success: configuration
            // state, fully-configured info, then a firmware and roaming query. The caller's status
            // is assigned only when all three succeed, so on any failure it keeps its earlier
            // contents.
            ProductRes res = ProductRes.FailedUndefined;
            EpopConfigurationState stateRes = EpopConfigurationState.Unknown;
            EpopFullyConfiguredInfo infoRes = EpopFullyConfiguredInfo.Not_FullyConfigured;

            res = GetEpopConfiguredState(epop_id, ref stateRes);
            if (res == ProductRes.Success)
            {
                res = GetEpopFullyConfiguredInfo(epop_id, ref infoRes);
                if (res == ProductRes.Success)
                {
                    try 
                    {
                        EPOPStatus returnValue = new EPOPStatus();
                        returnValue.configuration_state = stateRes;
                        returnValue.fully_configured_additional_info = infoRes;


                        // Reset so that a serial with no display_tbl row at this stage, where
                        // reader.Read finds nothing, returns FailedUndefined instead of the
                        // earlier Success.
                        res = ProductRes.FailedUndefined;
                        DbCommand dbc = null;
                        DbDataReader reader = null;
                        Database database = null;

                        try
                        {
                            Logger.Instance.appendInfo(String.Format("GetEpopStatus(): {0}", epop_id));

                            database = new Database();
                            database.InitialiseDbConnection(ref dbc);

                            // ISNULL turns missing firmware numbers into 0. The LEFT OUTER JOIN
                            // keeps the display row even when expected_display_firmware_tbl has no
                            // entry for its fw_type, so that case reports an expected firmware of
                            // 0.0.0.
                            dbc.CommandText = "SELECT A.extendedRoamingSupport, A.extendedRoamingActive, " +
                                              "ISNULL(A.fw_major,0) AS current_fw_major, ISNULL(A.fw_minor,0) AS current_fw_minor, ISNULL(A.fw_build,0) AS current_fw_build, " +
                                              "ISNULL(B.major,0) AS expected_fw_major, ISNULL(B.minor,0) AS expected_fw_minor, ISNULL(B.build,0) AS expected_fw_build " +
                                              "FROM display_tbl A LEFT OUTER JOIN expected_display_firmware_tbl B ON A.fw_type = B.type " +
                                              "WHERE serialNumber = @p_serial_number";
                            dbc.Parameters.Add(database.AddParameter(dbc, "@p_serial_number", DbType.String, DisplayIIDSize, epop_id));

                            reader = dbc.ExecuteReader();

                            if (reader.Read())
                            {
                                // Both roaming columns are unboxed as int, and Convert.ToBoolean
                                // maps 0 to false and any other value to true.
                                returnValue.extended_roaming_supported = Convert.ToBoolean(((int)reader["extendedRoamingSupport"]));
                                returnValue.extended_roaming_active = Convert.ToBoolean(((int)reader["extendedRoamingActive"]));

                                int current_fw_major = (int)reader["current_fw_major"];
                                int current_fw_minor = (int)reader["current_fw_minor"];
                                int current_fw_build = (int)reader["current_fw_build"];

                                int expected_fw_major = (int)reader["expected_fw_major"];
                                int expected_fw_minor = (int)reader["expected_fw_minor"];
                                int expected_fw_build = (int)reader["expected_fw_build"];

                                // The Version constructor throws ArgumentOutOfRangeException for a
                                // negative component. Any negative part resets all three to zero:
                                // a stored current firmware of 3, -1, 7 becomes 0.0.0, not 3.0.7.
                                if ((current_fw_major < 0) || (current_fw_minor < 0) || (current_fw_build < 0))
                                {
                                    current_fw_major = 0;
                                    current_fw_minor = 0;
                                    current_fw_build = 0;
                                }

                                if ((expected_fw_major < 0) || (expected_fw_minor < 0) || (expected_fw_build < 0))
                                {
                                    expected_fw_major = 0;
                                    expected_fw_minor = 0;
                                    expected_fw_build = 0;
                                }


                                returnValue.current_firmware = new Version(current_fw_major, current_fw_minor, current_fw_build);
                                returnValue.expected_firmware = new Version(expected_fw_major, expected_fw_minor, expected_fw_build);
                                res = ProductRes.Success;

                            }
                        }
                        catch (Exception e)
                        {

                            _last_sql_error = e.Message;

                            res = ProductRes.FailedDatabaseAccess;
                            Logger.Instance.appendError("GetEpopStatus(): res = " + res + " , _last_sql_error = " + _last_sql_error);

                        }
                        finally
                        {
                            if (reader != null)
                            {
                                reader.Close();
                            }

                            if (database != null)
                            {
                                database.Close();
                            }
                        }

                        // The struct is built locally and copied out only on Success, so a failed
                        // firmware query never leaves the caller with a half-filled status.
                        if (res == ProductRes.Success)
                        {
                            status = returnValue;
                        }
                    }
                    catch (Exception e)
                    {
                        // Logs an exception thrown outside the inner handlers; res keeps whatever
                        // value it had when the exception was thrown.
                        Logger.Instance.appendError(String.Format("GetEpopStatus(): {0}", e.Message));
                        
                    }
                }
                
            }
            return res;
        }

        /// <summary>
        /// Create an update package for a given product identifier and fire off an update trigger.
        /// </summary>
        /// <remarks>
        /// This function creates an update package that includes all Epops that are assigned to this product and whose product page has been invalidated
        /// since the last time this function was called. This function then dispatches this update package to the communicators. In addition, it redispatches the
        /// same update package, as soon as they are registered, to any new communicator that in the future will serve any epops in this update package.
        /// The application must set the product page prior to calling this function.
        /// </remarks>
        /// <param name="external_product_id">An product identifier</param>
        /// <param name="page">The page to invalidate</param>
        /// <returns>The result of the method.</returns>
        public ProductRes InvalidateProductPage(string external_product_id,
                                              UpdateInterface.Page page)
        {
            // Passes a null tag, which the full overload stores as a database NULL.
            return InvalidateProductPage(external_product_id, 
                                         page, 
                                         null);
        }

        /// <summary>
        /// Create an update package for a given product identifier and fire off an update trigger.
        /// </summary>
        /// <remarks>
        /// This function creates an update package that includes all Epops that are assigned to this product and whose product page has been invalidated
        /// since the last time this function was called. This function then dispatches this update package to the communicators. In addition, it redispatches the
        /// same update package, as soon as they are registered, to any new communicator that in the future will serve any epops in this update package.
        /// The application must set the product page prior to calling this function.
        /// The application may set an update tag to assist it to track the updates as well.
        /// </remarks>
        /// <param name="external_product_id">An product identifier</param>
        /// <param name="page">The page to invalidate</param>
        /// <param name="update_tag">An update tag to further distinguish this update from others created with the same product identifier</param>
        /// <returns>The result of the method.</returns>
        public ProductRes InvalidateProductPage(string external_product_id, 
                                                UpdateInterface.Page page, 
                                                string update_tag)
        {
            // Times the whole call, including validation and any alert, and logs the elapsed time
            // as hours:minutes:seconds.milliseconds even when the call fails.
            ProductRes res = ProductRes.FailedUndefined;
            
                Stopwatch st = new Stopwatch();
                st.Start();
            try
            {
                DbCommand dbc = null;
                Database database = null;
                try
                {

                    Logger.Instance.appendInfo("InvalidateProductPage(): external_product_id = " + external_product_id + " , page = " + page);
                    
                    // Steps: check the identifier, confirm the product exists, check the page
                    // against the licensed maximum, then queue an update row. No row is written if
                    // any step fails.
                    ValidateProduct(external_product_id);
                    if (ProductExists(external_product_id))
                    {
                        // Validate page number with license key.
                        if (((int)page) > UpdateInterface.MaxPagesSupported)
                        {
                            // Only pages numbered above MaxPagesSupported are refused; a page
                            // equal to the maximum passes. With a maximum of 4, page 4 is queued
                            // and page 5 is refused, and a warning alert is inserted on every
                            // refused call.
                            res = ProductRes.FailedPageNotSupportedBySystem;
                            Logger.Instance.appendError("InvalidateProductPage(): ret = " + res);
                            // Send an alert to inform the user to get a new license key
                            CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertType alert_type = CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertType.LicenseDoesNotSupportPage;
                            CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertLevel alert_level = CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertLevel.Warning;
                            String alert_message = String.Format("Pages up to and including {0} are supported by the license key", License.MaxSupportedPages);
                            String alert_id = "SYS_ALERT_LICENSE_DOES_NOT_SUPPORT_PAGE_USE";
                            String[] alert_params = { String.Format("{0}", License.MaxSupportedPages) };
                            Alerts.InsertAlert(alert_type, alert_level, alert_message, null, alert_id, alert_params);
                        }
                        else
                        {
                            // Create an update package in the database.

                            database = new Database();
                            database.InitialiseDbConnection(ref dbc);
                            // INSERT ... SELECT copies product_id from the product's row and adds
                            // the other values as constants from parameters, so exactly one row is
                            // queued per matching product. ROWLOCK asks SQL Server for row-level
                            // locks on the insert.
                            dbc.CommandText = "INSERT INTO api_product_update_tbl WITH (ROWLOCK) " +
                                                    "(product_id, application_id, update_page, cAction, update_tag) " +
                                                    "SELECT product_id, @p_application_id AS aplication_id, @p_page AS update_page, @p_cAction AS cAction, @p_update_tag " +
                                                    "FROM product_tbl " +
                                                    "WHERE externalIdentifier = @p_externalIdentifier";

                            dbc.Parameters.Add(database.AddParameter(dbc, "@p_externalIdentifier", DbType.String, ProductIIDSize, external_product_id));
                            dbc.Parameters.Add(database.AddParameter(dbc, "@p_page", DbType.Int32, (int)page));
                            dbc.Parameters.Add(database.AddParameter(dbc, "@p_application_id", DbType.Int32, UpdateInterface.ApplicationId));
                            // The cAction value marks the queued row as a page-invalidation
                            // request, and application_id records which application queued it.
                            dbc.Parameters.Add(database.AddParameter(dbc, "@p_cAction", DbType.Int32, (int)SystemInterface.InternalcActions.EpopInvalidatePage));
                            // ADO.NET treats a parameter whose value is null as missing, so
                            // DBNull.Value is bound instead, which stores SQL NULL in update_tag.
                            if (update_tag == null)
                            {
                                dbc.Parameters.Add(database.AddParameter(dbc, "@p_update_tag", DbType.String, UpdateInterface.UpdateTagSize, DBNull.Value));
                            }
                            else
                            {
                                dbc.Parameters.Add(database.AddParameter(dbc, "@p_update_tag", DbType.String, UpdateInterface.UpdateTagSize, update_tag));
                            }
                            // Success is set once the statement runs; the inserted row count is
                            // not read.
                            dbc.ExecuteNonQuery();
                            res = ProductRes.Success;

                        }
                    }
                    else
                    {
                        res = ProductRes.FailedProductDoesNotExist;
                        Logger.Instance.appendInfo("InvalidateProductPage(): ret = " + res);
                    }

                }
                catch (FailedValidation)
                {
                    res = ProductRes.FailedArgumentValidation;
                    Logger.Instance.appendError("InvalidateProductPage(): ret = " + res);
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("InvalidateProductPage(): ret = " + res + " ,  _last_sql_error = " + _last_sql_error);
                }
                finally
                {
                    if (database != null)
                    {
                        database.Close();
                    }
                }
            }
            catch
            { }
				
            // Reached on every path, because all exceptions are caught above, so every call logs
            // its duration.
            st.Stop();
                TimeSpan ts = st.Elapsed;

                // Format and display the TimeSpan value.
                string elapsedTime = String.Format("{0:00}:{1:00}:{2:00}.{3:000}",
                    ts.Hours, ts.Minutes, ts.Seconds,
                    ts.Milliseconds);
                Logger.Instance.appendInfo("InvalidateProductPage() -> " + elapsedTime);
            
            
            return res;
        }



        /// <summary>
        /// Gets the state in two steps. The EpopConfigurationState procedure's output is used
        /// first, and when that reads as Unknown, the newest unconfigure audit row decides.
        /// ValidateEpop runs outside the inner try, so its FailedValidation and
        /// FailedLicenseKeyCheck reach the outer catch blocks.
        /// </summary>
        internal ProductRes GetEpopConfiguredState(string epop_serial_number, ref EpopConfigurationState cstate)
        {
            ProductRes res = ProductRes.FailedEpopNotValid;
            cstate = EpopConfigurationState.Unknown;
            try
            {
                DbCommand dbc = null;
                DbDataReader reader = null;
                Database database = null;
                Logger.Instance.appendInfo("GetEpopConfiguredState(): epop_serial_number = " + epop_serial_number);

                ValidateEpop(epop_serial_number);
                try
                {

                    database = new Database();
                    database.InitialiseDbConnection(ref dbc);

                    dbc.CommandType = CommandType.StoredProcedure;
                    dbc.CommandText = "EpopConfigurationState";


                    dbc.Parameters.Add(database.AddParameter(dbc, "@serialNumber", DbType.String, DisplayIIDSize, epop_serial_number));


                    dbc.Parameters.Add(database.AddReturnParameter(dbc, "@cstate", DbType.Int32));

                    dbc.UpdatedRowSource = UpdateRowSource.OutputParameters;

                    dbc.ExecuteNonQuery();

                    // The output integer is cast straight to the enum, so a value without a named
                    // member still passes through. A DBNull output throws, the catch below sets
                    // FailedDatabaseAccess, and cstate stays Unknown, so the audit step then runs
                    // and its result replaces that code.
                    cstate = (EpopConfigurationState)dbc.Parameters["@cstate"].Value;

                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("GetEpopConfiguredState(): ret = " + res + " , _last_sql_error = " + _last_sql_error);

                }
                finally
                {
                    if (reader != null)
                    {
                        reader.Close();
                    }

                    if (database != null)
                    {
                        database.Close();
                    }

                }
                //
                // If the normal state is unknown, it could actually mean that the epop was previously   
                // unconfigured, and hence unknown, so check the audits for additional info.
                //   
                if (cstate == EpopConfigurationState.Unknown)
                {
                    try
                    {

                        // The Database object closed by the finally block above is reused to open
                        // a new command for the audit query.
                        database.InitialiseDbConnection(ref dbc);

                        // TOP 1 with a descending id returns only the most recent unconfigure
                        // attempt for this serial.
                        dbc.CommandText = "SELECT TOP 1 audit_display_unconfigure_id, result, additional_info FROM audit_display_unconfigure_tbl WHERE epopSerialNumber = @serialNumber ORDER BY audit_display_unconfigure_id DESC";
                        dbc.Parameters.Add(database.AddParameter(dbc, "@serialNumber", DbType.String, DisplayIIDSize, epop_serial_number));
                        
                        reader = dbc.ExecuteReader();
                        if (reader.Read())
                        {
                            
                            // A result of 1 is a successful unconfigure, and additional_info 2
                            // marks the low-battery variant. The DBNull test runs first so the int
                            // cast is not attempted on NULL. For example, result 1 with NULL info
                            // gives SuccessfullyUnconfigured, and result 0 gives
                            // FailedUnconfigure.
                            if ((int)reader["result"] == 1)
                            {
                                if ((reader["additional_info"] != DBNull.Value) && ((int)reader["additional_info"] == 2))
                                {
                                    cstate = EpopConfigurationState.SuccessfullyUnconfiguredLowBattery;
                                }
                                else
                                {
                                    cstate = EpopConfigurationState.SuccessfullyUnconfigured;
                                }
                            }
                            else
                            {
                                cstate = EpopConfigurationState.FailedUnconfigure;
                            }
                            res = ProductRes.Success;
                        }
                        else
                        {
                            // An Unknown state with no audit history is reported as
                            // FailedEpopDoesNotExist, even if a display row exists.
                            cstate = EpopConfigurationState.Unknown;
                            res = ProductRes.FailedEpopDoesNotExist;
                        }
                    }
                    catch (Exception e)
                    {
                        _last_sql_error = e.Message;

                        res = ProductRes.FailedDatabaseAccess;
                        Logger.Instance.appendError("GetEpopConfiguredState(): ret = " + res + " , _last_sql_error = " + _last_sql_error);

                    }
                    finally
                    {
                        if (reader != null)
                        {
                            reader.Close();
                        }

                        if (database != null)
                        {
                            database.Close();
                        }

                    }
                }
                // It is not unknown so we are good to go.
                else
                {
                    // Any state other than Unknown comes straight from the procedure and needs no
                    // audit lookup.
                    res = ProductRes.Success;
                }
            }
            catch (FailedValidation)
            {
                res = ProductRes.FailedArgumentValidation;
                Logger.Instance.appendError("GetEpopConfiguredState(): ret = " + res);
            }
            catch (FailedLicenseKeyCheck)
            {
                res = ProductRes.FailedInvalidLicense;
                Logger.Instance.appendError("GetEpopConfiguredState(): ret " + res);
            }
            catch
            { }
            return res;
        }

        /// <summary>
        /// Reads the additional fully-configured detail from the EpopFullyConfiguredState
        /// procedure. cinfo is reset to Not_FullyConfigured first, so a failed call leaves that
        /// value. Validation errors are swallowed by the empty outer catch, which leaves res at
        /// FailedEpopNotValid.
        /// </summary>
        internal ProductRes GetEpopFullyConfiguredInfo(string epop_serial_number, ref EpopFullyConfiguredInfo cinfo)
        {
            ProductRes res = ProductRes.FailedEpopNotValid;
            cinfo = EpopFullyConfiguredInfo.Not_FullyConfigured;

            DbCommand dbc = null;
            DbDataReader reader = null;
            Database database = null;
            try
            {
                
                Logger.Instance.appendInfo("GetEpopFullyConfiguredInfo(): epop_serial_number = " + epop_serial_number);

                ValidateEpop(epop_serial_number);
                try
                {

                    database = new Database();
                    database.InitialiseDbConnection(ref dbc);

                    dbc.CommandType = CommandType.StoredProcedure;
                    dbc.CommandText = "EpopFullyConfiguredState";


                    dbc.Parameters.Add(database.AddParameter(dbc, "@serialNumber", DbType.String, DisplayIIDSize, epop_serial_number));


                    dbc.Parameters.Add(database.AddReturnParameter(dbc, "@cinfo", DbType.Int32));

                    dbc.UpdatedRowSource = UpdateRowSource.OutputParameters;

                    dbc.ExecuteNonQuery();

                    // Like the configuration state, the output integer is cast directly to the
                    // enum without a range check.
                    cinfo = (EpopFullyConfiguredInfo)dbc.Parameters["@cinfo"].Value;
                    res = ProductRes.Success;
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("GetEpopFullyConfiguredInfo(): ret = " + res + " , _last_sql_error = " + _last_sql_error);

                }
                finally
                {
                    if (reader != null)
                    {
                        reader.Close();
                    }

                    if (database != null)
                    {
                        database.Close();
                    }

                }

            }
            catch
            { }
            return res;
        }

        /// <summary>
        /// Returns true when the license caps the number of displays and display_tbl already holds
        /// that many or more. bRet starts true, so a failed count reports the limit as reached and
        /// AddEpop then returns FailedMaxEpopLimitReached.
        /// </summary>
        private bool EpopLimitReached()
        {
            //mis-153 Epop limits
            bool bRet = true;
            // A limit of zero or less means the license sets no cap, and the method returns false
            // without touching the database.
            int limit = License.MaxSupportedEpops;

            // If the limit is not zero (which means specified in the license key)
            // then do a check
            if (limit <= 0)
            {
                // no limit specified, so we are always ok
                return false;
            }


            DbCommand dbc = null;
            Database database = null;
            try
            {
                
                database = new Database();
                database.InitialiseDbConnection(ref dbc);

                dbc.CommandText = "SELECT COUNT(*) FROM display_tbl";

                // COUNT(*) comes back from SQL Server as a boxed Int32, so the direct cast works.
                int count = (int)dbc.ExecuteScalar();
                // With a limit of 100, a count of 99 leaves room for one more display and returns
                // false. A count of 100 returns true and inserts a warning alert, and it does so
                // again on each later call while the count stays at or above the limit.
                if (count < limit)
                {
                    bRet = false;
                }
                else
                {
                    Logger.Instance.appendWarn(String.Format("The number of epops in the system has reached the maximum allowed {0}",License.MaxSupportedEpops.ToString()));
                    // Send an alert that the limit has been reached.
                    CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertType alert_type = CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertType.MaxNumberEpopsExceeded;
                    CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertLevel alert_level = CALDEZO.BounceCommunicate.Constants.AlertDefinitions.AlertLevel.Warning;
                    String alert_message = String.Format("The number of epops in the system has reached the maximum allowed {0}", License.MaxSupportedEpops);
                    String alert_id = "SYS_ALERT_MAX_NUMBER_OF_EPOPS_REACHED";
                    String[] alert_params = { String.Format("{0}", License.MaxSupportedEpops.ToString()) };
                    Alerts.InsertAlert(alert_type, alert_level, alert_message, null, alert_id, alert_params);
                }
            }
            catch (Exception e)
            {
                _last_sql_error = e.Message;
                Logger.Instance.appendInfo("EpopLimitReached(): ret = " + bRet + " , _last_sql_error = " + _last_sql_error);
            }
            finally
            {
                if (database != null)
                {
                    database.Close();
                }
            }

            return bRet;

        }

        #region Internal Functions

        /// <summary>
        /// Determines whether a display exists in the Bounce API.
        /// </summary>
        /// <param name="epop_serial_number">The unique serial number of the Epop</param>
        /// <returns>True if the epop exists.</returns>
        public bool EpopExists(string epop_serial_number)
        {
            // True only when a display_tbl row matches the serial exactly. Any error is logged and
            // reported as false, so callers then act as if the display were absent.
            bool ret = false;
            try
            {
                DbCommand dbc = null;
                Database database = null;
                DbDataReader reader = null;


                try
                {
                    Logger.Instance.appendInfo("EpopExists(): epop_epop_serial_number = " + epop_serial_number);

                    database = new Database();
                    database.InitialiseDbConnection(ref dbc);
                    dbc.CommandText = "SELECT display_id FROM display_tbl WHERE serialNumber = @p_serialNumber";


                    dbc.Parameters.Add(database.AddParameter(dbc, "@p_serialNumber", DbType.String, DisplayIIDSize, epop_serial_number));

                    reader = dbc.ExecuteReader();

                    // HasRows is enough here; the display_id value itself is never read.
                    if (reader.HasRows)
                    {
                        ret = true;
                    }
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;
                    Logger.Instance.appendInfo("EpopExists(): ret = " + ret + " , _last_sql_error = " + _last_sql_error);

                }
                finally
                {
                    if (reader != null)
                    {
                        reader.Close();
                    }

                    if (database != null)
                    {
                        database.Close();
                    }

                }
            }
            catch
            { }
            return ret;
        }


        /// <summary>
        /// Determines whether a product exists in the Bounce API.
        /// </summary>
        /// <param name="external_product_id">The unique identifier for this product</param>
        /// <returns>True if the product exists.</returns>
        public bool ProductExists(string external_product_id)
        {
            // True when a product_tbl row has this external identifier. A database error is
            // logged, stored as the last error and returned as false, which AddProduct reads as
            // "insert a new product".
            bool ret = false;
            try
            {
                DbCommand dbc = null;
                Database database = null;
                DbDataReader reader = null;


                try
                {
                    database = new Database();
                    database.InitialiseDbConnection(ref dbc);
                    dbc.CommandText = "SELECT externalIdentifier FROM product_tbl WHERE externalIdentifier = @p_externalIdentifier";

                    dbc.Parameters.Add(database.AddParameter(dbc, "p_externalIdentifier", DbType.String, ProductIIDSize, external_product_id));


                    reader = dbc.ExecuteReader();

                    if (reader.HasRows)
                    {
                        ret = true;
                    }
                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;
                    Logger.Instance.appendError("ProductExists(): ret = " + ret + " , _last_sql_error = " + _last_sql_error);

                }
                finally
                {
                    if (database != null)
                    {
                        database.Close();
                    }

                }
            }
            catch
            { }
            return ret;
        }
        #endregion

        /// <summary>
        /// Get the display type.
        /// </summary>
        /// <remarks>
        /// This function returns the display type for a given Epop.
        /// </remarks>
        /// <param name="epop_id">The epops serial number</param>
        /// <param name="type">The epop type</param>
        /// <returns>The result of the method.</returns>
        public ProductRes GetEpopType(string epop_id,
                                         ref EPOPType type)
        {
            // Reads a display's stored dtype code and turns it into EPOPType. No ValidateEpop call
            // is made, so any serial string is accepted and no license is checked. If an exception
            // occurs, type keeps the caller's value.
            ProductRes res = ProductRes.FailedUndefined;
            DbCommand dbc = null;
            DbDataReader reader = null;
            Database database = null;
            try
            {
                Logger.Instance.appendInfo("GetEpopType(): epop_id = " + epop_id);

                database = new Database();
                database.InitialiseDbConnection(ref dbc);

                dbc.CommandText = "SELECT dtype FROM display_tbl WHERE serialNumber = @p_serialNumber";
                dbc.Parameters.Add(database.AddParameter(dbc, "@p_serialNumber", DbType.String, DisplayIIDSize, epop_id));

                reader = dbc.ExecuteReader();

                if (reader.Read())
                {
                    // The code 3 and any unlisted code fall to the default branch and give Unknown
                    // with a warning. A NULL dtype fails the int unboxing and is reported as
                    // FailedDatabaseAccess.
                    switch ((int)reader["dtype"])
                    {
                        case 1:
                            {
                                type = EPOPType.EPOP300;
                                break;
                            }
                        case 2:
                            {
                                type = EPOPType.EPOP500;
                                break;
                            }
                        case 4:
                            {
                                type = EPOPType.EPOP50;
                                break;
                            }
                        case 5:
                            {
                                type = EPOPType.EPOP55;
                                break;
                            }
                        case 6:
                            {
                                type = EPOPType.EPOP900;
                                break;
                            }
                        case 7:
                            {
                                type = EPOPType.EPOPSM;
                                break;
                            }
                        default:
                            {
                                Logger.Instance.appendWarn("GetEpopType(): Unknown dtype");
                                type = EPOPType.Unknown;
                                break;
                            }
                    }

                    res = ProductRes.Success;
                }
                else
                {
                    res = ProductRes.FailedEpopDoesNotExist;
                    type = EPOPType.Unknown;
                    Logger.Instance.appendError("GetEpopType(): res = " + res);
                }

            }
            catch (Exception e)
            {
                _last_sql_error = e.Message;

                res = ProductRes.FailedDatabaseAccess;
                Logger.Instance.appendError("GetEpopType(): res = " + res + " , _last_sql_error = " + _last_sql_error);

            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                }

                if (database != null)
                {
                    database.Close();
                }
            }
            return res;
        }

        /// <summary>
        /// Get the display type..
        /// </summary>
        /// <remarks>
        /// This function returns the display properties for a given Epop.
        /// </remarks>
        /// <param name="epop_id">The epops serial number</param>
        /// <param name="epop_properties">the epops properties</param>
        /// <returns>The result of the method.</returns>
        public ProductRes GetEpopType(string epop_id,
                                         ref EPOPProperties epop_properties)
        {
            // Defaults of Unknown, lcm_type 0 and max_pages 0 are set first, and tmpres is copied
            // to the caller at the end on every path. A missing display or a database error
            // therefore hands back these defaults together with the failure code.
            ProductRes res = ProductRes.FailedUndefined;
            DbCommand dbc = null;
            DbDataReader reader = null;
            Database database = null;
            EPOPProperties tmpres = new EPOPProperties();
            tmpres.epop_type = EPOPType.Unknown;
            tmpres.lcm_type = 0;
            try
            {
                Logger.Instance.appendInfo("GetEpopType(properties): epop_id = " + epop_id);

                database = new Database();
                database.InitialiseDbConnection(ref dbc);

                dbc.CommandText = "SELECT dtype, lcmType, maxPages FROM display_tbl WHERE serialNumber = @p_serialNumber";
                dbc.Parameters.Add(database.AddParameter(dbc, "@p_serialNumber", DbType.String, DisplayIIDSize, epop_id));

                reader = dbc.ExecuteReader();

                if (reader.Read())
                {
                    switch ((int)reader["dtype"])
                    {
                        case 1:
                            {
                                tmpres.epop_type = EPOPType.EPOP300;
                                break;
                            }
                        case 2:
                            {
                                tmpres.epop_type = EPOPType.EPOP500;
                                break;
                            }
                        case 4:
                            {
                                tmpres.epop_type = EPOPType.EPOP50;
                                break;
                            }
                        case 5:
                            {
                                tmpres.epop_type = EPOPType.EPOP55;
                                break;
                            }
                        case 6:
                            {
                                tmpres.epop_type = EPOPType.EPOP900;
                                break;
                            }
                        case 7:
                            {
                                tmpres.epop_type = EPOPType.EPOPSM;
                                break;
                            }
                        default:
                            {
                                Logger.Instance.appendWarn("GetEpopType(properties): Unknown dtype");
                                tmpres.epop_type = EPOPType.Unknown;
                                break;
                            }
                    }
                    // What is the LCM Type?
                    tmpres.lcm_type = (int)reader["lcmType"];
                    // If lcmType or maxPages is NULL, the unboxing throws after epop_type has been
                    // set. The caller then receives that type with FailedDatabaseAccess.
                    tmpres.max_pages = (int)reader["maxPages"];

                    res = ProductRes.Success;
                }
                else
                {
                    res = ProductRes.FailedEpopDoesNotExist;
                    Logger.Instance.appendError("GetEpopType(properties): res = " + res);
                }

            }
            catch (Exception e)
            {
                _last_sql_error = e.Message;

                res = ProductRes.FailedDatabaseAccess;
                Logger.Instance.appendError("GetEpopType(properties): res = " + res + " , _last_sql_error = " + _last_sql_error);

            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                }

                if (database != null)
                {
                    database.Close();
                }
            }
            epop_properties = tmpres;
            return res;
        }

        /// <summary>
        /// Get an image on an Epop.
        /// </summary>
        /// <remarks>
        /// This function retrieves the image last known to be on an Epop.
        /// </remarks>
        /// <param name="epop_id">The epops serial number</param>
        /// <param name="image">The image</param>
        /// <returns>The result of the method.</returns>
        public ProductRes GetEpopImage(string epop_id,
                                         ref Bitmap image)
        {

            // Two database steps. A stored procedure returns the image id for the display, then
            // the image bytes are read from api_image_tbl on a reopened connection. An unknown
            // serial returns FailedEpopDoesNotExist without opening a connection.
            ProductRes res = ProductRes.FailedUndefined;

            if (EpopExists(epop_id))
            {
                DbCommand dbc = null;
                DbDataReader reader = null;
                Database database = null;
                try
                {
                    Logger.Instance.appendInfo("GetEpopImage(): epop_id = " + epop_id);

                    int image_id = -1;


                    database = new Database();
                    database.InitialiseDbConnection(ref dbc);

                    dbc.CommandText = "BounceAPI_GetEPOPImageId";
                    dbc.CommandType = CommandType.StoredProcedure;
                    dbc.Parameters.Add(database.AddParameter(dbc, "@serial_number", DbType.String, DisplayIIDSize, epop_id));
                    dbc.Parameters.Add(database.AddReturnParameter(dbc, "@image_id", DbType.Int32));
                    dbc.UpdatedRowSource = UpdateRowSource.OutputParameters;
                    dbc.ExecuteNonQuery();

                    // The output value is unboxed as int, so a DBNull here throws and becomes
                    // FailedDatabaseAccess.
                    image_id = (int)dbc.Parameters["@image_id"].Value;

                    // Only ids above 1 lead to the image query. An id of 1 or below skips it, and
                    // res stays FailedUndefined while the caller's bitmap is untouched.
                    if (image_id > 1)
                    {
                        // The procedure's connection is closed before the same Database object
                        // opens a new command for the image query.
                        if (database != null)
                        {
                            database.Close();
                        }

                        MemoryStream ms = null;

                        try
                        {
                            database.InitialiseDbConnection(ref dbc);

                            dbc.CommandText = "SELECT image FROM api_image_tbl WHERE image_id = @image_id";
                            dbc.Parameters.Add(database.AddParameter(dbc, "@image_id", DbType.Int32, image_id));

                            reader = dbc.ExecuteReader();

                            if (reader.Read())
                            {
                                // The stored bytes are wrapped in a MemoryStream and decoded by
                                // the Bitmap constructor, which throws if they are not a supported
                                // image format. The stream is left open here, and Bitmap needs it
                                // open for its lifetime.
                                ms = new MemoryStream((byte[])reader["image"]);
                                image = new Bitmap(ms);
                                res = ProductRes.Success;
                            }
                            else
                            {
                                // A dangling image id, with no api_image_tbl row, is reported as
                                // FailedEpopDoesNotExist even though the display itself exists.
                                res = ProductRes.FailedEpopDoesNotExist;
                                Logger.Instance.appendError("GetDisplayedEpopImage(): res = " + res);
                            }

                        }
                        catch (Exception e)
                        {
                            _last_sql_error = e.Message;

                            res = ProductRes.FailedDatabaseAccess;
                            Logger.Instance.appendError("GetEpopType(): res = " + res + " , _last_sql_error = " + _last_sql_error);

                        }
                        finally
                        {
                            if (reader != null)
                            {
                                reader.Close();
                            }

                            if (database != null)
                            {
                                database.Close();
                            }
                        }
                    }


                }
                catch (Exception e)
                {
                    _last_sql_error = e.Message;

                    res = ProductRes.FailedDatabaseAccess;
                    Logger.Instance.appendError("GetEpopImage(): res = " + res + " , _last_sql_error = " + _last_sql_error);

                }
                finally
                {
                    if (database != null)
                    {
                        database.Close();
                    }

                }
            }
            else
            {
                res = ProductRes.FailedEpopDoesNotExist;
            }

            return res;
        }


        /// <summary>
        /// Get the displayed image on an Epop.
        /// </summary>
        /// <remarks>
        /// This function retrieves the image last known to be on an Epop.
        /// </remarks>
        /// <param name="epop_id">The epops serial number</param>
        /// <param name="image">The displayed image</param>
        /// <returns>The result of the method.</returns>
        public ProductRes GetDisplayedEpopImage(string epop_id, ref Bitmap image)
        {
            // Gets the display's current image with one LEFT JOIN from display_tbl to
            // api_image_tbl. An unknown serial reads no row and returns FailedEpopDoesNotExist. No
            // ValidateEpop or license check runs.
            ProductRes res = ProductRes.FailedUndefined;
            DbCommand dbc = null;
            DbDataReader reader = null;
            MemoryStream ms = null;
            Database database = null;
            try
            {
                Logger.Instance.appendInfo("GetDisplayedEpopImage(): epop_id = " + epop_id);

                database = new Database();
                database.InitialiseDbConnection(ref dbc);

                dbc.CommandText = "SELECT image FROM display_tbl LEFT JOIN api_image_tbl ON api_image_tbl.image_id = display_tbl.image_id" +
                                  " WHERE serialNumber = @p_serialNumber";
                dbc.Parameters.Add(database.AddParameter(dbc, "@p_serialNumber", DbType.String, DisplayIIDSize, epop_id));

                reader = dbc.ExecuteReader();

                if (reader.Read())
                {
                    // A display whose image_id has no matching image row returns NULL here. The
                    // byte[] cast then throws InvalidCastException and the call reports
                    // FailedDatabaseAccess.
                    ms = new MemoryStream((byte[])reader["image"]);
                    image = new Bitmap(ms);
                    res = ProductRes.Success;
                }
                else
                {
                    res = ProductRes.FailedEpopDoesNotExist;
                    Logger.Instance.appendError("GetDisplayedEpopImage(): res = " + res);
                }

            }
            catch (Exception e)
            {
                _last_sql_error = e.Message;

                res = ProductRes.FailedDatabaseAccess;
                Logger.Instance.appendError("GetEpopType(): res = " + res + " , _last_sql_error = " + _last_sql_error);

            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                }

                if (database != null)
                {
                    database.Close();
                }
            }
            return res;
        }

        /// <summary>
        /// Get all product images set.
        /// </summary>
        /// <remarks>
        /// This function retrieves a set of epops images for the specified product.
        /// </remarks>
        /// <param name="external_product_id">The external product identifier</param>
        /// <param name="image_set">The array where the image  /pages are stored</param>
        /// <returns>The result of the method.</returns>
        public ProductRes GetProductImageSet(string external_product_id, ref List<ProductImageSet> image_set)
        {
            // Works in two phases: the BounceAPI_GetProductImageIdSet procedure lists image ids
            // with page and display data, then each image is read and decoded on its own
            // connection. Resources are closed inline and in the catch block, since there is no
            // finally. Results are appended to the caller's list.
            ProductRes res = ProductRes.FailedUndefined;
            // Keyed by image_id, so the second phase fetches images in ascending id order and each
            // id only once.
            SortedList<int, ProductImageSet> rtmp = new SortedList<int, ProductImageSet>();
            DbCommand dbc = null;
            DbDataReader reader = null;
            MemoryStream ms = null;
            Database database = null;
            try
            {

                if (ProductExists(external_product_id))
                {
                    Logger.Instance.appendInfo("GetProductImageSet(): external_product_id = " + external_product_id);

                    database = new Database();
                    database.InitialiseDbConnection(ref dbc);

                    dbc.CommandText = "BounceAPI_GetProductImageIdSet";
                    dbc.CommandType = CommandType.StoredProcedure;
                    dbc.Parameters.Add(database.AddParameter(dbc, "@external_identifier", DbType.String, ProductIIDSize, external_product_id));

                    reader = dbc.ExecuteReader();

                    while (reader.Read())
                    {
                        ProductImageSet pis = new ProductImageSet();
                        pis.displayed = Convert.ToBoolean(reader["displayed"]);
                        pis.page = (UpdateInterface.Page)reader["page"];
                        // The EPOPType column is cast straight to this API's enum, so it must
                        // already use EPOPType numbering, not the raw dtype codes that GetEpopType
                        // translates.
                        pis.image_type = (EPOPType)reader["EPOPType"];

                        int image_id = (int)reader["image_id"];
                        // When the procedure names the same image_id more than once, the first
                        // row's page, displayed flag and type are kept and later rows are ignored.
                        if (!rtmp.ContainsKey(image_id))
                        {
                            rtmp.Add(image_id, pis);
                        }
                    }

                    #region Close
                    if (reader != null)
                    {
                        reader.Close();
                    }

                    if (database != null)
                    {
                        database.Close();
                    }
                    #endregion

                    // Only rtmp's values are read during the loop, so iterating its Keys is valid.
                    // Each pass reopens the same Database object and closes it again before the
                    // next id.
                    foreach (int image_id in rtmp.Keys)
                    {
                        database.InitialiseDbConnection(ref dbc);

                        dbc.CommandText = "SELECT image FROM api_image_tbl WHERE image_id = @image_id";
                        dbc.Parameters.Add(database.AddParameter(dbc, "@image_id", DbType.Int32, image_id));

                        reader = dbc.ExecuteReader();

                        // An id whose image row is missing is skipped without an error, so
                        // image_set can hold fewer entries than the procedure listed.
                        if (reader.Read())
                        {
                            ms = new MemoryStream((byte[])reader["image"]);
                            // The indexer returns a copy of the struct, so setting image changes
                            // only this copy, and the copy is what goes into image_set; rtmp's
                            // entry keeps a null image.
                            ProductImageSet pis = rtmp[image_id];
                            pis.image = new Bitmap(ms);
                            image_set.Add(pis);
                        }

                        #region Close
                        if (reader != null)
                        {
                            reader.Close();
                        }

                        if (database != null)
                        {
                            database.Close();
                        }
                        #endregion
                    }
                    res = ProductRes.Success;

                }
                else
                {
                    Logger.Instance.appendError("GetProductImageSet(): res = " + res);
                    // An unknown product leaves image_set untouched and opens no connection.
                    res = ProductRes.FailedProductDoesNotExist;
                }
            }
            catch (Exception e)
            {
                _last_sql_error = e.Message;

                res = ProductRes.FailedDatabaseAccess;
                Logger.Instance.appendError("GetProductImageSet(): res = " + res + " , _last_sql_error = " + _last_sql_error);

                #region Close
                if (reader != null)
                {
                    reader.Close();
                }

                if (database != null)
                {
                    database.Close();
                }
                #endregion
            }

            return res;
        }

        /// <summary>
        /// Get the Epop's firmware version.
        /// </summary>
        /// <remarks>
        /// This function gets the firmware version of a given Epop ID.
        /// </remarks>
        /// <param name="epop_id">The Epop's serial number</param>
        /// <param name="firmware">The epop firmware info</param>
        /// <returns>The result of the method.</returns>
        public ProductRes GetEpopFirmwareVersion(string epop_id, ref EPOPFirmwareInfo firmware)
        {

            // Returns the raw firmware columns for an existing display. firmware is replaced only
            // when a row is read, and a row missing after EpopExists leaves FailedUndefined. A
            // NULL version column fails the int unboxing and is reported as FailedDatabaseAccess.
            ProductRes res = ProductRes.FailedUndefined;
            DbCommand dbc = null;
            DbDataReader reader = null;
            Database database = null;

            try
            {
                Logger.Instance.appendInfo("GetEpopFirmwareVersion(): epop_id = " + epop_id);

                if (EpopExists(epop_id))
                {
                    database = new Database();
                    database.InitialiseDbConnection(ref dbc);
                    dbc.CommandText = "SELECT fw_major, fw_minor, fw_build, fw_info FROM display_tbl WHERE serialNumber = @p_serialNumber";

                    dbc.Parameters.Add(database.AddParameter(dbc, "@p_serialNumber", DbType.String, DisplayIIDSize, epop_id));

                    reader = dbc.ExecuteReader();

                    if (reader.Read())
                    {
                        firmware = new EPOPFirmwareInfo();
                        firmware.major = (int)reader["fw_major"];
                        firmware.minor = (int)reader["fw_minor"];
                        firmware.build = (int)reader["fw_build"];
                        // fw_info goes through ToString, so a NULL becomes an empty string instead
                        // of failing.
                        firmware.info = reader["fw_info"].ToString();
                        res = ProductRes.Success;

                    }
                }
                else
                {
                    res = ProductRes.FailedEpopDoesNotExist;
                }
            }
            catch (Exception e)
            {

                _last_sql_error = e.Message;

                res = ProductRes.FailedDatabaseAccess;
                Logger.Instance.appendError("GetEpopFirmwareVersion(): res = " + res + " , _last_sql_error = " + _last_sql_error);

            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                }

                if (database != null)
                {
                    database.Close();
                }
            }
            return res;
        }


        /// <summary>
        /// Appends the serial of every display the EPOPsRequiringFirmwareUpgrade_vw view returns;
        /// which displays qualify is decided by that view. A null list throws at the first Add,
        /// which this method reports as FailedDatabaseAccess rather than FailedInvalidArguments.
        /// </summary>
        public ProductRes GetAllEpopsThatRequireFirmwareUpgrading(ref List<string> epop_list)
        {
            ProductRes res = ProductRes.FailedUndefined;
            DbCommand dbc = null;
            DbDataReader reader = null;
            Database database = null;

            try
            {
                database = new Database();
                database.InitialiseDbConnection(ref dbc);
                dbc.CommandText = "SELECT serialNumber FROM EPOPsRequiringFirmwareUpgrade_vw";

                reader = dbc.ExecuteReader();

                while (reader.Read())
                {
                    epop_list.Add(reader["serialNumber"].ToString());
                }
                res = ProductRes.Success;


            }
            catch (Exception e)
            {

                _last_sql_error = e.Message;

                res = ProductRes.FailedDatabaseAccess;
                Logger.Instance.appendError("GetAllEpopsThatRequireFirmwareUpgrading(): res = " + res + " , _last_sql_error = " + _last_sql_error);

            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                }

                if (database != null)
                {
                    database.Close();
                }
            }
            return res;
        }
    }
}
