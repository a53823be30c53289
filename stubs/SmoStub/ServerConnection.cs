// Stand-in for SMO's ServerConnection (Microsoft.SqlServer.ConnectionInfo): only the members 001 calls,
// running the batch on the System.Data.SqlClient connection it is given.
using System.Data;
using System.Data.SqlClient;

namespace Microsoft.SqlServer.Management.Common
{
    public class ServerConnection
    {
        private readonly SqlConnection connection;

        public ServerConnection(SqlConnection sqlConnection)
        {
            connection = sqlConnection;
        }

        public bool IsOpen
        {
            get { return connection != null && connection.State == ConnectionState.Open; }
        }

        public DataSet ExecuteWithResults(string sqlCommand)
        {
            DataSet ds = new DataSet();
            using (SqlCommand cmd = new SqlCommand(sqlCommand, connection))
            using (SqlDataAdapter adapter = new SqlDataAdapter(cmd))
            {
                adapter.Fill(ds);
            }
            return ds;
        }
    }
}
