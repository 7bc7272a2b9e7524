using System;
using MySql.Data.MySqlClient;
using System.Data;

namespace GESDES.Datos.SiduneaPD
{
    public class ArancelPD : ProveedorDato
    {
        /// <summary>
        /// Constructor para la clase Arancel
        /// </summary>
        /// <param name="conexion">string con la cadena de conexión a la BD</param>
        /// <param name="idPartida">Código de la partida arancelaria buscada</param>
        /// <param name="cmdSeleccion">Cadena adicional hacia el Where</param>
        public ArancelPD(string conexion, object idPartida, string cmdSeleccion) : base(conexion, idPartida, cmdSeleccion) { }

        /// <summary>
        /// Construye el adaptador de datos principal para la clase Arancel
        /// </summary>
        protected override void ConstruirAdaptadorDato(object idPartida, string cmdSeleccion)
        {
            InicializarConexion();
            Query = "SELECT CVEENTARA,DESENTARA,UNIENTARA FROM TblEntAra WHERE CveEntAra= @idPartida";
            Tabla = "TblEntAra";
            MySqlCommand SelectCommand = new MySqlCommand(Query, Conexion);
            SelectCommand.CommandType = CommandType.Text;
            SelectCommand.Parameters.AddWithValue("@idPartida", Convert.ToString(idPartida));
            AdaptadorDato = new MySqlDataAdapter(SelectCommand);
            AdaptadorDato.TableMappings.Add("Table", "TblEntAra");
        }

        /// <summary>
        /// Los valores de la partida encontrada como texto; vacío si no existe. Lanza el error de la carga.
        /// </summary>
        public string[] recuperarDato()
        {
            if (Exception != null)
                throw Exception;
            DataTable partidas = DataSet.Tables[Tabla];
            if (partidas.Rows.Count == 0)
                return new string[0];
            return Array.ConvertAll(partidas.Rows[0].ItemArray, Convert.ToString);
        }
    }
}
