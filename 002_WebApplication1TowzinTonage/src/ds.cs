/*
 * Keeps the licence table in a hand-written typed DataSet and moves it to and from PostgreSQL. ds
 * builds one table, oLegalValue, keyed by an int id, with two int columns and the rest strings,
 * and its rows come out as oLegalValueRow through the GetRowType and NewRowFromBuilder overrides.
 * oLegalValueTableAdapter fills and updates that table through one SELECT ordered by id, and
 * SelectKol calls database functions one at a time, each on a new connection built from the same
 * connection string.
 */
using System.Configuration;
using System.Data;
using System.Linq;
using Npgsql;

namespace WebApplication1TowzinTonage
{
    // Typed DataSet of the licence table, with the members that the renewal form uses.
    public class ds : DataSet
    {
        public ds()
        {
            Tables.Add(oLegalValue);
        }

        public oLegalValueDataTable oLegalValue { get; } = new oLegalValueDataTable();

        public class oLegalValueDataTable : DataTable
        {
            public oLegalValueDataTable() : base("oLegalValue")
            {
                // Columns.Add returns the new column, so id is created and made the key in one
                // step; with a key, Fill refreshes rows whose id is already present instead of
                // adding duplicates.
                PrimaryKey = new[] { Columns.Add("id", typeof(int)) };
                Columns.Add("xExpR", typeof(int));
                Columns.Add("xT", typeof(int));
                foreach (string name in "xk1 xk2 xk3 xExpD xST1 xST2 xST3 xRT1 xRT2 xRT3 xg1 xg2 xg3 xg4 xg5 xp1 xp2 xp3 xp4 xp5 xSaghRec xSD xED xESD xRDM xChRCHash".Split(' '))
                    Columns.Add(name, typeof(string));
            }

            /// <summary>
            /// Indexes Rows by position, not by id.
            /// </summary>
            public oLegalValueRow this[int index] => (oLegalValueRow)Rows[index];

            protected override System.Type GetRowType() => typeof(oLegalValueRow);

            /// <summary>
            /// Makes NewRow and Fill build oLegalValueRow objects, which the cast in the indexer
            /// relies on.
            /// </summary>
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) => new oLegalValueRow(builder);
        }

        public class oLegalValueRow : DataRow
        {
            internal oLegalValueRow(DataRowBuilder builder) : base(builder)
            {
            }

            /// <summary>
            /// Each property casts the cell directly, so reading a cell that holds DBNull throws
            /// InvalidCastException; columns without a property here are read by name.
            /// </summary>
            public string xExpD { get => (string)this["xExpD"]; set => this["xExpD"] = value; }
            public int xExpR { get => (int)this["xExpR"]; set => this["xExpR"] = value; }
            public string xST1 { get => (string)this["xST1"]; set => this["xST1"] = value; }
            public string xST2 { get => (string)this["xST2"]; set => this["xST2"] = value; }
            public string xST3 { get => (string)this["xST3"]; set => this["xST3"] = value; }
            public string xRT1 { get => (string)this["xRT1"]; set => this["xRT1"] = value; }
            public string xRT2 { get => (string)this["xRT2"]; set => this["xRT2"] = value; }
            public string xRT3 { get => (string)this["xRT3"]; set => this["xRT3"] = value; }
        }
    }
}

namespace WebApplication1TowzinTonage.dsTableAdapters
{
    // Reads and writes the licence table in PostgreSQL, through the connection string in the
    // program's .config file.
    public class oLegalValueTableAdapter
    {
        internal const string ConnectionName = "TozinConnectionString";

        public bool ClearBeforeFill { get; set; }

        internal static NpgsqlConnection Connection() => new NpgsqlConnection(ConfigurationManager.ConnectionStrings[ConnectionName].ConnectionString);

        static NpgsqlDataAdapter Adapter(NpgsqlConnection connection)
        {
            var adapter = new NpgsqlDataAdapter("SELECT * FROM \"oLegalValue\" ORDER BY id", connection);
            // Constructing the builder attaches it to the adapter, which then gets INSERT, UPDATE
            // and DELETE commands generated from the SELECT; Update needs them, and UPDATE and
            // DELETE rely on the id key.
            new NpgsqlCommandBuilder(adapter);
            return adapter;
        }

        public int Fill(ds.oLegalValueDataTable table)
        {
            // Without ClearBeforeFill, rows already in the table stay, and those whose id comes
            // back are refreshed.
            if (ClearBeforeFill)
                table.Clear();
            // The adapter opens a closed connection itself and closes it again after the fill, so
            // no Open call is needed.
            using (NpgsqlConnection connection = Connection())
                return Adapter(connection).Fill(table);
        }

        public int Update(ds.oLegalValueDataTable table)
        {
            // Sends each added, changed or deleted row and returns the number of rows affected.
            using (NpgsqlConnection connection = Connection())
                return Adapter(connection).Update(table);
        }
    }

    // The database functions that the renewal form calls, each selected by name with its
    // arguments as parameters.
    public class SelectKol
    {
        static object Scalar(string function, params string[] arguments)
        {
            // Only the function name goes into the SQL text, inside double quotes, which makes
            // PostgreSQL match its case exactly; the arguments become parameters @p0, @p1 and so
            // on. Example: Scalar("KodRt1", "a", "b") runs SELECT "KodRt1"(@p0, @p1).
            using (NpgsqlConnection connection = oLegalValueTableAdapter.Connection())
            using (var command = new NpgsqlCommand("SELECT \"" + function + "\"(" + string.Join(", ", arguments.Select((a, i) => "@p" + i)) + ")", connection))
            {
                for (int i = 0; i < arguments.Length; i++)
                    command.Parameters.AddWithValue("p" + i, arguments[i]);
                connection.Open();
                return command.ExecuteScalar();
            }
        }

        /// <summary>
        /// ExecuteScalar gives DBNull when the function returns SQL NULL, and this cast to string
        /// would then throw.
        /// </summary>
        public string xDate() => (string)Scalar("xDate");
        public object S1() => Scalar("S1");
        public object S2() => Scalar("S2");
        public object S3() => Scalar("S3");
        public object KodRt1(params string[] codes) => Scalar("KodRt1", codes);
        public object KodRt2(params string[] serials) => Scalar("KodRt2", serials);
        public object KodRt3(params string[] codes) => Scalar("KodRt3", codes);
        public object Rt12(string code) => Scalar("Rt12", code);
        public object Rt3(string code) => Scalar("Rt3", code);
        public object UP(params string[] values) => Scalar("UP", values);
        public object USD() => Scalar("USD");
        public object UED() => Scalar("UED");
        public object ESD() => Scalar("ESD");
        public object RDM() => Scalar("RDM");
        public object COUNTx() => Scalar("COUNTx");
    }
}
