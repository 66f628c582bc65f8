/*
 * Loads the global settings row of SACParam into public fields: the electronic-invoice directory,
 * its flags and the mail server.
 */
using System;
using System.Web;
using System.Data.SqlClient;

namespace NorbeRia.dbSAC
{
    public class SACParam
    {
        public string RutaArchivos="";
        public bool DirectorioFacElectronicaAgeMes;
        public bool ParamTicket;
        public bool LlaveMaestra;
        public string MailServer="";
        public int MailServerPort;
        public string Error="";

	    /// <summary>
	    /// Uses the first row the server returns. An empty table makes the first column access
	    /// throw, which ends in Error. A NULL MailServerPort becomes an empty string, so the port
	    /// is not assigned and stays 0 on a new instance. Error is never cleared here.
	    /// </summary>
	    public void LeeParametros(System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand("Select * From SACParam ", Coneccion);
                reader = command.ExecuteReader();
                reader.Read();

                RutaArchivos = reader["DirectorioFactElectronica"].ToString();
                DirectorioFacElectronicaAgeMes = (bool)reader["DirectorioFacElectronicaAgeMes"];
                MailServer = reader["MailServer"].ToString();
                if (reader["MailServerPort"].ToString() != "")
                {
                    MailServerPort = (int)reader["MailServerPort"];
                }
                ParamTicket = (bool)reader["ParamTicket"];
                LlaveMaestra = (bool)reader["LlaveMaestra"];
                reader.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }
    }
}
