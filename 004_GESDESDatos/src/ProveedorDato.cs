using System;
using System.Collections.Generic;
using System.Data;
using MySql.Data.MySqlClient;

namespace GESDES.Datos
{
    /// <summary>
    /// Base of the data providers: each subclass builds the adapter for its table in
    /// ConstruirAdaptadorDato, and the constructors that take a selection fill DataSet with it.
    /// </summary>
    public abstract class ProveedorDato
    {
        /// <summary>Keeps the connection string only; the subclass works on its own queries.</summary>
        protected ProveedorDato(string conexion)
        {
            CadenaConexion = conexion;
        }

        /// <summary>Loads the whole list; with Actualizacion the list is the editable one.</summary>
        protected ProveedorDato(string conexion, bool Actualizacion)
            : this(conexion, Actualizacion, null, "")
        {
        }

        /// <summary>Loads the entry with that id, or with a null id the list that cmdSeleccion filters.</summary>
        protected ProveedorDato(string conexion, object id, string cmdSeleccion)
            : this(conexion, false, id, cmdSeleccion)
        {
        }

        private ProveedorDato(string conexion, bool actualizacion, object id, string cmdSeleccion)
        {
            CadenaConexion = conexion;
            Actualizacion = actualizacion;
            ConstruirAdaptadorDato(id, cmdSeleccion);
            DataSet = new DataSet();
            try
            {
                AdaptadorDato.Fill(DataSet);
            }
            catch (Exception e)
            {
                // A load that fails leaves DataSet empty and its error in Exception.
                Exception = e;
            }
        }

        public string CadenaConexion { get; set; }

        public MySqlConnection Conexion { get; set; }

        public MySqlDataAdapter AdaptadorDato { get; set; }

        public string Query { get; set; }

        public string Tabla { get; set; }

        public bool Actualizacion { get; set; }

        public DataSet DataSet { get; set; }

        public Exception Exception { get; set; }

        protected void InicializarConexion()
        {
            Conexion = new MySqlConnection(CadenaConexion);
        }

        protected abstract void ConstruirAdaptadorDato(object id, string cmdSeleccion);

        public virtual void IncluirDetalles(bool valor)
        {
        }

        /// <summary>Saves the changes made to the table of DataSet.</summary>
        public virtual void GuardarDatos()
        {
            // The builder attaches itself to the adapter and makes its commands from the select.
            new MySqlCommandBuilder(AdaptadorDato);
            AdaptadorDato.Update(DataSet.Tables[Tabla]);
        }

        /// <summary>
        /// Sets the insert, update and delete commands of the adapter over every column of the
        /// table but the ignored ones. Update and delete find the row by all its original values,
        /// so a row changed in the database since it was read is not touched, and the adapter
        /// raises DBConcurrencyException.
        /// </summary>
        protected void CommandBuilder(MySqlDataAdapter adaptador, string dataBase, string tabla, List<string> ignoreColumns)
        {
            MySqlConnection conexion = adaptador.SelectCommand.Connection;
            List<string> columnas = new List<string>();
            MySqlCommand consulta = new MySqlCommand("SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = ?dataBase AND TABLE_NAME = ?tabla ORDER BY ORDINAL_POSITION", conexion);
            consulta.Parameters.AddWithValue("?dataBase", dataBase);
            consulta.Parameters.AddWithValue("?tabla", tabla);
            using (MySqlDataReader lector = consulta.ExecuteReader())
            {
                while (lector.Read())
                {
                    if (!ignoreColumns.Exists(c => c.Equals(lector.GetString(0), StringComparison.OrdinalIgnoreCase)))
                        columnas.Add(lector.GetString(0));
                }
            }

            List<string> valores = new List<string>(), asignaciones = new List<string>(), condiciones = new List<string>();
            adaptador.InsertCommand = new MySqlCommand("", conexion);
            adaptador.UpdateCommand = new MySqlCommand("", conexion);
            adaptador.DeleteCommand = new MySqlCommand("", conexion);
            foreach (string columna in columnas)
            {
                valores.Add("?" + columna);
                asignaciones.Add("`" + columna + "` = ?" + columna);
                condiciones.Add("`" + columna + "` <=> ?Original_" + columna);
                adaptador.InsertCommand.Parameters.Add(Parametro(columna, columna, DataRowVersion.Current));
                adaptador.UpdateCommand.Parameters.Add(Parametro(columna, columna, DataRowVersion.Current));
                adaptador.UpdateCommand.Parameters.Add(Parametro("Original_" + columna, columna, DataRowVersion.Original));
                adaptador.DeleteCommand.Parameters.Add(Parametro("Original_" + columna, columna, DataRowVersion.Original));
            }
            string donde = " WHERE " + string.Join(" AND ", condiciones);
            adaptador.InsertCommand.CommandText = "INSERT INTO `" + tabla + "` (`" + string.Join("`, `", columnas) + "`) VALUES (" + string.Join(", ", valores) + ")";
            adaptador.UpdateCommand.CommandText = "UPDATE `" + tabla + "` SET " + string.Join(", ", asignaciones) + donde;
            adaptador.DeleteCommand.CommandText = "DELETE FROM `" + tabla + "`" + donde;
        }

        private static MySqlParameter Parametro(string nombre, string columna, DataRowVersion version)
        {
            return new MySqlParameter("?" + nombre, null) { SourceColumn = columna, SourceVersion = version };
        }
    }
}
