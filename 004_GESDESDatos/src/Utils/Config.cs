using System.Configuration;

namespace GESDES.Utils
{
    /// <summary>Connection strings from the connectionStrings section of the application's .config file.</summary>
    public static class Config
    {
        /// <summary>The GESDES database.</summary>
        public static string GetCadenaConexion()
        {
            return ConfigurationManager.ConnectionStrings["GESDES"].ConnectionString;
        }

        /// <summary>The customs-system database.</summary>
        public static string GetSiduneaCadenaConexion()
        {
            return ConfigurationManager.ConnectionStrings["Sidunea"].ConnectionString;
        }
    }
}
