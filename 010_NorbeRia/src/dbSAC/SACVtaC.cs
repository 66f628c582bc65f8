/*
 * Loads one sale row from SACConsolidaVtaC into public fields for building an invoice, and writes
 * its invoicing state back. A sale is keyed by Sucursal, Caja, CorteD, CorteT and Venta, and every
 * query binds these as string parameters through AgregaParametrosVenta. LeeVtaC fills the amounts,
 * dates and payment data, and turns the currency name into its SAT code over a second connection.
 * ActualizaVtaC marks the sale invoiced, ActualizaVtaCFacturado sets only the flag, and
 * ActualizaVtaCCancelacion undoes the invoicing. No method throws: failures are stored in Error as
 * "Error." plus the exception message.
 */
using System;
using System.Data.SqlClient;
using System.Threading;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// An instance carries state from one call to the next. LeeVtaC overwrites only the fields it
    /// reaches, so a reused object can keep values from an earlier sale.
    /// </summary>
    public class SACVtaC
    {
        public  String CondicionesDePago = "";
        public decimal SubTotal;
        public decimal Descuento;
        public decimal Total;
        public decimal IVA;
        public decimal IEPS;
        public decimal TotalImpuestosTrasladados;
        /// <summary>
        /// This flag and TotalImpuestosTrasladadosSpecified are set by LeeVtaC and are true only
        /// when the matching amount is above zero.
        /// </summary>
        public Boolean DescuentoSpecified;        
        public String Cliente = "";        
        public DateTime Fecha;        
        public DateTime FechaFactura;
        public String MotivoDescuento = "";
        public Boolean TotalImpuestosTrasladadosSpecified;
        public string Moneda = "";
        public string TolandeTro = "";
        public string Vendedor = "";
        public string Comentario = "";
        public string Referencia = "";
        public string MetododePago = "";
        public string NumCtaPago = "";
        public string AuxVta1 = "";
        public string FechaVtaC = "";
        public string SerieCFD = "";
        public string FacturaCFD = "";
        public string FechaCFD = "";
        /// <summary>
        /// Starts at 1 and is overwritten from Paridad only when the currency is not PESOS, so a
        /// reused instance keeps the last rate it read.
        /// </summary>
        public decimal TipoCambio = 1;
        public int NumFac;
        /// <summary>
        /// An empty string means the last call succeeded. On failure every method writes "Error."
        /// plus the exception message here instead of throwing.
        /// </summary>
        public string Error = "";
        public string FormaPago = "";
        /// <summary>
        /// Holds the text of the last UPDATE built by ActualizaVtaCFacturado or
        /// ActualizaVtaCCancelacion.
        /// </summary>
        public string FolioUpdate = "";
        public string FechaStr = "";
        public string FormaPago1 = "";

        /// <summary>
        /// A null argument is bound as an empty string, so the query compares against '' rather
        /// than going without a value.
        /// </summary>
        private static void AgregaParametro(SqlCommand cmd, String Nombre, String Valor)
        {
            cmd.Parameters.AddWithValue(Nombre, Valor ?? "");
        }

        /// <summary>
        /// Binds the five key columns that identify one sale. Every single-sale query in this class
        /// uses these same parameter names.
        /// </summary>
        private static void AgregaParametrosVenta(SqlCommand cmd, String Sucursal, String Caja, String CorteD, String CorteT, String Venta)
        {
            AgregaParametro(cmd, "@Sucursal", Sucursal);
            AgregaParametro(cmd, "@Caja", Caja);
            AgregaParametro(cmd, "@CorteD", CorteD);
            AgregaParametro(cmd, "@CorteT", CorteT);
            AgregaParametro(cmd, "@Venta", Venta);
        }

        /// <summary>
        /// Maps a currency name to its CodigoSAT in SACMoneda and reads only the first row. It
        /// returns an empty string both when no row matches and when the query throws, so the
        /// caller cannot tell the two cases apart.
        /// </summary>
        private String ObtieneClaveMoneda(String Moneda, SqlConnection Coneccion)
        {
            String ClaveMoneda = "";
            try
            {
                SqlDataReader drclave = null;
                SqlCommand cmdclave = new SqlCommand("Select CodigoSAT " +
                                                                 " From SACMoneda " +
                                                                " Where Moneda = @Moneda "
                                                                , Coneccion);
                AgregaParametro(cmdclave, "@Moneda", Moneda);

                drclave = cmdclave.ExecuteReader();

                if (drclave.HasRows)
                {
                    drclave.Read();
                    ClaveMoneda = drclave["CodigoSAT"].ToString();
                    drclave.Close();
                }
                else
                    ClaveMoneda = "";

                drclave.Close();
                return ClaveMoneda;

            }
            catch (Exception)
            {
                return "";
            }
        }

        public void LeeVtaC(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, SqlConnection Coneccion, SqlConnection Coneccion1)
        {
            try
            {
                SqlDataReader dr = null;
                // SubTotal is returned as the stored subtotal plus the included discount (for
                // example 90.00 + 10.00 = 100.00), with the discount then kept separately in
                // Descuento. FechaC joins the date in style 111 (yyyy/mm/dd) and the time in style
                // 108 (hh:mi:ss), then appends '.000'. Rows whose FechaFactura is null are never
                // returned.
                SqlCommand cmd = new SqlCommand("Select SubTotal+DescuentoIncluido As SubTotal, " +
                                                            "  Total, " +
                                                            "  IvaIncluido IvaIncluido, " +
                                                            "  IepsIncluido IepsIncluido, " +
                                                            "  CONVERT(VARCHAR(10),Fecha,111)+' '+CONVERT(CHAR(8), Hora, 108)+'.000' As FechaC, " +
                                                            "  * " +
                                                            "  From SACConsolidaVtaC " +
                                                            "  Where Sucursal = @Sucursal " +
                                                            "   And Caja = @Caja " +
                                                            "   And CorteD = @CorteD " +
                                                            "   And CorteT = @CorteT " +
                                                            "   And Venta = @Venta " +
                                                            "   And FechaFactura Is Not Null", Coneccion);
                AgregaParametrosVenta(cmd, Sucursal, Caja, CorteD, CorteT, Venta);
                dr = cmd.ExecuteReader();


                // When no row matches, Error is set. A sale reverted by ActualizaVtaCCancelacion
                // has a null FechaFactura and ends up here.
                if (dr.HasRows)
                {
                    dr.Read();

                    // A failing cast, such as a DBNull in a decimal column, stops reading at that
                    // field. Fields assigned before it keep their new values, and Error gets the
                    // message.
                    try
                    {

                        CondicionesDePago = dr["CondicionesPago"].ToString();
                        // Amounts are rounded to two places with halves away from zero, so 12.345
                        // becomes 12.35 and -12.345 becomes -12.35.
                        Descuento = Math.Round((decimal)dr["DescuentoIncluido"], 2, MidpointRounding.AwayFromZero);
                        DescuentoSpecified = (decimal)dr["DescuentoIncluido"] > 0;
                        SubTotal = Math.Round((decimal)dr["SubTotal"], 2, MidpointRounding.AwayFromZero);
                        if (DescuentoSpecified) { MotivoDescuento = "Descuento"; };
                        Total = Math.Round((decimal)dr["Total"], 2, MidpointRounding.AwayFromZero);
                        IVA = Math.Round((decimal)dr["IvaIncluido"], 2, MidpointRounding.AwayFromZero);
                        IEPS = Math.Round((decimal)dr["IepsIncluido"], 2, MidpointRounding.AwayFromZero);
                        // Adds the already rounded amounts, for example 16.00 IVA + 0.00 IEPS =
                        // 16.00, which makes TotalImpuestosTrasladadosSpecified true.
                        TotalImpuestosTrasladados = IVA + IEPS;
                        TotalImpuestosTrasladadosSpecified = TotalImpuestosTrasladados > 0;
                        Cliente = dr["Cliente"].ToString();
                        FechaStr = dr["FechaC"].ToString();
                        // Slashes become dashes, so DateTime.Parse, under the current culture,
                        // receives text shaped like yyyy-mm-dd hh:mi:ss.000.
                        FechaStr = FechaStr.Replace("/", "-");
                        Fecha = DateTime.Parse(FechaStr);
                        FechaFactura = (DateTime)dr["FechaFactura"];
                        FechaVtaC = dr["Fecha"].ToString();
                        Moneda = dr["Moneda"].ToString().Trim();
                        TolandeTro = dr["MontoLetra"].ToString();
                        Vendedor = dr["Vendedor"].ToString();
                        FormaPago = dr["FormaDePago"].ToString();
                        // The payment method is fixed to PUE for every sale, whatever the row
                        // holds.
                        MetododePago = "PUE";
                        NumCtaPago = dr["NumCtaPago"].ToString();
                        NumFac = (int)dr["NumFac"];
                        AuxVta1 = dr["AuxVta1"].ToString();
                        // For PESOS the rate keeps its current value, which is 1 on a new
                        // instance.
                        if (Moneda != "PESOS")
                            TipoCambio = (decimal)dr["Paridad"];

                        // The currency name is replaced by its SAT code, and an unknown currency
                        // leaves Moneda empty. The reader on Coneccion is still open at this
                        // point, so the lookup runs on Coneccion1.
                        Moneda = ObtieneClaveMoneda(Moneda, Coneccion1);
                        SerieCFD = dr["SerieCFD"].ToString();
                        FacturaCFD = dr["FacturaCFD"].ToString();
                        FormaPago1 = dr["FormaPago1"].ToString();


                        // Errors in this block are swallowed. If FechaCFD is DBNull, the cast
                        // throws before Fecha is assigned, so Fecha keeps the sale date and
                        // FechaCFD keeps its previous text.
                        try
                        {
                            if (FacturaCFD != "")
                            {
                                // With the Spanish culture, MMMM gives the month name in Spanish;
                                // day 5 of March, for example, formats as 5-marzo- followed by the
                                // year. The culture stays set on the thread after this method
                                // returns.
                                Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("es-ES");
                                // When the sale already has an invoice number, Fecha is replaced
                                // by the invoice date.
                                Fecha = (DateTime)dr["FechaCFD"];
                                FechaCFD = string.Format("{0:d-MMMM-yyyy}", Fecha);
                            }

                        }
                        catch (Exception)
                        { }
                    }
                    catch (Exception ex)
                    {
                        dr.Close();
                        Error = "Error." + ex.Message;
                    }
                }
                else
                    Error = "Error. Venta no encontrada";

                dr.Close();
            }
            catch (Exception ex)
            {
                Error = "Error." + ex.Message;
            }
        }


        /// <summary>
        /// Marks the sale invoiced. FacturaCFD is copied from the row's own NumFac column, and
        /// RFCReceptor is stored. FechaCFD gets today's date at midnight: DATEDIFF counts days from
        /// day 0, and DATEADD adds them back to day 0. HoraCFD gets the current hh:mi:ss. An update
        /// that matches no row is not reported, and Error stays empty.
        /// </summary>
        public void ActualizaVtaC(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, String RFCReceptor, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlCommand cmd = new SqlCommand("Update SACConsolidaVtaC " +
                                                        "  SET Facturado = 1, " +
                                                        "  FacturaCFD = NumFac, " +
                                                        "  RFCReceptor = @RFCReceptor, " +
                                                        "  FechaCFD = DATEADD(dd, 0, DATEDIFF(dd, 0, GetDate())), " +
                                                        "  HoraCFD = Convert(varchar(8),GetDate(),108) " +
                                                        " Where Sucursal = @Sucursal " +
                                                        "  And Caja = @Caja " +
                                                        "  And CorteD = @CorteD " +
                                                        "  And CorteT = @CorteT " +
                                                        "  And Venta = @Venta", Coneccion);
                AgregaParametro(cmd, "@RFCReceptor", RFCReceptor);
                AgregaParametrosVenta(cmd, Sucursal, Caja, CorteD, CorteT, Venta);
                cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                Error = "Error." + ex.Message;
            }

        }


        /// <summary>
        /// Sets only the Facturado flag and leaves the invoice number, RFC and dates untouched.
        /// </summary>
        public void ActualizaVtaCFacturado(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                FolioUpdate = "Update SACConsolidaVtaC " +
                              "  SET Facturado = 1  " +
                              " Where Sucursal = @Sucursal " +
                              "  And Caja = @Caja " +
                              "  And CorteD = @CorteD " +
                              "  And CorteT = @CorteT " +
                              "  And Venta = @Venta";

                SqlCommand cmd = new SqlCommand(FolioUpdate, Coneccion);
                AgregaParametrosVenta(cmd, Sucursal, Caja, CorteD, CorteT, Venta);
                cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                Error = "Error." + ex.Message;
            }

        }

        /// <summary>
        /// Reverts what ActualizaVtaC set, and also zeroes NumFac and clears FechaFactura. It does
        /// this only while the row still carries the given SerieCFD and FacturaCFD; with other
        /// values nothing changes and no error is raised.
        /// </summary>
        public void ActualizaVtaCCancelacion(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, String SerieCFD, string FacturaCFD, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                FolioUpdate = "Update SACConsolidaVtaC " +
                              "  SET Facturado = 0, " +
                              "  FacturaCFD = null, " +
                              "  RFCReceptor = null, " +
                              "  FechaCFD = null, " +
                              "  HoraCFD = null, " +
                              "  NumFac = 0, " +
                              "  FechaFactura = null " +
                              " Where Sucursal = @Sucursal " +
                              "   And Caja = @Caja " +
                              "   And CorteD = @CorteD " +
                              "   And CorteT = @CorteT " +
                              "   And Venta = @Venta " +
                              "   And SerieCFD = @SerieCFD " +
                              "   And FacturaCFD = @FacturaCFD";


                SqlCommand cmd = new SqlCommand(FolioUpdate, Coneccion);
                AgregaParametrosVenta(cmd, Sucursal, Caja, CorteD, CorteT, Venta);
                AgregaParametro(cmd, "@SerieCFD", SerieCFD);
                AgregaParametro(cmd, "@FacturaCFD", FacturaCFD);
                cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                Error = "Error." + ex.Message;
            }

        }

    }
}
