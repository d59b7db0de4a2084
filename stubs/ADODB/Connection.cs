// Stand-in for the ADODB COM interop: an OLE DB style SQL Server connection, opened through System.Data.SqlClient.
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;

namespace Interop.ADODB
{
    public class Connection
    {
        internal SqlConnection SqlConnection { get; private set; }

        public string ConnectionString { get; set; } = "";

        /// <summary>1 (adStateOpen) while open, else 0.</summary>
        public int State => SqlConnection?.State == System.Data.ConnectionState.Open ? (int)ObjectStateEnum.adStateOpen : (int)ObjectStateEnum.adStateClosed;

        public string DefaultDatabase
        {
            get => OpenConnection().Database;
            set => OpenConnection().ChangeDatabase(value);
        }

        /// <summary>The server's version, as SqlClient reports it.</summary>
        public string Version => OpenConnection().ServerVersion;

        public void Open(string ConnectionString = "", string UserID = "", string Password = "", int Options = -1)
        {
            if (State == (int)ObjectStateEnum.adStateOpen)
                throw new InvalidOperationException("Operation is not allowed when the object is open.");
            if (!string.IsNullOrEmpty(ConnectionString))
                this.ConnectionString = ConnectionString;

            // OLE DB keys SqlClient does not take: the provider goes, the spaced certificate key is renamed.
            var builder = new DbConnectionStringBuilder { ConnectionString = this.ConnectionString };
            builder.Remove("Provider");
            if (builder.TryGetValue("Trust Server Certificate", out var trust))
            {
                builder.Remove("Trust Server Certificate");
                builder["TrustServerCertificate"] = trust;
            }
            if (!string.IsNullOrEmpty(UserID)) builder["User ID"] = UserID;
            if (!string.IsNullOrEmpty(Password)) builder["Password"] = Password;

            var connection = new SqlConnection(builder.ConnectionString);
            connection.Open();
            SqlConnection = connection;
        }

        public void Close()
        {
            OpenConnection().Close();
            SqlConnection = null;
        }

        internal SqlConnection OpenConnection()
        {
            if (State != (int)ObjectStateEnum.adStateOpen)
                throw new InvalidOperationException("Operation is not allowed when the object is closed.");
            return SqlConnection;
        }
    }
}
