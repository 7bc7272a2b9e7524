/*
 * Exercises the GESDES data providers against a live MySQL database named by the GESDES connection
 * string. It covers the ConSistemaPD settings and counter readers, the ConfigGeneralPD and
 * catalogue providers that load a DataSet and save it back, and the fallbacks when the server
 * cannot be reached. Each test starts from tables emptied by Limpiar, and SiduneaTests also uses
 * the static Sql, Scalar and Limpiar helpers. Both classes sit in the "db" xUnit collection, so
 * xUnit does not run them in parallel and their deletes cannot interfere with each other.
 */
using System;
using System.Configuration;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using GESDES.Datos;
using GESDES.Datos.GesDesPD;
using GESDES.Datos.SiduneaPD;
using Xunit;
using Db = MySql.Data.MySqlClient.MySqlHelper;

namespace Backend.Tests
{
    [Collection("db")]
    public class DatosTests
    {
        /// <summary>
        /// Read once, when the type is first used; every helper and provider here takes this same
        /// string, so all tests work on one database.
        /// </summary>
        internal static readonly string Gesdes = ConfigurationManager.ConnectionStrings["GESDES"].ConnectionString;
        private readonly ConSistemaPD sistema = new ConSistemaPD(Gesdes);

        /// <summary>
        /// xUnit builds a new instance for each test, so the listed tables are cleared before every
        /// test; the expected counts and range floors below rely on starting empty.
        /// </summary>
        public DatosTests() { Limpiar(); }

        internal static void Limpiar()
        {
            foreach (var tabla in new[] { "TBLCONSIS", "tblentdes", "tblentimp", "TBLENTPFA", "TblAcuLst", "TblAduLst", "TblPaiLst", "TblTpoPol", "TblEntAra" })
                Sql("DELETE FROM " + tabla);
        }

        /// <summary>
        /// Scalar returns the first column of the first row, so a COUNT(*) arrives as a long, hence
        /// the 3L and 1L expectations.
        /// </summary>
        internal static void Sql(string text) { Db.ExecuteNonQuery(Gesdes, text); }

        internal static object Scalar(string text) { return Db.ExecuteScalar(Gesdes, text); }

        /// <summary>
        /// A provider keeps its rows in its DataSet under the name it reports in Tabla; tests edit
        /// these rows directly before calling GuardarDatos.
        /// </summary>
        private static DataTable Tabla(ProveedorDato proveedor) { return proveedor.DataSet.Tables[proveedor.Tabla]; }

        [Fact]
        public void SettingsReadersReturnTheStoredValueOrEmpty()
        {
            // GetGestion has no stored row and is expected to read as an empty string rather than
            // null.
            Sql("INSERT INTO TBLCONSIS (CVECONSIS, CARCONSIS) VALUES ('NITENTDEC', '1020'), ('NOMAGEDES', 'Agencia Sur'), ('ADUENTDES', '201')");
            Assert.Equal(new[] { "1020", "Agencia Sur", "201", "" },
                new[] { sistema.GetDeclarante(), sistema.GetNombreAgencia(), sistema.GetADUENTDES(), sistema.GetGestion() });
        }

        [Fact]
        public void SettersInsertAMissingKeyAndUpdateAPresentOne()
        {
            // The first call inserts the missing key, the second updates it and the third writes
            // the same value again; each reports 1 affected row.
            Assert.Equal(1, sistema.SetMARSINDATO("A"));
            Assert.Equal(1, sistema.SetMARSINDATO("B"));
            Assert.Equal(1, sistema.SetMARSINDATO("B"));
            Assert.Equal("B", sistema.GetMARSINDATO());
            sistema.SetDESCOMCNF(3, "x");
            sistema.SetDESCOMCNF(3, "y");
            Assert.Equal("y", sistema.GetDESCOMCNF(3));
            // Key 4 was never written, so it reads as empty; the COUNT below shows that repeated
            // sets reuse one row per key: MARSINDATO, DESCOMCNF 3 and the concept flag give 3.
            Assert.Equal("", sistema.GetDESCOMCNF(4));
            // The flag is stored from a bool but read back as an int, 1 or 0.
            sistema.SetMostrarConcepFac(true);
            Assert.Equal(1, sistema.GetMostrarConcepFac());
            sistema.SetMostrarConcepFac(false);
            Assert.Equal(0, sistema.GetMostrarConcepFac());
            Assert.Equal(3L, Scalar("SELECT COUNT(*) FROM TBLCONSIS"));
        }

