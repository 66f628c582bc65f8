/*
 * Loads and maintains the per-office, per-series invoicing setup stored in SACOficinaSerie, and
 * hands out invoice numbers. SiguienteFolio and SiguienteFolioParamTicket write the next number
 * straight onto a sale row in SACConsolidaVtaC, move the series counter up to match, and retry
 * until that number appears only once. SiguienteFolioCFDI and ActualizaFolioCFD read and advance a
 * separate FacturaCFD counter. LeeSeries and LeeSeriesNCredito copy the issuer identity,
 * addresses, certificate and PAC settings into public fields, then look up the matching folio
 * range in SACOficinaSerieF. Every method catches its own exceptions and reports them through the
 * shared Error field, and all of them run on a connection the caller has already opened.
 */
using System;
using System.Web;
using System.Data.SqlClient;
using System.Configuration;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// One instance carries the settings of one office and series between calls, so a caller reads
    /// the public fields after a Lee method has filled them.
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

        /// <summary>
        /// Holds the outcome of the latest call. Failures store text that starts with "Error.".
        /// Most methods clear it on entry, but SiguienteFolioCFDI does not, so an older message can
        /// survive that call.
        /// </summary>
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
        /// <summary>
        /// Receives the parameterized update text used by the latest SiguienteFolio or
        /// SiguienteFolioParamTicket call, with parameter names in place of values.
        /// </summary>
        public string  SqlUpdateP="";
        /// <summary>
        /// LeeSeries and LeeSeriesNCredito fill this from CP1, the second address's postal code;
        /// LugarExpedicionG is filled from CP, and only by LeeSeries.
        /// </summary>
        public string LugarExpedicion = "";
        public string RegimenFiscal_L = "";
        /// <summary>
        /// Keeps the counter update text from the latest SiguienteFolioParamTicket pass, with the
        /// assigned number written into it.
        /// </summary>
        public string SerieUpdate = "";
        public string LugarExpedicionG = "";
   

        StrWrite Str = new StrWrite();
        string R = Globales.R;

        /// <summary>
        /// Keeps the text of the latest folio-range, RFC or validation query, as built by the
        /// method that ran it.
        /// </summary>
        public string  Sql = "";
        /// <summary>
        /// Filled from the RegimenFiscalClave column, while RegimenFiscal_L takes the RegimenFiscal
        /// column.
        /// </summary>
        public string RegimenFiscal = "";

        public string RFCEmisor = "";
        public string SerieValida = "";
        public string LlaveValida = "";

        public SACOficinaSerie()
        {

        }

        /// <summary>
        /// Returns the FacturaCFD counter plus one for the office and series without changing the
        /// counter, which moves only when ActualizaFolioCFD runs. For example, a stored 120 returns
        /// 121. It returns 0 when no row matches, and also 0 with Error set on any exception.
        /// </summary>
        public int SiguienteFolioCFDI(string Oficina, string Serie, SqlConnection Coneccion)
        {
            int i = 0;
            try
            {
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand("Select FacturaCFD + 1 As FacturaCFD From SACOficinaSerie Where Oficina = @Oficina  And Serie = @Serie", Coneccion);
                command.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                command.Parameters.AddWithValue("@Serie", Serie ?? "");
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    // A NULL FacturaCFD makes this cast throw, which lands in the catch and yields
                    // 0.
                    i = (int)reader["FacturaCFD"];
                }
                else
                {
                    i = 0;
                }
                reader.Close();
                return i;
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
                return 0;
            }
        }

        /// <summary>
        /// Assigns the sale identified by branch, register, cut and sale number the next invoice
        /// number of the series. It then advances the series counter to that number and repeats
        /// until exactly one sale holds it. It returns the number, or 0 with Error set on failure.
        /// </summary>
        public int SiguienteFolio(string Oficina, string Serie, string Sucursal, string Caja, string CorteD, string CorteT, string Venta, System.Data.SqlClient.SqlConnection Coneccion)
        {
            int i = 0;
            // Loop guard: stays at 2 until the uniqueness check sees exactly one sale carrying the
            // new number.
            int Contar = 2;
            Error = "";
            try
            {
                string SqlUpdate = "";
                // The subquery takes the series counter plus one, and SerieCFD becomes the plain
                // series. If no series row matches, the subquery yields NULL, and the call ends in
                // the catch with 0, either at this update or at the int cast below.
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
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand();
                SqlCommand commandFolio = new SqlCommand("", Coneccion);
                // If the sale row does not exist, HasRows stays false and the method sets Error
                // and returns 0.
                while (Contar > 1)
                {
                    // The update reruns on every pass, so a retry picks up the counter that the
                    // previous pass already advanced.
                    SqlCmd = new SqlCommand(SqlUpdate, Coneccion);
                    SqlCmd.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                    SqlCmd.Parameters.AddWithValue("@Serie", Serie ?? "");
                    SqlCmd.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                    SqlCmd.Parameters.AddWithValue("@Caja", Caja ?? "");
                    SqlCmd.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                    SqlCmd.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                    SqlCmd.Parameters.AddWithValue("@Venta", Venta ?? "");
                    SqlCmd.ExecuteNonQuery();
                    reader = null;
                    // Reads back the number just written, because the update itself does not
                    // return it.
                    command = new SqlCommand("Select NumFac From SACConsolidaVtaC " +
                                                            " Where Sucursal = @Sucursal " +
                                                            "   And Caja = @Caja " +
                                                            "   And CorteD = @CorteD " +
                                                            "   And CorteT = @CorteT " +
                                                            "   And Venta = @Venta", Coneccion);
                    command.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                    command.Parameters.AddWithValue("@Caja", Caja ?? "");
                    command.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                    command.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                    command.Parameters.AddWithValue("@Venta", Venta ?? "");
                    reader = command.ExecuteReader();
                    if (reader.HasRows)
                    {
                        reader.Read();
                        i = (int)reader["NumFac"];
                        reader.Close();
                        // Moves the series counter up to the number just given, so the next pass
                        // or the next sale starts from there. The number is written into the text,
                        // while office and series stay parameters.
                        commandFolio = new SqlCommand("Update SACOficinaSerie  Set FolioFactura = " + i.ToString() +
                                                              " Where Oficina = @Oficina " +
                                                              "   And Serie = @Serie ", Coneccion);
                        commandFolio.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                        commandFolio.Parameters.AddWithValue("@Serie", Serie ?? "");
                        commandFolio.ExecuteNonQuery();

                        // Counts sales in every series that carry this number. NumFac is compared
                        // with a quoted string, and SQL Server does the conversion.
                        commandFolio = new SqlCommand("Select Count(*) As NumRows From SACConsolidaVtaC Where NumFac = '" + i.ToString() + "'", Coneccion);

                        reader = commandFolio.ExecuteReader();
                        if (reader.HasRows)
                        {
                            reader.Read();
                            // Worked example: counter 41 gives the sale 42 and sets the counter to
                            // 42. If another sale already holds 42, the count is 2, so the loop
                            // reruns, assigns 43 and checks again.
                            if ((int)reader["NumRows"] == 1)
                            {
                                Contar = 1;
                            }
                            reader.Close();
                        }
                        
                    }
                    else
                    {
                        reader.Close();
                        Error = "Error.Venta no encontrada.";
                        return 0;
                    }
                }
                reader.Close();
                // Returns the number that the last pass confirmed as held by a single sale.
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
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand();
                SqlCommand commandFolio = new SqlCommand("", Coneccion);
                while (Contar > 1)
                {
                    SqlCmd = new SqlCommand(SqlUpdate, Coneccion);
                    SqlCmd.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                    SqlCmd.Parameters.AddWithValue("@Serie", Serie ?? "");
                    // This value is not null-coalesced like the others. C# concatenation treats
                    // null as empty, and office "01" with series "A" gives "01A".
                    SqlCmd.Parameters.AddWithValue("@SerieCFD", Oficina + Serie);
                    SqlCmd.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                    SqlCmd.Parameters.AddWithValue("@Caja", Caja ?? "");
                    SqlCmd.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                    SqlCmd.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                    SqlCmd.Parameters.AddWithValue("@Venta", Venta ?? "");
                    SqlCmd.ExecuteNonQuery();
                    reader = null;
                    command = new SqlCommand("Select NumFac From SACConsolidaVtaC " +
                                                            " Where Sucursal = @Sucursal " +
                                                            "   And Caja = @Caja " +
                                                            "   And CorteD = @CorteD " +
                                                            "   And CorteT = @CorteT " +
                                                            "   And Venta = @Venta", Coneccion);
                    command.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                    command.Parameters.AddWithValue("@Caja", Caja ?? "");
                    command.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                    command.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                    command.Parameters.AddWithValue("@Venta", Venta ?? "");
                    reader = command.ExecuteReader();
                    if (reader.HasRows)
                    {
                        reader.Read();
                        i = (int)reader["NumFac"];
                        reader.Close();
                        SerieUpdate = "Update SACOficinaSerie  Set FolioFactura = " + i.ToString() +
                                                              " Where Oficina = @Oficina " +
                                                              "   And Serie = @Serie ";
                        commandFolio = new SqlCommand(SerieUpdate, Coneccion);
                        commandFolio.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                        commandFolio.Parameters.AddWithValue("@Serie", Serie ?? "");
                        commandFolio.ExecuteNonQuery();

                        // The count covers only sales with this combined SerieCFD. The retry works
                        // as in SiguienteFolio: a count above 1 assigns the next number on another
                        // pass.
                        commandFolio = new SqlCommand("Select Count(*) As NumRows From SACConsolidaVtaC Where SerieCFD = @SerieCFD And NumFac = '" + i.ToString() + "'", Coneccion);
                        commandFolio.Parameters.AddWithValue("@SerieCFD", Oficina + Serie);

                        reader = commandFolio.ExecuteReader();
                        if (reader.HasRows)
                        {
                            reader.Read();
                            if ((int)reader["NumRows"] == 1)
                            {
                                Contar = 1;
                            }
                            reader.Close();
                        }

                    }
                    else
                    {
                        reader.Close();
                        Error = "Error.Venta no encontrada.";
                        return 0;
                    }
                }
                reader.Close();
                return i;
            }
            catch (Exception e)
            {
                Error = "Error. " + e.Message;
                return 0;
            }
        }

        /// <summary>
        /// Fills the issuer fields from the SACOficinaSerie row for the office and series, then
        /// loads the SACOficinaSerieF range that contains FolioFactura. A missing series sets
        /// Error. A missing range raises no error and leaves FolioInicial, FolioFinal, CFDLicencia
        /// and Aviso as they were.
        /// </summary>
        public void LeeSeries(string Oficina, string Serie, int FolioFactura, SqlConnection Coneccion, System.Data.SqlClient.SqlConnection Coneccion1)
        {
            try
            {
                Error = "";
                EspaciosBlanco eb = new EspaciosBlanco();

                string Ruta = System.Configuration.ConfigurationManager.AppSettings["DirectorioDefault"];
                R = Ruta + R;
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand("Select * From SACOficinaSerie " +
                       " Where Oficina = @Oficina " +
                       "  And Serie = @Serie", Coneccion);
                command.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                command.Parameters.AddWithValue("@Serie", Serie ?? "");
                reader = command.ExecuteReader();

                if (reader.HasRows)
                {
                    reader.Read();
                    // Text values go through QuitaEspaciosRepetidos. The RFC also loses every
                    // hyphen and space, so "AB-12 C" becomes "AB12C".
                    RFC = eb.QuitaEspaciosRepetidos(reader["RFC"].ToString());
                    RFC = RFC.Replace("-", "");
                    RFC = RFC.Replace(" ", "");
                    Emisor = eb.QuitaEspaciosRepetidos(reader["Emisor"].ToString());
                    Calle = eb.QuitaEspaciosRepetidos(reader["Calle"].ToString());
                    NumExterior = eb.QuitaEspaciosRepetidos(reader["NumExterior"].ToString());
                    NumInterior = eb.QuitaEspaciosRepetidos(reader["NumInterior"].ToString());
                    Colonia = eb.QuitaEspaciosRepetidos(reader["Colonia"].ToString());
                    Municipio = eb.QuitaEspaciosRepetidos(reader["Municipio"].ToString());
                    Ciudad = eb.QuitaEspaciosRepetidos(reader["Ciudad"].ToString());
                    Estado = eb.QuitaEspaciosRepetidos(reader["Estado"].ToString());
                    Pais = eb.QuitaEspaciosRepetidos(reader["Pais"].ToString());
                    CP = eb.QuitaEspaciosRepetidos(reader["CP"].ToString());
                    Telefono = eb.QuitaEspaciosRepetidos(reader["Telefono"].ToString());
                    Email = eb.QuitaEspaciosRepetidos(reader["Email"].ToString());
                    Web = eb.QuitaEspaciosRepetidos(reader["PaginaWeb"].ToString());
                    Calle1 = eb.QuitaEspaciosRepetidos(reader["Calle1"].ToString());
                    NumExterior1 = eb.QuitaEspaciosRepetidos(reader["NumExterior1"].ToString());
                    NumInterior1 = eb.QuitaEspaciosRepetidos(reader["NumInterior1"].ToString());
                    Colonia1 = eb.QuitaEspaciosRepetidos(reader["Colonia1"].ToString());
                    Municipio1 = eb.QuitaEspaciosRepetidos(reader["Municipio1"].ToString());
                    Ciudad1 = eb.QuitaEspaciosRepetidos(reader["Ciudad1"].ToString());
                    Estado1 = eb.QuitaEspaciosRepetidos(reader["Estado1"].ToString());
                    Pais1 = eb.QuitaEspaciosRepetidos(reader["Pais1"].ToString());
                    CP1 = eb.QuitaEspaciosRepetidos(reader["CP1"].ToString());
                    Telefono1 = eb.QuitaEspaciosRepetidos(reader["Telefono1"].ToString());
                    Email1 = eb.QuitaEspaciosRepetidos(reader["Email1"].ToString());
                    Web1 = eb.QuitaEspaciosRepetidos(reader["PaginaWeb1"].ToString());
                    LugarExpedicion = eb.QuitaEspaciosRepetidos(reader["CP1"].ToString());
                    RegimenFiscal_L = reader["RegimenFiscal"].ToString();
                    RegimenFiscal = reader["RegimenFiscalClave"].ToString();
                    CFDDirectorio        =	eb.QuitaEspaciosRepetidos(reader["CFDDirectorio"].ToString()); 
                    CFDFolderSalida = eb.QuitaEspaciosRepetidos(reader["CFDPathDirFormatosSalida"].ToString());
                    CFDCertificado		=	eb.QuitaEspaciosRepetidos(reader["CFDCertificado"].ToString());
                    CFDLlavePrivada		=	eb.QuitaEspaciosRepetidos(reader["CFDLlavePrivada"].ToString());
                    CFDCertificadoPass	=	eb.QuitaEspaciosRepetidos(reader["CFDLlavePrivadaPass"].ToString());
                    // Directory and file name are joined with no separator. A directory that ends
                    // in a separator yields a full path; without one, the two names run together.
                    UbicacionXSL		=	CFDDirectorio + reader["CFDxsl"].ToString();
                    NombreXsl	= reader["CFDxsl"].ToString();	    
                
                    PACUsuario	=	reader["UsernamePac"].ToString();	
                    PACContraseña =	reader["PasswordPac"].ToString();	
                    // These casts throw on NULL. The catch then sets Error, but every field
                    // assigned above keeps its new value.
                    ModoPrueba		= (bool)reader["ModoPrueba"];
                    DiferenciaHoras = (int)reader["DiferenciaHoras"];

                    LugarExpedicionG =  eb.QuitaEspaciosRepetidos(reader["CP"].ToString());

                    reader.Close();
                    // FolioFactura is written into the text as a number. For example, 150 matches
                    // a row with FolioInicial 101 and FolioFinal 200. With overlapping ranges, the
                    // first row the reader returns wins.
                    Sql = "Select * From SACOficinaSerieF " +
                         " Where Oficina = @Oficina" +
                         "   And Serie = @Serie" +
                         "   And FolioInicial <= " + FolioFactura.ToString() +
                         "   And FolioFinal >= " + FolioFactura.ToString();

                    SqlDataReader readerFolio = null;
                    SqlCommand commandFolio = new SqlCommand(Sql, Coneccion);
                    commandFolio.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                    commandFolio.Parameters.AddWithValue("@Serie", Serie ?? "");
                    readerFolio = commandFolio.ExecuteReader();

                    // Only a found range clears Aviso and replaces the range fields and
                    // CFDLicencia.
                    if (readerFolio.HasRows)
                    {
                        readerFolio.Read();
                        FolioInicial = (int)readerFolio["FolioInicial"];
                        FolioFinal = (int)readerFolio["FolioFinal"];
                        CFDLicencia = readerFolio["Llave"].ToString();
                        Aviso = "";
                    }
                    readerFolio.Close();
                }
                else
                {
                    Error = "Error.Serie no encontrada.";
                }
                reader.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }
        /// <summary>
        /// Loads the same fields as LeeSeries, but finds the series row by its credit-note series
        /// column. It also looks up the range by a SerieCFD equal to that credit-note series and
        /// containing NCredito. It does not set LugarExpedicionG.
        /// </summary>
        public void LeeSeriesNCredito(string Oficina, string SerieNCredito, int NCredito, SqlConnection Coneccion, System.Data.SqlClient.SqlConnection Coneccion1)
        {
            try
            {
                Error = "";
                EspaciosBlanco eb = new EspaciosBlanco();

                string Ruta = System.Configuration.ConfigurationManager.AppSettings["DirectorioDefault"];
                R = Ruta + R;
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand("Select * From SACOficinaSerie " +
                       " Where Oficina = @Oficina " +
                       "  And SerieNCredito = @SerieNCredito", Coneccion);
                command.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                command.Parameters.AddWithValue("@SerieNCredito", SerieNCredito ?? "");
                reader = command.ExecuteReader();

                if (reader.HasRows)
                {
                    reader.Read();
                    RFC = eb.QuitaEspaciosRepetidos(reader["RFC"].ToString());
                    RFC = RFC.Replace("-", "");
                    RFC = RFC.Replace(" ", "");
                    Emisor = eb.QuitaEspaciosRepetidos(reader["Emisor"].ToString());
                    Calle = eb.QuitaEspaciosRepetidos(reader["Calle"].ToString());
                    NumExterior = eb.QuitaEspaciosRepetidos(reader["NumExterior"].ToString());
                    NumInterior = eb.QuitaEspaciosRepetidos(reader["NumInterior"].ToString());
                    Colonia = eb.QuitaEspaciosRepetidos(reader["Colonia"].ToString());
                    Municipio = eb.QuitaEspaciosRepetidos(reader["Municipio"].ToString());
                    Ciudad = eb.QuitaEspaciosRepetidos(reader["Ciudad"].ToString());
                    Estado = eb.QuitaEspaciosRepetidos(reader["Estado"].ToString());
                    Pais = eb.QuitaEspaciosRepetidos(reader["Pais"].ToString());
                    CP = eb.QuitaEspaciosRepetidos(reader["CP"].ToString());
                    Telefono = eb.QuitaEspaciosRepetidos(reader["Telefono"].ToString());
                    Email = eb.QuitaEspaciosRepetidos(reader["Email"].ToString());
                    Web = eb.QuitaEspaciosRepetidos(reader["PaginaWeb"].ToString());
                    Calle1 = eb.QuitaEspaciosRepetidos(reader["Calle1"].ToString());
                    NumExterior1 = eb.QuitaEspaciosRepetidos(reader["NumExterior1"].ToString());
                    NumInterior1 = eb.QuitaEspaciosRepetidos(reader["NumInterior1"].ToString());
                    Colonia1 = eb.QuitaEspaciosRepetidos(reader["Colonia1"].ToString());
                    Municipio1 = eb.QuitaEspaciosRepetidos(reader["Municipio1"].ToString());
                    Ciudad1 = eb.QuitaEspaciosRepetidos(reader["Ciudad1"].ToString());
                    Estado1 = eb.QuitaEspaciosRepetidos(reader["Estado1"].ToString());
                    Pais1 = eb.QuitaEspaciosRepetidos(reader["Pais1"].ToString());
                    CP1 = eb.QuitaEspaciosRepetidos(reader["CP1"].ToString());
                    Telefono1 = eb.QuitaEspaciosRepetidos(reader["Telefono1"].ToString());
                    Email1 = eb.QuitaEspaciosRepetidos(reader["Email1"].ToString());
                    Web1 = eb.QuitaEspaciosRepetidos(reader["PaginaWeb1"].ToString());
                    LugarExpedicion = eb.QuitaEspaciosRepetidos(reader["CP1"].ToString());
                    RegimenFiscal_L = reader["RegimenFiscal"].ToString();
                    RegimenFiscal = reader["RegimenFiscalClave"].ToString();
                    CFDDirectorio = eb.QuitaEspaciosRepetidos(reader["CFDDirectorio"].ToString());
                    CFDFolderSalida = eb.QuitaEspaciosRepetidos(reader["CFDPathDirFormatosSalida"].ToString());
                    CFDCertificado = eb.QuitaEspaciosRepetidos(reader["CFDCertificado"].ToString());
                    CFDLlavePrivada = eb.QuitaEspaciosRepetidos(reader["CFDLlavePrivada"].ToString());
                    CFDCertificadoPass = eb.QuitaEspaciosRepetidos(reader["CFDLlavePrivadaPass"].ToString());
                    UbicacionXSL = CFDDirectorio + reader["CFDxsl"].ToString();
                    // NombreXsl takes the credit-note stylesheet name, while UbicacionXSL above is
                    // still built from the CFDxsl column.
                    NombreXsl = reader["CFDxslNT"].ToString();

                    PACUsuario = reader["UsernamePac"].ToString();
                    PACContraseña = reader["PasswordPac"].ToString();
                    ModoPrueba = (bool)reader["ModoPrueba"];
                    DiferenciaHoras = (int)reader["DiferenciaHoras"];

                    reader.Close();
                    Sql = "Select * From SACOficinaSerieF " +
                         " Where Oficina = @Oficina" +
                         "   And SerieCFD = @SerieNCredito" +
                         "   And FolioInicial <= " + NCredito.ToString() +
                         "   And FolioFinal >= " + NCredito.ToString();

                    SqlDataReader readerFolio = null;
                    SqlCommand commandFolio = new SqlCommand(Sql, Coneccion);
                    commandFolio.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                    commandFolio.Parameters.AddWithValue("@SerieNCredito", SerieNCredito ?? "");
                    readerFolio = commandFolio.ExecuteReader();

                    if (readerFolio.HasRows)
                    {
                        readerFolio.Read();
                        FolioInicial = (int)readerFolio["FolioInicial"];
                        FolioFinal = (int)readerFolio["FolioFinal"];
                        CFDLicencia = readerFolio["Llave"].ToString();
                        Aviso = "";
                    }
                    readerFolio.Close();
                }
                else
                {
                    Error = "Error.Serie no encontrada.";
                }
                reader.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }
        /// <summary>
        /// Adds one to FacturaCFD for the office and series. With no matching row, nothing changes
        /// and Error stays empty.
        /// </summary>
        public void ActualizaFolioCFD(string Oficina, string Serie, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlCommand command = new SqlCommand("Update SACOficinaSerie Set FacturaCFD = FacturaCFD + 1 " +
                " Where Oficina = @Oficina " +
                  "  And Serie = @Serie", Coneccion);
                command.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                command.Parameters.AddWithValue("@Serie", Serie ?? "");
                command.ExecuteNonQuery();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }

        /// <summary>
        /// Loads Emisor and CFDDirectorio from the first SACOficinaSerie row with this RFC and a
        /// non-null Emisor. There is no ORDER BY, so with several such rows the server decides
        /// which comes first. Unlike LeeSeries, it does not pass the values through
        /// QuitaEspaciosRepetidos.
        /// </summary>
        public void LeeOficinaSerieRFC(string RFC, System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                Sql = "Select * From SACOficinaSerie " +
                     " Where RFC = @RFC " +
                      " And Emisor is not Null";
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand(Sql, Coneccion);
                command.Parameters.AddWithValue("@RFC", RFC ?? "");
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    Emisor = reader["Emisor"].ToString();
                    CFDDirectorio = reader["CFDDirectorio"].ToString();
                }
                else
                {
                    Error = "Error.Serie no encontrada.";
                }
                reader.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }

        /// <summary>
        /// Records a new certificate on every SACOficinaSerie row with this RFC. It stores file
        /// names derived from the RFC, plus the password, the user who made the change, the
        /// validity dates and a change stamp. With no matching row, nothing is updated and Error
        /// stays empty.
        /// </summary>
        public void ActualizaOficinaSerieCer(string RFC, string Contraseña, string CapturoCambio, string CFDCertificadoVigenteDesde, string CFDCertificadoVigenteHasta, System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                // CONVERT(char(5), GetDate(), 108) keeps only the hours and minutes of the server
                // time, such as 14:05.
                Sql = "Update SACOficinaSerie Set CFDCertificado = @Certificado, CFDLlavePrivada = @LlavePrivada, CFDLlavePrivadaPass = @Contrasena, CapturoCambio = @CapturoCambio, UltimoCambio = CONVERT(date, getdate()),UltimoCambioHora = CONVERT(char(5), GetDate(), 108), CFDCertificadoVigenteDesde = @VigenteDesde, CFDCertificadoVigenteHasta = @VigenteHasta Where RFC = @RFC ";
                SqlCommand command = new SqlCommand(Sql, Coneccion);
                // The file names come straight from the RFC: RFC "X" gives "X.cer" and "X.key".
                command.Parameters.AddWithValue("@Certificado", RFC + ".cer");
                command.Parameters.AddWithValue("@LlavePrivada", RFC + ".key");
                command.Parameters.AddWithValue("@Contrasena", Contraseña ?? "");
                command.Parameters.AddWithValue("@CapturoCambio", CapturoCambio ?? "");
                command.Parameters.AddWithValue("@VigenteDesde", CFDCertificadoVigenteDesde ?? "");
                command.Parameters.AddWithValue("@VigenteHasta", CFDCertificadoVigenteHasta ?? "");
                command.Parameters.AddWithValue("@RFC", RFC ?? "");
                command.ExecuteNonQuery();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }

        /// <summary>
        /// Reads the issuer RFC and the validation series, its folio bounds and its key for the
        /// office and series. A NULL bound makes its cast throw into the catch, which sets Error.
        /// </summary>
        public void LeeSerieValida(string Oficina, string Serie, int FolioFactura, System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                Sql = "Select * From SACOficinaSerie " +
                     " Where Oficina = @Oficina " +
                      "  And Serie = @Serie";
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand(Sql, Coneccion);
                command.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                command.Parameters.AddWithValue("@Serie", Serie ?? "");
                reader = command.ExecuteReader();

                if (reader.HasRows)
                {
                    reader.Read();
                    RFCEmisor = reader["RFC"].ToString();
                    SerieValida = reader["SerieValida"].ToString();
                    FolioIniValida = (int)reader["FolioIniValida"];
                    FolioFinValida = (int)reader["FolioFinValida"];
                    LlaveValida = reader["LlaveValida"].ToString();
                }
                else
                {
                    Error = "Error.Serie para validar no encontrada.";
                }
                reader.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }

    }
}
