/*
 * Runs a console walk through the data layer. It prints two settings read through ConSistemaPD,
 * stores the offices DataSet from AduanaPD in a CacheManager and reads it back, and loads a DUI
 * list from the file named by the first argument. It then looks up the tariff code given as the
 * second argument and saves the list. The exit code is 2 for a wrong argument count, 0 when the
 * save returns an empty string, and 1 otherwise.
 */
using System;
using System.Data;
using GDESPACHO.Common;
using GESDES.Datos.GesDesPD;
using GESDES.Datos.SiduneaPD;
using GESDES.Sidunea;
using GESDES.Utils;
using LocalCaching;

namespace GesdesDemo
{
    /// <summary>
    /// Reads the agency's settings, caches the customs offices, loads a list of recovered DUIs,
    /// looks up a tariff item and saves the list, on the database that the .config names.
    /// </summary>
    internal static class Program
    {
        private static int Main(string[] args)
        {
            if (args.Length != 2)
            {
                Console.Error.WriteLine("usage: GesdesDemo.exe LIST_FILE TARIFF_CODE");
                return 2;
            }
            string conexion = Config.GetCadenaConexion();
            ConSistemaPD sistema = new ConSistemaPD(conexion);
            Console.WriteLine("Agency: " + sistema.GetNombreAgencia());
            Console.WriteLine("Declarant: " + sistema.GetDeclarante());

            CacheManager cache = new CacheManager();
            // The read that follows must use the same name and hash, "aduanas" and "todas", to
            // find this entry. If the stored data has no TblAduLst table, Tables returns null and
            // the count line throws.
            cache.storeDataset("aduanas", "todas", new DateAndVersion(DateTime.Now, "1"), new AduanaPD(conexion, null, "").DataSet);
            DataTable aduanas = cache.retrieveDataset("aduanas", "todas", typeof(DataSet)).Tables["TblAduLst"];
            Console.WriteLine("Customs offices read back from the cache: " + aduanas.Rows.Count);
            foreach (DataRow aduana in aduanas.Rows)
                Console.WriteLine("  " + aduana["DESTBLADU"]);

            ListaDuiRecuperadosEN lista = new ListaDuiRecuperadosEN();
            lista.CargarListado(args[0]);
            for (int i = 0; i < lista.Contar(); i++)
                Console.WriteLine("DUI " + (i + 1) + ": importer NIT " + lista.NitImportador(i));

            string[] partida = DatosSidunea.DatosPartida(args[1]);
            // A null result from DatosPartida is reported as not found. Otherwise the values are
            // joined with " | ".
            Console.WriteLine(partida == null ? "Tariff item " + args[1] + ": not found" : "Tariff item: " + string.Join(" | ", partida));

            // An empty string is taken as success, and any other value is printed as the failure
            // reason. The exit code follows the same test.
            string resultado = lista.GuardarListado(lista.ds);
            Console.WriteLine(resultado == "" ? "List saved" : "List not saved: " + resultado);
            Console.WriteLine("Virtual machine: " + Equipo.EsVirtual());
            return resultado == "" ? 0 : 1;
        }
    }
}
