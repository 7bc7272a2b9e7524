/*
 * Loads a text listing of declarations into the inherited ds.TblEntDes table and reads or fills
 * importer fields on those rows. CargarListado must run first: it parses each line into a new row
 * and records that line's item count in nroItems. The lookup and fill methods pick rows by
 * position in the table, not by key. The two save methods hand a schema object to the inherited
 * save routines.
 */
using System;
using System.IO;
using GESDES.Datos.GesDesPD;

namespace GESDES.Sidunea
{
    public class ListaDuiRecuperadosEN : clsDuiEN
    {
        /// <summary>
        /// Item count per loaded line, in file order; index 0 holds the first line.
        /// </summary>
        public int[] nroItems;

        public ListaDuiRecuperadosEN()
        {}

        public int Contar()
        {
            return ds.TblEntDes.Rows.Count;
        }

        public void CargarListado(string rutaArchivo)
        {
            try
            {
                StreamReader sr;
                int NoDespacho = 0;
                string Linea;

                // The using closes the file also when a line fails to parse.
                using (sr = new StreamReader(rutaArchivo))
                while ((Linea = sr.ReadLine()) != null)
                {
                    // The array is grown before the counter moves so that the slot for the current
                    // line exists, e.g. on the second line NoDespacho is -1, the array becomes
                    // length 2, and the line writes index 1.
                    if (NoDespacho == 0)
                        nroItems = new int[1];
                    else
                        Array.Resize(ref nroItems, Math.Abs(NoDespacho) + 1);
                    Linea = Linea.Trim();
                    // Row keys count down from -1, so the first line gets CveEntDes -1, the second
                    // -2.
                    NoDespacho--;
                    RecuperarDatosListado(Linea, NoDespacho);
                }
            }
            catch (Exception Ex)
            {
                // Any parse failure ends the load, and rows added before the failing line stay in
                // the table.
                throw new Exception("Problems parsing source file: " + Ex.Message);
            }
        }

        private void RecuperarDatosListado(string datosDui, int NoDespacho)
        {
            char sep = '\0';
            string[] sep2;
            // Fields are separated by the null character; arr[6] is never read.
            string[] arr = datosDui.Split(sep);
            EsquemaBD.TblEntDesRow myRow = ds.TblEntDes.NewTblEntDesRow();
            myRow.CveEntDes = NoDespacho;
            myRow.AduEntDes = arr[0].Trim();
            myRow.DecNitDes = arr[1].Trim();
            string[] arrDui = arr[2].Split('/');
            myRow.DOCADJDES = arrDui[0].Trim();
            myRow.NumRefDes = arrDui[1].Trim();
            myRow.TpoPolDes = arr[3].Trim();
            nroItems[Math.Abs(NoDespacho) - 1] = Convert.ToInt32(arr[4]);
            myRow.ImpNitDes = arr[5].Trim();
            sep = ' ';
            // Fields 7 and 9 hold three space-separated parts: the first two are joined with no
            // space into the number, and the third is parsed as the date.
            sep2 = arr[7].Trim().Split(sep);
            myRow.ValNumDes = sep2[0] + sep2[1];
            myRow.ValFecDes = Convert.ToDateTime(sep2[2]);
            myRow.TotPagDes = Convert.ToDouble(arr[8].Trim());
            sep2 = arr[9].Trim().Split(sep);
            myRow.RegNumDes = sep2[0] + sep2[1];
            myRow.RegFecDes = Convert.ToDateTime(sep2[2]);
            myRow.RecNumDes = arr[10].Trim();
            ds.TblEntDes.AddTblEntDesRow(myRow);
        }

        public string NomImportador(int noDespacho)
        {
            try
            {
                // A bad index or a failed cast becomes a returned "Error : " string rather than an
                // exception.
                EsquemaBD.TblEntDesRow row = (EsquemaBD.TblEntDesRow)(this.ds.TblEntDes.Rows[noDespacho]);
                if (row.IsImpNomDesNull()) { return ""; } else { return row.ImpNomDes; }
            }
            catch(Exception e) { return "Error : "+(e.InnerException ?? e).Message; }
        }

        public string NitImportador(int noDespacho)
        {
            // Unlike NomImportador, an out-of-range index throws here.
            EsquemaBD.TblEntDesRow row = (EsquemaBD.TblEntDesRow)(this.ds.TblEntDes.Rows[noDespacho]);
            if (row.IsImpNitDesNull()) { return ""; } else { return row.ImpNitDes; }
        }

        public bool LlenarDatosImportador(string[] datos, int noDespacho)
        {
            try
            {
                // datos[0] is not used; a short array or a bad index returns false.
                EsquemaBD.TblEntDesRow row = (EsquemaBD.TblEntDesRow)(this.ds.TblEntDes.Rows[noDespacho]);
                row.ImpNomDes = datos[1];
                row.ImpDi1Des = datos[2];
                row.ImpDi2Des = datos[3];
                row.ImpCiuDes = datos[4];
                row.ImpIdeDes = datos[5];
                return true;
            }
            catch { return false; }
        }

        public string GuardarListado(EsquemaBD listadoActual)
        {
            return GuardarDatosDui(listadoActual);
        }

        public string GuardarListado_FH(EsquemaBD listadoActual)
        {
            return GuardarDatosDui_FH(listadoActual);
        }
    }
}
