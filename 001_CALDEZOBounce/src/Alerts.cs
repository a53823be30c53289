/*
 * Records one alert row through the InsertAlert stored procedure and returns true only when the
 * call completes without an exception. Level, type, message and key go in as plain parameters,
 * while the optional data strings are packed into one XML fragment of <i> elements, so any number
 * of values fits in a single column. Each call opens its own Database connection and closes it in
 * finally; failures are logged and become a false return rather than being thrown.
 */
using System;
using System.Text;
using System.Xml;
using System.Data;
using System.Data.Common;
using CALDEZO.BounceCommunicate.Constants;

namespace CALDEZO.Bounce
{
    class Alerts
    {
        public static bool InsertAlert(AlertDefinitions.AlertType atype, AlertDefinitions.AlertLevel alevel, string message, string key, string localisation_key, params string[] data)
        {
            bool result = false;
            DbCommand cmd = null;
            Database db = null;

            try
            {
                db = new Database();
                db.InitialiseDbConnection(ref cmd);

                cmd.CommandType = System.Data.CommandType.StoredProcedure;
                cmd.CommandText = "InsertAlert";

                cmd.Parameters.Add(db.AddParameter(cmd, "@alert_level", DbType.Int32, alevel));
                cmd.Parameters.Add(db.AddParameter(cmd, "@alert_type", DbType.Int32, atype));
                cmd.Parameters.Add(db.AddParameter(cmd, "@message", DbType.String, 1000, message));

                if (key == null)
                    cmd.Parameters.Add(db.AddParameter(cmd, "@key", DbType.String, 50, ""));
                else
                    cmd.Parameters.Add(db.AddParameter(cmd, "@key", DbType.String, 50, key));

                // Each data value becomes an <i> element in order, e.g. {"3", "a&b"} gives
                // <i>3</i><i>a&amp;b</i>; fragment conformance allows several top-level elements
                // and the writer escapes markup characters.
                StringBuilder xml = new StringBuilder();
                if (data != null)
                {
                    using (XmlWriter writer = XmlWriter.Create(xml, new XmlWriterSettings() { ConformanceLevel = ConformanceLevel.Fragment, Indent = false, OmitXmlDeclaration = true }))
                    {
                        foreach (string i in data)
                            writer.WriteElementString("i", i);
                    }
                }
                // The writer has been disposed by this point, which flushes its buffered output
                // into the StringBuilder. With null or empty data the builder stays empty, so an
                // empty string is passed for @localisation_data.
                cmd.Parameters.Add(db.AddParameter(cmd, "@localisation_key", DbType.String, 255, localisation_key == null ? (object)System.DBNull.Value : localisation_key));
                cmd.Parameters.Add(db.AddParameter(cmd, "@localisation_data", DbType.String, 1000, xml.ToString() == null ? (object)System.DBNull.Value : xml.ToString()));

                cmd.ExecuteNonQuery();
                result = true;
            }
            catch (Exception e)
            {
                Logger.Instance.appendError("InsertAlert(): Failed to access the database: -> " + e.Message);
            }
            finally
            {
                if (db != null)
                    db.Close();
            }

            return result;
        }
    }
}
