namespace NorbeRia
{
    using Dramerel.eFact.SDK.Comun;
    using Dramerel.eFact.SDK4;
    using Dramerel.eFact.SDK4.CFDI;
    using System;
    using System.Configuration;
    using System.Data.SqlClient;
    using System.Web;
    using System.Web.UI;
    using System.Web.UI.HtmlControls;
    using System.Web.UI.WebControls;

    public class genera_cfdi_factura_global_cancelacion : Page
    {
        protected HtmlForm form1;
        protected Label LRespuesta;
        protected Label LDocumento;
        protected Button Button1;
        protected Label LVersion;

        protected void Page_Load(object sender, EventArgs e)
        {
            StrWrite write = new StrWrite();
            Globales globales = new Globales();
            NorbeRia.dbSAC.Conexion conexion = new NorbeRia.dbSAC.Conexion();
            string session = base.Request.QueryString["SId"];
            string str2 = base.Request.QueryString["Folio"];
            string str3 = Globales.AvisoError.ToString();
            string str13 = Globales.RGlobalCanc;
            str13 = ConfigurationManager.AppSettings["DirectorioDefault"] + str13;
            write.WriteStr(session + ".-----------------------------------------------------------INI", str13);
            write.WriteStr(session + ".Proceso de Cancelación Inicializado. SesionId:" + session + " Folio Documento:" + str2, str13);
            this.LVersion.Text = Globales.Version.ToString();
            string serie = "";
            string str5 = "";
            string str6 = "";
            string str7 = "";
            string str8 = "";
            string str9 = "";
            string str10 = "";
            string str11 = "";
            string str12 = "";
            string str14 = "";
            string str15 = "";
            string str16 = "";
            string str17 = "";
            bool llaveMaestra = false;
            bool directorioFacElectronicaAgeMes = false;
            if (str2 != null)
            {
                try
                {
                    string[] strArray = str2.Split(new char[] { ',' });
                    str9 = strArray[0];
                    str10 = strArray[1];
                    str11 = strArray[2];
                    string str18 = str9 + str10 + str11 + "request.xml";
                }
                catch (Exception exception)
                {
                    write.WriteStr(session + ".No se tienen los parametros necesarios para el proceso.." + exception.Message, str13);
                    this.Response.End();
                }
                conexion.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);
                SqlConnection myConnection = new SqlConnection(conexion.MiConeccionS2);
                SqlConnection connection2 = new SqlConnection(conexion.MiConeccionS2);
                if (conexion.Error != "")
                {
                    write.WriteStr(session + ".No se ha podido establecer el ODBC de la Base.", str13);
                    this.Response.Write(str3.Replace("%Error%", "No se ha podido establecer el ODBC de la Base."));
                    this.Response.End();
                }
                else
                {
                    write.WriteStr(session + "." + conexion.BaseValor + " Base:" + Globales.BaseDeDatos, str13);
                    myConnection = new SqlConnection(conexion.MiConeccionS2);
                    connection2 = new SqlConnection(conexion.MiConeccionS2);
                    try
                    {
                        myConnection.ConnectionString = conexion.MiConeccionS2;
                        myConnection.Open();
                        connection2.ConnectionString = conexion.MiConeccionS2;
                        connection2.Open();
                    }
                    catch (Exception exception2)
                    {
                        write.WriteStr(session + ".No se ha podido establecer la conexión con el servidor." + exception2.Message, str13);
                        myConnection.Close();
                        myConnection.Dispose();
                        connection2.Close();
                        connection2.Dispose();
                        this.Response.Write(str3.Replace("%Error%", "No se ha podido establecer la conexión con el servidor."));
                        this.Response.End();
                    }
                }
                Licencia licencia = new Licencia();
                CertificadoSelloDigital certificadoSelloDigital = new CertificadoSelloDigital();
                new eFact();
                new Dramerel.eFact.SDK.eFact();
                Comprobante comprobante = new Comprobante();
                Dramerel.eFact.SDK.CFDI.Comprobante comprobante2 = new Dramerel.eFact.SDK.CFDI.Comprobante();
                ComprobanteEmisor emisor = new ComprobanteEmisor();
                Dramerel.eFact.SDK.CFDI.ComprobanteEmisor emisor2 = new Dramerel.eFact.SDK.CFDI.ComprobanteEmisor();
                CancelcionServiceResponse respuesta = new CancelcionServiceResponse();
                NorbeRia.dbSAC.SACSesion session2 = new NorbeRia.dbSAC.SACSesion();
                NorbeRia.dbSAC.SACOficina oficina = new NorbeRia.dbSAC.SACOficina();
                NorbeRia.dbSAC.SACOficinaSerie serie3 = new NorbeRia.dbSAC.SACOficinaSerie();
                NorbeRia.dbSAC.SACFactC yc = new NorbeRia.dbSAC.SACFactC();
                NorbeRia.dbSAC.SACFactCFD scfd = new NorbeRia.dbSAC.SACFactCFD();
                NorbeRia.dbSAC.SACParam sparam = new NorbeRia.dbSAC.SACParam();
                bool paramTicket = false;
                Xml xml = new Xml();
                try
                {
                    if (!session2.LeeSesion(session, myConnection))
                    {
                        this.Response.Write(str3.Replace("%Error%", "No existe la sesion"));
                        connection2.Dispose();
                        myConnection.Close();
                        myConnection.Dispose();
                        this.Response.End();
                    }
                }
                catch (Exception exception3)
                {
                    this.Response.Write(str3.Replace("%Error%", "sacsesion.LeeSesion. Error al validar la Sesion"));
                    this.Response.Write(str3.Replace("%Error%", "sacsesion.LeeSesion. " + HttpUtility.HtmlEncode(exception3.Message)));
                    connection2.Dispose();
                    myConnection.Close();
                    myConnection.Dispose();
                    this.Response.End();
                }
                try
                {
                    globales.LeeVersionBD(myConnection);
                    write.WriteStr(session + ".Version: " + Globales.Version.ToString() + " DBVersionFecha:" + Globales.VersionBD, str13);
                }
                catch (Exception exception4)
                {
                    write.WriteStr(session + ".Error. " + exception4.Message, str13);
                }
                sparam.LeeParametros(myConnection);
                if (sparam.Error == "")
                {
                    paramTicket = sparam.ParamTicket;
                    llaveMaestra = sparam.LlaveMaestra;
                    directorioFacElectronicaAgeMes = sparam.DirectorioFacElectronicaAgeMes;
                }
                else
                {
                    write.WriteStr(session + ".Error al Leer los parámetros." + sparam.Error, str13);
                    this.Response.Write(str3.Replace("%Error%", sparam.Error));
                    connection2.Dispose();
                    myConnection.Close();
                    myConnection.Dispose();
                    this.Response.End();
                }
                try
                {
                    serie3.LeeSeries(str9, str10, int.Parse(str11), myConnection, connection2);
                    if (serie3.Error == "")
                    {
                        emisor.Rfc = serie3.RFC;
                        emisor2.rfc = serie3.RFC;
                        str5 = serie3.CFDDirectorio;
                        str6 = serie3.CFDCertificado;
                        str7 = serie3.CFDLlavePrivada;
                        str8 = serie3.CFDCertificadoPass;
                        str16 = serie3.CFDFolderSalida;
                        if (llaveMaestra)
                        {
                            licencia.RFC = "AAA010101AAA";
                            licencia.Serie = serie;
                            licencia.FolioInicial = serie3.FolioInicial;
                            licencia.FolioFinal = serie3.FolioFinal;
                            licencia.ClaveLicenciaSDK = "<SDK_LICENSE_KEY>";
                            licencia.PACUsuario = serie3.PACUsuario;
                            licencia.PACContraseña = serie3.PACContraseña;
                        }
                        else
                        {
                            licencia.RFC = serie3.RFC;
                            licencia.Serie = serie;
                            licencia.FolioInicial = serie3.FolioInicial;
                            licencia.FolioFinal = serie3.FolioFinal;
                            licencia.ClaveLicenciaSDK = serie3.CFDLicencia;
                            licencia.PACUsuario = serie3.PACUsuario;
                            licencia.PACContraseña = serie3.PACContraseña;
                        }
                    }
                    else
                    {
                        write.WriteStr(session + ".Error al leer la Serie." + serie3.Error, str13);
                        this.Response.Write(str3.Replace("%Error%", serie3.Error));
                        myConnection.Close();
                        myConnection.Dispose();
                        this.Response.End();
                    }
                }
                catch (Exception exception5)
                {
                    write.WriteStr(session + ".Error al leer la Serie." + exception5.Message, str13);
                    this.Response.Write(str3.Replace("%Error%", "sacoficinaserie.LeeSeries. Error al leer la Serie"));
                    this.Response.Write(str3.Replace("%Error%", "sacoficinaserie.LeeSeries. " + serie3.Error));
                    this.Response.Write(str3.Replace("%Error%", "sacoficinaserie.LeeSeries. " + HttpUtility.HtmlEncode(exception5.Message)));
                    myConnection.Close();
                    myConnection.Dispose();
                    this.Response.End();
                }
                finally
                {
                    connection2.Close();
                    connection2.Dispose();
                }
                try
                {
                    scfd.LeeFactCFD(str9, str10, str11, myConnection);
                    if (scfd.Error == "")
                    {
                        str12 = scfd.NombreCFD.Replace(".pdf", ".xml");
                        str14 = scfd.FechaFactura.Year.ToString();
                        str17 = scfd.FechaFactura.Month.ToString().PadLeft(2, '0');
                        if (directorioFacElectronicaAgeMes)
                        {
                            str16 = str16 + str14 + @"\" + str17 + @"\";
                        }
                    }
                    else
                    {
                        write.WriteStr(session + ".Error al leer Folio existe." + scfd.Error, str13);
                        this.Response.Write(str3.Replace("%Error%", scfd.Error));
                        myConnection.Close();
                        myConnection.Dispose();
                        this.Response.End();
                    }
                    xml.LeeXml(str16 + str12);
                }
                catch (Exception exception6)
                {
                    this.Response.Write(str3.Replace("%Error%", "sacfactcfd.LeeFactCFD. Error al obtener Folio Electónico Existente"));
                    this.Response.Write(str3.Replace("%Error%", "sacfactcfd.LeeFactCFD. " + HttpUtility.HtmlEncode(exception6.Message)));
                    myConnection.Close();
                    myConnection.Dispose();
                    this.Response.End();
                }
                try
                {
                    bool flag3 = System.IO.Directory.Exists(str5);
                    if (!flag3)
                    {
                        write.WriteStr(session + ".No existen la Ruta:" + str5, str13);
                    }
                    if (str5 != "" & flag3)
                    {
                        try
                        {
                            certificadoSelloDigital = CertificadoSelloDigital.CargarDesdeArchivo(str5 + str6, str5 + str7, str8);
                        }
                        catch (Exception exception7)
                        {
                            write.WriteStr(session + ".Fact. Certificado:", str13);
                            write.WriteStr(session + "." + str5 + str6, str13);
                            write.WriteStr(session + "." + str5 + str7, str13);
                            write.WriteStr(session + ".Error al Leer el Certificado." + exception7.Message, str13);
                            myConnection.Close();
                            myConnection.Dispose();
                            throw;
                        }
                    }
                    else
                    {
                        write.WriteStr(session + ".No existen los datos del Certificado para generar El Sello Digital", str13);
                        myConnection.Close();
                        myConnection.Dispose();
                        throw new InvalidOperationException("No existen los datos del Certificado para generar El Sello Digital");
                    }
                }
                catch (Exception exception8)
                {
                    this.Response.Write(str3.Replace("%Error%", "Error al leer el Certificado."));
                    this.Response.Write(str3.Replace("%Error%", HttpUtility.HtmlEncode(exception8.Message)));
                    myConnection.Close();
                    myConnection.Dispose();
                    this.Response.End();
                }
                if (xml.Version == "3.3")
                {
                    comprobante.Serie = str10;
                    comprobante.Version = "3.3";
                    comprobante.Folio = str11;
                }
                else
                {
                    comprobante2.serie = str10;
                    comprobante2.version = "3.2";
                    comprobante2.folio = str11;
                }
                if (scfd.ExisteFolio)
                {
                    try
                    {
                        write.WriteStr(session + ".Cancela Comprobante." + str9 + "," + str10 + "," + str11, str13);
                        Comprobante cancelacion = Comprobante.CargarArchivo(System.IO.Path.Combine(str16, str12));
                        System.Net.WebProxy proxy = null;
                        respuesta = eFact.SolicitudCancelacion(licencia, certificadoSelloDigital, cancelacion, "", "02", proxy);
                        write.WriteStr(session + ".cfdiResultadoSolicitudCancelacion.CodigoError:" + respuesta.CodigoError, str13);
                        write.WriteStr(session + ".cfdiResultadoSolicitudCancelacion.XmlAcuseSAT:" + respuesta.XmlAcuseSAT, str13);
                        if (respuesta.CodigoError == "" | respuesta.XmlAcuseSAT != "")
                        {
                            try
                            {
                                write.WriteStr(session + ".Guarda Acuse.", str13);
                                System.IO.File.WriteAllText(str16 + str12.Replace(".xml", "Canc.xml"), respuesta.XmlAcuseSAT, System.Text.Encoding.UTF8);
                                xml.LeeXmlCanc(str16 + str12.Replace(".xml", "Canc.xml"));
                                write.WriteStr(session + ".Respuesta:" + xml.EstatusUUID, str13);
                                write.WriteStr(session + ".Acuse guardado.", str13);
                            }
                            catch (Exception exception10)
                            {
                                write.WriteStr(session + ".Error en Acuse: " + exception10.Message, str13);
                                write.WriteStr(session + ".Xml Acuse: " + respuesta.XmlAcuseSAT, str13);
                                write.WriteStr(session + ".CodeError:" + respuesta.CodigoError, str13);
                            }
                            write.WriteStr(session + ".Consulta Estatus SAT.", str13);
                            if (respuesta.XmlAcuseSAT.IndexOf("<EstatusUUID>201</EstatusUUID>") != -1)
                            {
                                write.WriteStr(session + ".Folio Cancelado:" + serie + str15, str13);
                                write.WriteStr(session + ".--------------------------", str13);
                                yc.ActualizaFactCCancelacion(str9, str10, str11, myConnection);
                                if (yc.Error != "")
                                {
                                    write.WriteStr(session + ".Error. sacfactc.ActualizaFactCCancelacion." + str9 + "," + str10 + "," + str11 + "." + yc.Error, str13);
                                }
                                scfd.ActualizaFactCFDCancelacion(str9, str10, str11, myConnection);
                                if (scfd.Error != "")
                                {
                                    write.WriteStr(session + ".Error. sacfactcfd.ActualizaFactCFDCancelacion." + str9 + "," + str10 + "," + str11 + "." + scfd.Error, str13);
                                }
                                this.LRespuesta.Text = "Se ha cancelado la factura electrónica de forma correcta";
                            }
                            else
                            {
                                write.WriteStr(session + ".Error al cancelar el comprobante." + xml.EstatusUUID, str13);
                                if (respuesta.XmlAcuseSAT.IndexOf("<EstatusUUID>202</EstatusUUID>") != -1)
                                {
                                    myConnection.Close();
                                    myConnection.Open();
                                    write.WriteStr(session + ".Documento ya cancelado.", str13);
                                    yc.ActualizaFactCCancelacion(str9, str10, str11, myConnection);
                                    if (yc.Error != "")
                                    {
                                        write.WriteStr(session + ".Error. sacfactc.ActualizaFactCCancelacion." + str9 + "," + str10 + "," + str11 + "." + yc.Error, str13);
                                    }
                                    scfd.ActualizaFactCFDCancelacion(str9, str10, str11, myConnection);
                                    if (scfd.Error != "")
                                    {
                                        write.WriteStr(session + ".Error. sacfactcfd.ActualizaFactCFDCancelacion." + str9 + "," + str10 + "," + str11 + "." + scfd.Error, str13);
                                    }
                                    this.LRespuesta.Text = "Se ha cancelado la factura electrónica de forma correcta";
                                }
                                else
                                {
                                    write.WriteStr(session + ".No se ha cancelado el coprobante, aun es vigente.", str13);
                                    this.LRespuesta.Text = "CancelaCFDi. Solicitud de cancelación enviada. Consultar en SAT estatus";
                                }
                                this.Response.Write(str3.Replace("%Error%", "CancelaCFDi. Solicitud de cancelación enviada. Consultar en SAT estatus"));
                                myConnection.Close();
                                myConnection.Dispose();
                                this.Response.End();
                            }
                        }
                        else
                        {
                            write.WriteStr(session + ".No se ha cancelado el coprobante, aun es vigente. Error:" + respuesta.CodigoError, str13);
                            this.LRespuesta.Text = "CancelaCFDi. El SAT ha contestado con Error: " + respuesta.CodigoError + ". Documento Vigente.";
                        }
                    }
                    catch (System.Threading.ThreadAbortException)
                    {
                        throw;
                    }
                    catch (Exception exception9)
                    {
                        write.WriteStr(session + ".Error Cancela Comprobante." + str9 + "," + str10 + "," + str11, str13);
                        this.Response.Write(str3.Replace("%Error%", "Error al cancelar el Folio Electónico"));
                        this.Response.Write(str3.Replace("%Error%", HttpUtility.HtmlEncode(exception9.Message)));
                        myConnection.Close();
                        myConnection.Dispose();
                        this.Response.End();
                    }
                }
                else
                {
                    this.Response.Write(str3.Replace("%Error%", "No existe el Folio del Documento a cancelar"));
                }
                myConnection.Close();
                myConnection.Dispose();
                write.WriteStr(session + ".--------------------------", str13);
                return;
            }
            this.LDocumento.Text = "0";
            this.Response.Write(str3.Replace("%Error%", "Datos del Documento vacios"));
        }
    }
}
