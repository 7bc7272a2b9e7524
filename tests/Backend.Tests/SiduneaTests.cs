/*
 * Tests the Sidunea import path: parsing a NUL-separated list file of recovered declarations into
 * a dataset, filling importer data, saving the list into its key range, and looking up tariff
 * items. Each test writes its lines to the temporary file created for its instance, and Dispose
 * deletes that file. The database is emptied first through DatosTests.Limpiar and read back with
 * the shared helpers. Sharing the "db" collection keeps these tests from running alongside
 * DatosTests.
 */
using System;
using System.IO;
using System.Linq;
using GESDES.Sidunea;
using Xunit;
using static Backend.Tests.DatosTests;

namespace Backend.Tests
{
    [Collection("db")]
    public class SiduneaTests : IDisposable
    {
        private readonly string lista = Path.GetTempFileName();

        public SiduneaTests() { Limpiar(); }

        public void Dispose() { File.Delete(lista); }

        /// <summary>
        /// Builds one record of eleven NUL-separated fields. The parser splits the reference at the
        /// slash into two parts and turns the validation and registration fields into numbers
        /// without the space ("A123", "R77") plus their dates. The recibo argument can be made too
        /// long to store.
        /// </summary>
        internal static string Linea(string nit, int items, string recibo = "REC-9")
        {
            return string.Join("\0", "201", "1020", "C-12/2026-201-55", "IM4", items.ToString(), nit, "-", "A 123 2026-01-15", "1500.5", "R 77 2026-01-16", recibo);
        }

        /// <summary>
        /// A fresh instance is used for each load, so earlier records never carry over.
        /// </summary>
        private ListaDuiRecuperadosEN Cargar(params string[] lineas)
        {
            File.WriteAllLines(lista, lineas);
            var dui = new ListaDuiRecuperadosEN();
            dui.CargarListado(lista);
            return dui;
        }

        [Fact]
        public void TariffItemIsFoundByCode()
        {
            Sql("INSERT INTO TblEntAra VALUES ('0101.21.00.00', 'Caballos reproductores', 'u')");
            // DatosPartida returns code, description and unit, or null for an unknown code.
            Assert.Equal(new[] { "0101.21.00.00", "Caballos reproductores", "u" }, DatosSidunea.DatosPartida("0101.21.00.00"));
            Assert.Null(DatosSidunea.DatosPartida("9999"));

            var config = Path.GetTempFileName();
            // A second AppDomain gets a copy of the configuration with Port=3316 replaced by
            // Port=1, so the server cannot be reached from there. The lookup then yields null
            // instead of throwing, and SetData/GetData carry that result back across domains.
            File.WriteAllText(config, File.ReadAllText(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile).Replace("Port=3316", "Port=1"));
            var fuera = AppDomain.CreateDomain("fuera", null, new AppDomainSetup { ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, ConfigurationFile = config });
            fuera.DoCallBack(() => AppDomain.CurrentDomain.SetData("partida", DatosSidunea.DatosPartida("0101.21.00.00")));
            Assert.Null(fuera.GetData("partida"));
            AppDomain.Unload(fuera);
            File.Delete(config);
        }

        [Fact]
        public void ListFileIsParsedLineByLine()
        {
            var dui = Cargar(Linea("45678", 3), Linea("98765", 1));
            Assert.Equal(2, dui.Contar());
            Assert.Equal(new[] { 3, 1 }, dui.nroItems);
            Assert.Equal("98765", dui.NitImportador(1));
            // Loaded rows get negative temporary keys: -1 for the first, -2 for the second.
            var fila = (GESDES.Datos.GesDesPD.EsquemaBD.TblEntDesRow)dui.ds.TblEntDes.Rows[1];
            Assert.Equal(new object[] { -2, "C-12", "2026-201-55", "A123", new DateTime(2026, 1, 15), 1500.5, "R77", new DateTime(2026, 1, 16), "REC-9" },
                new object[] { fila.CveEntDes, fila.DOCADJDES, fila.NumRefDes, fila.ValNumDes, fila.ValFecDes, fila.TotPagDes, fila.RegNumDes, fila.RegFecDes, fila.RecNumDes });
            // A reference without a slash fails the whole load with an Exception carrying this
            // message prefix.
            var error = Assert.Throws<Exception>(() => Cargar("201\01020\0sin barra"));
            Assert.StartsWith("Problems parsing source file: ", error.Message);
        }

        [Fact]
        public void FilledImporterNameIsReadBack()
        {
            var dui = Cargar(Linea("45678", 3));
            Assert.True(dui.LlenarDatosImportador(new[] { "45678", "Importadora Andina", "Av. 1", "Av. 2", "La Paz", "ID9" }, 0));
            Assert.Equal("Importadora Andina", dui.NomImportador(0));
            // An index past the loaded records yields text starting "Error : " rather than an
            // exception.
            Assert.StartsWith("Error : ", dui.NomImportador(4));
        }

        [Fact]
        public void ListIsSavedInItsKeyRangeInOneTransaction()
        {
            var dui = Cargar(Linea("45678", 3), Linea("98765", 1));
            // An empty string means success. The plain save numbers rows from 1000001 and the FH
            // save from 2000001, and saving the same dataset twice adds a second row.
            Assert.Equal("", dui.GuardarListado(dui.ds));
            var fh = Cargar(Linea("22222", 2));
            Assert.Equal("", fh.GuardarListado_FH(fh.ds));
            Assert.Equal("", fh.GuardarListado_FH(fh.ds));
            // The 40-character receipt makes this save fail, and the final listing shows that the
            // valid first record of the list is not stored either.
            var malo = Cargar(Linea("33333", 1), Linea("44444", 1, new string('x', 40)));
            Assert.NotEqual("", malo.GuardarListado(malo.ds));
            Assert.Equal("1000001:45678 1000002:98765 2000001:22222 2000002:22222",
                string.Join(" ", Db("SELECT CONCAT(CVEENTDES, ':', IMPNITDES) FROM tblentdes ORDER BY CVEENTDES")));
        }

        /// <summary>
        /// Returns the first column of each row as text.
        /// </summary>
        private static string[] Db(string sql)
        {
            var tabla = MySql.Data.MySqlClient.MySqlHelper.ExecuteDataset(Gesdes, sql).Tables[0];
            return tabla.Rows.Cast<System.Data.DataRow>().Select(r => Convert.ToString(r[0])).ToArray();
        }
    }
}
