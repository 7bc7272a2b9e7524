using System;
using System.Data;
using System.Data.OleDb;
using MySql.Data.MySqlClient;
using System.Data.SqlClient;
using GESDES.Datos;
using GESDES.Utils;


namespace GESDES.Datos.SiduneaPD
{
    public class AcuerdoPD : ProveedorDato
    {
        public AcuerdoPD(string conexion)
            : base(conexion)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="conexion">String de conexion a la base de datos</param>
        /// <param name="Actualizacion">Indica true si la lista va ser editable</param>
        public AcuerdoPD(string conexion, bool Actualizacion)
            :base(conexion,Actualizacion)
        {
        }
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="conexion">String de conexion a la base de datos</param>
        /// <param name="idAcuerdo">Codigo del Acuerdo buscado. Existe cuando se busca un Acuerdo en especifico.
        /// Si se busca una lista de Acuerdos el valor es nulo.</param>
        /// <param name="cmdSeleccion">Parametros de seleccion del datatable a construir</param>
        public AcuerdoPD(string conexion, object idAcuerdo, string cmdSeleccion)
            : base(conexion, idAcuerdo, cmdSeleccion)
        {
        }

        /// Metodo: ConstruirAdaptadorDato
        /// <see cref="Torrano.GESDES.Datos.ProveedorDato.ConstruirAdaptadorDato"/> para mayor informacion
        protected override void ConstruirAdaptadorDato(Object idAcuerdo, string cmdSeleccion)
        {
            string Comando = "";
            InicializarConexion();
            if (idAcuerdo == null)
            {
                if (cmdSeleccion != "")
                    Comando = @"SELECT CVETBLACU,DESTBLACU,CVETBLREG FROM TblAcuLst WHERE " + cmdSeleccion;
                else
                    Comando = @"SELECT CVETBLACU,DESTBLACU,CVETBLREG FROM TblAcuLst";
            }
            else
            {
                Comando = @"SELECT CVETBLACU,DESTBLACU,CVETBLREG FROM TblAcuLst WHERE CveTblAcu= @CveTblAcu";
            }

            Query = Comando;
            Tabla = "TblAcuLst";

            //Se crea el Adaptador en ConstruirAdaptadorDato para que cree el objeto segun los datos de conexion.
            MySqlCommand MmSqlComando = null;
            MmSqlComando = new MySqlCommand(Comando, Conexion);
            MmSqlComando.CommandType = CommandType.Text;
            if (idAcuerdo != null)
                MmSqlComando.Parameters.AddWithValue("@CveTblAcu", idAcuerdo);
            AdaptadorDato = new MySqlDataAdapter(MmSqlComando);
            AdaptadorDato.TableMappings.Add("Table", "TblAcuLst");
            

        }
    }
}
