using System;
using System.Web;
using System.Data.SqlClient;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// Global parameters for the application, read from the first row that SACParam returns.
    /// </summary>
    public class SACParam
    {
        public string RutaArchivos="";
        public bool DirectorioFacElectronicaAgeMes;
        public bool ParamTicket;
        public bool LlaveMaestra;
        public string MailServer="";
        public int MailServerPort;
        public string Error="";

	    public void LeeParametros(System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                SqlDataReader TmpDataTable1 = null;
                SqlCommand Tmp1 = new SqlCommand("Select * From SACParam ", Coneccion);
                TmpDataTable1 = Tmp1.ExecuteReader();
                // With an empty table, the column access that follows throws and the method ends
                // with Error set.
                TmpDataTable1.Read();

                RutaArchivos = TmpDataTable1["DirectorioFactElectronica"].ToString();
                DirectorioFacElectronicaAgeMes = (bool)TmpDataTable1["DirectorioFacElectronicaAgeMes"];
                MailServer = TmpDataTable1["MailServer"].ToString();
                // A NULL port reads as empty text and keeps the previous value, 0 by default. Any
                // other non-int value throws.
                if (TmpDataTable1["MailServerPort"].ToString() != "")
                {
                    MailServerPort = (int)TmpDataTable1["MailServerPort"];
                }
                ParamTicket = (bool)TmpDataTable1["ParamTicket"];
                LlaveMaestra = (bool)TmpDataTable1["LlaveMaestra"];
                TmpDataTable1.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }
    }
}
