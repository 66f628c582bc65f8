/*
 * Sends the stored XML file of an invoice record as a download when the image button is clicked,
 * using the query-string values SId (session id for the log), Clave (the UUID used to find the
 * record) and Param (RFC and transaction, comma-separated). A single SqlConnection is shared by
 * the parameter read, the record lookup by UUID and the series lookup. Each stage after connecting
 * checks the sError flag and runs only if nothing has failed so far. The connection is closed
 * before the file is written to the response. Every step writes a line, prefixed with the session
 * id, to a log file under the configured default directory.
 */
using System;
using System.Configuration;
using System.Data.SqlClient;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

using System.IO;
using NorbeRia.dbSAC;




namespace NorbeRia
{
	public partial class baja_archivo_xml : System.Web.UI.Page 
    {	
		protected void Page_Load(object sender, EventArgs e)
        {
        }

        protected void imgButton_Click(object sender, ImageClickEventArgs e)
        {
            StrWrite ASWr = new StrWrite();
            Globales Var = new Globales();
            dbSAC.Conexion ASConn = new dbSAC.Conexion();

            //**UCS-3 BAJA DE ARCHIVOS
            string AppPath = ConfigurationManager.AppSettings["DirectorioDefault"];
            // The log file path is the configured base directory followed by the relative log name
            // held in Globales.
            string FilePath2 = Globales.RBajaArchivo;
            FilePath2 = AppPath + FilePath2;

            string pSesionId = Request.QueryString["SId"];
            string pValor = Request.QueryString["Clave"];
            string pParams = Request.QueryString["Param"];

            // Every log line starts with the session id, so the lines of one request can be picked
            // out among those of other requests.
            ASWr.WriteStr(pSesionId + ".-----------------------------------------------------------INI", FilePath2);
            ASWr.WriteStr(pSesionId + ".Proceso Baja Archivo. SesionId:" + pSesionId + " UUIDCFD:" + pValor, FilePath2);

            string sVersion = Globales.Version.ToString();
            bool sError = false;

            bool iDirAgeMes = false; //Parámetros
            string pRFC = "";
            string pTransaccion = "";
            string pDirectorioArchivo = "";
            string siFolio = "";
            string siTimbradoFechaHora_Year = "";
            string siTimbradoFechaHora_Month = "";
            string sNombreCFD = "";

            // An empty Clave skips all the work: nothing is logged and no file is sent.
            if (pValor != "")
            {
                ASConn.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);

                // The connection is created before the error check, so the later steps have an
                // instance even on the failure branch.
                SqlConnection iSQLConnection = new SqlConnection(ASConn.MiConeccionS2);
                if (ASConn.Error != "")
                {
                    ASWr.WriteStr(pSesionId + ".No se ha podido establecer el ODBC de la Base.", FilePath2);
                    sError = true;

                }
                else
                {
                    ASWr.WriteStr(pSesionId + "." + ASConn.BaseValor + " Base:" + Globales.BaseDeDatos, FilePath2);
                    iSQLConnection = new SqlConnection(ASConn.MiConeccionS2);
                    try
                    {
                        iSQLConnection.ConnectionString = ASConn.MiConeccionS2;
                        iSQLConnection.Open();
                    }
                    catch (Exception err)
                    {
                        ASWr.WriteStr(pSesionId + ".No se ha podido establecer la conexión con el servidor." + err.Message, FilePath2);
                        sError = true;

                    }
                }

                // This step runs even if connecting failed; its result is judged only by
                // ASParam.Error.
                dbSAC.SACParam ASParam = new dbSAC.SACParam();
                ASParam.LeeParametros(iSQLConnection);
                if (ASParam.Error == "")
                {
                    // This setting decides whether year and month subfolders are added to the
                    // output folder below.
                    iDirAgeMes = ASParam.DirectorioFacElectronicaAgeMes;
                }
                else
                {
                    sError = true;
                    ASWr.WriteStr(pSesionId + ".Error SACParam." + ASParam.Error, FilePath2);
                }

                if (!sError)
                {
                    dbSAC.SACVtaCFD ASVtaCFD = new dbSAC.SACVtaCFD();
                    ASVtaCFD.LeeVtaCFDUUID(pValor, iSQLConnection);
                    if (ASVtaCFD.Error == "")
                    {
                        siFolio = ASVtaCFD.FacturaCFD;
                        siTimbradoFechaHora_Year = ASVtaCFD.TimbradoFechaHora.Year.ToString();
                        // The month is padded to two digits, so month 3 becomes "03" and the
                        // folder names sort correctly.
                        siTimbradoFechaHora_Month = ASVtaCFD.TimbradoFechaHora.Month.ToString().PadLeft(2, '0');
                        sNombreCFD = ASVtaCFD.NombreCFD;
                    }
                    else
                    {
                        sError = true;
                        ASWr.WriteStr(pSesionId + ".Error SACVtaCFD." + ASVtaCFD.Error, FilePath2);
                    }

                }

                if (!sError) //Obtiene datos del parámetro
                {
                    // Param must hold at least two comma-separated values, the RFC first and the
                    // transaction second; any further values are ignored.
                    string[] valores = pParams.Split(',');

                    pRFC = valores[0];
                    pTransaccion = valores[1];

                    dbSAC.SACOficinaSerie ASSerie = new dbSAC.SACOficinaSerie();
                    // The series lookup needs the invoice folio as a number, so FacturaCFD must
                    // parse as an int.
                    ASSerie.LeeSeries(pRFC, pTransaccion, int.Parse(siFolio), iSQLConnection, null);
                    if (ASSerie.Error == "")
                    {
                        pDirectorioArchivo = ASSerie.CFDFolderSalida;
                    }
                    else
                    {
                        sError = true;
                        ASWr.WriteStr(pSesionId + ".Error SACOficinaSerie." + ASSerie.Error, FilePath2);
                    }
                }


                if (!sError)
                {
                    if (iDirAgeMes)
                    {
                        // The year and month are appended straight after the stored folder, so
                        // that folder is expected to end with a separator; the result has the form
                        // folder + year + \ + month + \.
                        pDirectorioArchivo = pDirectorioArchivo + siTimbradoFechaHora_Year + @"\" + siTimbradoFechaHora_Month + @"\";
                    }
                }

                // The connection is closed before the download because Response.End stops the rest
                // of the method from running.
                iSQLConnection.Close();

                if (!sError)
                {
                    // The stored document name ends in ".pdf"; replacing it with ".xml" gives the
                    // name of the XML file stored beside it, e.g. "A1.pdf" becomes "A1.xml".
                    if (File.Exists(pDirectorioArchivo + sNombreCFD.Replace(".pdf", ".xml")))
                    {
                        FileInfo fileInfo = new FileInfo(pDirectorioArchivo + sNombreCFD.Replace(".pdf", ".xml"));

                        Response.Clear();
                        // The attachment disposition makes the browser save the file under its own
                        // name and not show it.
                        Response.AddHeader("Content-Disposition", "attachment; filename=" + fileInfo.Name);
                        Response.AddHeader("Content-Length", fileInfo.Length.ToString());
                        Response.ContentType = "application/octet-stream";
                        Response.WriteFile(fileInfo.FullName);
                        // Response.End ends the request at once and raises ThreadAbortException in
                        // classic ASP.NET.
                        Response.End();
                    }
                    else
                    {
                        // A missing file is only written to the log; the browser gets the normal
                        // page response with no download.
                        sError = true;
                        ASWr.WriteStr(pSesionId + ".Error File.Exists. No existe el archivo:" + pDirectorioArchivo + sNombreCFD.Replace(".pdf", ".xml"), FilePath2);
                    }
                }
            }
            else
            {
                sError = true;
            }


        }

    }

	
}
