// Stand-in for the MySQL data-access application block, which no registry serves: the three
// calls that the data layer makes, each on a connection of its own, handed on to MySql.Data.
using System;
using System.Data;
using MySql.Data.MySqlClient;

namespace MySql.ApplicationBlocks.Data
{
    public static class MySqlHelper
    {
        public static object ExecuteScalar(string connectionString, CommandType commandType, string commandText, params MySqlParameter[] commandParameters)
        {
            return Execute(connectionString, commandType, commandText, commandParameters, command => command.ExecuteScalar());
        }

        public static int ExecuteNonQuery(string connectionString, CommandType commandType, string commandText, params MySqlParameter[] commandParameters)
        {
            return Execute(connectionString, commandType, commandText, commandParameters, command => command.ExecuteNonQuery());
        }

        /// <summary>The first table of the result is named "Table".</summary>
        public static DataSet ExecuteDataset(string connectionString, CommandType commandType, string commandText, params MySqlParameter[] commandParameters)
        {
            return Execute(connectionString, commandType, commandText, commandParameters, command =>
            {
                var result = new DataSet();
                new MySqlDataAdapter(command).Fill(result);
                return result;
            });
        }

        /// <summary>Output parameters hold their values when this returns.</summary>
        private static T Execute<T>(string connectionString, CommandType commandType, string commandText, MySqlParameter[] commandParameters, Func<MySqlCommand, T> run)
        {
            using (var connection = new MySqlConnection(connectionString))
            using (var command = new MySqlCommand(commandText, connection) { CommandType = commandType })
            {
                if (commandParameters != null) command.Parameters.AddRange(commandParameters);
                connection.Open();
                var result = run(command);
                command.Parameters.Clear();
                return result;
            }
        }
    }
}
