// Stand-in for the Jet OLE DB provider (System.Data.OleDb) over SQLite.
// Reads every row into memory at once, with the values in Jet's types: Long and counts as
// Int32, Yes/No as Boolean, dates as DateTime, numbers with a fraction as Double.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Globalization;
using Mono.Data.Sqlite;

public sealed class OleDbDataReader : DbDataReader
{
    private readonly string[] names;
    private readonly Type[] types;
    private readonly DataTable schema;
    private readonly List<object[]> rows = new List<object[]>();
    private readonly int recordsAffected;
    private int position = -1;
    private bool closed;

    internal OleDbDataReader(SqliteDataReader reader)
    {
        int count = reader.FieldCount;
        names = new string[count];
        types = new Type[count];
        bool[] declared = new bool[count];
        for (int i = 0; i < count; i++)
        {
            names[i] = reader.GetName(i);
            types[i] = JetType(reader.GetFieldType(i));
            declared[i] = reader.GetDataTypeName(i) != "";
        }
        if (count > 0)
            schema = reader.GetSchemaTable();

        while (reader.Read())
        {
            object[] row = new object[count];
            for (int i = 0; i < count; i++)
                row[i] = JetValue(reader, i, types[i]);
            rows.Add(row);
        }
        recordsAffected = reader.RecordsAffected;

        // A column without a declared type (count(*), max(), 1+1) takes the type of its values.
        for (int i = 0; i < count; i++)
        {
            if (declared[i])
                continue;
            foreach (object[] row in rows)
            {
                if (!(row[i] is DBNull))
                {
                    types[i] = row[i].GetType();
                    break;
                }
            }
        }
        if (schema != null)
        {
            schema.Columns[SchemaTableColumn.DataType].ReadOnly = false;
            foreach (DataRow info in schema.Rows)
                info[SchemaTableColumn.DataType] = types[Convert.ToInt32(info[SchemaTableColumn.ColumnOrdinal])];
        }
    }

    private static Type JetType(Type type)
    {
        if (type == typeof(long))
            return typeof(int);
        if (type == typeof(float))
            return typeof(double);
        return type;
    }

    private static object JetValue(SqliteDataReader reader, int i, Type type)
    {
        object value;
        try
        {
            value = reader.GetValue(i);
        }
        catch (FormatException)
        {
            // A DATETIME column holding text that is not 'yyyy-MM-dd HH:mm:ss', or a number.
            try
            {
                value = reader.GetString(i);
            }
            catch (InvalidCastException)
            {
                value = reader.GetDouble(i);
            }
        }
        if (value is DBNull)
            return value;
        if (type == typeof(DateTime) && !(value is DateTime))
            return ToDate(value);
        if (value is long)
        {
            long number = (long)value;
            if (number >= int.MinValue && number <= int.MaxValue)
                return (int)number;
        }
        if (value is float)
            return reader.GetDouble(i);
        return value;
    }

    private static object ToDate(object value)
    {
        DateTime date;
        string text = value as string;
        if (text != null)
        {
            if (DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, out date))
                return date;
            return DBNull.Value;
        }
        // Jet keeps a date as a number of days since 1899-12-30.
        double days = Convert.ToDouble(value);
        if (days > -657435.0 && days < 2958466.0)
            return DateTime.FromOADate(days);
        return DBNull.Value;
    }

    public override int FieldCount
    {
        get { return names.Length; }
    }

    public override bool HasRows
    {
        get { return rows.Count > 0; }
    }

    public override bool IsClosed
    {
        get { return closed; }
    }

    public override int RecordsAffected
    {
        get { return recordsAffected; }
    }

    public override int Depth
    {
        get { return 0; }
    }

    public override object this[int ordinal]
    {
        get { return GetValue(ordinal); }
    }

    public override object this[string name]
    {
        get { return GetValue(GetOrdinal(name)); }
    }

    public override bool Read()
    {
        if (position < rows.Count)
            position++;
        return position < rows.Count;
    }

    public override bool NextResult()
    {
        return false;
    }

    public override void Close()
    {
        closed = true;
    }

    public override DataTable GetSchemaTable()
    {
        return schema;
    }

    public override string GetName(int ordinal)
    {
        return names[ordinal];
    }

    public override int GetOrdinal(string name)
    {
        for (int i = 0; i < names.Length; i++)
            if (names[i] == name)
                return i;
        for (int i = 0; i < names.Length; i++)
            if (string.Equals(names[i], name, StringComparison.OrdinalIgnoreCase))
                return i;
        throw new IndexOutOfRangeException(name);
    }

    public override Type GetFieldType(int ordinal)
    {
        return types[ordinal];
    }

    /// <summary>
    /// Gives the .NET type name, such as Int32, whereas System.Data.OleDb gives the OLE DB type
    /// name, such as DBTYPE_I4.
    /// </summary>
    public override string GetDataTypeName(int ordinal)
    {
        return types[ordinal].Name;
    }

    public override object GetValue(int ordinal)
    {
        if (closed || position < 0 || position >= rows.Count)
            throw new InvalidOperationException("No data exists for the row/column.");
        return rows[position][ordinal];
    }

    public override int GetValues(object[] values)
    {
        int count = Math.Min(values.Length, names.Length);
        for (int i = 0; i < count; i++)
            values[i] = GetValue(i);
        return count;
    }

    public override bool IsDBNull(int ordinal)
    {
        return GetValue(ordinal) is DBNull;
    }

    public override string GetString(int ordinal)
    {
        return (string)GetValue(ordinal);
    }

    /// <summary>
    /// Converts any convertible value, such as a Double or numeric text, and the other typed
    /// getters here do the same. System.Data.OleDb throws InvalidCastException unless the column
    /// already has the requested type.
    /// </summary>
    public override int GetInt32(int ordinal)
    {
        return Convert.ToInt32(GetValue(ordinal));
    }

    public override DateTime GetDateTime(int ordinal)
    {
        return Convert.ToDateTime(GetValue(ordinal));
    }

    public override bool GetBoolean(int ordinal)
    {
        return Convert.ToBoolean(GetValue(ordinal));
    }

    public override short GetInt16(int ordinal)
    {
        return Convert.ToInt16(GetValue(ordinal));
    }

    public override long GetInt64(int ordinal)
    {
        return Convert.ToInt64(GetValue(ordinal));
    }

    public override double GetDouble(int ordinal)
    {
        return Convert.ToDouble(GetValue(ordinal));
    }

    public override float GetFloat(int ordinal)
    {
        return Convert.ToSingle(GetValue(ordinal));
    }

    public override decimal GetDecimal(int ordinal)
    {
        return Convert.ToDecimal(GetValue(ordinal));
    }

    public override byte GetByte(int ordinal)
    {
        return Convert.ToByte(GetValue(ordinal));
    }

    public override char GetChar(int ordinal)
    {
        return Convert.ToChar(GetValue(ordinal));
    }

    public override Guid GetGuid(int ordinal)
    {
        return (Guid)GetValue(ordinal);
    }

    /// <summary>
    /// Throws in this stub, as GetChars below does; System.Data.OleDb copies a binary or text
    /// column into the buffer.
    /// </summary>
    public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length)
    {
        throw new NotSupportedException();
    }

    public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length)
    {
        throw new NotSupportedException();
    }

    public override IEnumerator GetEnumerator()
    {
        return new DbEnumerator(this);
    }
}
