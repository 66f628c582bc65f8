/*
 * Builds a SQL Server connection string from a template. It reads the Server value of the BDSAC7
 * ODBC data source from the local machine registry, trying the native key first and then the
 * 32-bit Wow6432Node view, and puts that value and the given database name into the template.
 */
using System;
using System.Data.SqlClient;
using Microsoft.Win32;

namespace NorbeRia.dbSAC
{
    public class Conexion
    {
        public string Error = "";
        public string BaseValor = "";
        public string MiConeccionS2 = "";

        public void LeeBaseDeDatos(string StringConexion, string BaseDeDatos)
        {
            string ConServidor = "";

            RegistryKey rkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\ODBC\\ODBC.INI\\BDSAC7");

            object objServer = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\\SOFTWARE\\ODBC\\ODBC.INI\\BDSAC7", "Server", null);
            if (objServer != null)
            {
                ConServidor = objServer.ToString();
            }
            else
            {
                objServer = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\\SOFTWARE\\Wow6432Node\\ODBC\\ODBC.INI\\BDSAC7", "Server", null);
                if (objServer != null)
                {
                    ConServidor = objServer.ToString();
                }
                else
                {
                    Error = "No existe conexión con el servidor.";
                }
            }

            BaseValor = "Server:" + ConServidor;

            string conn = StringConexion;

            // Every case-sensitive SERVER is replaced before BASE. For example, "Data
            // Source=SERVER;Database=BASE" with SRV1 and SAC gives "Data
            // Source=SRV1;Database=SAC". If neither key was found, SERVER becomes empty text.
            MiConeccionS2 = conn.Replace("SERVER", ConServidor);
            MiConeccionS2 = MiConeccionS2.Replace("BASE", BaseDeDatos);
        }

    }
}
