/*
 * Describes the dispatch table TblEntDes as a typed DataSet with a single table of eighteen
 * columns: an int key, fourteen strings, two dates and a double. A new row comes from
 * NewTblEntDesRow, gets its fields through the typed setters and joins the table through
 * AddTblEntDesRow. The two overrides make every row the table builds a TblEntDesRow, so those
 * casts hold. clsDuiEN.Guardar reads this column collection to build its INSERT, so the column
 * names here must match the database table.
 */
using System;
using System.Data;

namespace GESDES.Datos.GesDesPD
{
    /// <summary>The GESDES database as a typed DataSet: the dispatches of TblEntDes.</summary>
    public class EsquemaBD : DataSet
    {
        public EsquemaBD()
        {
            DataSetName = "EsquemaBD";
            TblEntDes = new TblEntDesDataTable();
            Tables.Add(TblEntDes);
        }

        public TblEntDesDataTable TblEntDes { get; private set; }

        public class TblEntDesDataTable : DataTable
        {
            public TblEntDesDataTable() : base("TblEntDes")
            {
                // Column order is the order of the INSERT column list that clsDuiEN.Guardar builds
                // from this collection. CveEntDes is the key that Guardar overwrites with the next
                // number after the last one in use.
                Columns.Add("CveEntDes", typeof(int));
                // The strings in each array become string columns in array order, placed around
                // the typed columns, so moving a name between arrays changes both its type and its
                // position.
                foreach (string columna in new[] { "AduEntDes", "DecNitDes", "DOCADJDES", "NumRefDes", "TpoPolDes", "ImpNitDes", "ValNumDes" })
                    Columns.Add(columna, typeof(string));
                Columns.Add("ValFecDes", typeof(DateTime));
                Columns.Add("TotPagDes", typeof(double));
                Columns.Add("RegNumDes", typeof(string));
                Columns.Add("RegFecDes", typeof(DateTime));
                foreach (string columna in new[] { "RecNumDes", "ImpNomDes", "ImpDi1Des", "ImpDi2Des", "ImpCiuDes", "ImpIdeDes" })
                    Columns.Add(columna, typeof(string));
            }

            /// <summary>
            /// The returned row is detached, with every column DBNull until set. It is saved only
            /// after AddTblEntDesRow puts it in the Added state, which is the only state Guardar
            /// selects.
            /// </summary>
            public TblEntDesRow NewTblEntDesRow() { return (TblEntDesRow)NewRow(); }

            public void AddTblEntDesRow(TblEntDesRow row) { Rows.Add(row); }

            protected override Type GetRowType() { return typeof(TblEntDesRow); }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new TblEntDesRow(builder); }
        }

        public class TblEntDesRow : DataRow
        {
            internal TblEntDesRow(DataRowBuilder builder) : base(builder) { }

            /// <summary>
            /// Each getter casts the stored object, so reading a column that is still DBNull throws
            /// InvalidCastException. Each setter stores the value without a check beyond the
            /// column's type.
            /// </summary>
            public int CveEntDes { get { return (int)this["CveEntDes"]; } set { this["CveEntDes"] = value; } }
            public string AduEntDes { get { return (string)this["AduEntDes"]; } set { this["AduEntDes"] = value; } }
            public string DecNitDes { get { return (string)this["DecNitDes"]; } set { this["DecNitDes"] = value; } }
            public string DOCADJDES { get { return (string)this["DOCADJDES"]; } set { this["DOCADJDES"] = value; } }
            public string NumRefDes { get { return (string)this["NumRefDes"]; } set { this["NumRefDes"] = value; } }
            public string TpoPolDes { get { return (string)this["TpoPolDes"]; } set { this["TpoPolDes"] = value; } }
            public string ImpNitDes { get { return (string)this["ImpNitDes"]; } set { this["ImpNitDes"] = value; } }
            public string ValNumDes { get { return (string)this["ValNumDes"]; } set { this["ValNumDes"] = value; } }
            public DateTime ValFecDes { get { return (DateTime)this["ValFecDes"]; } set { this["ValFecDes"] = value; } }
            public double TotPagDes { get { return (double)this["TotPagDes"]; } set { this["TotPagDes"] = value; } }
            public string RegNumDes { get { return (string)this["RegNumDes"]; } set { this["RegNumDes"] = value; } }
            public DateTime RegFecDes { get { return (DateTime)this["RegFecDes"]; } set { this["RegFecDes"] = value; } }
            public string RecNumDes { get { return (string)this["RecNumDes"]; } set { this["RecNumDes"] = value; } }
            public string ImpNomDes { get { return (string)this["ImpNomDes"]; } set { this["ImpNomDes"] = value; } }
            public string ImpDi1Des { get { return (string)this["ImpDi1Des"]; } set { this["ImpDi1Des"] = value; } }
            public string ImpDi2Des { get { return (string)this["ImpDi2Des"]; } set { this["ImpDi2Des"] = value; } }
            public string ImpCiuDes { get { return (string)this["ImpCiuDes"]; } set { this["ImpCiuDes"] = value; } }
            public string ImpIdeDes { get { return (string)this["ImpIdeDes"]; } set { this["ImpIdeDes"] = value; } }

            /// <summary>
            /// These two columns have a null check, so a caller can test them before using a getter
            /// that would throw on DBNull. Other columns need DataRow.IsNull directly.
            /// </summary>
            public bool IsImpNitDesNull() { return IsNull("ImpNitDes"); }

            public bool IsImpNomDesNull() { return IsNull("ImpNomDes"); }
        }
    }
}
