/*
 * Turns a raw error text into a readable explanation. It scans SACErrorSAT rows and returns the
 * code, description and solution of the first match, joined by new lines. It returns an empty
 * string when nothing matches or the query fails.
 */
using System;
using System.Linq;
using System.Data.SqlClient;

namespace NorbeRia.dbSAC
{
    public class SACErrorSAT
    {
        public string LeeErrorSAT(string Error, SqlConnection Coneccion)
        {
            string MiError = "";
            try
            {
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand("Select * From SACErrorSAT", Coneccion);
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    while (reader.Read())
                    {
                        // The trailing space stops partial matches: code 30 does not match text
                        // containing "Codigo=301 ".
                        if (Error.Contains("Codigo=" + reader["Codigo"].ToString() + " "))
                        {
                            MiError = reader["Codigo"].ToString() + Environment.NewLine + reader["Error"].ToString() + Environment.NewLine + reader["Solucion"].ToString();
                            break;
                        }
                    }
                }
                reader.Close();
                return MiError;
            }
            catch (Exception)
            {
                return "";
            }
        }
    }
}
