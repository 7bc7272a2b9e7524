/*
 * Builds the MySQL data adapter for table TblTpoPol, choosing the SELECT text from the id, the
 * filter and the base class's Actualizacion flag.
 */
using System;
using System.Data;
using MySql.Data.MySqlClient;
namespace GESDES.Datos.SiduneaPD
{
    public class TipoPolizaPD:ProveedorDato
    {
        #region CONSTRUCTORES
        public TipoPolizaPD(string conexion) : base(conexion) { }
        public TipoPolizaPD(string conexion, bool Actualizacion) : base(conexion, Actualizacion) { }
        public TipoPolizaPD(string conexion, object idTipoPoliza, string cmdSeleccion) : base(conexion, idTipoPoliza, cmdSeleccion) { }
        #endregion
        #region METODOS
        /// <summary>
        /// A non-null id always wins and reads only that row's description; otherwise, when
        /// updating with an empty filter, every column is read; a nonempty filter is appended after
        /// WHERE; and with neither, a key plus "key - description" list is read.
        /// </summary>
        protected override void ConstruirAdaptadorDato(object idTipoPoliza, string cmdSeleccion)
        {
            String comandoSQLTipoPoliza = "";

            // Configura el adaptador de datos como 
            // la conexión actual de la clase base.
            InicializarConexion();

            if (idTipoPoliza == null)
            {
                if (Actualizacion && cmdSeleccion == "")
                    comandoSQLTipoPoliza = "SELECT * FROM TblTpoPol";
                else
                {
                    if (cmdSeleccion != "")
                        comandoSQLTipoPoliza = "SELECT * FROM TblTpoPol WHERE " + cmdSeleccion;
                    else
                        comandoSQLTipoPoliza = "SELECT CveTpoPol,CONCAT(CveTpoPol,' - ',DesTpoPol) AS DesTpoPol FROM TblTpoPol";
                }
            }
            else
            {
                comandoSQLTipoPoliza = "SELECT DesTpoPol FROM TblTpoPol WHERE CveTpoPol= @CveTpoPol";
            }

            // Query and Tabla keep the chosen text and table name on the base class.
            Query = comandoSQLTipoPoliza;
            Tabla = "TblTpoPol";
            MySqlCommand myComandoTipoPoliza = null;

            // Crea el comando de selección.
            myComandoTipoPoliza = new MySqlCommand(comandoSQLTipoPoliza, Conexion);
            //Sentencia SQL de tipo texto
            myComandoTipoPoliza.CommandType = CommandType.Text;
            // Only the id query contains @CveTpoPol, so the parameter is added just then, with the
            // id sent as its string form.
            if (idTipoPoliza != null)
                myComandoTipoPoliza.Parameters.AddWithValue("@CveTpoPol", idTipoPoliza.ToString());
            // Establece el comando de selección.
            AdaptadorDato = new MySqlDataAdapter(myComandoTipoPoliza);

            // Agrega un mapeador de tabla
            AdaptadorDato.TableMappings.Add("Table", "TblTpoPol");
        }
        #endregion
    }
}
