using System;
using MySql.Data.MySqlClient;
using System.Data;

namespace GESDES.Datos.SiduneaPD
{
    public class AduanaPD : ProveedorDato
    {
        /// <summary>
        /// Constructor para la clase Aduana
        /// </summary>
        /// <param name="conexion">string con la cadena de conexión a la BD</param>
        /// <remarks>Este constructor proveerá la capacidad para añadir nuevos
        /// registros, actualizar u obtener datos</remarks>
        public AduanaPD(string conexion) : base(conexion) { }
        /// <summary>
        /// Constructor para la clase Aduana
        /// </summary>
        /// <param name="conexion">string con la cadena de conexión a la BD</param>
        /// <param name="Actualizacion">Booleano que determina si se programará para actualización</param>
        public AduanaPD(String conexion, Boolean Actualizacion) : base(conexion, Actualizacion) { }
        /// <summary>
        /// Constructor para la clase Aduana
        /// </summary>
        /// <param name="conexion">string con la cadena de conexión a la BD</param>
        /// <param name="idAduana">Objeto que indentifica la Aduana </param>
        /// <param name="cmdSeleccion">Cadena adicional hacia el Where</param>
        public AduanaPD(string conexion, object idAduana, string cmdSeleccion) : base(conexion, idAduana, cmdSeleccion) { }

        /// <summary>
        /// Construye el adaptador de datos principal para la clase Aduana
        /// </summary>
        protected override void ConstruirAdaptadorDato(object idAduana, string cmdSeleccion)
        {
            String Seleccion = "";
            InicializarConexion();
            if (idAduana == null)
            {// Trabajaremos en la actualización o solo consultaremos?
                if (Actualizacion && cmdSeleccion == "")
                    Seleccion = "SELECT * FROM TblADULST";
                else
                {
                    if (cmdSeleccion != "")
                        Seleccion = "SELECT * FROM TblADULST WHERE " + cmdSeleccion;
                    else
                        Seleccion = "SELECT CVETBLADU,CONCAT(CVETBLADU,' - ',DESTBLADU) AS DESTBLADU FROM TblADULST";
                }
            }
            else
            {
                Seleccion = "SELECT DESTBLADU FROM TblAduLst WHERE CveTblAdu= @idAduana";
            }
            Query = Seleccion;
            Tabla = "TblAduLst";
            // Command para seleccionar
            MySqlCommand SelectCommand = null;
            SelectCommand = new MySqlCommand(Seleccion, Conexion);
            SelectCommand.CommandType = CommandType.Text;
            if (idAduana != null)
                SelectCommand.Parameters.AddWithValue("@idAduana", idAduana.ToString());
            AdaptadorDato = new MySqlDataAdapter(SelectCommand);
            // Agregar mapeos de tablas
            AdaptadorDato.TableMappings.Add("Table", "TblAduLst");
        }
    }
}
