/*
 * Reads and writes the data of a credit note and of its electronic tax document (CFDI) in SQL
 * Server tables. Every record is keyed by the five strings Sucursal, Caja, CorteD, CorteT and
 * Venta. SACNCredC loads the note header and SACNCredD turns its lines into CFDI concepts with
 * per-line and summary tax transfers. SACNCredCFD stores the stamped XML under a running folio,
 * finds it again and marks it cancelled, while SACOficina loads an office's mail and issuing
 * settings. Most methods catch their exceptions and write "Error." plus the message into a string
 * field, so callers must check those fields after each call. LeeImpuestos expects the IEPS
 * percentages, subtotals and zero-IVA flag that LeeConceptos leaves in its fields.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Web;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using NorbeRia.FuncionesCFD;
using NorbeRia.FuncionesComunes;
using NorbeRia.ReglasNegocio;
using NorbeRia.FuncionesSAC;
using Dramerel.eFact.SDK4.CFDI;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// Holds one credit-note header row from SACNCreditoC, with amounts rounded to cents and the
    /// currency already mapped to its SAT code, ready to fill a CFDI header.
    /// </summary>
    public class SACNCredC
    {
        public string CondicionesDePago = "";
        public string Cliente = "";
        public string MotivoDescuento = "";
        public string Moneda = "";
        public string TolandeTro = "";
        public string Vendedor = "";
        public string Comentario = "";
        public string Referencia = "";
        public string MetododePago = "";
        public string NumCtaPago = "";
        public string AuxVta1 = "";
        public string SerieCFD = "";
        public string NCreditoCFD = "";
        public string FechaCFD = "";
        /// <summary>
        /// Empty after a successful read or update. On an exception it holds "Error." followed by
        /// the exception message.
        /// </summary>
        public string Error = "";
        public string FormaPago = "";
        public string FechaC = "";
        public string RFCReceptor = "";
        public string UUIDCFDIRelacionado = "";
        public string FechaStr = "";

        public decimal SubTotal;
        public decimal Descuento;
        public decimal Total;
        public decimal IVA;
        public decimal IEPS;
        public decimal TotalImpuestosTrasladados;
        public bool DescuentoSpecified;
        /// <summary>
        /// Stays at 1 because no shown method assigns it.
        /// </summary>
        public decimal TipoCambio = 1;
        public DateTime Fecha;
        public DateTime FechaNCredC;
        public bool TotalImpuestosTrasladadosSpecified;
        public Int32 NCreditoC;
        

        /// <summary>
        /// Maps an internal currency name to its SAT code through SACMoneda.CodigoSAT. It returns
        /// "" both when no row matches and when the query throws, so the caller cannot tell a
        /// missing mapping from a failure.
        /// </summary>
        private String ObtieneClaveMoneda(String Moneda, SqlConnection Coneccion)
        {
            String CodigoSAT = "";

            try
            {
                SqlDataReader reader = null;

                SqlCommand cmdSAT = new SqlCommand(
                    "Select CodigoSAT  " +
                    "From   SACMoneda " +
                    "Where  Moneda = @Moneda ", Coneccion);

                // A null currency is sent as "", which matches only a row whose Moneda is an empty
                // string.
                cmdSAT.Parameters.AddWithValue("@Moneda", Moneda ?? "");

                reader = cmdSAT.ExecuteReader();

                // Only the first matching row is used. Any further rows with the same Moneda are
                // ignored.
                if (reader.HasRows)
                {
                    reader.Read();
                    CodigoSAT = reader["CodigoSAT"].ToString();

                    reader.Close(); 
                }
                else
                {
                    CodigoSAT = "";
                }

                reader.Close();

                return CodigoSAT;


            }
            catch (Exception ex)
            {
                return "";
            }
        }

        
        /// <summary>
        /// Loads the header of the note identified by the five key strings into this object's
        /// fields. Coneccion is held by the open reader for the whole read, so the currency lookup
        /// runs on Coneccion1. When no row matches, the fields keep their earlier values and Error
        /// is not set. Any exception, such as a NULL in a column that is cast to Decimal, DateTime
        /// or Int32, ends the read and is reported only through Error. Fields assigned before the
        /// failure keep their new values.
        /// </summary>
        public void LeeNCredC(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, SqlConnection Coneccion, SqlConnection Coneccion1)
        {
            try
            {
                SqlDataReader reader = null;

                // FechaC joins the Fecha and Hora columns into one text of the form yyyy/mm/dd
                // hh:mm:ss.000. Style 111 gives the slashed date and style 108 the 24-hour time.
                SqlCommand cmdLeeTablas = new SqlCommand(
                    "Select CONVERT(VARCHAR(10),Fecha,111)+' '+CONVERT(CHAR(8), Hora, 108)+'.000' As FechaC," +
                    "* From   SACNCreditoC " +
                    "Where   Sucursal = @Sucursal" +
                    "   And  Caja = @Caja" +
                    "   And  CorteD = @CorteD" +
                    "   And  CorteT = @CorteT" +
                    "   And  Venta = @Venta", Coneccion);

                cmdLeeTablas.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                cmdLeeTablas.Parameters.AddWithValue("@Caja", Caja ?? "");
                cmdLeeTablas.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                cmdLeeTablas.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                cmdLeeTablas.Parameters.AddWithValue("@Venta", Venta ?? "");

                reader = cmdLeeTablas.ExecuteReader();

                if (reader.HasRows)
                {
                    reader.Read();

                    // Only the first matching row is read. The key is expected to pick a single
                    // note.
                    this.CondicionesDePago = reader["CondicionesPago"].ToString();
                    // Amounts are rounded to two decimals with halves away from zero, so 10.005
                    // becomes 10.01 rather than the banker's 10.00.
                    this.SubTotal = Math.Round((Decimal)reader["SubTotal"], 2, MidpointRounding.AwayFromZero);
                    this.Descuento = Math.Round((Decimal)reader["DescuentoIncluido"], 2, MidpointRounding.AwayFromZero);
                    // The flag tests the unrounded column. A discount of 0.004 therefore sets
                    // DescuentoSpecified even though Descuento rounds to 0.00.
                    this.DescuentoSpecified = (Decimal)reader["DescuentoIncluido"] > 0; 

                    if (this.DescuentoSpecified)
                    {
                        this.MotivoDescuento = "Descuento";
                    }

                    this.Total = Math.Round((Decimal)reader["Total"], 2, MidpointRounding.AwayFromZero);
                    this.IVA = Math.Round((Decimal)reader["IvaIncluido"], 2, MidpointRounding.AwayFromZero);
                    this.IEPS = Math.Round((Decimal)reader["IepsIncluido"], 2, MidpointRounding.AwayFromZero);
                    // The transferred-tax total is the sum of the two rounded amounts, for example
                    // IVA 4.92 plus IEPS 2.28 gives 7.20.
                    this.TotalImpuestosTrasladados = this.IVA + this.IEPS;
                    this.TotalImpuestosTrasladadosSpecified = this.TotalImpuestosTrasladados > 0;
                    this.Cliente = reader["Cliente"].ToString();
                    this.FechaStr = reader["FechaC"].ToString();
                    // Replacing the slashes turns the text into yyyy-mm-dd hh:mm:ss.000.
                    // DateTime.Parse then reads that under the thread's current culture, which may
                    // already be es-ES from an earlier call.
                    this.FechaStr = this.FechaStr.Replace("/", "-");
                    
                    this.Fecha = DateTime.Parse(this.FechaStr);
                    this.Moneda = reader["Moneda"].ToString().Trim();
                    this.TolandeTro = reader["MontoLetra"].ToString();
                    this.Vendedor = reader["Vendedor"].ToString();
                    this.FormaPago = reader["FormaPago1"].ToString();
                    // The payment method is fixed to PUE for every note, whatever the row holds.
                    this.MetododePago = "PUE";
                    this.NumCtaPago = reader["NumCtaPago"].ToString();
                    this.AuxVta1 = reader["AuxVta1"].ToString();

                    // The trimmed currency name is replaced by its SAT code. A missing mapping or
                    // a lookup error leaves Moneda as "".
                    this.Moneda = ObtieneClaveMoneda(this.Moneda, Coneccion1);
                    this.SerieCFD = reader["SerieCFD"].ToString();
                    this.NCreditoCFD = reader["NCreditoCFD"].ToString();
                    // This cast throws if NCreditoC is NULL or is not an int column. The outer
                    // catch then reports it through Error.
                    this.NCreditoC = (Int32)(reader["NCreditoC"]);

                    try
                    {
                        // A non-empty NCreditoCFD means a CFD number has already been assigned,
                        // for example by ActualizaNCredC. Only then are FechaCFD and the Spanish
                        // date text filled.
                        if (this.NCreditoCFD != "")
                        {
                            // The culture change is not undone. Later code on the same thread,
                            // including the TasaOCuota formatting in SACNCredD, runs under es-ES.
                            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("es-ES");

                            // Fecha is overwritten here with the CFD date, so after this branch it
                            // no longer holds the note's own date and time.
                            this.Fecha = ((DateTime)reader["FechaCFD"]);
                            // Under es-ES the format gives the day number, the full Spanish month
                            // name and the four-digit year joined by hyphens.
                            this.FechaCFD = String.Format("{0:d-MMMM-yyyy}", this.Fecha);
                        }
                    }
                    catch (Exception err)
                    {
                    }
                    this.RFCReceptor = reader["RFCReceptor"].ToString();
                    this.UUIDCFDIRelacionado = reader["UUIDCFDIRelacionado"].ToString();
                }

                reader.Close();
            }
            catch (Exception err)
            {
                // The reader is not closed on this path.
                this.Error = "Error." + err.Message;
            }
        }


        /// <summary>
        /// Marks the note as having a CFD by copying its own NCreditoC number into NCreditoCFD and
        /// stamping the server's current date and time. After this runs, LeeNCredC will fill
        /// FechaCFD for the same key.
        /// </summary>
        public void ActualizaNCredC(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, SqlConnection Coneccion)
        {
            try
            {
                this.Error = "";

                // DATEADD(dd, 0, DATEDIFF(dd, 0, GetDate())) keeps the server date with the time
                // cut to midnight. The hour goes separately into HoraCFD as hh:mm:ss text.
                SqlCommand cmdACFactura = new SqlCommand(
                    "Update SACNCreditoC " +
                    "SET    NCreditoCFD = NCreditoC, " +
                    "       FechaCFD = DATEADD(dd, 0, DATEDIFF(dd, 0, GetDate())),  " +
                    "       HoraCFD = Convert(varchar(8),GetDate(),108)" +
                    "Where  Sucursal = @Sucursal " +
                    "  And  Caja = @Caja " +
                    "  And  CorteD = @CorteD " +
                    "  And  CorteT = @CorteT " +
                    "  And  Venta = @Venta ", Coneccion);

                cmdACFactura.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                cmdACFactura.Parameters.AddWithValue("@Caja", Caja ?? "");
                cmdACFactura.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                cmdACFactura.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                cmdACFactura.Parameters.AddWithValue("@Venta", Venta ?? "");

                // The update runs against every row that matches the key. If none matches, nothing
                // changes and no error is reported.
                cmdACFactura.ExecuteNonQuery();
            }
            catch (Exception err)
            {
                this.Error = "Error." + err.Message;
            }
        }

    }


    /// <summary>
    /// Stores and looks up the stamped CFDI rows of a credit note in SACNCreditoCFD. ExisteFolio
    /// tells whether the last lookup found a row, and Error carries failures.
    /// </summary>
    public class SACNCredCFD
    {
        public String NombreCFD = "";
        public String UUID = "";
        public bool ExisteFolio;
        public String Error = "";
        public String Xml = "";
        public DateTime Fecha;

        /// <summary>
        /// Finds the non-cancelled CFDI row for the key and loads its XML, PDF name and stamp UUID.
        /// If no row matches, ExisteFolio is false and the other fields keep their earlier values.
        /// </summary>
        public void LeeNCredCFD(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, SqlConnection Coneccion)
        {
            try
            {
                this.Error = "";

                SqlDataReader reader = null;

                // The filter CFDCancelado = 0 hides rows cancelled by
                // ActualizaNCredCFDCancelacion. After a cancellation this lookup finds nothing
                // until a new row is inserted.
                SqlCommand cmdPVenta = new SqlCommand(
                    "Select * From   SACNCreditoCFD " +
                    "Where  Sucursal = @Sucursal " +
                    "   And Caja = @Caja " +
                    "   And CorteD = @CorteD " +
                    "   And CorteT = @CorteT " +
                    "   And Venta = @Venta " +
                    "   And CFDCancelado = 0", Coneccion);

                cmdPVenta.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                cmdPVenta.Parameters.AddWithValue("@Caja", Caja ?? "");
                cmdPVenta.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                cmdPVenta.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                cmdPVenta.Parameters.AddWithValue("@Venta", Venta ?? "");

                reader = cmdPVenta.ExecuteReader();

                if (reader.HasRows)
                {
                    reader.Read();

                    // If several non-cancelled rows exist for the key, only the first one returned
                    // is loaded.
                    this.ExisteFolio = true;
                    this.Xml = reader["CFDXML"].ToString();
                    this.NombreCFD = reader["NombreCFD"].ToString();
                    this.UUID = reader["TimbradoFolioFiscal"].ToString();
                }
                else
                {
                    this.ExisteFolio = false;
                }

                reader.Close();
            }
            catch (Exception err)
            {
                this.Error = "Error." + err.Message;
            }
        }

        /// <summary>
        /// Computes the next folio for the key as one more than the highest stored folio. Cancelled
        /// rows count too, so folios are not reused.
        /// </summary>
        private Int32 SiguienteFolioCFD(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, SqlConnection Coneccion)
        {
            Int32 Folio = 0;

            this.Error = "";

            try
            {
                // The aggregate always returns one row. With stored folios 1 and 2 the result is
                // 3. With no rows, MAX gives NULL and IsNull turns it into 1.
                SqlCommand cmdFoliosApFact = new SqlCommand(
                    "Select IsNull(Max(Folio + 1),1) As Folio  " +
                    "From   SACNCreditoCFD " +
                    "Where  Sucursal = @Sucursal " +
                    "   And Caja = @Caja " +
                    "   And CorteD = @CorteD " +
                    "   And CorteT = @CorteT " +
                    "   And Venta = @Venta ", Coneccion);

                cmdFoliosApFact.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                cmdFoliosApFact.Parameters.AddWithValue("@Caja", Caja ?? "");
                cmdFoliosApFact.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                cmdFoliosApFact.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                cmdFoliosApFact.Parameters.AddWithValue("@Venta", Venta ?? "");

                SqlDataReader reader = cmdFoliosApFact.ExecuteReader();

                if (reader.HasRows)
                {
                    reader.Read();
                    // The cast expects an int column. A failure is caught, and Error is set while
                    // 0 is returned.
                    Folio = (Int32)(reader["Folio"]);

                    reader.Close();
                }

                return Folio;
            }
            catch (Exception ex1)
            {
                // InsertaCFDI checks Error right after this call, so setting it here stops the
                // insert.
                this.Error = "Error." + ex1.Message;

                return Folio;
            }
        }

        /// <summary>
        /// Inserts a new CFDI row for the key with the next folio, marked not cancelled and dated
        /// by the server clock. It needs a SiguienteFolioCFD result first. If that fails, it
        /// returns with Error set and writes nothing.
        /// </summary>
        public void InsertaCFDI(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, String Serie, String NCreditoC, String SelloDigital, String Xml, String CadenaOriginal, String Certificado, String Capturo, DateTime FechaEmision, decimal Total, decimal TotalImpuestos, String UUID, String FechaTimbrado, String NoCertificadoSAT, String SelloSAT, String RFC, String Anio, String Mes, String Dia, String NombreArchivoPdf, SqlConnection Coneccion)
        {
            this.Error = "";

            try
            {
                // The folio is read in a separate query before the insert, so two inserts for the
                // same key running at once can compute the same folio.
                Int32 Folio = SiguienteFolioCFD(Sucursal, Caja, CorteD, CorteT, Venta, Coneccion);
                if (this.Error != "")
                    return;

                SqlCommand cmdDatosFactura = new SqlCommand("Insert Into SACNCreditoCFD " +
                    "(Sucursal, Caja, CorteD, CorteT, Venta, SerieCFD, NCreditoCFD, NombreCFD, CFDCancelado, CFDSelloDigital,CFDXML,CFDCadenaOriginal,CFDCertificado, AprobacionNumero,AprobacionAge, Capturo,FechaAlta,FechaAltaHora,Total, Iva, TimbradoFolioFiscal, TimbradoFechaHora, CFDCertificadoSAT, CFDSelloDigitalSAT, Folio)" +
                    "Values(@Sucursal, @Caja, @CorteD, @CorteT, @Venta, @CFDSerie,  @CFDNCredito,  " +
                    "@NombreCFD,  0, @CFDSelloDigital,  @CFDXml,  @CFDCadenaOriginal,  @CFDCertificado, 0,  " +
                    "0, @Capturo, DATEADD(dd, 0, DATEDIFF(dd, 0, GetDate())),Convert(varchar(8),GetDate(),108),@Total, @Iva, @TimbradoFolioFiscal, @TimbradoFechaHora, @CFDCertificadoSAT, @CFDSelloDigitalSAT, @Folio)", Coneccion);

                // The key values arrive as strings but are sent as Int parameters. The provider
                // converts them when the command runs, and a non-numeric value makes
                // ExecuteNonQuery throw, which ends in Error.
                cmdDatosFactura.Parameters.Add("@Sucursal", System.Data.SqlDbType.Int);
                cmdDatosFactura.Parameters["@Sucursal"].Value = Sucursal;

                cmdDatosFactura.Parameters.Add("@Caja", System.Data.SqlDbType.Int);
                cmdDatosFactura.Parameters["@Caja"].Value = Caja;

                cmdDatosFactura.Parameters.Add("@CorteD", System.Data.SqlDbType.Int);
                cmdDatosFactura.Parameters["@CorteD"].Value = CorteD;

                cmdDatosFactura.Parameters.Add("@CorteT", System.Data.SqlDbType.Int);
                cmdDatosFactura.Parameters["@CorteT"].Value = CorteT;

                cmdDatosFactura.Parameters.Add("@Venta", System.Data.SqlDbType.Int);
                cmdDatosFactura.Parameters["@Venta"].Value = Venta;

                cmdDatosFactura.Parameters.Add("@CFDSerie", System.Data.SqlDbType.VarChar);
                cmdDatosFactura.Parameters["@CFDSerie"].Value = Serie;

                cmdDatosFactura.Parameters.Add("@CFDNCredito", System.Data.SqlDbType.Int);
                // NCreditoC is also a string sent as Int, so it must hold a whole number.
                cmdDatosFactura.Parameters["@CFDNCredito"].Value = NCreditoC;

                cmdDatosFactura.Parameters.Add("@NombreCFD", System.Data.SqlDbType.VarChar);
                // NombreCFD always receives the given file name with ".pdf" appended, so "NC123"
                // is stored as "NC123.pdf".
                cmdDatosFactura.Parameters["@NombreCFD"].Value = NombreArchivoPdf + ".pdf";

                cmdDatosFactura.Parameters.Add("@CFDSelloDigital", System.Data.SqlDbType.VarChar);
                cmdDatosFactura.Parameters["@CFDSelloDigital"].Value = SelloDigital;

                cmdDatosFactura.Parameters.Add("@CFDXml", System.Data.SqlDbType.VarChar);
                cmdDatosFactura.Parameters["@CFDXml"].Value = Xml;

                cmdDatosFactura.Parameters.Add("@CFDCadenaOriginal", System.Data.SqlDbType.VarChar);
                cmdDatosFactura.Parameters["@CFDCadenaOriginal"].Value = CadenaOriginal;

                cmdDatosFactura.Parameters.Add("@CFDCertificado", System.Data.SqlDbType.VarChar);
                cmdDatosFactura.Parameters["@CFDCertificado"].Value = Certificado;

                cmdDatosFactura.Parameters.Add("@Capturo", System.Data.SqlDbType.VarChar);
                cmdDatosFactura.Parameters["@Capturo"].Value = Capturo;

                cmdDatosFactura.Parameters.Add("@Total", System.Data.SqlDbType.Decimal);
                cmdDatosFactura.Parameters["@Total"].Value = Total;

                cmdDatosFactura.Parameters.Add("@Iva", System.Data.SqlDbType.Decimal);
                // The Iva column receives the total of all transferred taxes passed in, not IVA
                // alone.
                cmdDatosFactura.Parameters["@Iva"].Value = TotalImpuestos;

                cmdDatosFactura.Parameters.Add("@TimbradoFolioFiscal", System.Data.SqlDbType.VarChar);
                cmdDatosFactura.Parameters["@TimbradoFolioFiscal"].Value = UUID;

                cmdDatosFactura.Parameters.Add("@TimbradoFechaHora", System.Data.SqlDbType.VarChar);
                cmdDatosFactura.Parameters["@TimbradoFechaHora"].Value = FechaTimbrado;

                cmdDatosFactura.Parameters.Add("@CFDCertificadoSAT", System.Data.SqlDbType.VarChar);
                cmdDatosFactura.Parameters["@CFDCertificadoSAT"].Value = NoCertificadoSAT;

                cmdDatosFactura.Parameters.Add("@CFDSelloDigitalSAT", System.Data.SqlDbType.VarChar);
                cmdDatosFactura.Parameters["@CFDSelloDigitalSAT"].Value = SelloSAT;

                // Folio comes from SiguienteFolioCFD above, so it is 1 for the first row of a key
                // and one more than the largest stored folio after that.
                cmdDatosFactura.Parameters.Add("@Folio", System.Data.SqlDbType.Int).Value = Folio;

                cmdDatosFactura.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                this.Error = "Error." + ex.Message;
            }

        }


        /// <summary>
        /// Looks up one CFDI row by key, series and CFD number, loading its PDF name and the date
        /// it was stored. This lookup has no cancellation filter, so it also finds rows that were
        /// cancelled.
        /// </summary>
        public void LeeNCredCFDC(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, String SerieCFD, String NCreditoCFD, SqlConnection Coneccion)
        {
            try
            {
                Error = "";

                SqlDataReader reader = null;

                SqlCommand cmdPVenta = new SqlCommand(

                    "Select * From   SACNCreditoCFD " +
                    "Where  Sucursal = @Sucursal " +
                    "   And Caja = @Caja " +
                    "   And CorteD = @CorteD " +
                    "   And CorteT = @CorteT " +
                    "   And Venta = @Venta " +
                    "   And SerieCFD = @SerieCFD " +
                    "   And NCreditoCFD = @NCreditoCFD ", Coneccion);

                cmdPVenta.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                cmdPVenta.Parameters.AddWithValue("@Caja", Caja ?? "");
                cmdPVenta.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                cmdPVenta.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                cmdPVenta.Parameters.AddWithValue("@Venta", Venta ?? "");
                cmdPVenta.Parameters.AddWithValue("@SerieCFD", SerieCFD ?? "");
                cmdPVenta.Parameters.AddWithValue("@NCreditoCFD", NCreditoCFD ?? "");

                reader = cmdPVenta.ExecuteReader();

                if (reader.HasRows)
                {
                    reader.Read();

                    this.ExisteFolio = true;
                    this.NombreCFD = reader["NombreCFD"].ToString();
                    // FechaAlta was stored by InsertaCFDI with the time set to midnight, so Fecha
                    // carries only the date. A NULL makes the cast throw and ends in Error.
                    this.Fecha = ((DateTime)reader["FechaAlta"]);


                }
                else
                {
                    this.ExisteFolio = false;
                }

                reader.Close();
            }
            catch (Exception Err)
            {
                this.Error = "Error." + Err.Message;
            }
        }

        /// <summary>
        /// Marks the CFDI row for key, series and number as cancelled and stamps the cancellation
        /// date and time. LeeNCredCFD then no longer returns that row.
        /// </summary>
        public void ActualizaNCredCFDCancelacion(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, String SerieCFD, String NCreditoCFD, SqlConnection Coneccion)
        {
            try
            {
                Error = "";

                // The date is cut to midnight as in the other updates, and the hour is stored as
                // hh:mm:ss text.
                SqlCommand cmdACFactura = new SqlCommand(
                    "Update SACNCreditoCFD " +
                    "SET    CFDCancelado = 1,   " +
                    "       CFDCanceladoFecha = DATEADD(dd, 0, DATEDIFF(dd, 0, GetDate())),  " +
                    "       CFDCanceladoHora = Convert(varchar(8),GetDate(),108) " +
                    "Where  Sucursal = @Sucursal " +
                    "   And Caja = @Caja " +
                    "   And CorteD = @CorteD " +
                    "   And CorteT = @CorteT " +
                    "   And Venta = @Venta " +
                    "   And SerieCFD = @SerieCFD " +
                    "   And NCreditoCFD = @NCreditoCFD ", Coneccion);

                cmdACFactura.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                cmdACFactura.Parameters.AddWithValue("@Caja", Caja ?? "");
                cmdACFactura.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                cmdACFactura.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                cmdACFactura.Parameters.AddWithValue("@Venta", Venta ?? "");
                cmdACFactura.Parameters.AddWithValue("@SerieCFD", SerieCFD ?? "");
                cmdACFactura.Parameters.AddWithValue("@NCreditoCFD", NCreditoCFD ?? "");

                // If no row matches, nothing changes and Error stays empty.
                cmdACFactura.ExecuteNonQuery();
            }
            catch (Exception Err)
            {
                Error = "Error." + Err.Message;
            }
        }

    }


    /// <summary>
    /// Builds the CFDI concept list and the tax-transfer summary from the lines in SACNCreditoD.
    /// LeeConceptos accumulates per-rate subtotals in the fields, and LeeImpuestos turns the values
    /// passed to it into the document-level transfers. Up to five IEPS rates are tracked, in slots
    /// 01 to 05.
    /// </summary>
    public class SACNCredD
    {
        public decimal TotalSubtotal;
        public decimal TotalDescuento;
        public decimal TotalImporteConceptoTraslado;
        public decimal TotalImporteTraslado;
        public decimal TotalImpuestoTrasladado;
        public decimal Descuento;
        public decimal SubTotalIva16;
        public decimal SubTotalIEPS01;
        public decimal SubTotalIEPS02;
        public decimal SubTotalIEPS03;
        public decimal SubTotalIEPS04;
        public decimal SubTotalIEPS05;
        public decimal PorcIva16;
        public decimal PorcIEPS01;
        public decimal PorcIEPS02;
        public decimal PorcIEPS03;
        public decimal PorcIEPS04;
        public decimal PorcIEPS05;
        public decimal IVAR;
        public decimal IEPSR;

        /// <summary>
        /// Counts the distinct IEPS rates read so far and picks which PorcIEPS slot receives the
        /// next one.
        /// </summary>
        int j = 0;
        /// <summary>
        /// Set when any line has no IVA and TipoIva is 0. LeeImpuestos uses it to add a zero-rate
        /// IVA transfer.
        /// </summary>
        public bool ExisteIvaCero;

        public String ErrorC = "";
        public String ErrorI = "";
        public String ErrorR = "";
        public String Modelo = "";

        /// <summary>
        /// Used to tidy each product name before it becomes the concept description.
        /// </summary>
        private EspaciosBlanco espaciosblanco = new EspaciosBlanco();
        
        /// <summary>
        /// Returns one concept per line of the note and adds to the subtotal, discount and tax
        /// fields as it goes. TipoIva decides how a line without IVA is described: 0 adds a
        /// zero-rate IVA transfer, 1 adds an exempt one, and any other value adds none. On an
        /// exception, the concepts built so far are returned and ErrorC holds the message.
        /// </summary>
        public List<ComprobanteConcepto> LeeConceptos(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, Int32 TipoIva, SqlConnection Coneccion, SqlConnection Coneccion1)
        {
            ComprobanteConcepto Concepto = new ComprobanteConcepto();
            List<ComprobanteConcepto> Conceptos = new List<ComprobanteConcepto>();

            try
            {
                SqlDataReader reader = null;

                // Reads the distinct positive IEPS percentages in ascending order, so with 8 and
                // 53 present, PorcIEPS01 is 8 and PorcIEPS02 is 53.
                SqlCommand CmdArticulos = new SqlCommand(
                    "Select distinct IepsPorc " +
                    "From   SACNCreditoD " +
                    "Where  Sucursal = @Sucursal  " +
                    "   And Caja = @Caja  " +
                    "   And CorteD = @CorteD  " +
                    "   And CorteT = @CorteT  " +
                    "   And Venta = @Venta  " +
                    "   And IepsPorc > 0" +
                    " Order By 1  ", Coneccion);

                CmdArticulos.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                CmdArticulos.Parameters.AddWithValue("@Caja", Caja ?? "");
                CmdArticulos.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                CmdArticulos.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                CmdArticulos.Parameters.AddWithValue("@Venta", Venta ?? "");

                reader = CmdArticulos.ExecuteReader();

                if (reader.HasRows)
                {

                    while (reader.Read())
                    {
                        j++;
                        // Each distinct rate fills the next slot. A sixth or later rate is not
                        // stored.
                        switch (j)
                        {
                            case 1:
                                PorcIEPS01 = (Decimal)reader["IepsPorc"];
                                break;

                            case 2:
                                PorcIEPS02 = (Decimal)reader["IepsPorc"];
                                break;

                            case 3:
                                PorcIEPS03 = (Decimal)reader["IepsPorc"];
                                break;

                            case 4:
                                PorcIEPS04 = (Decimal)reader["IepsPorc"];
                                break;

                            case 5:
                                PorcIEPS05 = (Decimal)reader["IepsPorc"];
                                break;
                        }

                        // Once the count passes five the loop stops, so a note with six or more
                        // IEPS rates keeps only its five lowest.
                        if (j > 5)
                        {
                            break;
                        }

                    }
                    
                }

                reader.Close();
                reader = null;


                // IVA and IEPS are computed in SQL on the discounted line amount. Only the IVA
                // column is read below, to test for lines without IVA. The amounts in the
                // transfers are recomputed in C#.
                SqlCommand CmdConceptos = new SqlCommand(
                    "Select (((Cantidad*Precio*(1-PorcDesc/100)*(PorcIva/100)))) As IVA, " +
                    "(((Cantidad*Precio*(1-PorcDesc/100)*(IEPSPorc/100)))) As IEPS, * " +
                    "From   SACNCreditoD " +
                    "Where  Sucursal = @Sucursal  " +
                    "   And Caja = @Caja  " +
                    "   And CorteD = @CorteD  " +
                    "   And CorteT = @CorteT  " +
                    "   And Venta = @Venta  ", Coneccion);

                CmdConceptos.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                CmdConceptos.Parameters.AddWithValue("@Caja", Caja ?? "");
                CmdConceptos.Parameters.AddWithValue("@CorteD", CorteD ?? "");
                CmdConceptos.Parameters.AddWithValue("@CorteT", CorteT ?? "");
                CmdConceptos.Parameters.AddWithValue("@Venta", Venta ?? "");

                reader = CmdConceptos.ExecuteReader();

                if (reader.HasRows)
                {
                    while (reader.Read())
                    {
                        Concepto = new ComprobanteConcepto();
                        // Reset for every line, so a line without IEPS does not add the previous
                        // line's IEPS to its IVA base.
                        this.IEPSR = 0;

                        // Quantity keeps four decimals, for example 2.50005 becomes 2.5001.
                        Concepto.Cantidad = Math.Round((decimal)reader["Cantidad"], 4, MidpointRounding.AwayFromZero);
                        // Unit text and the SAT unit and product keys are the same fixed values
                        // for every line, whatever the product.
                        Concepto.Unidad = "Actividad";
                        Concepto.Descripcion = espaciosblanco.QuitaEspaciosBlanco(reader["ProductoNombre"].ToString());
                        // ValorUnitario is the price before the line discount, kept to 4 decimals.
                        Concepto.ValorUnitario = Math.Round((Decimal)reader["Precio"], 4, MidpointRounding.AwayFromZero);
                        // Importe is quantity times list price rounded to cents: 3 × 10.00 gives
                        // 30.00.
                        Concepto.Importe = Math.Round((Decimal)reader["Cantidad"] * (Decimal)reader["Precio"], 2, MidpointRounding.AwayFromZero);
                        // The line discount is the percentage of the gross amount, rounded on its
                        // own: 5% of 30.00 gives 1.50.
                        Concepto.Descuento = Math.Round((Decimal)reader["Cantidad"] * (Decimal)reader["Precio"] * ((Decimal)reader["PorcDesc"] / 100), 2, MidpointRounding.AwayFromZero);

                        if (Concepto.Descuento > 0)
                        {
                            Concepto.DescuentoSpecified = true;
                        }

                        /////Claves SAT //////
                        Concepto.ClaveUnidad = "ACT";
                        Concepto.ClaveProdServ = "84111506";

                        // These totals use the rounded per-line values, so they match the sum of
                        // the concept amounts rather than a total rounded once.
                        this.TotalSubtotal += Concepto.Importe;
                        this.TotalDescuento += Concepto.Descuento;

                        #region Datos Impuestos por Concepto

                        #region Traslados

                        Concepto.Impuestos = new ComprobanteConceptoImpuestos();
                        Concepto.Impuestos.Traslados = new List<ComprobanteConceptoImpuestosTraslado>();

                        // Only lines whose IEPS percentage is still above zero after rounding to
                        // two decimals get an IEPS transfer.
                        if (Math.Round((Decimal)reader["IEPSPorc"], 2) > 0)
                        {
                            // IEPS is charged on the discounted amount: (30.00 − 1.50) × 8 / 100
                            // gives 2.28.
                            this.IEPSR = Math.Round((Concepto.Importe - Concepto.Descuento) * ((Decimal)reader["IepsPorc"] / 100), 2, MidpointRounding.AwayFromZero);
                            this.TotalImporteConceptoTraslado += this.IEPSR;

                            // Base is the amount after the line discount, e.g. 28.50.
                            // LeeNCredC may have switched this thread to es-ES, where
                            // ToString writes a decimal comma. The Replace turns that comma into a
                            // dot, and PadRight fills to 8 characters, so 8% becomes "0.080000".
                            // Text longer than 8 characters is not cut.
                            Concepto.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado()
                            {
                                Base = Math.Round(Concepto.Importe - Concepto.Descuento, 4, MidpointRounding.AwayFromZero),
                                Impuesto = "003",
                                TipoFactor = "Tasa",
                                TasaOCuota = (Math.Round((Decimal)reader["IEPSPorc"], 2, MidpointRounding.AwayFromZero) / 100).ToString().Replace(",", ".").PadRight(8, '0'),
                                Importe = this.IEPSR,
                                ImporteSpecified = true

                            });

                            // The line's rate is matched to the slot that holds the same
                            // percentage, and its IEPS is added to that slot's subtotal. A rate
                            // beyond the fifth slot matches none and is left out of every
                            // subtotal.
                            if ((Decimal)reader["IepsPorc"] == this.PorcIEPS01)
                            {
                                this.SubTotalIEPS01 += this.IEPSR;
                            }
                            else if ((Decimal)reader["IepsPorc"] == this.PorcIEPS02)
                            {
                                this.SubTotalIEPS02 += this.IEPSR;
                            }
                            else if ((Decimal)reader["IepsPorc"] == this.PorcIEPS03)
                            {
                                this.SubTotalIEPS03 += this.IEPSR;
                            }
                            else if ((Decimal)reader["IepsPorc"] == this.PorcIEPS04)
                            {
                                this.SubTotalIEPS04 += this.IEPSR;
                            }
                            else if ((Decimal)reader["IepsPorc"] == this.PorcIEPS05)
                            {
                                this.SubTotalIEPS05 += this.IEPSR;
                            }
                        }

                        // IVA is added only when the rounded IVA percentage is positive.
                        if (Math.Round((Decimal)reader["PorcIva"], 2) > 0)
                        {
                            // IVA is charged on the discounted amount plus this line's IEPS:
                            // (28.50 + 2.28) × 16 / 100 = 4.9248, rounded to 4.92.
                            this.IVAR = Math.Round((Concepto.Importe - Concepto.Descuento + this.IEPSR) * ((Decimal)reader["PorcIva"] / 100), 2, MidpointRounding.AwayFromZero);
                            this.TotalImporteConceptoTraslado += this.IVAR;

                            // Base is the amount that IVA is charged on, e.g. 30.78.
                            // TasaOCuota is formatted as for IEPS, so 16% gives
                            // "0.160000".
                            Concepto.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado()
                            {
                                Base = Math.Round(Concepto.Importe - Concepto.Descuento + this.IEPSR, 4, MidpointRounding.AwayFromZero),
                                Impuesto = "002",
                                TipoFactor = "Tasa",
                                TasaOCuota = (Math.Round((Decimal)reader["PorcIva"], 2, MidpointRounding.AwayFromZero) / 100).ToString().Replace(",", ".").PadRight(8, '0'),
                                Importe = this.IVAR,
                                ImporteSpecified = true

                            });

                            // Only an exact 16 percent goes into SubTotalIva16. IVA at any other
                            // positive rate is still put on the concept but on no summary
                            // subtotal.
                            if ((Decimal)reader["PorcIva"] == 16)
                            {
                                this.SubTotalIva16 += this.IVAR;
                            }

                        }

                        // This test uses the SQL-computed IVA column, so a line with a 0% rate or
                        // a 100% discount counts as having no IVA.
                        if ((Decimal)reader["IVA"] <= 0)
                        {
                            if (TipoIva == 0)
                            {
                                // The flag is never cleared here. Once one line sets it, it stays
                                // true for this object.
                                this.ExisteIvaCero = true;

                                Concepto.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado()
                                {
                                    Base = Math.Round((Decimal)Concepto.Importe - (Decimal)Concepto.Descuento + this.IEPSR, 4, MidpointRounding.AwayFromZero),
                                    Impuesto = "002",
                                    TipoFactor = "Tasa",
                                    TasaOCuota = "0.000000",
                                    Importe = 0,
                                    ImporteSpecified = true
                                });

                                
                            }

                            else if (TipoIva == 1)
                            {
                                // An exempt transfer carries a base but no rate or amount, with
                                // ImporteSpecified left false.
                                Concepto.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado()
                                {
                                    Base = Math.Round((Decimal)Concepto.Importe - (Decimal)Concepto.Descuento + this.IEPSR, 4, MidpointRounding.AwayFromZero),
                                    Impuesto = "002",
                                    TipoFactor = "Exento",
                                    ImporteSpecified = false
                                });

                            }
                            

                        }

                        #endregion Traslados

                        #endregion Datos Impuestos por Concepto

                        // The concept is added whether or not it got any tax transfer.
                        Conceptos.Add(Concepto);
                    }
                }
                else
                {
                    // An empty note yields an empty list and this message in ErrorC.
                    this.ErrorC = "Error.Datos de la Factura SACNCredD-Conceptos vacios";
                }

                reader.Close();

                return Conceptos;

            }
            catch (Exception Err)
            {
                this.ErrorC = "Error." + Err.Message;

                // On failure the concepts added before the error are returned, and ErrorC holds
                // the message.
                return Conceptos;
            }
        }

        

        /// <summary>
        /// Builds the document-level transferred taxes from values the caller passes in, normally
        /// the PorcIEPS, SubTotal and ExisteIvaCero fields left by LeeConceptos. Entries come in a
        /// fixed order: IEPS slots 01 to 05, then IVA 16%, then IVA 0%. Each one is included only
        /// when its subtotal is positive or, for IVA 0%, when the flag is set. Each amount added is
        /// also summed into TotalImpuestoTrasladado.
        /// </summary>
        public List<ComprobanteImpuestosTraslado> LeeImpuestos(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, Decimal PorcIEPS01, Decimal PorcIEPS02, Decimal PorcIEPS03, Decimal PorcIEPS04, Decimal PorcIEPS05, Decimal SubTotalIva16, Decimal SubTotalIEPS01, Decimal SubTotalIEPS02, Decimal SubTotalIEPS03, Decimal SubTotalIEPS04, Decimal SubTotalIEPS05, bool ExisteIvaCero, SqlConnection Coneccion)
        {

            ComprobanteImpuestosTraslado Impuesto = new ComprobanteImpuestosTraslado();
            List<ComprobanteImpuestosTraslado> Impuestos = new List<ComprobanteImpuestosTraslado>();

            try
            {
                this.ErrorI = "";

                //IEPS
                if (SubTotalIEPS01 > 0)
                {
                    // A fresh object is made for each entry because the list keeps references.
                    // Reusing one object would make every entry show the last values set.
                    Impuesto = new ComprobanteImpuestosTraslado();
                    Impuesto.Importe = SubTotalIEPS01;
                    Impuesto.Impuesto = "003";
                    // The rate is written as a fraction with a dot and padded to eight characters,
                    // so 8 becomes "0.080000". The Replace covers cultures such as es-ES that use
                    // a decimal comma.
                    Impuesto.TasaOCuota = (PorcIEPS01 / 100).ToString().Replace(",", ".").PadRight(8, '0');
                    Impuesto.TipoFactor = "Tasa";
                    // The zero-rate IVA entry below adds nothing to this total, so the total
                    // covers only the IEPS and 16% IVA amounts.
                    this.TotalImpuestoTrasladado += Impuesto.Importe;

                    Impuestos.Add(Impuesto);
                }

                if (SubTotalIEPS02 > 0)
                {
                    Impuesto = new ComprobanteImpuestosTraslado();
                    Impuesto.Importe = SubTotalIEPS02;
                    Impuesto.Impuesto = "003";
                    Impuesto.TasaOCuota = (PorcIEPS02 / 100).ToString().Replace(",", ".").PadRight(8, '0');
                    Impuesto.TipoFactor = "Tasa";
                    this.TotalImpuestoTrasladado += Impuesto.Importe;

                    Impuestos.Add(Impuesto);
                }
                
                if (SubTotalIEPS03 > 0)
                {
                    Impuesto = new ComprobanteImpuestosTraslado();
                    Impuesto.Importe = SubTotalIEPS03;
                    Impuesto.Impuesto = "003";
                    Impuesto.TasaOCuota = (PorcIEPS03 / 100).ToString().Replace(",", ".").PadRight(8, '0');
                    Impuesto.TipoFactor = "Tasa";
                    this.TotalImpuestoTrasladado += Impuesto.Importe;

                    Impuestos.Add(Impuesto);
                }

                if (SubTotalIEPS04 > 0)
                {
                    Impuesto = new ComprobanteImpuestosTraslado();
                    Impuesto.Importe = SubTotalIEPS04;
                    Impuesto.Impuesto = "003";
                    Impuesto.TasaOCuota = (PorcIEPS04 / 100).ToString().Replace(",", ".").PadRight(8, '0');
                    Impuesto.TipoFactor = "Tasa";
                    this.TotalImpuestoTrasladado += Impuesto.Importe;

                    Impuestos.Add(Impuesto);
                }

                if (SubTotalIEPS05 > 0)
                {
                    Impuesto = new ComprobanteImpuestosTraslado();
                    Impuesto.Importe = SubTotalIEPS05;
                    Impuesto.Impuesto = "003";
                    Impuesto.TasaOCuota = (PorcIEPS05 / 100).ToString().Replace(",", ".").PadRight(8, '0');
                    Impuesto.TipoFactor = "Tasa";
                    this.TotalImpuestoTrasladado += Impuesto.Importe;

                    Impuestos.Add(Impuesto);
                }
                
                //IVA16
                if (SubTotalIva16 > 0)
                {
                    Impuesto = new ComprobanteImpuestosTraslado();
                    Impuesto.Importe = SubTotalIva16;
                    Impuesto.Impuesto = "002";
                    // The IVA rate is fixed at 16%, giving "0.160000", because only 16% lines are
                    // summed into SubTotalIva16.
                    Impuesto.TasaOCuota = (16.00m/100m ).ToString().Replace(",", ".").PadRight(8, '0');
                    Impuesto.TipoFactor = "Tasa";
                    this.TotalImpuestoTrasladado += Impuesto.Importe;

                    Impuestos.Add(Impuesto);
                }

                //IVA0
                if (ExisteIvaCero)
                {
                    // The zero-rate entry has an amount of 0 and the fixed rate "0.000000", and is
                    // added once no matter how many lines had no IVA.
                    Impuesto = new ComprobanteImpuestosTraslado();
                    Impuesto.Importe = 0;
                    Impuesto.Impuesto = "002";
                    Impuesto.TasaOCuota = "0.000000";
                    Impuesto.TipoFactor = "Tasa";

                    Impuestos.Add(Impuesto);
                }


                // With no IEPS, no 16% IVA and no zero-IVA line, the list is empty.
                return Impuestos;

            }
            catch (Exception Err)
            {
                this.ErrorI = "Error." + Err.Message;

                // On an exception, the entries added so far are returned and ErrorI holds the
                // message.
                return Impuestos;
            }
        }

        /// <summary>
        /// Maps a unit name to its SAT code through SACUnidad. An unknown name gives "ZZ" and a
        /// failed query gives "".
        /// </summary>
        private String ObtieneClaveUnidad(String Unidad, SqlConnection Coneccion)
        {
            String CodigoSAT = "";

            try
            {
                SqlDataReader reader = null;

                SqlCommand cmdSAT = new SqlCommand(
                    "Select CodigoSAT  " +
                    "From   SACUnidad " +
                    "Where  Nombre = @Unidad ", Coneccion);

                cmdSAT.Parameters.AddWithValue("@Unidad", Unidad ?? "");

                reader = cmdSAT.ExecuteReader();

                if (reader.HasRows)
                {
                    reader.Read();
                    CodigoSAT = reader["CodigoSAT"].ToString();

                    reader.Close();
                }
                else
                {
                    // "ZZ" is the fallback code returned when no row matches the name.
                    CodigoSAT = "ZZ";
                }

                reader.Close();

                return CodigoSAT;


            }
            catch (Exception ex)
            {
                return "";
            }
        }
        
    }
    
    /// <summary>
    /// Holds the settings of one office: expedition place, invoice series and the mail account,
    /// server and security options for sending electronic invoices.
    /// </summary>
    public class SACOficina
    {
        public string MailEmail = "";
        public string MailEmailNombre = "";
        public string CorreoCopiaFactura = "";
        public string OficinaTelefono = "";
        public string OficinaEmail = "";
        public string Serie = "";
        public string CorreoFactElect = "";
        public string NombreFactElect = "";
        public string AsuntoFactElect = "";
        public string CorreoCopiaFactElect = "";
        public string TextoFactElect = "";
        public string PasswordCorreoFactElect = "";
        public string Error = "";
        public string LugarExpedicion = "";
        public string MailServer = "";
        public Int32 MailServerPort;
        public bool MailEnableSsl;
        public bool MailEnableTls12;

        /// <summary>
        /// Loads the SACOficina row whose Clave equals the given key. When no row matches, Error
        /// names the key and the fields keep their earlier values.
        /// </summary>
        public void LeeOficina(String Oficina, SqlConnection Coneccion)
        {
            try
            {
                SqlDataReader reader = null;

                SqlCommand cmdRolCajero = new SqlCommand(
                    "Select *  " +
                    "From   SACOficina " +
                    "Where  Clave = @Oficina", Coneccion);

                cmdRolCajero.Parameters.AddWithValue("@Oficina", Oficina ?? "");

                reader = cmdRolCajero.ExecuteReader();

                if (reader.HasRows)
                {
                    reader.Read();

                    // Only the first row is read. Fields not read here, such as MailEmail and
                    // CorreoCopiaFactura, keep their defaults.
                    this.LugarExpedicion = reader["LugarExpedicion"].ToString();
                    this.OficinaTelefono = reader["Telefono"].ToString();
                    this.OficinaEmail = reader["Email"].ToString();
                    this.Serie = reader["Serie"].ToString();
                    this.CorreoFactElect = reader["CorreoFactElect"].ToString();
                    this.PasswordCorreoFactElect = reader["PasswordCorreoFactElect"].ToString();
                    this.NombreFactElect = reader["NombreFactElect"].ToString();
                    this.AsuntoFactElect = reader["AsuntoFactElect"].ToString();
                    this.CorreoCopiaFactElect = reader["CorreoCopiaFactElect"].ToString();
                    this.TextoFactElect = reader["TextoFactElect"].ToString();
                    this.MailServer = reader["MailServer"].ToString();
                    // A NULL port reads as an empty string, so the cast is skipped and
                    // MailServerPort stays 0 or keeps an earlier value.
                    if (reader["MailServerPort"].ToString() != "")
                    {
                        this.MailServerPort = (Int32)(reader["MailServerPort"]);
                    }
                    // These casts need non-NULL bit columns. A NULL throws, and the catch reports
                    // it through Error, leaving the fields read before it already set.
                    this.MailEnableSsl = (bool)(reader["MailEnableSsl"]);
                    this.MailEnableTls12 = (bool)(reader["MailEnableTls12"]);
                }
                else
                {
                    // The message names the missing office key so the caller can show which lookup
                    // failed.
                    this.Error = "Error.Oficina no encontrada: " + Oficina;
                }

                reader.Close();
            }
            catch (Exception err)
            {
                // The reader is not closed on this path.
                this.Error = "Error." + err.Message;
            }
        }
    }

}
