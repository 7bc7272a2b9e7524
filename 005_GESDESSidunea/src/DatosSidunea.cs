using GESDES.Datos.SiduneaPD;

using GESDES.Utils;

namespace GESDES.Sidunea
{
    public class DatosSidunea
    {
        public static string[] DatosPartida(string partida)
        {
            ArancelPD lArancelPD = new ArancelPD(Config.GetSiduneaCadenaConexion(), partida, "");
            string[] j;
            // Any exception from the lookup is swallowed and treated as not found.
            try
            {
                j = lArancelPD.recuperarDato();
            }
            catch
            {
                j = null;
            }
            // Both a failed lookup and an empty result come back as null, so callers test only for
            // null.
            if ((j == null || j.Length == 0))
                return null;
                
                    return j;
        }

    }
}
