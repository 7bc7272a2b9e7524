using System;
using System.Data;
using GESDES.Datos.GesDesPD;
using GESDES.Utils;
using MySql.Data.MySqlClient;

namespace GESDES.Sidunea
{
    /// <summary>A list of DUIs held in ds, and its saving into tblentdes.</summary>
    public class clsDuiEN
    {
        public EsquemaBD ds = new EsquemaBD();

        public clsDuiEN()
        {
        }

        /// <summary>Saves the new rows as recovered dispatches, keys above 1000000; "" or the error's text.</summary>
        public string GuardarDatosDui(EsquemaBD listado)
        {
            return Guardar(listado, new ConSistemaPD(Config.GetCadenaConexion()).GetUltNroDespRecuperado());
        }

        /// <summary>Saves the new rows as non-official dispatches, keys above 2000000; "" or the error's text.</summary>
        public string GuardarDatosDui_FH(EsquemaBD listado)
        {
            return Guardar(listado, new ConSistemaPD(Config.GetCadenaConexion()).GetUltNroDespNoOficial());
        }

        /// <summary>Inserts the added rows in one transaction, numbering them on from ultimaClave.</summary>
        private static string Guardar(EsquemaBD listado, int ultimaClave)
        {
            DataColumnCollection columnas = listado.TblEntDes.Columns;
            string[] nombres = new string[columnas.Count];
            for (int i = 0; i < columnas.Count; i++)
                nombres[i] = columnas[i].ColumnName;
            string insercion = "INSERT INTO tblentdes (" + string.Join(", ", nombres) + ") VALUES (?" + string.Join(", ?", nombres) + ")";
            try
            {
                using (MySqlConnection conexion = new MySqlConnection(Config.GetCadenaConexion()))
                {
                    conexion.Open();
                    MySqlTransaction trans = conexion.BeginTransaction();
                    foreach (DataRow fila in listado.TblEntDes.Select(null, null, DataViewRowState.Added))
                    {
                        MySqlCommand comando = new MySqlCommand(insercion, conexion, trans);
                        foreach (string nombre in nombres)
                            comando.Parameters.AddWithValue("?" + nombre, fila[nombre]);
                        comando.Parameters["?CveEntDes"].Value = ++ultimaClave;
                        comando.ExecuteNonQuery();
                    }
                    trans.Commit();
                }
                return "";
            }
            catch (Exception e)
            {
                return e.Message;
            }
        }
    }
}
