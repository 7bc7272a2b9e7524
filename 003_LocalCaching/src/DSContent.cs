/*
 * Defines the cache index as a DataSet that holds one table, Content, with six columns added in a
 * fixed order. The table's overrides make every row it builds a ContentRow, whose properties read
 * those columns by name.
 */
using System;
using System.Data;

namespace LocalCaching
{
    /// <summary>The cache index: one Content row per cached name and parameter hash.</summary>
    public class DSContent : DataSet
    {
        public DSContent()
        {
            DataSetName = "DSContent";
            Content = new ContentDataTable();
            // The table is registered under the name "Content", and the index is looked up by that
            // name, as in Tables["Content"].
            Tables.Add(Content);
        }

        public ContentDataTable Content { get; private set; }

        public class ContentDataTable : DataTable
        {
            public ContentDataTable() : base("Content")
            {
                Columns.Add("Name", typeof(string));
                Columns.Add("ParamHash", typeof(string));
                Columns.Add("Timestamp", typeof(DateTime));
                Columns.Add("Version", typeof(string));
                Columns.Add("FileName", typeof(string));
                Columns.Add("HitCount", typeof(int));
            }

            public ContentRow AddContentRow(string name, string paramHash, DateTime timestamp, string version, string fileName, int hitCount)
            {
                var row = (ContentRow)NewRow();
                // ItemArray is filled by position, so the argument order must match the column
                // order set in the constructor. Reordering either one would put values under the
                // wrong columns or fail on type conversion.
                row.ItemArray = new object[] { name, paramHash, timestamp, version, fileName, hitCount };
                Rows.Add(row);
                return row;
            }

            /// <summary>
            /// This override and NewRowFromBuilder make NewRow and row loading produce ContentRow,
            /// so the cast in AddContentRow and the casts that callers make hold.
            /// </summary>
            protected override Type GetRowType() { return typeof(ContentRow); }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ContentRow(builder); }
        }

        public class ContentRow : DataRow
        {
            internal ContentRow(DataRowBuilder builder) : base(builder) { }

            /// <summary>
            /// Each getter casts the raw value, so a DBNull field throws InvalidCastException
            /// instead of returning null. Only HitCount can be changed after the row is added.
            /// </summary>
            public string Name { get { return (string)this["Name"]; } }

            public string ParamHash { get { return (string)this["ParamHash"]; } }

            public DateTime Timestamp { get { return (DateTime)this["Timestamp"]; } }

            public string Version { get { return (string)this["Version"]; } }

            public string FileName { get { return (string)this["FileName"]; } }

            public int HitCount { get { return (int)this["HitCount"]; } set { this["HitCount"] = value; } }
        }
    }
}
