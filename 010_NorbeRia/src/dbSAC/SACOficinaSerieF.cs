/*
 * Looks up the approved folio range in SACOficinaSerieF that contains a given invoice number for
 * an office and series, and exposes its bounds, approval data and Llave as public fields.
 */
using System.Web;
using System.Data.SqlClient;

namespace NorbeRia.dbSAC
{
    public class SACOficinaSerieF
    {
        public int FolioInicial;
        public int FolioFinal;
        public int AprobacionNumero;
        public int AprobacionAge;
        public string Error="";
        public string Llave = "";

        public void LeeFolios(string Oficina, string Serie, string FolioFacturaC, SqlConnection Coneccion)
        {
            SqlDataReader reader = null;
            SqlCommand command = new SqlCommand("Select * From SACOficinaSerieF " +
                    " Where Oficina = @Oficina " +
                      "  And Serie = @Serie " +
                      "  And FolioInicial <= @Folio" +
                      "  And FolioFinal >= @Folio", Coneccion);
            command.Parameters.AddWithValue("@Oficina", Oficina ?? "");
            command.Parameters.AddWithValue("@Serie", Serie ?? "");
            command.Parameters.AddWithValue("@Folio", FolioFacturaC ?? "");
            reader = command.ExecuteReader();
            reader.Read();
            if (reader.HasRows)
            {
                FolioInicial = (int)reader["FolioInicial"];
                FolioFinal = (int)reader["FolioFinal"];
                AprobacionNumero = (int)reader["AprobacionNumero"];
                AprobacionAge = (int)reader["AprobacionAge"];
                Llave = reader["Llave"].ToString();
            }
            else
            {
                Error = "Folios no encontrados. Verificar ...";
            }
            reader.Close();
        }

    }
}
