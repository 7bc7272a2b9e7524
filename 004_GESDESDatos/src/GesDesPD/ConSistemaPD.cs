/*
 * Reads and writes system settings kept as keyed rows in TBLCONSIS: text in carconsis, integer
 * flags and counters in INTCONSIS, and the logo image in BLBCONSIS. It also provides next or last
 * numbers for several entity tables and lists of configurable columns. Each public method makes
 * its own call through MySqlHelper with the inherited CadenaConexion and catches every failure
 * itself, returning a fallback such as "", 0, 1, a range start, null or false. Callers therefore
 * cannot tell a missing setting from a database error. Setters update first and insert only when
 * no row was affected, so a key is created the first time it is written. Dispatch keys in
 * tblentdes fall into three ranges: below 1000000, between 1000000 and 2000000, and above 2000000.
 */
using System;
using MySql.ApplicationBlocks.Data;

using System.Data;
using System.Drawing;
using System.IO;
using MySql.Data.MySqlClient;

namespace GESDES.Datos.GesDesPD
{
    /// <summary>
    /// Has no fields of its own. Each method runs one or two statements against the connection
    /// string and needs no earlier call.
    /// </summary>
    public class ConSistemaPD : ProveedorDato
    {
        #region Constructores

        public ConSistemaPD(string conexion)
            : base(conexion)
        {
        }
        #endregion