        [Fact]
        public void RunningNumbersComeFromTheProcedures()
        {
            // Each call draws the next value, starting at 1 on empty tables, so successive calls
            // give 1 then 2.
            Assert.Equal("1", sistema.GetCorProforma());
            Assert.Equal("2", sistema.GetCorProforma());
            // Resetting to 41 makes the next automatic invoice number 42.
            sistema.SetResetNumAutomaticaPlaFac(41);
            Assert.Equal("42", sistema.GetNumFacAutomatico());
            Assert.Equal("1", sistema.GetCorProveedor());
            Assert.Equal(1, sistema.GetUltNroProveedor());
            Assert.Equal("1", sistema.GetCorCtaCliente());
            Assert.Equal("2", sistema.GetCorCtaCliente());
            Assert.Equal("1", sistema.GetCorPago());
        }

        [Fact]
        public void LastNumbersStayInTheirKeyRanges()
        {
            // With empty tables the readers return their floors: 0 for dispatches, 1000000 for
            // recovered ones, 2000000 for unofficial ones, and 1 for the proforma and invoice
            // counters.
            Assert.Equal(new[] { 0, 1000000, 2000000, 1, 1 }, new[] { sistema.GetUltNroDespacho(), sistema.GetUltNroDespRecuperado(), sistema.GetUltNroDespNoOficial(), sistema.GetUltNroProforma(), sistema.GetCorPlaFac() });
            Sql("INSERT INTO tblentdes (CVEENTDES, CVEENTPRO) VALUES (5, 7), (999999, 3), (1000500, 90), (2000300, 95)");
            Sql("INSERT INTO tblentimp VALUES (12), (10001)");
            Sql("INSERT INTO TBLENTPFA (CVEENTPFA, AUTDOSFAC, NUMFACPFA) VALUES (1, 'A', 10), (2, 'A', 11), (3, 'B', 50)");
            // Traced through the inserted rows: the dispatch maximum spans all keys (2000300);
            // recovered takes the highest key in the million range (1000500); the proforma number
            // comes only from keys below 1000000, giving 7 rather than 90 or 95; 10001 in
            // tblentimp is not counted, giving 12; the next invoice key is 3 + 1 = 4;
            // authorization 'A' tops out at 11, ignoring 'B' with 50.
            Assert.Equal(new[] { 2000300, 1000500, 2000300, 7, 12, 4, 11 }, new[] { sistema.GetUltNroDespacho(), sistema.GetUltNroDespRecuperado(),
                sistema.GetUltNroDespNoOficial(), sistema.GetUltNroProforma(), sistema.GetUltNroCliente(), sistema.GetCorPlaFac(), sistema.GetUltNroPlaFac("A") });
        }

        [Fact]
        public void InvoiceDateMustFitBetweenItsNeighbours()
        {
            // In series A, number 15 falls between number 10 (day 10) and number 20 (day 20). Day
            // 15 passes, day 10 passes so the lower bound is inclusive, and days 25 and 9 fail.
            // Row B 16 on day 2 would otherwise be the upper neighbour and reject day 15, so
            // neighbours come only from the same series. Number 31 has no later neighbour, so a
            // date after day 30 passes.
            Sql("INSERT INTO TBLENTPFA (CVEENTPFA, AUTDOSFAC, NUMFACPFA, FECENTPFA) VALUES (1, 'A', 5, '2026-01-01'), (2, 'A', 10, '2026-01-10'), " +
                "(3, 'A', 20, '2026-01-20'), (4, 'A', 30, '2026-01-30'), (5, 'B', 16, '2026-01-02')");
            Assert.True(sistema.GetFecFacValida(new DateTime(2026, 1, 15), 15, "A"));
            Assert.True(sistema.GetFecFacValida(new DateTime(2026, 1, 10), 15, "A"));
            Assert.False(sistema.GetFecFacValida(new DateTime(2026, 1, 25), 15, "A"));
            Assert.False(sistema.GetFecFacValida(new DateTime(2026, 1, 9), 15, "A"));
            Assert.True(sistema.GetFecFacValida(new DateTime(2026, 3, 1), 31, "A"));
        }

