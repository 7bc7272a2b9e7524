/*
 * Exposes the TblConSis settings table through the inherited data-adapter members.
 * ConstruirAdaptadorDato builds a SELECT of every row or of one key, attaches a command builder,
 * and maps the default "Table" name to TblConSis. GuardarDatos rebuilds the adapter for all rows
 * and passes BLBCONSIS as a column to ignore when commands are built. It then writes the TblConSis
 * table of the inherited DataSet inside one transaction, so that DataSet must already hold the
 * changed rows.
 */
using System;
using System.Collections.Generic;
using MySql.ApplicationBlocks.Data;

using System.Data;
using MySql.Data.MySqlClient;

namespace GESDES.Datos.GesDesPD
{
    public class ConfigGeneralPD : ProveedorDato
    {
        #region Constructores

        public ConfigGeneralPD(string conexion)
            : base(conexion)
        {
        }

        public ConfigGeneralPD(string conexion, object idConfig, string cmdSeleccion)
            : base(conexion, idConfig, cmdSeleccion)
        {
        }
        #endregion

        #region metodos Abstractos Implementación

        protected override void ConstruirAdaptadorDato(object idConfigGeneral, string cmdSeleccion)
        {
            string strSelect = "";
            InicializarConexion();

            if (idConfigGeneral == null)
            {
                strSelect = "SELECT * FROM TblConSis";
            }
            else
            {
                // A non-null id is matched as text against CveConSis; for example, an id of 5
                // becomes the parameter value "5".
                strSelect = "SELECT * FROM TblConSis WHERE CveConSis= ?CveConSis";
            }
            Query = strSelect;
            Tabla = "TblConSis";

            MySqlCommand miComando = null;
            miComando = new MySqlCommand(strSelect, Conexion);
            miComando.CommandType = CommandType.Text;
            if (idConfigGeneral != null)
            {
                miComando.Parameters.AddWithValue("?CveConSis", idConfigGeneral.ToString());
            }
            AdaptadorDato = new MySqlDataAdapter(miComando);
            // The builder attaches to the adapter, so Update can generate insert, update and
            // delete statements from this select.
            MySqlCommandBuilder cmdBuilder = new MySqlCommandBuilder(AdaptadorDato);
            AdaptadorDato.TableMappings.Add("Table", "TblConSis");
        }

        public override void IncluirDetalles(bool valor)
        {
        }
        #endregion

        public override void GuardarDatos()
        {
            MySqlTransaction trans = null;
            try
            {
                // Rebuilds the adapter with the all-rows select, regardless of the id the instance
                // was created with.
                ConstruirAdaptadorDato(null, "");
                Exception = null;
                AdaptadorDato.SelectCommand.Connection.Open();

                    if (AdaptadorDato.UpdateCommand == null)
                    {
                        string dataBase = AdaptadorDato.SelectCommand.Connection.Database;
                        List<string> ignoreColumns = new List<string>();

                        // BLBCONSIS holds the logo image that ConSistemaPD.GetLogo reads. It is
                        // handed to CommandBuilder as a column to leave out.
                        ignoreColumns.Add("BLBCONSIS");

                        CommandBuilder(AdaptadorDato, dataBase, "TblConSis", ignoreColumns);
                    }
                    // The transaction is begun on Conexion, the same connection given to the
                    // select command and opened above.
                    trans = Conexion.BeginTransaction();
                    AdaptadorDato.Update(DataSet.Tables["TblConSis"]);

                    trans.Commit();
            }
            catch (DBConcurrencyException e)
            {

                // The update failed because the row has been changed  
                // in the database since it was last read into the   
                // dataset.  Rollback the transaction thus   
                // invalidating the update statement.  
                if (trans != null) trans.Rollback();
                // The error is stored in Exception before being rethrown, so callers can inspect
                // it afterwards.
                Exception = e;
                throw e;
            }
            catch (MySqlException e)
            {
                // The update failed due to a SQL Exception.  Rollback   
                // the transaction thus invalidating the update statement.  
                if (trans != null) trans.Rollback();
                Exception = e;
                throw e;
            }
            finally
            {

                // Always call Close when done reading.  
                trans = null;
                // Runs on success and on failure alike. Other exception types are not caught here,
                // but the connection is still closed.
                AdaptadorDato.SelectCommand.Connection.Close();
            }
        }


    }
}
