/*
 * Answers whether a session id is recorded in SACSesion and which user captured it, reporting
 * failures through Error instead of throwing.
 */
using System;
using System.Web;
using System.Data.SqlClient;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// Session checks against SACSesion.
    /// </summary>
    public class SACSesion
    {
        public string Error="";
        public string Capturo = "";
        bool B;
        int  i;
        /// <summary>
        /// Returns true when the count for the session id is 1 or more. It returns false for a
        /// count of 0, and on any exception, which also sets Error. Error is not cleared on entry.
        /// </summary>
        public bool LeeSesion(string SId, System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand("Select Count(*) As NumRows From SACSesion Where SesionId = @SesionId", Coneccion);
                command.Parameters.AddWithValue("@SesionId", SId ?? "");
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    i = (int)reader["NumRows"];
                    B = i > 0;
                    reader.Close();
                    if (B)
                    {
                        return true;
                    }
                    return false;
                }
                reader.Close();
                return false;
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
                return false;
            }
        }
        /// <summary>
        /// Sets Capturo to the Usuario of the first matching session row. When nothing matches,
        /// Capturo keeps its previous value and Error explains why.
        /// </summary>
        public void LeeCapturo(string SId, System.Data.SqlClient.SqlConnection Coneccion)
        {
             Error = "";
            try
            {
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand("Select Usuario From SACSesion Where SesionId = @SesionId ", Coneccion);
                command.Parameters.AddWithValue("@SesionId", SId ?? "");
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    Capturo = reader["Usuario"].ToString();
                }
                else
                {
                    Error = "No se a podido Obtener Capturó. Usuario no encontrado";
                }
                reader.Close();
            }
            catch (Exception e)
            {
                Error = "No se a podido Obtener Capturó." + e.Message;
            }
        }
    }
}
