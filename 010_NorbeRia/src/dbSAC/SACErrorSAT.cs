using System;
using System.Linq;
using System.Data.SqlClient;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// Looks up a readable explanation for a tax-authority error message.
    /// </summary>
    public class SACErrorSAT
    {
        public string LeeErrorSAT(string Error, SqlConnection Coneccion)
        {
            string MiError = "";
            try
            {
                SqlDataReader MyReader2 = null;
                SqlCommand CommandM2 = new SqlCommand("Select * From SACErrorSAT", Coneccion);
                MyReader2 = CommandM2.ExecuteReader();
                if (MyReader2.HasRows)
                {
                    while (MyReader2.Read())
                    {
                        // Looks for "Codigo=" followed by the code and a space, so code 30 does
                        // not match inside 301. The first table row that matches wins.
                        if (Error.Contains("Codigo=" + MyReader2["Codigo"].ToString() + " "))
                        {
                            MiError = MyReader2["Codigo"].ToString() + Environment.NewLine + MyReader2["Error"].ToString() + Environment.NewLine + MyReader2["Solucion"].ToString();
                            break;
                        }
                    }
                }
                MyReader2.Close();
                return MiError;
            }
            catch (Exception)
            {
                // Any failure, including a null Error argument, yields an empty string, the same
                // result as no match.
                return "";
            }
        }
    }
}
