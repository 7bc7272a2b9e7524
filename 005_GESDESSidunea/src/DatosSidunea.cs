/*
 * Fetches the data for a partida through ArancelPD using the configured Sidunea connection string.
 */
using GESDES.Datos.SiduneaPD;

using GESDES.Utils;

namespace GESDES.Sidunea
{
    public class DatosSidunea
    {
        public static string[] DatosPartida(string partida)
        {
            ArancelPD lArancelPD = new ArancelPD(Config.GetSiduneaCadenaConexion(), partida, "");
            string[] datos;
            try
            {
                datos = lArancelPD.recuperarDato();
            }
            catch
            {
                datos = null;
            }
            // A thrown exception, a null result and an empty array all reach callers as null.
            if (datos == null || datos.Length == 0)
                return null;
            return datos;
        }

    }
}