        [Fact]
        public void LogoAndListsAreReadAsSelected()
        {
            // With no LOGAGEDES row yet, GetLogo gives null.
            Assert.Null(sistema.GetLogo());
            var png = new MemoryStream();
            new Bitmap(3, 2).Save(png, System.Drawing.Imaging.ImageFormat.Png);
            // The logo is stored as PNG bytes in BLBCONSIS; GetLogo decodes them into an image
            // with the saved 3 by 2 size.
            Db.ExecuteNonQuery(Gesdes, "INSERT INTO TBLCONSIS (CVECONSIS, BLBCONSIS) VALUES ('LOGAGEDES', ?logo)", new MySql.Data.MySqlClient.MySqlParameter("?logo", png.ToArray()));
            Assert.Equal(new Size(3, 2), sistema.GetLogo().Size);

            Sql("INSERT INTO TBLCONSIS (CVECONSIS, CARCONSIS) VALUES ('EMIDOC1', 'Aduana'), ('EMIDOC2', 'Banco'), ('NOMAGEDES', 'x')");
            // Only the EMIDOC keys come back, in key order; NOMAGEDES is left out.
            Assert.Equal(new[] { "Aduana", "Banco" }, sistema.GetEmisorDocumentos().Rows.Cast<DataRow>().Select(r => (string)r["CarConSis"]));
            // These return column listings with a Field column; the invoice configuration lists
            // only NUMFACPFA, and the dispatch columns leave out the CVEENTDES key.
            Assert.Equal(new[] { "NUMFACPFA" }, sistema.GetConfigPlaFac().Rows.Cast<DataRow>().Select(r => (string)r["Field"]));
            var despacho = sistema.GetColumnasDespacho().Rows.Cast<DataRow>().Select(r => (string)r["Field"]).ToList();
            Assert.Contains("CVEENTPRO", despacho);
            Assert.DoesNotContain("CVEENTDES", despacho);
        }

        [Fact]
        public void ConfigGeneralSavesInOneTransactionAndKeepsTheLogo()
        {
            // NOMAGEDES carries a blob so the test can show that a save leaves it untouched.
            Sql("INSERT INTO TBLCONSIS (CVECONSIS, CARCONSIS, BLBCONSIS) VALUES ('DIRAGEDES', 'Calle 1', NULL), ('NOMAGEDES', 'Vieja', x'0102')");
            var una = new ConfigGeneralPD(Gesdes, "NOMAGEDES", "");
            var fila = Tabla(una).Rows.Cast<DataRow>().Single();
            fila["CARCONSIS"] = "Nueva";
            fila["BLBCONSIS"] = new byte[] { 9 };
            // The name change is written but the blob change is not: BLBCONSIS still holds 1, 2
            // afterwards.
            una.GuardarDatos();
            Assert.Equal("Nueva", sistema.GetNombreAgencia());
            Assert.Equal(new byte[] { 1, 2 }, Scalar("SELECT BLBCONSIS FROM TBLCONSIS WHERE CVECONSIS = 'NOMAGEDES'"));

            // A null key loads every row of the table, here the two inserted.
            var todas = new ConfigGeneralPD(Gesdes, null, "");
            Assert.Equal(2, Tabla(todas).Rows.Count);
            Tabla(todas).Rows[0]["CARCONSIS"] = "Calle 2";
            Tabla(todas).Rows[1]["CARCONSIS"] = "Otra";
            // Changing the stored name outside the provider makes its loaded row stale, so the
            // save raises DBConcurrencyException and also keeps it in Exception.
            Sql("UPDATE TBLCONSIS SET CARCONSIS = 'Cambiada' WHERE CVECONSIS = 'NOMAGEDES'");
            Assert.Throws<DBConcurrencyException>(() => todas.GuardarDatos());
            Assert.IsType<DBConcurrencyException>(todas.Exception);
            // The address edit is not kept either, so the failed save wrote nothing, and the
            // outside change survives.
            Assert.Equal("Calle 1", sistema.GetDireccionAgencia());
            Assert.Equal("Cambiada", sistema.GetNombreAgencia());
        }

