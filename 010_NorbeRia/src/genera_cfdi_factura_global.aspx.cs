namespace NorbeRia
{
    using System;
    using System.Configuration;
    using System.Data.SqlClient;
    using System.IO;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Text.RegularExpressions;
    using System.Threading;
    using System.Web;
    using System.Web.UI;
    using System.Web.UI.HtmlControls;
    using System.Web.UI.WebControls;
    using System.Web.UI.WebControls.WebParts;
    using System.Xml;
    using System.Xml.Serialization;
    using NorbeRia.dbSAC;
    using Dramerel.eFact.ConfigParser;
    using Dramerel.eFact.SDK4.CFDI;

    public class genera_cfdi_factura_global : Page
    {
        protected Button Button1;
        protected Label Label1;
        protected Label Label3;
        protected Label LAvisoF;
        protected Label LEnvioResult;
        protected Label LFolioElectronico;
        protected Label LRespuesta;
        protected Label LUUID;
        protected Label LVersion;
        protected HtmlForm form1;

        protected void Page_Load(object sender, EventArgs e)
        {

            StrWrite clswrite = new StrWrite();
            NorbeRia.Globales Global = new NorbeRia.Globales();
            NorbeRia.dbSAC.Conexion cn = new NorbeRia.dbSAC.Conexion();
            string sId = Request.QueryString["SId"];
            string str2 = Request.QueryString["Folio"];
            string text = Globales.AvisoError.ToString();
            text = text.Replace("%Empresa%", Globales.NombreEmpresa);
            string[] strArray = (str2 ?? ",,").Split(new char[] { ',' });
            string str3 = strArray[0];
            string str4 = strArray[1];
            string str5 = strArray[2];
            string str6 = Globales.RGlobal.Replace("%SId%", NombreArchivo(sId + str3 + str4 + str5));
            string dirDefa = ConfigurationManager.AppSettings["DirectorioDefault"];
            str6 = dirDefa + str6;
            clswrite.WriteStr(sId + ".-----------------------------------------------------------INI", str6);
            clswrite.WriteStr(sId + ".Proceso Inicializado genera_cfdi_factura_global.aspx. SesionId:" + sId + " Folio Documento:" + str2, str6);
            string text2 = Globales.Version.ToString();
            this.LVersion.Text = text2;
            string str8 = "";
            string Email = "";
            string str10 = "";
            string str11 = "";
            string str12 = "";
            string observaciones = "";
            string Celular = "";
            string str14 = "";
            string str15 = "";
            string str16 = "";
            string str17 = "";
            string str18 = "";
            string str19 = "";
            string str20 = "";
            string str21 = "";
            string str22 = "";
            string str23 = "";
            string str24 = "";
            string str25 = "";
            string str27 = "";
            string str28 = "";
            string text3 = "";
            string str30 = "";
            string str31 = "";
            string str32 = "";
            string str33 = "";
            string str34 = "";
            string str35 = "";
            string str36 = "";
            string str37 = "";
            string str38 = "";
            string str39 = "";
            string str40 = "";
            string str41 = "";
            string str42 = "";
            string str43 = "";
            string str44 = "";
            string str45 = "";
            string str46 = "";
            string str47 = "";
            string str48 = "";
            string noCertificado = "";
            string str49 = "";
            string str50 = "";
            string str51 = "";
            string str53 = "";
            string str88 = "";
            string str89 = "";
            string Firma = "";
            int puertoCorreo = 0;
            int num2 = 0;
            int diferenciaHoras = 0;
            bool directorioFacElectronicaAgeMes = false;
            bool llaveMaestra = false;
            bool paramTicket = false;
            bool modoPrueba = false;
            bool sendFactura = ConfigurationManager.AppSettings["EnviarFactura"] == "1"; 
            string str54 = "";
            string str55 = "";
            string str56 = "";
            string str57 = "";
            string str58 = "";
            string str59 = "";
            string str60 = "";
            string str61 = "";
            string str62 = "";
            string str63 = "";
            string str64 = "";
            string str65 = "";
            string str66 = "";
            string str67 = "";
            string str68 = "";
            string str69 = "";
            string str70 = "";
            string str71 = "";
            string str72 = "";
            int num4 = 0;
            int num5 = 0;
            string Capturo = "";
            bool brecover = false;
            bool ivacero;

            ivacero = false;
            if (str2 != null)
            {
                try
                {
                    string[] strArray2 = str2.Split(new char[] { ',' });
                    str54 = strArray2[0];
                    str55 = strArray2[1];
                    str56 = strArray2[2];
                    num2 = int.Parse(str56);
                    string str86 = str54 + str55 + str56 + "request.xml";
                }
                catch (Exception exception1)
                {
                    clswrite.WriteStr(sId + ".No se tienen los parametros necesarios para el proceso.." + exception1.Message, str6);
                    Response.End();
                }
                cn.LeeBaseDeDatos(Globales.MiConeccionS, Globales.BaseDeDatos);
                if (cn.Error != "")
                {
                    clswrite.WriteStr(sId + ".No se ha podido establecer el ODBC de la Base.", str6);
                    Response.Write(text.Replace("%Error%", "No se ha podido establecer el ODBC de la Base."));
                    Response.End();
                }
                else
                {
                    clswrite.WriteStr(sId + "." + cn.BaseValor + " Base:" + Globales.BaseDeDatos, str6);
                    SqlConnection connection = new SqlConnection(cn.MiConeccionS2);
                    SqlConnection connection2 = new SqlConnection(cn.MiConeccionS2);
                    Unload += delegate { connection.Dispose(); connection2.Dispose(); };
                    try
                    {
                        connection.ConnectionString = cn.MiConeccionS2;
                        connection.Open();
                        connection2.ConnectionString = cn.MiConeccionS2;
                        connection2.Open();
                    }
                    catch (Exception exception0)
                    {
                        clswrite.WriteStr(sId + ".No se ha podido establecer la conexión con el servidor." + exception0.Message, str6);
                        connection.Close();
                        connection.Dispose();
                        connection2.Close();
                        connection2.Dispose();
                        Response.End();
                    }
                    Dramerel.eFact.SDK.Comun.Licencia licencia = new Dramerel.eFact.SDK.Comun.Licencia();
                    Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoSelloDigital = new Dramerel.eFact.SDK.Comun.CertificadoSelloDigital();
                    Dramerel.eFact.SDK4.eFact eFact = new Dramerel.eFact.SDK4.eFact();
                    Dramerel.eFact.SDK4.CFDI.Comprobante cfdiComprobante = new Dramerel.eFact.SDK4.CFDI.Comprobante();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteAddenda cfdiComprobanteAddenda = new Dramerel.eFact.SDK4.CFDI.ComprobanteAddenda();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteConcepto cfdiConcepto = new Dramerel.eFact.SDK4.CFDI.ComprobanteConcepto();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteEmisor cfdiComprobante1 = new Dramerel.eFact.SDK4.CFDI.ComprobanteEmisor();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteComplemento cfdiComprobanteComplemento = new Dramerel.eFact.SDK4.CFDI.ComprobanteComplemento();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteImpuestos cfdiImpuestos = new Dramerel.eFact.SDK4.CFDI.ComprobanteImpuestos();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteImpuestosTraslado cfdiImpuestosTraslado = new Dramerel.eFact.SDK4.CFDI.ComprobanteImpuestosTraslado();
                    Dramerel.eFact.SDK4.CFDI.ComprobanteReceptor cfdiComprobanteReceptor = new Dramerel.eFact.SDK4.CFDI.ComprobanteReceptor();
                    Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTransformado = null;
                    Dramerel.eFact.SDK4.CFDI.Comprobante cfdiComprobanteTimbrado = null;
                    NorbeRia.dbSAC.SACSesion sACSession = new NorbeRia.dbSAC.SACSesion();
                    NorbeRia.dbSAC.SACOficina sACOficina = new NorbeRia.dbSAC.SACOficina();
                    NorbeRia.dbSAC.SACOficinaSerie sACSerie = new NorbeRia.dbSAC.SACOficinaSerie();
                    NorbeRia.dbSAC.SACOficinaSerieF sACSerieF = new NorbeRia.dbSAC.SACOficinaSerieF();
                    NorbeRia.dbSAC.SACFactC sACFactC = new NorbeRia.dbSAC.SACFactC();
                    NorbeRia.dbSAC.SACFactD sACFactD = new NorbeRia.dbSAC.SACFactD();
                    NorbeRia.dbSAC.SACFactCFD sACFactCFD = new NorbeRia.dbSAC.SACFactCFD();
                    NorbeRia.dbSAC.SACParam sACParam = new NorbeRia.dbSAC.SACParam();
                    NorbeRia.dbSAC.SACCliente sACCliente = new NorbeRia.dbSAC.SACCliente();
                    NorbeRia.dbSAC.SACClienteE sACClienteE = new NorbeRia.dbSAC.SACClienteE();
                    Xml Xml = new Xml();
                    PrintPdf printPdf = new PrintPdf();
                    EspecialesPdf especialesPdf = new EspecialesPdf();
                    AddendaBuzonFiscalType addendaBuzonFiscalType = new AddendaBuzonFiscalType();
                    ExtraType[] extraParams = new ExtraType[0x63];
                    EspaciosBlanco espaciosBlanco = new EspaciosBlanco();
                    try
                    {
                        if (!sACSession.LeeSesion(sId, connection))
                        {
                            Response.Write(text.Replace("%Error%", "No existe la sesion"));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                        sACSession.LeeCapturo(sId, connection);
                        Capturo = sACSession.Capturo;
                    }
                    catch (Exception exception)
                    {
                        Response.Write(text.Replace("%Error%", "sacsesion.LeeSesion. Error al validar la Sesion"));
                        Response.Write(text.Replace("%Error%", "sacsesion.LeeSesion. " + exception.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }

                    try
                    {
                        Global.LeeVersionBD(connection);
                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Version: " + text2 + " DBVersionFecha:" + Globales.VersionBD, str6);
                    }
                    catch (Exception exception2)
                    {
                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error. LeeVersionBD. " + exception2.Message, str6);
                    }
                    sACParam.LeeParametros(connection);
                    if (sACParam.Error == "")
                    {
                        string sDirectorioBase = sACParam.RutaArchivos + @"\";
                        directorioFacElectronicaAgeMes = sACParam.DirectorioFacElectronicaAgeMes;
                        str24 = sACParam.MailServer;
                        puertoCorreo = sACParam.MailServerPort;
                        llaveMaestra = sACParam.LlaveMaestra;
                        paramTicket = sACParam.ParamTicket;
                    }
                    else
                    {
                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al Leer los parámetros." + sACParam.Error, str6);
                        Response.Write(text.Replace("%Error%", sACParam.Error));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }

                    try
                    {
                        sACFactC.LeeFactC(str54, str55, str56, connection, connection2);
                        if (sACFactC.Error == "")
                        {
                            cfdiComprobante.TipoDeComprobante = "I";
                            if (sACFactC.Tipo == "Egreso")
                            {
                                clswrite.WriteStr("Factura diaria SACFactC. Egreso", str6);
                                cfdiComprobante.TipoDeComprobante = "E";
                            }
                            else
                            {
                                clswrite.WriteStr("Factura diaria SAVFactC1. Ingreso", str6);
                            }
                            Global.LeeFechaEmision(connection);
                            cfdiComprobante.Fecha = sACFactC.Fecha;
                            str69 = cfdiComprobante.Fecha.Year.ToString();
                            str70 = cfdiComprobante.Fecha.Month.ToString().PadLeft(2, '0');
                            str16 = sACFactC.Fecha.Year.ToString();
                            str17 = sACFactC.Fecha.Month.ToString();
                            if (str17.Length == 1)
                            {
                                str17 = "0" + str17;
                            }
                            str18 = sACFactC.Fecha.Day.ToString();
                            if (str18.Length == 1)
                            {
                                str18 = "0" + str18;
                            }
                            if (sACFactC.CondicionesDePago != "")
                            {
                                string paymentTerms = sACFactC.CondicionesDePago;
                            }
                            cfdiComprobante.MetodoPago = sACFactC.MetododePago;
                            str30 = sACFactC.NumCtaPago;
                            cfdiComprobante.Impuestos.TotalImpuestosRetenidosSpecified = false;
                            cfdiComprobante.Moneda = sACFactC.Moneda;
                            cfdiComprobante.TipoCambio = sACFactC.TipoCambio;
                            cfdiComprobante.FormaPago = sACFactC.FormaPago;
                            str8 = sACFactC.RFC;
                            str10 = "FACTURA";
                            str12 = sACFactC.TolandeTro;
                            str33 = sACFactC.Vendedor;
                            str35 = sACFactC.Referencia;
                            observaciones = sACFactC.Comentario;
                            str11 = sACFactC.Cliente;
                            if (cfdiComprobante.TipoDeComprobante == "I")
                            {
                                cfdiComprobante.InformacionGlobal = new Dramerel.eFact.SDK4.CFDI.Comprobante.ComprobanteInformacionGlobal();
                                cfdiComprobante.InformacionGlobal.Año = Convert.ToInt16(sACFactC.Anio);
                                cfdiComprobante.InformacionGlobal.Meses = sACFactC.Meses.PadLeft(2, '0');
                                cfdiComprobante.InformacionGlobal.Periodicidad = sACFactC.Periodicidad.PadLeft(2, '0');
                            }
                            try
                            {
                                cfdiComprobante.Conceptos = sACFactD.LeeConceptos(str54, str55, str56, Globales.TipoIva, connection, connection2);
                                ivacero = sACFactD.ExisteIvaCero;

                                Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("es-MX");
                                if (sACFactC.Tipo == "Ingreso")
                                {
                                    str71 = sACFactD.LeeConceptosAgrupado(str54, str55, str56, sACFactC.Sucursal, paramTicket, connection);
                                }

                                else
                                {

                                    str71 = sACFactD.LeeConceptosAgrupadoDev(str54, str55, str56, sACFactC.Sucursal, paramTicket, connection);
                                }
                                Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US");

                                cfdiComprobante.SubTotal = sACFactD.TotalSubtotal;
                                cfdiComprobante.Descuento = sACFactD.TotalDescuento;
                                cfdiComprobante.DescuentoSpecified = sACFactD.TotalDescuento > 0M;

                            }
                            catch (Exception exception3)
                            {
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer los conceptos de la Factura - SACFactD." + exception3.Message, str6);
                                Response.Write(text.Replace("%Error%", "Error al leer los conceptos de la Factura. " + exception3.Message));
                                Response.End();
                            }
                            try
                            {
                                cfdiComprobante.Impuestos.Traslados = sACFactD.LeeImpuestos(str54, str55, str56, ivacero, connection);
                                cfdiComprobante.Impuestos.TotalImpuestosTrasladados = sACFactD.TotalImpuestoTrasladado;
                                cfdiComprobante.Impuestos.TotalImpuestosTrasladadosSpecified = sACFactD.TotalImpuestoTrasladado > 0M;
                                cfdiComprobante.Total = cfdiComprobante.SubTotal - sACFactD.TotalDescuento + cfdiComprobante.Impuestos.TotalImpuestosTrasladados;
                            }
                            catch (Exception exception4)
                            {
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer los impuestos de la Factura - SACVtaD." + exception4.Message, str6);
                                Response.Write(text.Replace("%Error%", "Error al leer los impuestos de la Factura. " + exception4.Message));
                                Response.End();
                            }
                            if ((sACFactD.ErrorC != "") || (sACFactD.ErrorI != "") || (sACFactD.ErrorCG != ""))
                            {
                                if (sACFactD.ErrorC != "")
                                {
                                    clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer los conceptos. " + sACFactD.ErrorC, str6);
                                }
                                if (sACFactD.ErrorI != "")
                                {
                                    clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer los impuestos. " + sACFactD.ErrorI, str6);
                                }
                                if (sACFactD.ErrorCG != "")
                                {
                                    clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer los conceptos agrupados. " + sACFactD.ErrorCG, str6);
                                }
                                if ((sACFactD.ErrorC != "") || (sACFactD.ErrorI != ""))
                                {
                                    Response.Write(text.Replace("%Error%", "Error al leer la Factura. " + sACFactD.ErrorC + sACFactD.ErrorI));
                                    Response.End();
                                }
                            }
                        }
                        else
                        {
                            clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer la Factura." + sACFactC.Error, str6);
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception exception5)
                    {
                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer los datos generales de la Factura - SACFactC." + exception5.Message, str6);
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    if (ivacero && (cfdiComprobante.Impuestos.TotalImpuestosTrasladados == 0M))
                    {
                        cfdiComprobante.Impuestos.TotalImpuestosTrasladados = 0M;
                        cfdiComprobante.Impuestos.TotalImpuestosTrasladadosSpecified = true;
                    }
                    extraParams[num4] = new ExtraType();
                    extraParams[num4].atributo = "TipoDocumento";
                    extraParams[num4].valor = str10;
                    num4++;
                    extraParams[num4] = new ExtraType();
                    extraParams[num4].atributo = "TolandeTro";
                    extraParams[num4].valor = str12;
                    num4++;
                    extraParams[num4] = new ExtraType();
                    extraParams[num4].atributo = "Vendedor";
                    extraParams[num4].valor = str33;
                    num4++;
                    extraParams[num4] = new ExtraType();
                    extraParams[num4].atributo = "Referencia";
                    extraParams[num4].valor = str35;
                    num4++;
                    extraParams[num4] = new ExtraType();
                    extraParams[num4].atributo = "Comentario";
                    extraParams[num4].valor = observaciones;
                    num4++;
                    try
                    {
                        sACOficina.LeeOficina(str54, connection);
                        if (sACOficina.Error == "")
                        {
                            str48 = sACOficina.CorreoFactElect;
                            str51 = sACOficina.PasswordCorreoFactElect;
                            str49 = sACOficina.NombreFactElect;
                            str50 = sACOficina.AsuntoFactElect;
                            str53 = sACOficina.CorreoCopiaFactElect;
                            str47 = sACOficina.TextoFactElect;
                            str62 = sACOficina.LugarExpedicion;
                            if (sACOficina.MailServer != "")
                            {
                                str24 = sACOficina.MailServer;
                            }
                            if (sACOficina.MailServerPort != 0)
                            {
                                puertoCorreo = sACOficina.MailServerPort;
                            }
                        }
                        else
                        {
                            clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer los datos de la Oficina." + sACOficina.Error, str6);
                            Response.Write(text.Replace("%Error%", "Error al asignar siguiente folio." + sACOficina.Error));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception exception6)
                    {
                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer los datos de la Oficina." + exception6.Message, str6);
                        Response.Write(text.Replace("%Error%", "sacoficina.LeeOficina. Error al asignar siguiente folio."));
                        Response.Write(text.Replace("%Error%", "sacoficina.LeeOficina. " + exception6.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    try
                    {
                        num5 = sACSerie.SiguienteFolioCFDI(str54, str55, connection);
                        if ((sACSerie.Error != ""))
                        {
                            clswrite.WriteStr(sId + ".Error al leer siguiente folio cfdi.", str6);
                            Response.Write(text.Replace("%Error%", "Error al leer siguiente folio cfdi." + sACSerie.Error));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                            clswrite.WriteStr("5", str6);
                        }
                    }
                    catch (Exception exception7)
                    {
                        clswrite.WriteStr(sId + ".Error al leer siguiente folio cfdi." + exception7.Message, str6);
                        Response.Write(text.Replace("%Error%", "sacoficinaserie.SiguienteFolio. Error al asignar siguiente folio."));
                        Response.Write(text.Replace("%Error%", "sacoficinaserie.SiguienteFolio. " + exception7.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    try
                    {
                        sACSerie.LeeSeries(str54, str55, num5, connection, connection2);
                        if (sACSerie.Error == "")
                        {
                            cfdiComprobante1.Rfc = sACSerie.RFC;
                            cfdiComprobante1.Nombre = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Emisor);
                            str61 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Calle);
                            if (sACSerie.NumExterior != "")
                            {
                                str61 = str61 + "&#160;# " + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.NumExterior);
                            }
                            if (sACSerie.NumInterior != "")
                            {
                                str61 = str61 + ", " + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.NumInterior);
                            }
                            if (sACSerie.Colonia != "")
                            {
                                str65 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Colonia);
                            }
                            str65 = str65 + "&#160;C.P. " + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.CP);
                            str72 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Municipio);
                            if (sACSerie.Ciudad != "")
                            {
                                str72 = str72 + "," + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Ciudad);
                            }
                            str72 = str72 + "," + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Estado);
                            str57 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Pais);
                            str45 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Telefono);
                            str46 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Email);
                            str44 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Web);
                            str58 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Calle1);
                            if (sACSerie.NumExterior1 != "")
                            {
                                str58 = str58 + " " + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.NumExterior1);
                            }
                            if (sACSerie.NumInterior1 != "")
                            {
                                str58 = str58 + " " + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.NumInterior1);
                            }
                            if (sACSerie.Colonia1 != "")
                            {
                                str58 = str58 + @"
" + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Colonia1);
                            }
                            str58 = str58 + " " + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.CP1);
                            str58 = str58 + @"
" + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Municipio1);
                            str58 = str58 + "," + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Ciudad1);
                            str58 = str58 + "," + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Estado1);
                            str58 = str58 + "," + espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Pais1);
                            str19 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Telefono1);
                            str21 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Email1);
                            str23 = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.Web1);
                            str58 = str58 + @"
