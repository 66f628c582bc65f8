/*
 * Loads an invoice header from SACFactC into public fields, then marks the invoice processed with
 * its UUID data or cancelled. LeeFactC rounds the amounts, derives the tax totals and flags,
 * converts the currency name to its SAT code through a second connection, and parses the dates.
 * ActualizaFactC and ActualizaFactCCancelacion write the results back. Failures go to Error
 * instead of being thrown.
 */
using System;
using System.Data.SqlClient;
using System.Threading;
using System.Globalization;

namespace NorbeRia.dbSAC
{
    public class SACFactC
    {
        public string CondicionesDePago = "";
        public decimal SubTotal;
        public decimal Descuento;
        public string Cliente = "";
        public string MotivoDescuento = "";
        public string Moneda = "";
        public string TolandeTro = "";
        public string Vendedor = "";
        public string Comentario = "";
        public decimal Total;
        public decimal IVA;
        public decimal IEPS;
        public decimal TotalImpuestosTrasladados;
        public bool DescuentoSpecified;
        public string Referencia = "";
        public string MetododePago = "";
        public string NumCtaPago = "";
        public string AuxVta1 = "";
        public string FechaVtaC = "";
        public string SerieCFD = "";
        public string FacturaCFD = "";
        public string FechaCFD = "";
        public string Error = "";
        public string RFC = "";
        public DateTime Fecha;
        public DateTime FechaCFDI;
        public string Sucursal = "";
        public string FechaStr = "";
        public string FormaPago = "";
        public bool TotalImpuestosTrasladadosSpecified;
        public string Tipo = "";
        public string Periodicidad = "";
        public string Meses = "";
        public int NumFac;
        public int Anio;
        /// <summary>
        /// Starts at 1, and LeeFactC overwrites it only for currencies other than PESOS.
        /// </summary>
        public decimal TipoCambio = 1;

        /// <summary>
        /// Looks up the SAT currency code for a currency name in SACMoneda. It returns an empty
        /// string when the name is not found or the query fails, and in the failure case it also
        /// sets Error.
        /// </summary>
        private string ObtieneClaveMoneda(string Moneda, SqlConnection Coneccion)
        {
            try
            {
                string ClaveMoneda = "";
                SqlDataReader reader = null;
                SqlCommand CommandM = new SqlCommand("Select CodigoSAT " +
                    " From SACMoneda " +
                    " Where Moneda = @Moneda ", Coneccion);
                CommandM.Parameters.Add("@Moneda", System.Data.SqlDbType.VarChar).Value = Moneda;
                reader = CommandM.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    ClaveMoneda = reader["CodigoSAT"].ToString();
                    reader.Close();
                }
                else
                {
                    ClaveMoneda = "";
                }
                reader.Close();
                return ClaveMoneda;
            }
            catch (Exception Ex)
            {
                Error = "Error.ObtieneClaveMoneda." + Ex.Message;
                return "";
            }
        }

