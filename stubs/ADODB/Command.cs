// Stand-in for the ADODB COM interop: a text command with positional ? parameters, run through System.Data.SqlClient.
using System.Data;
using System.Data.SqlClient;
using System.Text;

namespace Interop.ADODB
{
    public class Command
    {
        public Connection ActiveConnection { get; set; }
        public int CommandTimeout { get; set; } = 30;
        public CommandTypeEnum CommandType { get; set; } = CommandTypeEnum.adCmdText;
        public string CommandText { get; set; } = "";
        public Parameters Parameters { get; } = new Parameters();

        public Parameter CreateParameter(string Name = "", DataTypeEnum Type = DataTypeEnum.adEmpty, ParameterDirectionEnum Direction = ParameterDirectionEnum.adParamInput, int Size = 0, object Value = null)
            => new Parameter(Size, Value);

        /// <summary>Runs the text; a statement that gives no rows returns a closed recordset.</summary>
        public Recordset Execute(out object RecordsAffected, object Parameters = null, int Options = -1)
        {
            if (ActiveConnection == null)
                throw new InvalidOperationException("The connection cannot be used to perform this operation.");

            using var command = new SqlCommand(NameParameters(CommandText), ActiveConnection.OpenConnection()) { CommandTimeout = CommandTimeout };
            for (var i = 0; i < this.Parameters.Count; i++)
            {
                var parameter = command.Parameters.AddWithValue("@p" + i, this.Parameters[i].Value ?? DBNull.Value);
                if (this.Parameters[i].Size > 0) parameter.Size = this.Parameters[i].Size;
            }

            using var reader = command.ExecuteReader();
            DataTable rows = null;
            if (reader.FieldCount > 0)
            {
                rows = new DataTable();
                rows.Load(reader);
            }
            RecordsAffected = reader.RecordsAffected;
            return new Recordset(rows);
        }

        // SqlClient binds by name: each ? outside a quoted literal becomes @p0, @p1, ... in order.
        private static string NameParameters(string text)
        {
            var named = new StringBuilder();
            var quoted = false;
            var index = 0;
            foreach (var c in text)
            {
                if (c == '\'') quoted = !quoted;
                if (c == '?' && !quoted) named.Append("@p").Append(index++);
                else named.Append(c);
            }
            return named.ToString();
        }
    }

    public class Parameters
    {
        private readonly List<Parameter> _items = new List<Parameter>();

        internal int Count => _items.Count;
        internal Parameter this[int Index] => _items[Index];

        public void Append(object Object) => _items.Add((Parameter)Object);
    }

    public class Parameter
    {
        internal Parameter(int size, object value)
        {
            Size = size;
            Value = value;
        }

        internal int Size { get; }
        internal object Value { get; }
    }
}
