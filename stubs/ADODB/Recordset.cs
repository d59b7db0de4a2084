// Stand-in for the ADODB COM interop: a forward-only recordset over the rows a command read.
using System.Data;

namespace Interop.ADODB
{
    public class Recordset
    {
        private DataTable _rows;
        private int _position;

        /// <summary>Null rows give a closed recordset, as ADO returns for a statement without results.</summary>
        internal Recordset(DataTable rows)
        {
            _rows = rows;
            Fields = new Fields(this);
        }

        public int State => _rows == null ? (int)ObjectStateEnum.adStateClosed : (int)ObjectStateEnum.adStateOpen;
        public bool BOF => OpenRows().Rows.Count == 0;
        public bool EOF => _position >= OpenRows().Rows.Count;
        public Fields Fields { get; }

        public void MoveNext()
        {
            if (EOF)
                throw new InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.");
            _position++;
        }

        public void Close()
        {
            OpenRows();
            _rows = null;
        }

        internal DataTable OpenRows() => _rows ?? throw new InvalidOperationException("Operation is not allowed when the object is closed.");

        internal DataRow CurrentRow => EOF ? throw new InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.") : _rows.Rows[_position];
    }

    public class Fields
    {
        private readonly Recordset _recordset;

        internal Fields(Recordset recordset) => _recordset = recordset;

        public int Count => _recordset.OpenRows().Columns.Count;

        /// <summary>A field by ordinal or by name.</summary>
        public Field this[object Index]
        {
            get
            {
                var columns = _recordset.OpenRows().Columns;
                var column = Index is string name ? columns[name] : columns[Convert.ToInt32(Index)];
                return new Field(_recordset, column ?? throw new IndexOutOfRangeException($"Item '{Index}' cannot be found in the collection."));
            }
        }
    }

    public class Field
    {
        private readonly Recordset _recordset;
        private readonly DataColumn _column;

        internal Field(Recordset recordset, DataColumn column)
        {
            _recordset = recordset;
            _column = column;
        }

        public string Name => _column.ColumnName;

        /// <summary>The value of the current row; a database null is DBNull.Value.</summary>
        public object Value => _recordset.CurrentRow[_column];

        public DataTypeEnum Type
        {
            get
            {
                var type = _column.DataType;
                if (type == typeof(Guid)) return DataTypeEnum.adGuid;
                if (type == typeof(byte[])) return DataTypeEnum.adVarBinary;
                switch (System.Type.GetTypeCode(type))
                {
                    case TypeCode.String: return DataTypeEnum.adVarWChar;
                    case TypeCode.Int16: return DataTypeEnum.adSmallInt;
                    case TypeCode.Int32: return DataTypeEnum.adInteger;
                    case TypeCode.Int64: return DataTypeEnum.adBigInt;
                    case TypeCode.Byte: return DataTypeEnum.adUnsignedTinyInt;
                    case TypeCode.Boolean: return DataTypeEnum.adBoolean;
                    case TypeCode.DateTime: return DataTypeEnum.adDBTimeStamp;
                    case TypeCode.Decimal: return DataTypeEnum.adNumeric;
                    case TypeCode.Double: return DataTypeEnum.adDouble;
                    case TypeCode.Single: return DataTypeEnum.adSingle;
                    default: return DataTypeEnum.adVariant;
                }
            }
        }
    }
}
