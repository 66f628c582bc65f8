using System;
using System.Web;
using System.Data.SqlClient;
using System.Configuration;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// Reads and advances an office's invoice series. Each method reports failure through Error
    /// instead of throwing, so callers must check Error after every call. The Lee methods leave the
    /// fields unchanged when no row matches.
    /// </summary>
    public class SACOficinaSerie
    {
        public string Llave;
        public int FolioFactura;
        public int FolioInicial;
        public int FolioFinal;
        public int FolioNCreditoC;
        public int DiferenciaHoras;
        public bool ModoPrueba;
        public int FolioIniValida;
        public int FolioFinValida;

        public string  Error = "";
        public string SerieC = "";
        public string RFC = "";
        public string Emisor = "";
        public string Calle = "";
        public string NumExterior = "";
        public string NumInterior = "";
        public string Colonia = "";
        public string Municipio = "";
        public string Ciudad = "";
        public string Telefono = "";
        public string Email = "";
        public string Web = "";
        public string Estado = "";
        public string Pais = "";
        public string CP = "";
        public string Calle1 = "";
        public string NumExterior1 = "";
        public string NumInterior1 = "";
        public string Colonia1 = "";
        public string Municipio1 = "";
        public string Ciudad1 = "";
        public string Telefono1 = "";
        public string Email1 = "";
        public string Web1 = "";
        public string Estado1 = "";
        public string Pais1 = "";
        public string CP1 = "";
        public string CFDDirectorio = "";
        public string CFDCertificado = "";
        public string CFDLlavePrivada = "";
        public string CFDCertificadoPass = "";
        public string CFDFolderSalida = "";
        public string CFDCertificadoPas = "";
        public string UbicacionXSL = "";
        public string NombreXsl = "";
        public string PACUsuario = "";
        public string PACContraseña = "";
        public string CFDLicencia = "";
        public string SerieNTC = "";
        public string CFDLicenciaNT = "";
        public string Aviso = "";
        public string  SqlUpdateP="";
        public string LugarExpedicion = "";
        public string RegimenFiscal_L = "";
        public string SerieUpdate = "";
        public string LugarExpedicionG = "";
   

        StrWrite Str = new StrWrite();
        string R = Globales.R;

        public string  Sql = "";
        public string RegimenFiscal = "";

        public string RFCEmisor = "";
        public string SerieValida = "";
        public string LlaveValida = "";

        public SACOficinaSerie()
        {

        }

        /// <summary>
        /// Returns the next CFD number (FacturaCFD + 1) for the office and series, without
        /// reserving it. Two callers can get the same value until ActualizaFolioCFD runs. The
        /// method returns 0 when the series is missing or the query fails, so 0 never means a valid
        /// folio.
        /// </summary>
        public int SiguienteFolioCFDI(string Oficina, string Serie, SqlConnection Coneccion)
        {
            int i = 0;
            try
            {
                SqlDataReader TmpDataTable1 = null;
                SqlCommand Tmp1 = new SqlCommand("Select FacturaCFD + 1 As FacturaCFD From SACOficinaSerie Where Oficina = @Oficina  And Serie = @Serie", Coneccion);
                Tmp1.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                Tmp1.Parameters.AddWithValue("@Serie", Serie ?? "");
                TmpDataTable1 = Tmp1.ExecuteReader();
                if (TmpDataTable1.HasRows)
                {
                    TmpDataTable1.Read();
                    // This cast throws if FacturaCFD is NULL, because NULL + 1 is NULL. The catch
                    // then turns that into 0 and sets Error.
                    i = (int)TmpDataTable1["FacturaCFD"];
                }
                else
                {
                    i = 0;
                }
                TmpDataTable1.Close();
                return i;
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
                return 0;
            }
        }

        /// <summary>
        /// Stamps a consolidated sale with the next invoice number (FolioFactura + 1) and advances
        /// the series counter to that number. It repeats until the number is held by exactly one
        /// row of SACConsolidaVtaC, so a number taken by another sale is skipped on the next pass.
        /// The method returns 0 with Error set on failure.
        /// </summary>
        public int SiguienteFolio(string Oficina, string Serie, string Sucursal, string Caja, string CorteD, string CorteT, string Venta, System.Data.SqlClient.SqlConnection Coneccion)
        {
            int i = 0;
            // Contar starts above 1 so the loop runs at least once. It drops to 1 only once the
            // count proves the number is unique.
            int Contar = 2;
            Error = "";
            try
            {
                string SqlUpdate = "";
                SqlUpdate = "Update SACConsolidaVtaC Set NumFac = (Select FolioFactura + 1 From SACOficinaSerie " +
                                                          " Where Oficina = @Oficina " +
                                                            "   And Serie = @Serie)" +
                                                    ", SerieCFD = @Serie" +
                                                     " Where Sucursal = @Sucursal " +
                                                    "   And Caja = @Caja " +
                                                     "   And CorteD = @CorteD " +
                                                     "   And CorteT = @CorteT " +
                                                     "   And Venta = @Venta";
                SqlUpdateP = SqlUpdate;
                SqlCommand SqlCmd;
                SqlCmd = new SqlCommand(SqlUpdate, Coneccion);
                SqlDataReader TmpDataTable1 = null;
                SqlCommand Tmp1 = new SqlCommand();
                SqlCommand Tmp2 = new SqlCommand("", Coneccion);
                // If the sale row does not exist, HasRows stays false and the method sets Error
                // and returns 0.
                while (Contar > 1)
                {
                    SqlCmd = new SqlCommand(SqlUpdate, Coneccion);
                    SqlCmd.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                    SqlCmd.Parameters.AddWithValue("@Serie", Serie ?? "");
                    SqlCmd.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                    SqlCmd.Parameters.AddWithValue("@Caja", Caja ?? "");
                    SqlCmd.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                    SqlCmd.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                    SqlCmd.Parameters.AddWithValue("@Venta", Venta ?? "");
                    // The subquery reads FolioFactura at update time. If the office and series do
                    // not match, NumFac becomes NULL and the cast below throws.
                    SqlCmd.ExecuteNonQuery();
                    TmpDataTable1 = null;
                    Tmp1 = new SqlCommand("Select NumFac From SACConsolidaVtaC " +
                                                            " Where Sucursal = @Sucursal " +
                                                            "   And Caja = @Caja " +
                                                            "   And CorteD = @CorteD " +
                                                            "   And CorteT = @CorteT " +
                                                            "   And Venta = @Venta", Coneccion);
                    Tmp1.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                    Tmp1.Parameters.AddWithValue("@Caja", Caja ?? "");
                    Tmp1.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                    Tmp1.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                    Tmp1.Parameters.AddWithValue("@Venta", Venta ?? "");
                    TmpDataTable1 = Tmp1.ExecuteReader();
                    if (TmpDataTable1.HasRows)
                    {
                        TmpDataTable1.Read();
                        i = (int)TmpDataTable1["NumFac"];
                        TmpDataTable1.Close();
                        // The counter is set to the number just taken, not incremented again. For
                        // example, if FolioFactura is 120, the sale gets 121 and FolioFactura
                        // becomes 121. If 121 is already used, the next pass gives 122.
                        Tmp2 = new SqlCommand("Update SACOficinaSerie  Set FolioFactura = " + i.ToString() +
                                                              " Where Oficina = @Oficina " +
                                                              "   And Serie = @Serie ", Coneccion);
                        Tmp2.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                        Tmp2.Parameters.AddWithValue("@Serie", Serie ?? "");
                        Tmp2.ExecuteNonQuery();

                        // This count covers every series, not just this one. A number used in any
                        // other series therefore forces another pass and skips ahead.
                        Tmp2 = new SqlCommand("Select Count(*) As NumRows From SACConsolidaVtaC Where NumFac = '" + i.ToString() + "'", Coneccion);

                        TmpDataTable1 = Tmp2.ExecuteReader();
                        if (TmpDataTable1.HasRows)
                        {
                            TmpDataTable1.Read();
                            if ((int)TmpDataTable1["NumRows"] == 1)
                            {
                                Contar = 1;
                            }
                            TmpDataTable1.Close();
                        }
                        
                    }
                    else
                    {
                        TmpDataTable1.Close();
                        Error = "Error.Venta no encontrada.";
                        return 0;
                    }
                }
                // The reader was already closed inside the loop. Closing it again has no effect.
                TmpDataTable1.Close();
                return i;
            }
            catch (Exception e)
            {
                Error = "Error. " + e.Message;
                return 0;
            }
        }

        /// <summary>
        /// This is the same algorithm as SiguienteFolio, but SerieCFD is stored as office plus
        /// series. The uniqueness check is limited to that SerieCFD, so equal numbers in other
        /// series do not force a retry. When the sale row is missing, it likewise sets Error and
        /// returns 0.
        /// </summary>
        public int SiguienteFolioParamTicket(string Oficina, string Serie, string Sucursal, string Caja, string CorteD, string CorteT, string Venta, System.Data.SqlClient.SqlConnection Coneccion)
        {
            int i = 0;
            int Contar = 2;
            Error = "";
            try
            {
                string SqlUpdate = "";
                SqlUpdate = "Update SACConsolidaVtaC Set NumFac = (Select FolioFactura + 1 From SACOficinaSerie " +
                                                          " Where Oficina = @Oficina " +
                                                            "   And Serie = @Serie)" +
                                                    ", SerieCFD = @SerieCFD" +
                                                     " Where Sucursal = @Sucursal " +
                                                    "   And Caja = @Caja " +
                                                     "   And CorteD = @CorteD " +
                                                     "   And CorteT = @CorteT " +
                                                     "   And Venta = @Venta";
                SqlUpdateP = SqlUpdate;
                SqlCommand SqlCmd;
                SqlCmd = new SqlCommand(SqlUpdate, Coneccion);
                SqlDataReader TmpDataTable1 = null;
                SqlCommand Tmp1 = new SqlCommand();
                SqlCommand Tmp2 = new SqlCommand("", Coneccion);
                while (Contar > 1)
                {
                    SqlCmd = new SqlCommand(SqlUpdate, Coneccion);
                    SqlCmd.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                    SqlCmd.Parameters.AddWithValue("@Serie", Serie ?? "");
                    // Oficina + Serie is not null-coalesced. A null operand joins as empty text,
                    // so this still matches the value the count query uses.
                    SqlCmd.Parameters.AddWithValue("@SerieCFD", Oficina + Serie);
                    SqlCmd.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                    SqlCmd.Parameters.AddWithValue("@Caja", Caja ?? "");
                    SqlCmd.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                    SqlCmd.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                    SqlCmd.Parameters.AddWithValue("@Venta", Venta ?? "");
                    SqlCmd.ExecuteNonQuery();
                    TmpDataTable1 = null;
                    Tmp1 = new SqlCommand("Select NumFac From SACConsolidaVtaC " +
                                                            " Where Sucursal = @Sucursal " +
                                                            "   And Caja = @Caja " +
                                                            "   And CorteD = @CorteD " +
                                                            "   And CorteT = @CorteT " +
                                                            "   And Venta = @Venta", Coneccion);
                    Tmp1.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                    Tmp1.Parameters.AddWithValue("@Caja", Caja ?? "");
                    Tmp1.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                    Tmp1.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                    Tmp1.Parameters.AddWithValue("@Venta", Venta ?? "");
                    TmpDataTable1 = Tmp1.ExecuteReader();
                    if (TmpDataTable1.HasRows)
                    {
                        TmpDataTable1.Read();
                        i = (int)TmpDataTable1["NumFac"];
                        TmpDataTable1.Close();
                        SerieUpdate = "Update SACOficinaSerie  Set FolioFactura = " + i.ToString() +
                                                              " Where Oficina = @Oficina " +
                                                              "   And Serie = @Serie ";
                        Tmp2 = new SqlCommand(SerieUpdate, Coneccion);
                        Tmp2.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                        Tmp2.Parameters.AddWithValue("@Serie", Serie ?? "");
                        Tmp2.ExecuteNonQuery();

                        // Filtering by SerieCFD here must use the same text written in the update
                        // above, or the count never reaches 1.
                        Tmp2 = new SqlCommand("Select Count(*) As NumRows From SACConsolidaVtaC Where SerieCFD = @SerieCFD And NumFac = '" + i.ToString() + "'", Coneccion);
                        Tmp2.Parameters.AddWithValue("@SerieCFD", Oficina + Serie);

                        TmpDataTable1 = Tmp2.ExecuteReader();
                        if (TmpDataTable1.HasRows)
                        {
                            TmpDataTable1.Read();
                            if ((int)TmpDataTable1["NumRows"] == 1)
                            {
                                Contar = 1;
                            }
                            TmpDataTable1.Close();
                        }

                    }
                    else
                    {
                        TmpDataTable1.Close();
                        Error = "Error.Venta no encontrada.";
                        return 0;
                    }
                }
                TmpDataTable1.Close();
                return i;
            }
            catch (Exception e)
            {
                Error = "Error. " + e.Message;
                return 0;
            }
        }

        /// <summary>
        /// Loads the issuer's data, addresses, certificate paths and billing-provider credentials
        /// for one series. It then reads the folio range that contains FolioFactura. Coneccion1 is
        /// never used.
        /// </summary>
        public void LeeSeries(string Oficina, string Serie, int FolioFactura, SqlConnection Coneccion, System.Data.SqlClient.SqlConnection Coneccion1)
        {
            try
            {
                Error = "";
                EspaciosBlanco eb = new EspaciosBlanco();

                string Ruta = System.Configuration.ConfigurationManager.AppSettings["DirectorioDefault"];
                // R is prefixed on every call, so each call on the same instance adds
                // DirectorioDefault to R again.
                R = Ruta + R;
                SqlDataReader TmpDataTable1 = null;
                SqlCommand Tmp1 = new SqlCommand("Select * From SACOficinaSerie " +
                       " Where Oficina = @Oficina " +
                       "  And Serie = @Serie", Coneccion);
                Tmp1.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                Tmp1.Parameters.AddWithValue("@Serie", Serie ?? "");
                TmpDataTable1 = Tmp1.ExecuteReader();

                if (TmpDataTable1.HasRows)
                {
                    TmpDataTable1.Read();
                    // RFC is stored without dashes or spaces, for example "ABC-123 45" becomes
                    // "ABC12345".
                    RFC = eb.qeb(TmpDataTable1["RFC"].ToString());
                    RFC = RFC.Replace("-", "");
                    RFC = RFC.Replace(" ", "");
                    Emisor = eb.qeb(TmpDataTable1["Emisor"].ToString());
                    Calle = eb.qeb(TmpDataTable1["Calle"].ToString());
                    NumExterior = eb.qeb(TmpDataTable1["NumExterior"].ToString());
                    NumInterior = eb.qeb(TmpDataTable1["NumInterior"].ToString());
                    Colonia = eb.qeb(TmpDataTable1["Colonia"].ToString());
                    Municipio = eb.qeb(TmpDataTable1["Municipio"].ToString());
                    Ciudad = eb.qeb(TmpDataTable1["Ciudad"].ToString());
                    Estado = eb.qeb(TmpDataTable1["Estado"].ToString());
                    Pais = eb.qeb(TmpDataTable1["Pais"].ToString());
                    CP = eb.qeb(TmpDataTable1["CP"].ToString());
                    Telefono = eb.qeb(TmpDataTable1["Telefono"].ToString());
                    Email = eb.qeb(TmpDataTable1["Email"].ToString());
                    Web = eb.qeb(TmpDataTable1["PaginaWeb"].ToString());
                    Calle1 = eb.qeb(TmpDataTable1["Calle1"].ToString());
                    NumExterior1 = eb.qeb(TmpDataTable1["NumExterior1"].ToString());
                    NumInterior1 = eb.qeb(TmpDataTable1["NumInterior1"].ToString());
                    Colonia1 = eb.qeb(TmpDataTable1["Colonia1"].ToString());
                    Municipio1 = eb.qeb(TmpDataTable1["Municipio1"].ToString());
                    Ciudad1 = eb.qeb(TmpDataTable1["Ciudad1"].ToString());
                    Estado1 = eb.qeb(TmpDataTable1["Estado1"].ToString());
                    Pais1 = eb.qeb(TmpDataTable1["Pais1"].ToString());
                    CP1 = eb.qeb(TmpDataTable1["CP1"].ToString());
                    Telefono1 = eb.qeb(TmpDataTable1["Telefono1"].ToString());
                    Email1 = eb.qeb(TmpDataTable1["Email1"].ToString());
                    Web1 = eb.qeb(TmpDataTable1["PaginaWeb1"].ToString());
                    // LugarExpedicion is taken from the second address's postal code (CP1).
                    // LugarExpedicionG below comes from the first one (CP).
                    LugarExpedicion = eb.qeb(TmpDataTable1["CP1"].ToString());
                    RegimenFiscal_L = TmpDataTable1["RegimenFiscal"].ToString();
                    RegimenFiscal = TmpDataTable1["RegimenFiscalClave"].ToString();
                    CFDDirectorio        =	eb.qeb(TmpDataTable1["CFDDirectorio"].ToString()); 
                    CFDFolderSalida = eb.qeb(TmpDataTable1["CFDPathDirFormatosSalida"].ToString());
                    CFDCertificado		=	eb.qeb(TmpDataTable1["CFDCertificado"].ToString());
                    CFDLlavePrivada		=	eb.qeb(TmpDataTable1["CFDLlavePrivada"].ToString());
                    CFDCertificadoPass	=	eb.qeb(TmpDataTable1["CFDLlavePrivadaPass"].ToString());
                    UbicacionXSL		=	CFDDirectorio + TmpDataTable1["CFDxsl"].ToString();
                    NombreXsl	= TmpDataTable1["CFDxsl"].ToString();	    
                
                    PACUsuario	=	TmpDataTable1["UsernamePac"].ToString();	
                    PACContraseña =	TmpDataTable1["PasswordPac"].ToString();	
                    // These casts throw on NULL columns. The catch then sets Error after some
                    // fields have already been filled.
                    ModoPrueba		= (bool)TmpDataTable1["ModoPrueba"];
                    DiferenciaHoras = (int)TmpDataTable1["DiferenciaHoras"];

                    LugarExpedicionG =  eb.qeb(TmpDataTable1["CP"].ToString());

                    TmpDataTable1.Close();
                    // FolioFactura is an int, so building it into the text cannot change the
                    // query's shape.
                    Sql = "Select * From SACOficinaSerieF " +
                         " Where Oficina = @Oficina" +
                         "   And Serie = @Serie" +
                         "   And FolioInicial <= " + FolioFactura.ToString() +
                         "   And FolioFinal >= " + FolioFactura.ToString();

                    SqlDataReader TmpDataTable2 = null;
                    SqlCommand Tmp2 = new SqlCommand(Sql, Coneccion);
                    Tmp2.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                    Tmp2.Parameters.AddWithValue("@Serie", Serie ?? "");
                    TmpDataTable2 = Tmp2.ExecuteReader();

                    // When no range covers the folio, FolioInicial, FolioFinal and CFDLicencia
                    // keep their earlier values and Error stays empty. Callers cannot tell this
                    // case apart from a match.
                    if (TmpDataTable2.HasRows)
                    {
                        TmpDataTable2.Read();
                        FolioInicial = (int)TmpDataTable2["FolioInicial"];
                        FolioFinal = (int)TmpDataTable2["FolioFinal"];
                        CFDLicencia = TmpDataTable2["Llave"].ToString();
                        Aviso = "";
                    }
                    TmpDataTable2.Close();
                }
                else
                {
                    Error = "Error.Serie no encontrada.";
                }
                // This repeats the Close done in the found branch. It only has an effect when the
                // series was not found.
                TmpDataTable1.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }
        /// <summary>
        /// This is the credit-note form of LeeSeries. It looks up the row by SerieNCredito, and the
        /// folio range by the SerieCFD column, with the credit-note number. It does not set
        /// LugarExpedicionG.
        /// </summary>
        public void LeeSeriesNCredito(string Oficina, string SerieNCredito, int NCredito, SqlConnection Coneccion, System.Data.SqlClient.SqlConnection Coneccion1)
        {
            try
            {
                Error = "";
                EspaciosBlanco eb = new EspaciosBlanco();

                string Ruta = System.Configuration.ConfigurationManager.AppSettings["DirectorioDefault"];
                R = Ruta + R;
                SqlDataReader TmpDataTable1 = null;
                SqlCommand Tmp1 = new SqlCommand("Select * From SACOficinaSerie " +
                       " Where Oficina = @Oficina " +
                       "  And SerieNCredito = @SerieNCredito", Coneccion);
                Tmp1.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                Tmp1.Parameters.AddWithValue("@SerieNCredito", SerieNCredito ?? "");
                TmpDataTable1 = Tmp1.ExecuteReader();

                if (TmpDataTable1.HasRows)
                {
                    TmpDataTable1.Read();
                    RFC = eb.qeb(TmpDataTable1["RFC"].ToString());
                    RFC = RFC.Replace("-", "");
                    RFC = RFC.Replace(" ", "");
                    Emisor = eb.qeb(TmpDataTable1["Emisor"].ToString());
                    Calle = eb.qeb(TmpDataTable1["Calle"].ToString());
                    NumExterior = eb.qeb(TmpDataTable1["NumExterior"].ToString());
                    NumInterior = eb.qeb(TmpDataTable1["NumInterior"].ToString());
                    Colonia = eb.qeb(TmpDataTable1["Colonia"].ToString());
                    Municipio = eb.qeb(TmpDataTable1["Municipio"].ToString());
                    Ciudad = eb.qeb(TmpDataTable1["Ciudad"].ToString());
                    Estado = eb.qeb(TmpDataTable1["Estado"].ToString());
                    Pais = eb.qeb(TmpDataTable1["Pais"].ToString());
                    CP = eb.qeb(TmpDataTable1["CP"].ToString());
                    Telefono = eb.qeb(TmpDataTable1["Telefono"].ToString());
                    Email = eb.qeb(TmpDataTable1["Email"].ToString());
                    Web = eb.qeb(TmpDataTable1["PaginaWeb"].ToString());
                    Calle1 = eb.qeb(TmpDataTable1["Calle1"].ToString());
                    NumExterior1 = eb.qeb(TmpDataTable1["NumExterior1"].ToString());
                    NumInterior1 = eb.qeb(TmpDataTable1["NumInterior1"].ToString());
                    Colonia1 = eb.qeb(TmpDataTable1["Colonia1"].ToString());
                    Municipio1 = eb.qeb(TmpDataTable1["Municipio1"].ToString());
                    Ciudad1 = eb.qeb(TmpDataTable1["Ciudad1"].ToString());
                    Estado1 = eb.qeb(TmpDataTable1["Estado1"].ToString());
                    Pais1 = eb.qeb(TmpDataTable1["Pais1"].ToString());
                    CP1 = eb.qeb(TmpDataTable1["CP1"].ToString());
                    Telefono1 = eb.qeb(TmpDataTable1["Telefono1"].ToString());
                    Email1 = eb.qeb(TmpDataTable1["Email1"].ToString());
                    Web1 = eb.qeb(TmpDataTable1["PaginaWeb1"].ToString());
                    LugarExpedicion = eb.qeb(TmpDataTable1["CP1"].ToString());
                    RegimenFiscal_L = TmpDataTable1["RegimenFiscal"].ToString();
                    RegimenFiscal = TmpDataTable1["RegimenFiscalClave"].ToString();
                    CFDDirectorio = eb.qeb(TmpDataTable1["CFDDirectorio"].ToString());
                    CFDFolderSalida = eb.qeb(TmpDataTable1["CFDPathDirFormatosSalida"].ToString());
                    CFDCertificado = eb.qeb(TmpDataTable1["CFDCertificado"].ToString());
                    CFDLlavePrivada = eb.qeb(TmpDataTable1["CFDLlavePrivada"].ToString());
                    CFDCertificadoPass = eb.qeb(TmpDataTable1["CFDLlavePrivadaPass"].ToString());
                    UbicacionXSL = CFDDirectorio + TmpDataTable1["CFDxsl"].ToString();
                    // NombreXsl comes from CFDxslNT, but UbicacionXSL is still built from CFDxsl.
                    NombreXsl = TmpDataTable1["CFDxslNT"].ToString();

                    PACUsuario = TmpDataTable1["UsernamePac"].ToString();
                    PACContraseña = TmpDataTable1["PasswordPac"].ToString();
                    ModoPrueba = (bool)TmpDataTable1["ModoPrueba"];
                    DiferenciaHoras = (int)TmpDataTable1["DiferenciaHoras"];

                    TmpDataTable1.Close();
                    Sql = "Select * From SACOficinaSerieF " +
                         " Where Oficina = @Oficina" +
                         "   And SerieCFD = @SerieNCredito" +
                         "   And FolioInicial <= " + NCredito.ToString() +
                         "   And FolioFinal >= " + NCredito.ToString();

                    SqlDataReader TmpDataTable2 = null;
                    SqlCommand Tmp2 = new SqlCommand(Sql, Coneccion);
                    Tmp2.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                    Tmp2.Parameters.AddWithValue("@SerieNCredito", SerieNCredito ?? "");
                    TmpDataTable2 = Tmp2.ExecuteReader();

                    if (TmpDataTable2.HasRows)
                    {
                        TmpDataTable2.Read();
                        FolioInicial = (int)TmpDataTable2["FolioInicial"];
                        FolioFinal = (int)TmpDataTable2["FolioFinal"];
                        CFDLicencia = TmpDataTable2["Llave"].ToString();
                        Aviso = "";
                    }
                    TmpDataTable2.Close();
                }
                else
                {
                    Error = "Error.Serie no encontrada.";
                }
                TmpDataTable1.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }
        /// <summary>
        /// Reserves the number that SiguienteFolioCFDI returned. The read and the increment are
        /// separate statements, so both must run in the same unit of work to avoid reuse.
        /// </summary>
        public void ActualizaFolioCFD(string Oficina, string Serie, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlCommand Tmp1 = new SqlCommand("Update SACOficinaSerie Set FacturaCFD = FacturaCFD + 1 " +
                " Where Oficina = @Oficina " +
                  "  And Serie = @Serie", Coneccion);
                Tmp1.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                Tmp1.Parameters.AddWithValue("@Serie", Serie ?? "");
                Tmp1.ExecuteNonQuery();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }

        /// <summary>
        /// Finds the first series with this RFC that has an issuer. When several match, the row
        /// returned is not defined because there is no ORDER BY.
        /// </summary>
        public void LeeOficinaSerieRFC(string RFC, System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                Sql = "Select * From SACOficinaSerie " +
                     " Where RFC = @RFC " +
                      " And Emisor is not Null";
                SqlDataReader TmpDataTable1 = null;
                SqlCommand Tmp1 = new SqlCommand(Sql, Coneccion);
                Tmp1.Parameters.AddWithValue("@RFC", RFC ?? "");
                TmpDataTable1 = Tmp1.ExecuteReader();
                if (TmpDataTable1.HasRows)
                {
                    TmpDataTable1.Read();
                    Emisor = TmpDataTable1["Emisor"].ToString();
                    CFDDirectorio = TmpDataTable1["CFDDirectorio"].ToString();
                }
                else
                {
                    Error = "Error.Serie no encontrada.";
                }
                TmpDataTable1.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }

        /// <summary>
        /// Updates every series that has this RFC. The certificate and key file names are always
        /// derived as RFC.cer and RFC.key, so the files must be saved under those names.
        /// </summary>
        public void ActualizaOficinaSerieCer(string RFC, string Contraseña, string CapturoCambio, string CFDCertificadoVigenteDesde, string CFDCertificadoVigenteHasta, System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                Sql = "Update SACOficinaSerie Set CFDCertificado = @Certificado, CFDLlavePrivada = @LlavePrivada, CFDLlavePrivadaPass = @Contrasena, CapturoCambio = @CapturoCambio, UltimoCambio = CONVERT(date, getdate()),UltimoCambioHora = CONVERT(char(5), GetDate(), 108), CFDCertificadoVigenteDesde = @VigenteDesde, CFDCertificadoVigenteHasta = @VigenteHasta Where RFC = @RFC ";
                SqlCommand Tmp1 = new SqlCommand(Sql, Coneccion);
                // A null RFC gives ".cer" and ".key" here, while the WHERE clause compares against
                // an empty string.
                Tmp1.Parameters.AddWithValue("@Certificado", RFC + ".cer");
                Tmp1.Parameters.AddWithValue("@LlavePrivada", RFC + ".key");
                Tmp1.Parameters.AddWithValue("@Contrasena", Contraseña ?? "");
                Tmp1.Parameters.AddWithValue("@CapturoCambio", CapturoCambio ?? "");
                Tmp1.Parameters.AddWithValue("@VigenteDesde", CFDCertificadoVigenteDesde ?? "");
                Tmp1.Parameters.AddWithValue("@VigenteHasta", CFDCertificadoVigenteHasta ?? "");
                Tmp1.Parameters.AddWithValue("@RFC", RFC ?? "");
                Tmp1.ExecuteNonQuery();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }

        /// <summary>
        /// Loads the validation series and its folio range. FolioIniValida and FolioFinValida must
        /// not be NULL, or the cast throws into Error.
        /// </summary>
        public void LeeSerieValida(string Oficina, string Serie, int FolioFactura, System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                Sql = "Select * From SACOficinaSerie " +
                     " Where Oficina = @Oficina " +
                      "  And Serie = @Serie";
                SqlDataReader TmpDataTable1 = null;
                SqlCommand Tmp1 = new SqlCommand(Sql, Coneccion);
                Tmp1.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                Tmp1.Parameters.AddWithValue("@Serie", Serie ?? "");
                TmpDataTable1 = Tmp1.ExecuteReader();

                if (TmpDataTable1.HasRows)
                {
                    TmpDataTable1.Read();
                    RFCEmisor = TmpDataTable1["RFC"].ToString();
                    SerieValida = TmpDataTable1["SerieValida"].ToString();
                    FolioIniValida = (int)TmpDataTable1["FolioIniValida"];
                    FolioFinValida = (int)TmpDataTable1["FolioFinValida"];
                    LlaveValida = TmpDataTable1["LlaveValida"].ToString();
                }
                else
                {
                    Error = "Error.Serie para validar no encontrada.";
                }
                TmpDataTable1.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }

    }
}
