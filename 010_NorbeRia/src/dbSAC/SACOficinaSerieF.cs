using System.Web;
using System.Data.SqlClient;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// Holds the authorized folio range, approval data and key for the range that contains a given
    /// folio.
    /// </summary>
    public class SACOficinaSerieF
    {
        public int FolioInicial;
        public int FolioFinal;
        public int AprobacionNumero;
        public int AprobacionAge;
        public string Error="";
        public string Llave = "";

        /// <summary>
        /// This method has no try/catch, so database or cast errors reach the caller. The folio is
        /// passed as text, which means SQL Server converts it for the comparison.
        /// </summary>
        public void LeeFolios(string Oficina, string Serie, string FolioFacturaC, SqlConnection Coneccion)
        {
            SqlDataReader TmpDataTable1 = null;
            SqlCommand Tmp1 = new SqlCommand("Select * From SACOficinaSerieF " +
                    " Where Oficina = @Oficina " +
                      "  And Serie = @Serie " +
                      "  And FolioInicial <= @Folio" +
                      "  And FolioFinal >= @Folio", Coneccion);
            Tmp1.Parameters.AddWithValue("@Oficina", Oficina ?? "");
            Tmp1.Parameters.AddWithValue("@Serie", Serie ?? "");
            Tmp1.Parameters.AddWithValue("@Folio", FolioFacturaC ?? "");
            TmpDataTable1 = Tmp1.ExecuteReader();
            // Read is called before HasRows. When there are no rows, HasRows is still false and
            // the else branch sets Error.
            TmpDataTable1.Read();
            if (TmpDataTable1.HasRows)
            {
                FolioInicial = (int)TmpDataTable1["FolioInicial"];
                FolioFinal = (int)TmpDataTable1["FolioFinal"];
                AprobacionNumero = (int)TmpDataTable1["AprobacionNumero"];
                AprobacionAge = (int)TmpDataTable1["AprobacionAge"];
                Llave = TmpDataTable1["Llave"].ToString();
            }
            else
            {
                Error = "Folios no encontrados. Verificar ...";
            }
            TmpDataTable1.Close();
        }

    }
}