        [Fact]
        public void CataloguesListFindFilterAndSaveTheEditableList()
        {
            Sql("INSERT INTO TblAduLst VALUES ('201', 'La Paz'), ('301', 'Oruro')");
            Sql("INSERT INTO TblAcuLst VALUES ('ALADI', 'Acuerdo regional', 'R1'), ('CAN', 'Comunidad Andina', 'R2')");
            Sql("INSERT INTO TblPaiLst VALUES ('AR', 'Argentina', 'k1', 'k2'), ('BO', 'Bolivia', 'k3', 'k4')");
            Sql("INSERT INTO TblTpoPol VALUES ('IM4', 'Importacion'), ('EX1', 'Exportacion')");

            // With a null key the description reads "code - description"; with a key the row
            // carries the plain description; the third argument filters rows by an expression over
            // the table's columns.
            Assert.Equal("201 - La Paz", Tabla(new AduanaPD(Gesdes, null, "")).Rows[0]["DESTBLADU"]);
            Assert.Equal("Oruro", Tabla(new AduanaPD(Gesdes, "301", "")).Rows[0]["DESTBLADU"]);
            Assert.Single(Tabla(new AduanaPD(Gesdes, null, "CVETBLADU = '301'")).Rows);
            Assert.Equal(2, Tabla(new AcuerdoPD(Gesdes, null, "")).Rows.Count);
            Assert.Equal("Comunidad Andina", Tabla(new AcuerdoPD(Gesdes, "CAN", "")).Rows[0]["DESTBLACU"]);
            Assert.Single(Tabla(new AcuerdoPD(Gesdes, null, "CVETBLREG = 'R1'")).Rows);
            // Rows follow code order: BO comes second, and EX1 sorts before IM4.
            Assert.Equal("BO - Bolivia", Tabla(new PaisPD(Gesdes, null, "")).Rows[1]["DESTBLPAI"]);
            Assert.Equal("Argentina", Tabla(new PaisPD(Gesdes, "AR", "")).Rows[0]["DesTblPai"]);
            Assert.Single(Tabla(new PaisPD(Gesdes, null, "key1 = 'k3'")).Rows);
            Assert.Equal("IM4 - Importacion", Tabla(new TipoPolizaPD(Gesdes, null, "")).Rows[1]["DesTpoPol"]);
            Assert.Equal("Exportacion", Tabla(new TipoPolizaPD(Gesdes, "EX1", "")).Rows[0]["DesTpoPol"]);
            Assert.Single(Tabla(new TipoPolizaPD(Gesdes, null, "DesTpoPol LIKE 'Imp%'")).Rows);

            // The bool constructors load the editable list; each gets one edit and one deletion
            // and is then saved, leaving a single row that holds "Cambiado" in column 1.
            foreach (ProveedorDato editable in new ProveedorDato[] { new AduanaPD(Gesdes, true), new AcuerdoPD(Gesdes, true), new PaisPD(Gesdes, true), new TipoPolizaPD(Gesdes, true) })
            {
                Tabla(editable).Rows[0][1] = "Cambiado";
                Tabla(editable).Rows[1].Delete();
                editable.GuardarDatos();
                Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM " + editable.Tabla));
                Assert.Equal("Cambiado", Scalar("SELECT " + Tabla(editable).Columns[1].ColumnName + " FROM " + editable.Tabla));
            }
            Sql("INSERT INTO TblPaiLst VALUES ('PE', 'Peru', NULL, NULL)");
            // GetCodPais finds the code by name and returns an empty string when no name matches.
            Assert.Equal(new[] { "PE", "" }, new[] { new PaisPD(Gesdes).GetCodPais("Peru"), new PaisPD(Gesdes).GetCodPais("Chile") });
        }

        [Fact]
        public void UnreachableServerGivesTheFallbacks()
        {
            // Port 1 leaves nothing to connect to.
            var fuera = new ConSistemaPD("Server=127.0.0.1;Port=1;Database=gesdes;Uid=gesdes;Pwd=gesdes;SslMode=None");
            // Each call fails to reach the server but returns instead of throwing: empty strings,
            // the floors 1, 1000000 and 2000000, 0 affected rows, false, and null for the logo and
            // the list.
            Assert.Equal(new object[] { "", "", 1, 1000000, 2000000, 0, false, null, null },
                new object[] { fuera.GetDeclarante(), fuera.GetCorProforma(), fuera.GetUltNroProforma(), fuera.GetUltNroDespRecuperado(),
                    fuera.GetUltNroDespNoOficial(), fuera.SetMARSINDATO("x"), fuera.GetFecFacValida(DateTime.Today, 1, "A"), fuera.GetLogo(), fuera.GetEmisorDocumentos() });
        }
    }
}