Email:" + str21;
                            str58 = str58 + @"
Tel:" + str19;
                            cfdiComprobante.LugarExpedicion = espaciosBlanco.QuitaEspaciosBlanco(sACSerie.LugarExpedicionG);
                            cfdiComprobante1.RegimenFiscal = sACSerie.RegimenFiscal;
                            str59 = sACSerie.CFDDirectorio;
                            str60 = sACSerie.CFDCertificado;
                            str88 = sACSerie.CFDLlavePrivada;
                            str89 = sACSerie.CFDCertificadoPass;
                            if (directorioFacElectronicaAgeMes)
                            {
                                str63 = sACSerie.CFDFolderSalida + str69 + @"\" + str70 + @"\";
                                Directory.CreateDirectory(str63);
                            }
                            else
                            {
                                str63 = sACSerie.CFDFolderSalida;
                            }
                            str64 = sACSerie.NombreXsl.Replace(".xsl", "Global.xsl");
                            if (llaveMaestra)
                            {
                                licencia.RFC = "AAA010101AAA";
                                licencia.Serie = str55;
                                licencia.FolioInicial = sACSerie.FolioInicial;
                                licencia.FolioFinal = sACSerie.FolioFinal;
                                licencia.ClaveLicenciaSDK = "LICENSE-KEY-PLACEHOLDER";
                                licencia.PACUsuario = sACSerie.PACUsuario;
                                licencia.PACContraseña = sACSerie.PACContraseña;
                            }
                            else
                            {
                                licencia.RFC = sACSerie.RFC;
                                licencia.Serie = str55;
                                licencia.FolioInicial = sACSerie.FolioInicial;
                                licencia.FolioFinal = sACSerie.FolioFinal;
                                licencia.ClaveLicenciaSDK = sACSerie.CFDLicencia;
                                licencia.PACUsuario = sACSerie.PACUsuario;
                                licencia.PACContraseña = sACSerie.PACContraseña;
                            }

                            modoPrueba = sACSerie.ModoPrueba;
                            this.LAvisoF.Text = sACSerie.Aviso;
                            diferenciaHoras = sACSerie.DiferenciaHoras;
                            if (Math.Abs(diferenciaHoras) > 0)
                            {
                                clswrite.WriteStr("DiferenciaHoras:" + diferenciaHoras.ToString(), str6);
                                cfdiComprobante.Fecha = cfdiComprobante.Fecha.AddHours((double)diferenciaHoras);
                                clswrite.WriteStr("cfdiComprobante.Fecha:" + cfdiComprobante.Fecha.ToString(), str6);
                            }
                            clswrite.WriteStr("Modo Pruebas:" + modoPrueba.ToString(), str6);
                        }
                        else
                        {
                            clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer la Serie." + sACSerie.Error, str6);
                            Response.Write(text.Replace("%Error%", sACSerie.Error));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                    }
                    catch (Exception exception8)
                    {
                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer la Serie." + exception8.Message, str6);
                        Response.Write(text.Replace("%Error%", "sacoficinaserie.LeeSeries. Error al leer la Serie"));
                        Response.Write(text.Replace("%Error%", "sacoficinaserie.LeeSeries. " + sACSerie.Error));
                        Response.Write(text.Replace("%Error%", "sacoficinaserie.LeeSeries. " + exception8.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    try
                    {
                        bool flag10 = Directory.Exists(str59);
                        if (!flag10)
                        {
                            clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Errror no existen la Ruta:" + str59, str6);
                        }
                        if ((str59 != "") && flag10)
                        {
                            try
                            {
                                certificadoSelloDigital = Dramerel.eFact.SDK.Comun.CertificadoSelloDigital.CargarDesdeArchivo((str59 + str60), (str59 + str88), str89);
                            }
                            catch (Exception exception11)
                            {
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Fact. Certificado:", str6);
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + "." + str59 + str60, str6);
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + "." + str59 + str88, str6);
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".********", str6);
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al Leer el Certificado." + exception11.Message, str6);
                                connection.Close();
                                connection.Dispose();
                                Response.End();
                            }
                        }
                        else
                        {
                            clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".No existen los datos del Certificado para generar El Sello Digital", str6);
                            connection.Close();
                            connection.Dispose();
                        }
                    }
                    catch (Exception exception13)
                    {
                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer la Licencia." + exception13.Message, str6);
                        Response.Write(text.Replace("%Error%", "Error al leer el Certificado."));
                        Response.Write(text.Replace("%Error%", exception13.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    try
                    {
                        if (paramTicket)
                        {
                            sACCliente.LeeCliente(str11, str8, connection);
                            if (sACCliente.Error == "")
                            {
                                cfdiComprobanteReceptor.Nombre = sACCliente.Nombre;
                                cfdiComprobanteReceptor.Rfc = espaciosBlanco.QuitaEspaciosBlanco(str8);
                                cfdiComprobanteReceptor.UsoCFDI = sACCliente.UsoCFDI;
                                cfdiComprobanteReceptor.DomicilioFiscalReceptor = cfdiComprobante.LugarExpedicion;
                                cfdiComprobanteReceptor.RegimenFiscalReceptor = sACCliente.RegimenFiscal;
                                if (cfdiComprobante.TipoDeComprobante == "E" && cfdiComprobanteReceptor.Nombre == "PUBLICO EN GENERAL")
                                {
                                    cfdiComprobanteReceptor.Nombre = "VENTAS DE CONTADO";
                                }

                                Email = sACCliente.Email;
                                Celular = sACCliente.Celular;
                                str15 = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Calle);
                                if (sACCliente.NumExterior != "")
                                {
                                    str15 = str15 + "&#160;#" + espaciosBlanco.QuitaEspaciosBlanco(sACCliente.NumExterior);
                                }
                                if (sACCliente.NumInterior != "")
                                {
                                    str15 = str15 + ", " + espaciosBlanco.QuitaEspaciosBlanco(sACCliente.NumInterior);
                                }
                                if (sACCliente.Colonia != "")
                                {
                                    str36 = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Colonia);
                                }
                                if (sACCliente.Ciudad != "")
                                {
                                    str37 = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Ciudad);
                                }
                                if (sACCliente.Delegacion != "")
                                {
                                    str37 = str37 + "," + espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Delegacion);
                                }
                                str38 = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Estado);
                                str39 = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Pais);
                                str20 = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.CP);
                                str25 = sACSerie.Telefono;
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Cliente:" + str11 + ". Email:" + Email + ". Total: " + sACFactC.Total.ToString() + ". Fecha:" + sACFactC.Fecha.ToString(), str6);
                            }
                            else
                            {
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer Cliente." + sACCliente.Error, str6);
                                Response.Write(text.Replace("%Error%", sACCliente.Error));
                                connection.Close();
                                connection.Dispose();
                                Response.End();
                            }
                        }
                        else
                        {
                            sACCliente.LeeCliente(str11, str8, connection);
                            if (sACCliente.Error == "")
                            {
                                cfdiComprobanteReceptor.Nombre = sACCliente.Nombre;
                                cfdiComprobanteReceptor.Rfc = espaciosBlanco.QuitaEspaciosBlanco(str8);
                                cfdiComprobanteReceptor.UsoCFDI = sACCliente.UsoCFDI;
                                cfdiComprobanteReceptor.DomicilioFiscalReceptor = sACCliente.CP;
                                cfdiComprobanteReceptor.RegimenFiscalReceptor = sACCliente.RegimenFiscal;
                                str15 = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Calle);
                                if (sACCliente.NumExterior != "")
                                {
                                    str15 = str15 + "&#160;#" + espaciosBlanco.QuitaEspaciosBlanco(sACCliente.NumExterior);
                                }
                                if (sACCliente.NumInterior != "")
                                {
                                    str15 = str15 + ", " + espaciosBlanco.QuitaEspaciosBlanco(sACCliente.NumInterior);
                                }
                                if (sACCliente.Colonia != "")
                                {
                                    str36 = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Colonia);
                                }
                                if (sACCliente.Ciudad != "")
                                {
                                    str37 = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Ciudad);
                                }
                                if (sACCliente.Delegacion != "")
                                {
                                    str37 = str37 + "," + espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Delegacion);
                                }
                                str38 = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Estado);
                                str39 = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.Pais);
                                str20 = espaciosBlanco.QuitaEspaciosBlanco(sACCliente.CP);
                                str25 = sACCliente.Telefono;
                                Celular = sACCliente.Celular;
                                Email = sACCliente.Email;
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Cliente:" + str11 + ". Email:" + Email + ". Total: " + sACFactC.Total.ToString() + ". Fecha:" + sACFactC.Fecha.ToString(), str6);
                            }
                            else
                            {
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer Cliente." + sACCliente.Error, str6);
                                Response.Write(text.Replace("%Error%", sACCliente.Error));
                                connection.Close();
                                connection.Dispose();
                                Response.End();
                            }
                        }
                    }
                    catch (Exception exception14)
                    {
                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer al Cliente." + exception14.Message, str6);
                        Response.Write(text.Replace("%Error%", "saccliente.LeeCliente. Error al obtener los datos del Cliente"));
                        Response.Write(text.Replace("%Error%", "saccliente.LeeCliente. " + exception14.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    str10 = "FACTURA";
                    cfdiComprobante.Version = "4.0";
                    cfdiComprobante.Serie = str55;
                    cfdiComprobante.Folio = num2.ToString();
                    cfdiComprobante.Exportacion = "01";
                    cfdiComprobanteAddenda.Any = new System.Collections.Generic.List<XmlElement>();
                    cfdiComprobante.Emisor = cfdiComprobante1;
                    cfdiComprobante.Receptor = cfdiComprobanteReceptor;
                    cfdiComprobante.Impuestos.Retenciones = null;
                    cfdiComprobante.Addenda = null;
                    try
                    {
                        sACFactCFD.LeeFactCFD(str54, str55, str56, connection);
                        if (sACFactCFD.Error != "")
                        {
                            clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer Folio existe." + sACFactCFD.Error, str6);
                            Response.Write(text.Replace("%Error%", sACFactCFD.Error));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                        else if (sACFactCFD.ExisteFolio)
                        {
                            if (directorioFacElectronicaAgeMes)
                            {
                                str69 = sACFactCFD.FechaFactura.Year.ToString();
                                str70 = sACFactCFD.FechaFactura.Month.ToString().PadLeft(2, '0');
                                str63 = sACSerie.CFDFolderSalida + str69 + @"\" + str70 + @"\";
                            }
                        }
                    }
                    catch (Exception exception18)
                    {
                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al leer la Factura." + exception18.Message, str6);
                        Response.Write(text.Replace("%Error%", "sacfactcfd.LeeFactCFD. Error al obtener Folio Electónico Existente"));
                        Response.Write(text.Replace("%Error%", "sacfactcfd.LeeFactCFD. " + exception18.Message));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    str14 = cfdiComprobante1.Rfc + "_FAC_" + str54 + str55 + num2.ToString() + "_" + str16 + str17 + str18;
                    clswrite.WriteStr(sId + ".NombreArchivo:" + str63 + str14 + "_t.xml", str6);
                    bool flag11 = File.Exists(str63 + str14 + "_t.xml");
                    if (sACFactCFD.ExisteFolio)
                    {
                        try
                        {
                            clswrite.WriteStr(sId + ".Folio existente." + str55 + num2.ToString(), str6);
                            str14 = sACFactCFD.NombreCFD.Replace(".pdf", "");
                            this.LFolioElectronico.Text = str55 + num2.ToString();
                            str68 = File.ReadAllText(str63 + str14 + ".xml");
                            str14 = sACFactCFD.NombreCFD.Replace(".pdf", "");
                            StreamWriter writer3 = new StreamWriter(str63 + str14 + "Temp.xml");
                            writer3.WriteLine(str68);
                            writer3.Close();
                            Xml.ReemplazaNodos("Conceptos2", str63 + str14 + "Temp.xml", str71);
                            Xml.LeeXml(str63 + str14 + ".xml");
                            str42 = Xml.UUID;
                            this.LUUID.Text = str42;
                            Firma = Xml.Sello;
                            clswrite.WriteStr(sId + ".ConstruirPdf", str6);
                            printPdf.ConstruirPdf(str59, str63, (str14 + "Temp"), cfdiComprobante1.Rfc, cfdiComprobanteReceptor.Rfc, cfdiComprobante.Total, str64, str42, str10, str12, str33, str35, observaciones, str45, str19, str46, str21, str44, str23, str11, str55, text3, str25, Email, "", "", Celular, (str54 + str55 + num2.ToString()), str34, "", "", "", str61, str65, str72, str57, str58, str15, str36, str37, str38, str39, str20, str30, "", "", "", "", str62, Firma);
                            clswrite.WriteStr(sId + ".Fin ConstruirPdf", str6);
                            if (printPdf.Error != "")
                            {
                                Response.Write(text.Replace("%Error%", printPdf.Error));
                                connection.Close();
                                connection.Dispose();
                                Response.End();
                            }
                            else
                            {
                                clswrite.WriteStr(sId + ".Archivo Generado:" + str55 + num2.ToString(), str6);
                                clswrite.WriteStr(sId + ".--------------------------", str6);
                                this.LRespuesta.Text = "Se se ha generado el Archivo de la Factura Electrónica de forma correcta";
                            }
                        }
                        catch (Exception exception19)
                        {
                            clswrite.WriteStr("Error al crear pdf de Folio existente." + exception19.Message, str6);
                            Response.Write(text.Replace("%Error%", "Error al crear pdf de Folio existente"));
                            Response.Write(text.Replace("%Error%", exception19.Message));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                        if (sendFactura)
                        {
                            clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Inicio Envia Factura." + str55 + num2.ToString(), str6);
                            clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Fin Envia Factura." + str55 + num2.ToString(), str6);
                        }
                        else
                        {
                            this.LEnvioResult.Text = this.LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Factura electrónica no enviada:\"" + str54 + str55 + num2.ToString() + "\"</td></tr>";
                        }
                    }
                    else if (num5 > licencia.FolioFinal)
                    {
                        clswrite.WriteStr(sId + ".Error. Los Folios de la Serie '" + str55 + "' se han terminado.", str6);
                        clswrite.WriteStr(sId + "FolioCFDI:" + num5.ToString(), str6);
                        clswrite.WriteStr(sId + "cfdiLicencia.FolioFinal:" + licencia.FolioFinal.ToString(), str6);
                        Response.Write(text.Replace("%Error%", "Error. Los Folios de la Serie '" + str55 + "' se han terminado."));
                        connection.Close();
                        connection.Dispose();
                        Response.End();
                    }
                    else
                    {
                        try
                        {
                            try
                            {
                                try
                                {
                                    XmlSerializer serializer2 = new XmlSerializer(typeof(Dramerel.eFact.SDK4.CFDI.Comprobante), "http://www.sat.gob.mx/cfd/3");
                                    TextWriter writer4 = new StreamWriter((str63 + @"\FactCRequest" + str14 + ".xml"));
                                    serializer2.Serialize(writer4, cfdiComprobante);
                                    writer4.Close();
                                }
                                catch (Exception exception22)
                                {
                                    clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + "." + exception22.Message, str6);
                                }
                                Dramerel.eFact.SDK4.eFact.PACTimeout = 0x5f5e0ff;
                                cfdiComprobante.Serialize();
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Firmado", str6);
                                comprobanteTransformado = Dramerel.eFact.SDK4.eFact.FirmarComprobante(licencia, certificadoSelloDigital, cfdiComprobante);
                                str68 = comprobanteTransformado.Serialize(false);
                                comprobanteTransformado.GuardarArchivo((str63 + str14 + ".xml"), false);
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Timbrar.", str6);
                                Dramerel.eFact.SDK4.eFact.TestMode = modoPrueba;
                                cfdiComprobanteTimbrado = Dramerel.eFact.SDK4.eFact.TimbrarComprobante(licencia, comprobanteTransformado, null);
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Fin Timbrar folio.", str6);
                                str68 = cfdiComprobanteTimbrado.Serialize(false);
                                cfdiComprobanteTimbrado.GuardarArchivo((str63 + str14 + ".xml"), false);
                                cfdiComprobanteTimbrado.GuardarArchivo((str63 + str14 + "Temp.xml"), false);
                                Xml.ReemplazaNodos("Conceptos2", str63 + str14 + "Temp.xml", str71);
                                Xml.LeeXml(str63 + str14 + ".xml");
                                DateTime time = DateTime.Parse(Xml.FechaEmision);
                                Firma = Xml.Sello;
                                noCertificado = Xml.noCertificado;
                                str41 = Xml.FechaTimbrado;
                                str42 = Xml.UUID;
                                str66 = Xml.noCertificadoSAT;
                                str67 = Xml.selloSAT;
                                Firma = Xml.Sello;
                                str32 = Xml.CadenaOriginal;
                                str16 = time.Year.ToString();
                                str17 = time.Month.ToString();
                                if (str17.Length == 1)
                                {
                                    str17 = "0" + str17;
                                }                            
                                str18 = time.Day.ToString();
                                if (str18.Length == 1)
                                {
                                    str18 = "0" + str18;
                                }
                            }
                            catch (Exception exception23)
                            {
                                clswrite.WriteStr("Error al Llamar al Servicio. Mensaje de Error:" + exception23.Message, str6);
                                if (exception23.Message.Contains("Codigo=003"))
                                {
                                    connection.Close();
                                    connection2.Close();
                                    connection.Open();
                                    connection2.Open();
                                    clswrite.WriteStr("Documento repetido ya timbrado.", str6);
                                    cfdiComprobanteTimbrado = Dramerel.eFact.SDK4.eFact.CFDIRecoveryComprobante(licencia, comprobanteTransformado, null);
                                    cfdiComprobanteTimbrado.GuardarArchivo((str63 + str14 + ".xml"), false);
                                    str68 = cfdiComprobanteTimbrado.Serialize(false);
                                    cfdiComprobanteTimbrado.GuardarArchivo((str63 + str14 + ".xml"), false);
                                    cfdiComprobanteTimbrado.GuardarArchivo((str63 + str14 + "Temp.xml"), false);
                                    Xml.ReemplazaNodos("Conceptos2", str63 + str14 + "Temp.xml", str71);
                                    Xml.LeeXml(str63 + str14 + ".xml");
                                    DateTime time5 = DateTime.Parse(Xml.FechaEmision);
                                    Firma = Xml.Sello;
                                    noCertificado = Xml.noCertificado;
                                    str41 = Xml.FechaTimbrado;
                                    str42 = Xml.UUID;
                                    str66 = Xml.noCertificadoSAT;
                                    str67 = Xml.selloSAT;
                                    str32 = Xml.CadenaOriginal;
                                    str16 = time5.Year.ToString();
                                    str17 = time5.Month.ToString();
                                    if (str17.Length == 1)
                                    {
                                        str17 = "0" + str17;
                                    }
                                    str18 = time5.Day.ToString();
                                    if (str18.Length == 1)
                                    {
                                        str18 = "0" + str18;
                                    }
                                }
                                else if (flag11)
                                {
                                    Xml.LeeXml((str63 + str14 + "_t.xml"));
                                    DateTime time6 = DateTime.Parse(Xml.FechaEmision);
                                    Firma = Xml.Sello;
                                    noCertificado = Xml.noCertificado;
                                    str41 = Xml.FechaTimbrado;
                                    str42 = Xml.UUID;
                                    str66 = Xml.noCertificadoSAT;
                                    str67 = Xml.selloSAT;
                                    str32 = Xml.CadenaOriginal;
                                    str16 = time6.Year.ToString();
                                    str17 = time6.Month.ToString();
                                    if (str17.Length == 1)
                                    {
                                        str17 = "0" + str17;
                                    }
                                    str18 = time6.Day.ToString();
                                    if (str18.Length == 1)
                                    {
                                        str18 = "0" + str18;
                                    }
                                }
                                else
                                {
                                    Response.Write(text.Replace("%Error%", ("Error al Firmar el Comprobante." + exception23.Message)));
                                    clswrite.WriteStr((sId + "." + str54 + str55 + num2.ToString() + "." + exception23.Message), str6);
                                    connection.Close();
                                    connection.Dispose();
                                    Response.End();
                                }
                            }
                            this.LFolioElectronico.Text = str54 + str55 + num2.ToString();
                            this.LUUID.Text = str42;
                            clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Folio Generado.", str6);
                            clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Timbre Fiscal:" + str42, str6);
                            try
                            {
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".InsertaCFDI.", str6);
                                sACFactCFD.InsertaCFDI(str54, str55, str56, Firma, "", str32, noCertificado, "", cfdiComprobante.Fecha, cfdiComprobante.Total, cfdiComprobante.Impuestos.TotalImpuestosTrasladados, str42, str41, str66, str67, str8, str16, str17, str18, (str14), connection);
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Fin InsertaCFDI", str6);
                                if (sACFactCFD.Error != "")
                                {
                                    clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al insertar información en SACFactCFD." + sACFactCFD.Error, str6);
                                }
                                sACFactC.ActualizaFactC(str54, str55, str56, str42, cfdiComprobante.Fecha.ToString(), str14, cfdiComprobante.Emisor.Rfc, Capturo, connection);
                                sACSerie.ActualizaFolioCFD(str54, str55, connection);
                                if (sACFactC.Error != "")
                                {
                                    clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al actualizar la FactC." + sACFactC.Error, str6);
                                    this.LRespuesta.Text = "Se se ha generado la Factura Electrónica de forma correcta";
                                    Response.Write(text.Replace("%Error%", "sacfactc.ActualizaFactC. " + sACFactC.Error));
                                    connection.Close();
                                    connection.Dispose();
                                    Response.End();
                                }
                                else
                                {
                                    try
                                    {
                                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".ConstruirPdf.", str6);
                                        printPdf.ConstruirPdf(str59, str63, (str14 + "Temp"), cfdiComprobante1.Rfc, cfdiComprobanteReceptor.Rfc, cfdiComprobante.Total, str64, str42, str10, str12, str33, str35, observaciones, str45, str19, str46, str21, str44, str23, str11, str55, text3, str25, Email, "", "", Celular, (str54 + str55 + num2.ToString()), str34, "", "", "", str61, str65, str72, str57, str58, str15, str36, str37, str38, str39, str20, str30, "", "", "", "", str62, Firma);
                                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Fin ConstruirPdf.", str6);
                                        if (printPdf.Error == "")
                                        {
                                            this.LRespuesta.Text = "Se ha generado la Factura Electrónica de forma correcta";

                                        }
                                        else
                                        {
                                            this.LRespuesta.Text = "Se se ha generado la Factura Electrónica de forma correcta";
                                            clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error. printpdf.ConstruirPdf." + printPdf.Error, str6);
                                            Response.Write(text.Replace("%Error%", "printpdf.ConstruirPdf. " + printPdf.Error));
                                            connection.Close();
                                            connection.Dispose();
                                            Response.End();
                                        }
                                    }
                                    catch (Exception exception24)
                                    {
                                        Response.Write(text.Replace("%Error%", "Error al crear el pdf del Comprobante." + exception24.Message));
                                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al crear el pdf del Comprobante." + exception24.Message, str6);
                                        connection.Close();
                                        connection.Dispose();
                                        Response.End();
                                    }
                                }
                            }
                            catch (Exception exception25)
                            {
                                if (sACFactCFD.Error != "")
                                {
                                    clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al insertar información en SAVFactCFD." + sACFactCFD.Error, str6);
                                }
                                if (sACFactC.Error != "")
                                {
                                    clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al actualizarla Factura." + sACFactC.Error, str6);
                                }
                                this.LRespuesta.Text = "Se se ha generado un error al Actualizar / Isertar Factura.";
                                Response.Write(text.Replace("%Error%", exception25.Message));
                                connection.Close();
                                connection.Dispose();
                                Response.End();
                            }
                            try
                            {
                                sACCliente.ActualizaCliente(str11, (str55 + num2.ToString()), cfdiComprobante.Fecha, str14, connection);
                                if (sACCliente.Error != "")
                                {
                                    clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al actualizar al cliente." + sACCliente.Error, str6);
                                }
                            }
                            catch (Exception exception26)
                            {
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al actualizar al cliente." + exception26.Message, str6);
                            }
                            if (sendFactura)
                            {
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Inicio Envia Factura.", str6);
                                try
                                {
                                    EnviaFactura factura2 = new EnviaFactura();
                                    if (factura2.EnviarFactura(str63, str24, puertoCorreo.ToString(), str48, str51, str49, str50, str53, str47, str14, str55, num2.ToString(), Email, str42, false, "", NorbeRia.Globales.BaseDeDatos, brecover))
                                    {
                                        this.LEnvioResult.Text = this.LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">La factura se envío de forma exitosa a su correo electrónico.</td></tr>";
                                        sACClienteE.InsertaSACClienteE(str11, Email, str53, str50, "", "", "", str55, num2.ToString(), "", connection);
                                        if (sACClienteE.Error != "")
                                        {
                                            clswrite.WriteStr(sId + ".Error al registrar envio de correo." + sACClienteE.Error, str6);
                                        }
                                    }
                                    else
                                    {
                                        clswrite.WriteStr(sId + ".Error. No se ha enviado la factura." + str55 + num2.ToString() + "." + factura2.Error, str6);
                                        this.LEnvioResult.Text = this.LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Error al enviar la factura:\"" + factura2.Error + "\"</td></tr>";
                                    }
                                }
                                catch (Exception exception27)
                                {
                                    this.LEnvioResult.Text = this.LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Error al enviar la factura.\"" + str54 + str55 + num2.ToString() + "." + exception27.Message + "\"</td></tr>";
                                }
                                clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Fin Envia Factura.", str6);
                            }
                            else
                            {
                                this.LEnvioResult.Text = this.LEnvioResult.Text + "<tr><td align=\"center\" colspan=\"4\">Factura electrónica no enviada:\"" + str54 + str55 + num2.ToString() + "\"</td></tr>";
                            }
                        }
                        catch (Exception exception29)
                        {
                            Response.Write(text.Replace("%Error%", "Error al crear Folio Electrónico"));
                            Response.Write(text.Replace("%Error%", exception29.Message));
                            connection.Close();
                            connection.Dispose();
                            Response.End();
                        }
                    }
                    try
                    {
                        File.Delete((dirDefa + str55 + text3 + "Temp" + str64));
                    }
                    catch (Exception exception28)
                    {
                        clswrite.WriteStr(sId + "." + str54 + str55 + num2.ToString() + ".Error al borrar archivo temporarl xsl." + exception28.Message, str6);
                    }
                    clswrite.WriteStr(sId + ".Proceso finalizado. SesionId:" + sId + " Folio Documento:" + str2, str6);
                    clswrite.WriteStr(sId + ".-----------------------------------------------------------FIN", str6);
                }
            }
            else
            {
                this.LFolioElectronico.Text = "0";
                Response.Write(text.Replace("%Error%", "Datos del Documento vacios"));
            }
        }

        public static string RemoveDigits(string Val)
        {
            return Regex.Replace(Val, @"\d", "");
        }

        private static string NombreArchivo(string valor)
        {
            foreach (char c in Path.GetInvalidFileNameChars())
            {
                valor = valor.Replace(c.ToString(), "");
            }
            return valor;
        }

    }
}