        //Busca la factura por Oficina, Serie y Factura, busca la factura para ser procesada en la tabla SACFactC
        public void LeeFactC(string Oficina, string Serie, string Factura, SqlConnection Coneccion, SqlConnection Coneccion1)
        {
            try
            {
                SqlDataReader reader = null;
                // FechaC joins the date part of Fecha as yyyy/mm/dd (style 111) with the time of
                // FechaAltaHora as hh:mm:ss (style 108) plus ".000", giving one text timestamp
                // that is parsed further down.
                SqlCommand command = new SqlCommand("Select *,CONVERT(VARCHAR(10),Fecha,111)+' '+CONVERT(CHAR(8), FechaAltaHora, 108)+'.000' As FechaC From SACFactC " +
                    " Where Oficina = @Oficina " +
                    "   And Serie = @Serie " +
                    "   And Factura = @Factura", Coneccion);
                command.Parameters.Add("@Oficina", System.Data.SqlDbType.VarChar).Value = Oficina;
                command.Parameters.Add("@Serie", System.Data.SqlDbType.VarChar).Value = Serie;
                command.Parameters.Add("@Factura", System.Data.SqlDbType.VarChar).Value = Factura;
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    CondicionesDePago = reader["Condiciones"].ToString();
                    // Amounts are rounded to two places with midpoints away from zero. So 10.125
                    // becomes 10.13, where the default banker's rounding would give 10.12.
                    SubTotal = Math.Round((decimal)reader["SubTotal1"], 2, MidpointRounding.AwayFromZero);
                    Descuento = Math.Round((decimal)reader["Descuento"], 2, MidpointRounding.AwayFromZero);
                    // The flag tests the unrounded value, so a discount of 0.004 sets it while
                    // Descuento itself rounds to 0.00.
                    DescuentoSpecified = (decimal)reader["Descuento"] > 0;
                    if (DescuentoSpecified)
                    {
                        MotivoDescuento = "Descuento";
                    }
                    Total = Math.Round((decimal)reader["Total"], 2, MidpointRounding.AwayFromZero);
                    IVA = Math.Round((decimal)reader["IVA"], 2, MidpointRounding.AwayFromZero);
                    IEPS = Math.Round((decimal)reader["IEPS"], 2, MidpointRounding.AwayFromZero);
                    // Taxes are summed after rounding. For example, IVA 16.005 and IEPS 2.005
                    // become 16.01 + 2.01 = 18.02.
                    TotalImpuestosTrasladados = IVA + IEPS;
                    TotalImpuestosTrasladadosSpecified = TotalImpuestosTrasladados > 0;
                    Cliente = reader["Cliente"].ToString();
                    RFC = reader["RFC"].ToString();
                    FechaVtaC = reader["Fecha"].ToString();
                    try
                    {
                        // The culture set here stays on the calling thread, so it also applies to
                        // the DateTime.Parse calls below and to later work on this thread.
                        Thread.CurrentThread.CurrentCulture = new CultureInfo("es-ES");
                        Fecha = (DateTime)reader["Fecha"];
                        // Produces the day, the full Spanish month name and the four-digit year,
                        // joined by dashes. If this block fails, FechaVtaC keeps the column's
                        // default text.
                        FechaVtaC = String.Format("{0:d-MMMM-yyyy}", Fecha);
                    }
                    catch (Exception)
                    { }
                    Moneda = reader["Moneda"].ToString().Trim();
                    TolandeTro = reader["TolandeTro"].ToString();
                    Vendedor = reader["Vendedor"].ToString();
                    MetododePago = reader["MetodoDePago"].ToString();
                    // Moneda was trimmed, so "PESOS " still counts as pesos. For pesos, TipoCambio
                    // keeps its current value, which is 1 on a new object.
                    if (Moneda != "PESOS")
                    {
                        TipoCambio = (decimal)reader["TipoCambio"];
                    }
                    // Uses the second connection because the reader is still open on the first
                    // one. An unknown currency name leaves Moneda empty.
                    Moneda = ObtieneClaveMoneda(Moneda, Coneccion1);
                    Sucursal = reader["Sucursal"].ToString();
                    FechaStr = reader["Fecha"].ToString();
                    FormaPago = reader["FormaDePago"].ToString();
                    Tipo = reader["Tipo"].ToString();
                    FechaStr = reader["FechaC"].ToString();
                    // Slashes become dashes, so DateTime.Parse sees year-first text of the form
                    // yyyy-mm-dd hh:mm:ss.000. The parsed value replaces the Fecha read above.
                    FechaStr = FechaStr.Replace("/", "-");
                    Fecha = DateTime.Parse(FechaStr);
                    // A NULL FechaCFDI converts to an empty string, so the field keeps its
                    // previous value instead of being parsed.
                    if (reader["FechaCFDI"].ToString() != "")
                    {
                        FechaStr = reader["FechaCFDI"].ToString();
                        FechaStr = FechaStr.Replace("/", "-");
                        FechaCFDI = DateTime.Parse(FechaStr);
                    }
                    Periodicidad = reader["Periodicidad"].ToString();
                    Meses = reader["Meses"].ToString();
                    // A cast that fails on a NULL or differently typed column jumps to the catch,
                    // leaving the fields read so far filled in.
                    Anio = (int)reader["Anio"];
                }
                reader.Close();
            }
            catch (Exception Ex)
            {
                Error = "Error." + Ex.Message;
            }
        }

        /// <summary>
        /// Marks the invoice identified by office, series and number as processed and stores its
        /// UUID, CFDI date and name, issuer RFC and who processed it. FechaCFDI is sent as varchar,
        /// so any conversion happens on the server. A key with no row is not reported.
        /// </summary>
        public void ActualizaFactC(string Oficina, string Serie, string Factura,
            string UUID, string FechaCFDI, string NombreCFDI, string RFCEmisor, string ProcesadaCapturo, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlCommand command = new SqlCommand("Update SACFactC " +
                        "Set  Procesada = 1,  UUIDCFDI = @UUIDCFDI,  FechaCFDI = @FechaCFDI,  NombreCFDI = @NombreCFDI,  RFCEmisor = @RFCEmisor,  ProcesadaCapturo = @ProcesadaCapturo " +
                        "Where Oficina = @Oficina " +
                        "  And Serie = @Serie " +
                        "  And Factura = @Factura ", Coneccion);
                command.Parameters.Add("@UUIDCFDI", System.Data.SqlDbType.VarChar).Value = UUID;
                command.Parameters.Add("@FechaCFDI", System.Data.SqlDbType.VarChar).Value = FechaCFDI;
                command.Parameters.Add("@NombreCFDI", System.Data.SqlDbType.VarChar).Value = NombreCFDI;
                command.Parameters.Add("@RFCEmisor", System.Data.SqlDbType.VarChar).Value = RFCEmisor;
                command.Parameters.Add("@ProcesadaCapturo", System.Data.SqlDbType.VarChar).Value = ProcesadaCapturo;
                command.Parameters.Add("@Oficina", System.Data.SqlDbType.VarChar).Value = Oficina;
                command.Parameters.Add("@Serie", System.Data.SqlDbType.VarChar).Value = Serie;
                command.Parameters.Add("@Factura", System.Data.SqlDbType.VarChar).Value = Factura;
                command.ExecuteNonQuery();
            }
            catch (Exception Ex)
            {
                Error = "Error." + Ex.Message;
            }
        }

        /// <summary>
        /// Flags the invoice as cancelled and stamps CFDICanceladoFecha with the server's current
        /// date and time. Error is cleared first, and a key that matches no row changes nothing
        /// without reporting it.
        /// </summary>
        public void ActualizaFactCCancelacion(string Oficina, string Serie, string Factura, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlCommand command = new SqlCommand("Update SACFactC " +
                        "SET  CFDCancelado = 1,  CFDICanceladoFecha = GetDate()" +
                        "Where Oficina = @Oficina " +
                        "  And Serie = @Serie " +
                        "  And Factura = @Factura", Coneccion);
                command.Parameters.Add("@Oficina", System.Data.SqlDbType.VarChar).Value = Oficina;
                command.Parameters.Add("@Serie", System.Data.SqlDbType.VarChar).Value = Serie;
                command.Parameters.Add("@Factura", System.Data.SqlDbType.VarChar).Value = Factura;
                command.ExecuteNonQuery();
            }
            catch (Exception Ex)
            {
                Error = "Error." + Ex.Message;
            }
        }
    }
}
