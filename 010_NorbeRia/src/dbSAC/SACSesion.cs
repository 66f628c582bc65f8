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
        /// Returns true only when at least one row has this session id. Query errors return false
        /// with Error set, so they look the same as an unknown session.
        /// </summary>
        public bool LeeSesion(string SId, System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                SqlDataReader TmpDataTable1 = null;
                SqlCommand Tmp1 = new SqlCommand("Select Count(*) As NumRows From SACSesion Where SesionId = @SesionId", Coneccion);
                Tmp1.Parameters.AddWithValue("@SesionId", SId ?? "");
                TmpDataTable1 = Tmp1.ExecuteReader();
                if (TmpDataTable1.HasRows)
                {
                    TmpDataTable1.Read();
                    i = (int)TmpDataTable1["NumRows"];
                    B = i > 0;
                    TmpDataTable1.Close();
                    if (B)
                    {
                        return true;
                    }
                    return false;
                }
                TmpDataTable1.Close();
                return false;
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
                return false;
            }
        }
        /// <summary>
        /// Reads the user of the session into Capturo. If the session is missing, Capturo keeps its
        /// previous value and Error is set.
        /// </summary>
        public void LeeCapturo(string SId, System.Data.SqlClient.SqlConnection Coneccion)
        {
             Error = "";
            try
            {
                SqlDataReader TmpDataTable1 = null;
                SqlCommand Tmp1 = new SqlCommand("Select Usuario From SACSesion Where SesionId = @SesionId ", Coneccion);
                Tmp1.Parameters.AddWithValue("@SesionId", SId ?? "");
                TmpDataTable1 = Tmp1.ExecuteReader();
                if (TmpDataTable1.HasRows)
                {
                    TmpDataTable1.Read();
                    Capturo = TmpDataTable1["Usuario"].ToString();
                }
                else
                {
                    Error = "No se a podido Obtener Capturó. Usuario no encontrado";
                }
                TmpDataTable1.Close();
            }
            catch (Exception e)
            {
                Error = "No se a podido Obtener Capturó." + e.Message;
            }
        }
    }
}