        #region Metodos publicos
        /// <summary>
        /// Like the other carconsis readers, a missing key makes ExecuteScalar return null.
        /// Convert.ToString turns that into an empty string, the same value a failed query gives.
        /// </summary>
        public string GetDeclarante()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='NITENTDEC' "));
            }
            catch
            {
                return "";
            }
        }
        public string GetDepDestino()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='DEPDESDES' "));
            }
            catch
            {
                return "";
            }
        }
        public string GetGestion()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='GESENTDES' "));
            }
            catch
            {
                return "";
            }
        }
        /// <summary>
        /// Returns the database server's date, not the client's, as text from Convert.ToString.
        /// GetFechaSistema uses now() with the local short-date format instead, and GetFecSistema
        /// reads a stored date setting.
        /// </summary>
        public string GetFecha()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "SELECT CURRENT_DATE;"));
            }
            catch
            {
                return "";
            }
        }
        public string GetURLDjva()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='URLDJVA' "));
            }
            catch
            {
                return "";
            }
        }
        public string GetFechaSistema()
        {
            try
            {
                DateTime fechaSistema;
                // A NULL or unconvertible value throws inside the try and yields an empty string.
                fechaSistema = Convert.ToDateTime(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select now() "));
                // ToShortDateString follows the current thread culture, so the same date can
                // produce different text on differently configured machines.
                return fechaSistema.ToShortDateString();
            }
            catch
            {
                return "";
            }
        }
        public string GetCorProforma()
        {
            try
            {
                MySqlParameter[] spParams = new MySqlParameter[1]; 
                spParams[0] = new MySqlParameter("?AUTOINC", MySqlDbType.Int32);
                spParams[0].Direction = ParameterDirection.Output; 
                // The procedure fills the ?AUTOINC output parameter. ExecuteScalar's own return
                // value is ignored, and the number is read from the parameter after the call.
                MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.StoredProcedure, "P_CORRELATIVO_PROFORMA", spParams);
                return spParams[0].Value.ToString();
            }
            catch (Exception ex)
            {
                // Failures are written to the console and reported as an empty string, so an empty
                // result means no number was produced.
                Console.WriteLine("{0} Exception caught.", ex);
                return "";
            }
        }
        public int GetUltNroProforma()
        {
            try
            {
                // Only rows whose CVEENTDES is below 1000000 are counted here; higher key ranges
                // are handled by GetUltNroDespRecuperado and GetUltNroDespNoOficial. With no
                // matching rows max() is NULL, which Convert.ToInt32 rejects, so the 1 fallback
                // applies then as well as when the query fails.
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select max(CVEENTPRO) from tblentdes where CVEENTDES<1000000"));
            }
            catch
            {
                return 1;
            }
        }
        public string GetCorCtaCliente()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.StoredProcedure, "P_CORRELATIVO_CTACLIENTE"));
            }
            catch
            {
                return "";
            }
        }
        public int GetUltNroCliente()
        {
            try
            {
                // Only keys below 10000 are considered. max() over no rows is NULL, which fails
                // the conversion and gives 1, as an error does.
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select max(CVEENTIMP) from tblentimp where CVEENTIMP<10000"));
            }
            catch
            {
                return 1;
            }
        }
        public int GetCorPlaFac()
        {
            try
            {
                // The next key is the current maximum plus one; an empty table gives the fallback 1.
                // Two callers reading at the same time get the same number.
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select max(CVEENTPFA) from TBLENTPFA")) + 1;
            }
            catch
            {
                return 1;
            }
        }
        public int GetUltNroPlaFac(string AUTDOSFAC)
        {
            try
            {
                // The maximum invoice number is taken only within the given AUTDOSFAC; an empty
                // result fails the conversion and gives the fallback 0, as an error does.
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select max(NUMFACPFA) from tblentpfa where AUTDOSFAC=?AUTDOSFAC", new MySqlParameter("?AUTDOSFAC", AUTDOSFAC)));
            }
            catch
            {
                return 0;
            }
        }
        /// <summary>
        /// Checks that an invoice date keeps the order of numbers within one authorization. The
        /// nearest higher-numbered invoice must not be dated earlier, and the nearest
        /// lower-numbered one must not be dated later. Any database or conversion failure returns
        /// false, so an error reads the same as an invalid date.
        /// </summary>
        public bool GetFecFacValida(DateTime fecFactura, int numFactura, string numAutorizacion)
        {
            try
            {
                // When no higher number exists the query returns no row and ExecuteScalar gives
                // null. Convert.ToDateTime(null) then yields DateTime.MinValue, which skips the
                // check below.
                DateTime fecMayorFac = Convert.ToDateTime(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select fecentpfa from tblentpfa where numfacpfa> " + numFactura + " and autdosfac=?numAutorizacion order by numfacpfa asc limit 1", new MySqlParameter("?numAutorizacion", numAutorizacion)));
                if (fecMayorFac != DateTime.MinValue)
                {
                    TimeSpan resta;
                    resta = (fecMayorFac - fecFactura);
                    // TimeSpan.Days truncates toward zero, so a difference of less than a full day
                    // counts as 0 and passes. For example, a next invoice dated two days before
                    // fecFactura gives -2 and fails.
                    if (resta.Days < 0)
                        return false; //Error en la fecha de la factura
                }
                DateTime fecMenorFac = Convert.ToDateTime(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select fecentpfa from tblentpfa where numfacpfa< " + numFactura + " and autdosfac=?numAutorizacion order by numfacpfa desc limit 1", new MySqlParameter("?numAutorizacion", numAutorizacion)));
                // With no lower-numbered invoice the scalar is null, giving MinValue, so nothing
                // limits the date from below.
                if (fecMenorFac == DateTime.MinValue)
                    return true;
                TimeSpan result;
                result = (fecMenorFac - fecFactura);
                // For example, a previous invoice dated three days after fecFactura gives 3 and
                // fails, while the same day gives 0 and passes.
                if (result.Days > 0)
                    return false; //Error en la fecha de la factura
                return true;
            }
            catch
            {
                return false;
            }
        }
        public string GetNumFacAutomatico()
        {
            try
            {
                MySqlParameter[] spParams = new MySqlParameter[1];
                spParams[0] = new MySqlParameter("?AUTOINC", MySqlDbType.Int32);
                spParams[0].Direction = ParameterDirection.Output;
                // Uses the same output-parameter pattern as GetCorProforma, with a different
                // procedure. The number is read from ?AUTOINC after the call.
                MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.StoredProcedure, "P_CORRELATIVO_PLAFAC", spParams);
                return spParams[0].Value.ToString();
            }
            catch (Exception ex)
            {
                Console.WriteLine("{0} Exception caught.", ex);
                return "";
            }
        }
        public string GetCorPago()
        {
            try {
                // Unlike GetCorProforma, the number is the procedure's scalar result rather than
                // an output parameter. No result gives null, which becomes an empty string.
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.StoredProcedure, "P_CORRELATIVO_PAGO")); }
            catch { return ""; }
        }
        public int GetUltNroPago()
        {
            // An empty table gives NULL, which Convert.ToInt32 rejects, so it gives 1 like a query failure.
            try { return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select max(CVEENTPAG) from tblentpag")); }
            catch { return 1; }
        }
        public string GetCorProveedor()
        {
            
            try
            {
                MySqlParameter[] spParams = new MySqlParameter[1];
                spParams[0] = new MySqlParameter("?AUTOINC", MySqlDbType.Int32);
                spParams[0].Direction = ParameterDirection.Output;
                // Same output-parameter pattern as GetCorProforma. A failure is logged to the
                // console and returns an empty string.
                MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.StoredProcedure, "P_TBLENTPRV_CORENTPRV", spParams);
                return spParams[0].Value.ToString();
            }
            catch (Exception ex)
            {
                Console.WriteLine("{0} Exception caught.", ex);
                return "";
            }
        }
        public int GetUltNroProveedor()
        {
            try
            {
                // Reads the stored counter CORENTPRV rather than a max() over a table. A missing
                // key gives null, which Convert.ToInt32 turns into 0, the same as an error.
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select INTCONSIS from TBLCONSIS WHERE CVECONSIS='CORENTPRV' "));
            }
            catch
            {
                return 0;
            }
        }
        public string GetFecSistema()
        {
            try
            {
                DateTime fechaSistema;
                // A missing key gives null, which Convert.ToDateTime turns into DateTime.MinValue.
                // The result is then that minimum date's text rather than an empty string, while a
                // NULL column value throws and does give "".
                fechaSistema = Convert.ToDateTime(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select fecconsis from TBLCONSIS WHERE CVECONSIS='FECCONSIS' "));
                return fechaSistema.ToShortDateString();
            }
            catch
            {
                return "";
            }
        }
        public DataTable GetEmisorDocumentos()
        {
            try
            {
                DataSet dSet = MySqlHelper.ExecuteDataset(CadenaConexion, CommandType.Text, "SELECT CveConSis,CarConSis FROM tblconsis where CveConSis like 'EMIDOC%'");
                // ExecuteDataset names its first result table "Table". It holds one row per key
                // beginning with EMIDOC, with the key and its text value.
                return dSet.Tables["Table"];
            }
            catch
            {
                return null;
            }
        }
        public string GetADUENTDES()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='ADUENTDES' "));
            }
            catch
            {
                return "";
            }
        }
        public string GetTPOPOLDES()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='TPOPOLDES' "));
            }
            catch
            {
                return "";
            }
        }
        public string GetMETVALITE()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='METVALITE' "));
            }
            catch
            {
                return "";
            }
        }
        public string GetMARSINDATO()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='MARSINDATO' "));
            }
            catch
            {
                return "";
            }
        }
        public int SetMARSINDATO(string valor)
        {
            try
            {
                // The update runs first, and the insert follows only when no row was affected, so
                // MARSINDATO is created on first use. The two statements run separately, without a
                // transaction.
                int i = MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "update TBLCONSIS set carconsis = ?valor WHERE CVECONSIS='MARSINDATO' ", new MySqlParameter("?valor", valor));
                if (i <= 0)
                {
                    MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "insert into TBLCONSIS set CVECONSIS='MARSINDATO', carconsis = ?valor", new MySqlParameter("?valor", valor));
                }
                return 1;
            }
            catch
            {
                return 0;
            }
        }
        public string GetMODSINDATO()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='MODSINDATO' "));
            }
            catch
            {
                return "";
            }
        }
        public int SetMODSINDATO(string valor)
        {
            try
            {
                // Same update-then-insert pattern as SetMARSINDATO, for the MODSINDATO key.
                int i = MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "update TBLCONSIS set carconsis = ?valor WHERE CVECONSIS='MODSINDATO' ", new MySqlParameter("?valor", valor));
                if (i <= 0)
                {
                    MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "insert into TBLCONSIS set CVECONSIS='MODSINDATO', carconsis = ?valor", new MySqlParameter("?valor", valor));
                }
                return 1;
            }
            catch
            {
                return 0;
            }
        }
        public string GetTIPSINDATO()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='TIPSINDATO' "));
            }
            catch
            {
                return "";
            }
        }
        public int SetTIPSINDATO(string valor)
        {
            try
            {
                // Same update-then-insert pattern as SetMARSINDATO, for the TIPSINDATO key.
                int i = MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "update TBLCONSIS set carconsis = ?valor WHERE CVECONSIS='TIPSINDATO' ", new MySqlParameter("?valor", valor));
                if (i <= 0)
                {
                    MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "insert into TBLCONSIS set CVECONSIS='TIPSINDATO', carconsis = ?valor", new MySqlParameter("?valor", valor));
                }
                return 1;
            }
            catch
            {
                return 0;
            }
        }
        public string GetDESCOMCNF(int i)
        {
            try
            {
                // The key is DESCOMCNF followed by the decimal text of i. For example, i = 2 reads
                // DESCOMCNF2; a key that was never set gives an empty string.
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='DESCOMCNF" + i + "' "));
            }
            catch
            {
                return "";
            }
        }
        public int SetDESCOMCNF(int i,string valor)
        {
            try
            {
                // Builds the same numbered key as GetDESCOMCNF for both the update and the
                // fallback insert. The value goes in as a parameter, while i is concatenated into
                // the key.
                string strSQL = "update TBLCONSIS set carconsis = ?valor WHERE CVECONSIS='DESCOMCNF" + i + "' ";
                int res = MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, strSQL, new MySqlParameter("?valor", valor));
                if (res <= 0)
                {
                    strSQL = "insert into TBLCONSIS set CVECONSIS='DESCOMCNF" + i + "' , carconsis = ?valor";
                    MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, strSQL, new MySqlParameter("?valor", valor));
                }
                return 1;
            }
            catch
            {
                return 0;
            }
        }
        public int GetUltNroDespNoOficial()
        {
            try
            {
                // Keys above 2000000 form their own range; 2000000 is the starting point when the
                // range is empty (NULL fails the conversion) or the query fails.
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select max(CVEENTDES) from tblentdes where cveentdes>2000000"));
            }
            catch
            {
                return 2000000;
            }
        }

        public int GetUltNroDespacho()
        {
            try
            {
                // Covers every key range at once, unlike the range-limited readers. An empty table
                // gives NULL, which fails the conversion and returns 0.
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select max(CVEENTDES) from tblentdes"));
            }
            catch
            {
                return 0;
            }
        }
        public int GetUltNroPalRegistrada()
        {
            try
            {
                // An empty table gives NULL, which fails the conversion, so 1 is returned just as
                // on a query error.
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select max(CVEPALREG) from tblpalreg"));
            }
            catch
            {
                return 1;
            }
        }
        public int GetUltNroDespRecuperado()
        {
            try
            {
                // Counts only the range between 1000000 and 2000000, exclusive; an empty range
                // (NULL fails the conversion) or a query failure gives 1000000.
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select max(CVEENTDES) from tblentdes where cveentdes>1000000 and cveentdes<2000000"));
            }
            catch
            {
                return 1000000;
            }
        }
        /// <summary>
        /// Returns null when the query fails, when the key is missing (the scalar is null), or when
        /// the bytes cannot be decoded as an image.
        /// </summary>
        public Bitmap GetLogo()
        {
            byte[] imagen = null;
            try
            {
                // A NULL column value comes back as DBNull, whose cast to byte[] throws and ends
                // in the catch, returning null.
                imagen = (byte[])MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select BLBCONSIS from TBLCONSIS WHERE CVECONSIS='LOGAGEDES' ");
            }
            catch
            {
                return null;
            }
            Bitmap bImage=null;
            if (imagen!=null){
                try
                {
                    MemoryStream stream;
                    // The byte array is wrapped in a writable MemoryStream that Bitmap.FromStream
                    // decodes. The stream is left open because the bitmap built from it depends on
                    // it for its lifetime.
                    stream = new MemoryStream(imagen, true);
                    stream.Write(imagen, 0, imagen.Length);
                    bImage = (Bitmap)Bitmap.FromStream(stream, true); 
                }
                catch
                {
                    return null;
                }
                    
            }
            return bImage;
        }
        public string GetNombreAgencia()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='NOMAGEDES' "));
            }
            catch
            {
                return "";
            }
        }
        public string GetNumeroSucursal()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='NUMSUCAGE' "));
            }
            catch
            {
                return "";
            }
        }
        public string GetDireccionAgencia()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='DIRAGEDES' "));
            }
            catch
            {
                return "";
            }
        }
        public int GetMostrarConcepFac()
        {
            try
            {
                // Flags are stored as 0 or 1 in INTCONSIS. A missing key gives null, which
                // converts to 0, so an absent setting reads the same as a cleared one.
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select INTCONSIS from TBLCONSIS WHERE CVECONSIS='MOSCONFAC' "));
            }
            catch
            {
                return 0;
            }
        }
        public int SetMostrarConcepFac(bool valor)
        {
            try
            {
                int valorConcep=0;
                // The bool is mapped to 1 or 0 and concatenated into the SQL as a number. The
                // update-then-insert pattern then creates MOSCONFAC if it is missing.
                if (valor == true)valorConcep = 1;
                else valorConcep = 0;
                int i = MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "update TBLCONSIS set INTCONSIS = " + valorConcep + " WHERE CVECONSIS='MOSCONFAC'");
                if (i <= 0)
                {
                    MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "insert into TBLCONSIS set CVECONSIS='MOSCONFAC',INTCONSIS = " +valorConcep);
                }
                return 1;
            }
            catch
            {
                return 0;
            }
        }
        public int GetMostrarConcepPla()
        {
            try
            {
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select INTCONSIS from TBLCONSIS WHERE CVECONSIS='MOSCONPLA'"));
            }
            catch
            {
                return 0;
            }
        }
        public int SetMostrarConcepPla(bool valor)
        {
            try
            {
                int valorConcep = 0;
                if (valor == true) valorConcep = 1;
                else valorConcep = 0;
                // Same flag pattern as SetMostrarConcepFac, for the MOSCONPLA key.
                int i = MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "update TBLCONSIS set INTCONSIS = " + valorConcep + " WHERE CVECONSIS='MOSCONPLA' ");
                if (i <= 0)
                {
                    MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "insert into TBLCONSIS set CVECONSIS='MOSCONPLA',INTCONSIS = " + valorConcep);
                }
                return 1;
            }
            catch
            {
                return 0;
            }
        }
        public int SetConcepPlaTotalFac(int codConcepto)
        {
            try
            {
                // codConcepto is stored unchanged in INTCONSIS under CODCONCEPTOTFAC and read back
                // by GetConcepPlaTotalFac. Failures are logged to the console and return 0.
                int i = MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "update TBLCONSIS set INTCONSIS = " + codConcepto + " WHERE CVECONSIS='CODCONCEPTOTFAC'");
                if (i <= 0)
                {
                    MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "insert into TBLCONSIS set CVECONSIS='CODCONCEPTOTFAC',INTCONSIS = " + codConcepto);
                }
                return 1;
            }
            catch(Exception e)
            {
                Console.WriteLine("{0} Exception caught.", e);
                return 0;
            }
        }
        public int GetConcepPlaTotalFac()
        {
            try
            {
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select INTCONSIS from TBLCONSIS WHERE CVECONSIS='CODCONCEPTOTFAC'"));
            }
            catch
            {
                return 0;
            }
        }
        public int GetConcepComisionFac()
        {
            try
            {
                // Matches concept descriptions containing either spelling of COMISION or
                // HONORARIOS. With several matches ExecuteScalar takes the first row, whose order
                // is unspecified without ORDER BY. No match gives null, which converts to 0.
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select CVECONGAG from tblcongag WHERE DESCONGAG LIKE '%COMISION%' OR DESCONGAG LIKE '%COMISIÓN%' OR DESCONGAG LIKE '%HONORARIOS%'"));
            }
            catch
            {
                return 0;
            }
        }
        public int GetNumerarFacturas()
        {
            try
            {
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select INTCONSIS from TBLCONSIS WHERE CVECONSIS='NUMFATURAS'"));
            }
            catch
            {
                return 0;
            }
        }
        public int SetNumerarFacturas(bool valor)
        {
            try
            {
                int valorConcep = 0;
                if (valor == true) valorConcep = 1;
                else valorConcep = 0;
                // Same flag pattern as SetMostrarConcepFac, for the NUMFATURAS key read by
                // GetNumerarFacturas.
                int i = MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "update TBLCONSIS set INTCONSIS = " + valorConcep + " WHERE CVECONSIS='NUMFATURAS' ");
                if (i <= 0)
                {
                    MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "insert into TBLCONSIS set CVECONSIS='NUMFATURAS',INTCONSIS = " + valorConcep);
                }
                return 1;
            }
            catch
            {
                return 0;
            }
        }
        public DataTable GetConfigPlaFac()
        {
            try
            {
                // SHOW COLUMNS lists the columns of TBLENTPFA minus the fixed ones named here. The
                // result has one row per remaining column, with its Field, Type, Null, Key,
                // Default and Extra values. A new fixed column added to TBLENTPFA shows up in this
                // list unless it is also named here.
                DataSet dSet = MySqlHelper.ExecuteDataset(CadenaConexion, CommandType.Text, "SHOW COLUMNS FROM TBLENTPFA WHERE FIELD NOT IN ('CVEENTPFA','FECENTPFA','CVEENTIMP','IMPNITCIPFA','IMPNOMPFA','IMPDIRPFA','TOTPLAPFA','TOTFACPFA','TOTNCOPFA','CVEENTDES','ESTENTPFA','AUTDOSFAC','CODCTRPFA','FLIDOSFAC','LLADOSFAC')");
                return dSet.Tables[0];
            }
            catch
            {
                return null;
            }
        }
        public DataTable GetColumnasDespacho()
        {
            try
            {
                // Same column listing as GetConfigPlaFac, for TBLENTDES with its own set of
                // excluded fixed columns.
                DataSet dSet = MySqlHelper.ExecuteDataset(CadenaConexion, CommandType.Text, "SHOW COLUMNS FROM TBLENTDES WHERE FIELD NOT IN ('CVEENTDES','CVEENTIMP','SELENTDES','CONGA1DES','CONGA2DES','CONGG1DES','CONGG2DES','ESTENTDES','UNIFACDES')");
                return dSet.Tables[0];
            }
            catch
            {
                return null;
            }
        }
        public string GetEtiProforma()
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select carconsis from TBLCONSIS WHERE CVECONSIS='ETIENTPRO' "));
            }
            catch
            {
                return "";
            }
        }
        public int GetFormatoProforma()
        {
            try
            {
                // A missing FORMATOPROFORMA key gives null, which converts to 0, the same as an
                // error.
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select INTCONSIS from TBLCONSIS WHERE CVECONSIS='FORMATOPROFORMA'"));
            }
            catch
            {
                return 0;
            }
        }
        public int GetSoloComision()
        {
            try
            {
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select INTCONSIS from TBLCONSIS WHERE CVECONSIS='SOLCOMFAC' "));
            }
            catch
            {
                return 0;
            }
        }
        public int SetSoloComision(bool valor)
        {
            try
            {
                int valorconsis = 0;
                if (valor == true) valorconsis = 1;
                else valorconsis = 0;
                // Same flag pattern as SetMostrarConcepFac, for the SOLCOMFAC key read by
                // GetSoloComision.
                int i = MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "update TBLCONSIS set INTCONSIS = " + valorconsis + " WHERE CVECONSIS='SOLCOMFAC'");
                if (i <= 0)
                {
                    MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "insert into TBLCONSIS set CVECONSIS='SOLCOMFAC',INTCONSIS = " + valorconsis);
                }
                return 1;
            }
            catch
            {
                return 0;
            }
        }
        public int GetNumAutomaticaPlaFac()
        {
            try
            {
                return Convert.ToInt32(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "select INTCONSIS from TBLCONSIS WHERE CVECONSIS='NUMAUTFAC' "));
            }
            catch
            {
                return 0;
            }
        }
        public int SetNumAutomaticaPlaFac(bool valor)
        {
            try
            {
                int valorconsis = 0;
                if (valor == true) valorconsis = 1;
                else valorconsis = 0;
                // Same flag pattern, for the NUMAUTFAC key read by GetNumAutomaticaPlaFac.
                int i = MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "update TBLCONSIS set INTCONSIS = " + valorconsis + " WHERE CVECONSIS='NUMAUTFAC'");
                if (i <= 0)
                {
                    MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "insert into TBLCONSIS set CVECONSIS='NUMAUTFAC',INTCONSIS = " + valorconsis);
                }
                return 1;
            }
            catch
            {
                return 0;
            }
        }
        public int SetResetNumAutomaticaPlaFac(int intValor)
        {
            try
            {
                // Writes intValor unchanged into the CORENTPFA counter, which is a different key
                // from the NUMAUTFAC flag set above. It uses the same update-then-insert pattern.
                int i = MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "update TBLCONSIS set INTCONSIS = " + intValor + " WHERE CVECONSIS='CORENTPFA'");
                if (i <= 0)
                {
                    MySqlHelper.ExecuteNonQuery(CadenaConexion, CommandType.Text, "insert into TBLCONSIS set CVECONSIS='CORENTPFA',INTCONSIS = " + intValor);
                }
                return 1;
            }
            catch
            {
                return 0;
            }
        }
        #endregion

        #region metodos Abstractos Implementación
        /// <summary>
        /// No data adapter is built here; the methods above query through MySqlHelper with the
        /// connection string instead.
        /// </summary>
        protected override void ConstruirAdaptadorDato(object idImportador, string cmdSeleccion)
        {
        }
        public override void IncluirDetalles(bool valor)
        {
        }
        #endregion
    }
}
