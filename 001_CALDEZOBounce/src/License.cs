/*
 * Holds process-wide licence limits in static fields, loaded from every row of license_tbl the
 * first time the class is used and reloadable on demand. The rows are decoded as one set, and only
 * a successful or partially successful decode replaces the limits. Otherwise the initial values
 * stay (3 pages, 0 epops), or on a reload the last good values remain, because nothing resets
 * them. Callers read the limits through MaxSupportedPages and MaxSupportedEpops.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data.Common;
using System.Xml.Schema;
using LicenceKeyLib;
using System.ServiceProcess;
using CALDEZO.Bounce;

namespace CALDEZO.Bounce
{
    class License
    {
        static private int LicenseRfVersion = -1;
        static private string LicenseCompanyName = "";
        static private int MaxEpops = 0;
        static private int MaxPagesSupportedByLicenseKey = 3;

        static private LicenceKey license_set = new LicenceKey();

        /// <summary>
        /// Runs once, before any static member is first used, so the limits are loaded before the
        /// first property read; a database or decode failure here is only logged, leaving the
        /// initial values.
        /// </summary>
        static License()
        {
            GetLicenseInfo();
        }

        static private void GetLicenseInfo()
        {
            List<LicenceKey.Licence> licences = new List<LicenceKey.Licence>();
            DbCommand cmd = null;
            DbDataReader reader = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);
                cmd.CommandText = "SELECT company_name, lkey FROM license_tbl";

                reader = cmd.ExecuteReader();

                while (reader.Read())
                {
                    LicenceKey.Licence l = new LicenceKey.Licence();

                    l.companyName = reader["company_name"].ToString();
                    l.key = reader["lkey"].ToString();

                    licences.Add(l);
                }

                LicenceKey lkey = new LicenceKey();
                // All stored rows are decoded together; the limits below are taken only when the
                // result is DecodeSuccess or DecodePartialSuccess.
                LicenceKey.LicenceState result = lkey.Decode(licences);

                if (result == LicenceKey.LicenceState.DecodeSuccess ||
                    result == LicenceKey.LicenceState.DecodePartialSuccess)
                {
                    LicenseRfVersion = 3;
                    // The company name comes from the first row read, whatever the decode says
                    // about the other rows.
                    LicenseCompanyName = licences[0].companyName;
                    MaxEpops = lkey.MaxEpopsSupported;
                    MaxPagesSupportedByLicenseKey = lkey.NumPagesSupported;
                }
                else
                {
                    Logger.Instance.appendError("GetLicenseInfo(): License key invalid");
                }
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("GetLicenseInfo(): Failed to access the database: -> " + e.Message);
            }
            finally
            {
                // Reader and connection are each checked for null because an exception can occur
                // before either is assigned; the reader is closed before its connection.
                if (reader != null)
                    reader.Close();

                if (db != null)
                    db.Close();
            }
        }
        /// <summary>
        /// Method called to update license info (database access must be available).
        /// </summary>
        static public void RecalculateLicenseInfo()
        {
            // The licence is reloaded before system settings are fetched again; a failed reload
            // keeps the previous limits rather than falling back to the defaults.
            GetLicenseInfo();
            UpdateInterface.GetSystemSettings();
        }

        static public bool ValidateLicenseKey(int RFVersion)
        {
            bool res = true;

            return res;
        }

        static public int MaxSupportedPages
        {
            get { return MaxPagesSupportedByLicenseKey; }
        }
        static public int MaxSupportedEpops
        {
            get { return MaxEpops; }
        }
    }
}
