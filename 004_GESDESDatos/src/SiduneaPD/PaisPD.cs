using System;
using System.Data;
using System.Data.OleDb;
using MySql.Data.MySqlClient;
using System.Data.SqlClient;
using GESDES.Datos;
using GESDES.Utils;

namespace GESDES.Datos.SiduneaPD
{
    public class PaisPD : ProveedorDato
    {

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="conexion">String de conexion a la base de datos</param>
        public PaisPD(String conexion)
            : base(conexion)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="conexion">String de conexion a la base de datos</param>
        /// <param name="Actualizacion">Indica true si la lista va ser editable</param>
        public PaisPD(string conexion, bool Actualizacion)
            :base(conexion,Actualizacion)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="conexion">String de conexion a la base de datos</param>
        /// <param name="idPais">Codigo del Pais buscado. Existe cuando se busca un pais en especifico.
        /// Si se busca una lista de paises el valor es nulo.</param>
        /// <param name="cmdSeleccion">Parametros de seleccion del datatable a construir</param>
        public PaisPD(string conexion, object idPais, string cmdSeleccion)
            :base(conexion,idPais,cmdSeleccion)
        {
        }

        /// Metodo: ConstruirAdaptadorDato
        /// <see cref="Torrano.GESDES.Datos.ProveedorDato.ConstruirAdaptadorDato"/> para mayor informacion
        protected override void ConstruirAdaptadorDato(Object idPais, string cmdSeleccion)
        {
            string Comando = "";
            InicializarConexion();
            if (idPais == null)
            {
                if (Actualizacion && cmdSeleccion=="")
                    Comando = @"SELECT * FROM TblPaiLst";
                else if (cmdSeleccion!="")
                    Comando = @"SELECT * FROM TblPaiLst WHERE " + cmdSeleccion;
                else
                {
                    Comando = @"SELECT CveTblPai,CONCAT(CveTblPai,' - ',DesTblPai) as DESTBLPAI, key1, key2 FROM TblPaiLst";
                }
            }
            else
            {
                Comando = @"SELECT DesTblPai FROM TblPaiLst WHERE CveTblPai= @CveTblPai";
            }

            Query = Comando;
            Tabla = "TblPaiLst";

            //Se crea el Adaptador en ConstruirAdaptadorDato para que cree el objeto segun los datos de conexion.
            MySqlCommand MmSqlComando = null;
            MmSqlComando = new MySqlCommand(Comando, Conexion);
            MmSqlComando.CommandType = CommandType.Text;
            if (idPais != null)
                MmSqlComando.Parameters.AddWithValue("@CveTblPai", idPais.ToString());
            AdaptadorDato = new MySqlDataAdapter(MmSqlComando);
            AdaptadorDato.TableMappings.Add("Table", "TblPaiLst");
        }

        public string GetCodPais(string DescPais)
        {
            try
            {
                return Convert.ToString(MySqlHelper.ExecuteScalar(CadenaConexion, CommandType.Text, "SELECT CveTblPai FROM TblPaiLst WHERE DesTblPai = ?DesTblPai", new MySqlParameter("?DesTblPai", DescPais)));
            }
            catch
            {
                return "";
            }
        }
    }
}
