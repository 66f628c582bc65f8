using System;
using System.Data.SqlClient;
using System.Threading;
using System.Globalization;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// Invoice header as read from SACFactC, prepared for building the electronic invoice.
    /// </summary>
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
        public decimal TipoCambio = 1;

        /// <summary>
        /// Maps the currency name to its tax-authority code and returns an empty string when the
        /// currency is not in the table.
        /// </summary>
        private string ObtieneClaveMoneda(string Moneda, SqlConnection Coneccion)
        {
            try
            {
                string ClaveMoneda = "";
                SqlDataReader MyReader2 = null;
                SqlCommand CommandM = new SqlCommand("Select CodigoSAT " +
                    " From SACMoneda " +
                    " Where Moneda = @Moneda ", Coneccion);
                CommandM.Parameters.Add("@Moneda", System.Data.SqlDbType.VarChar).Value = Moneda;
                MyReader2 = CommandM.ExecuteReader();
                if (MyReader2.HasRows)
                {
                    MyReader2.Read();
                    ClaveMoneda = MyReader2["CodigoSAT"].ToString();
                    MyReader2.Close();
                }
                else
                {
                    ClaveMoneda = "";
                }
                MyReader2.Close();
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
                SqlDataReader MyReader2 = null;
                // FechaC joins the date as yyyy/mm/dd with the time from FechaAltaHora, for
                // example "2020/01/31 14:05:09.000".
                SqlCommand CommandM2 = new SqlCommand("Select *,CONVERT(VARCHAR(10),Fecha,111)+' '+CONVERT(CHAR(8), FechaAltaHora, 108)+'.000' As FechaC From SACFactC " +
                    " Where Oficina = @Oficina " +
                    "   And Serie = @Serie " +
                    "   And Factura = @Factura", Coneccion);
                CommandM2.Parameters.Add("@Oficina", System.Data.SqlDbType.VarChar).Value = Oficina;
                CommandM2.Parameters.Add("@Serie", System.Data.SqlDbType.VarChar).Value = Serie;
                CommandM2.Parameters.Add("@Factura", System.Data.SqlDbType.VarChar).Value = Factura;
                MyReader2 = CommandM2.ExecuteReader();
                if (MyReader2.HasRows)
                {
                    MyReader2.Read();
                    CondicionesDePago = MyReader2["Condiciones"].ToString();
                    // Amounts are rounded to two places, away from zero, so 10.005 becomes 10.01.
                    SubTotal = Math.Round((decimal)MyReader2["SubTotal1"], 2, MidpointRounding.AwayFromZero);
                    Descuento = Math.Round((decimal)MyReader2["Descuento"], 2, MidpointRounding.AwayFromZero);
                    // Tests the unrounded discount, so a value of 0.001 counts as specified even
                    // though it rounds to 0.00.
                    DescuentoSpecified = (decimal)MyReader2["Descuento"] > 0;
                    if (DescuentoSpecified)
                    {
                        MotivoDescuento = "Descuento";
                    }
                    Total = Math.Round((decimal)MyReader2["Total"], 2, MidpointRounding.AwayFromZero);
                    IVA = Math.Round((decimal)MyReader2["IVA"], 2, MidpointRounding.AwayFromZero);
                    IEPS = Math.Round((decimal)MyReader2["IEPS"], 2, MidpointRounding.AwayFromZero);
                    TotalImpuestosTrasladados = IVA + IEPS;
                    TotalImpuestosTrasladadosSpecified = TotalImpuestosTrasladados > 0;
                    Cliente = MyReader2["Cliente"].ToString();
                    RFC = MyReader2["RFC"].ToString();
                    FechaVtaC = MyReader2["Fecha"].ToString();
                    try
                    {
                        // This changes the culture for the whole calling thread, not just this
                        // method, and the change is never undone.
                        Thread.CurrentThread.CurrentCulture = new CultureInfo("es-ES");
                        Fecha = (DateTime)MyReader2["Fecha"];
                        // With es-ES the date is written with the Spanish month name, for example
                        // "5-enero-2020".
                        FechaVtaC = String.Format("{0:d-MMMM-yyyy}", Fecha);
                    }
                    catch (Exception)
                    { }
                    Moneda = MyReader2["Moneda"].ToString().Trim();
                    TolandeTro = MyReader2["TolandeTro"].ToString();
                    Vendedor = MyReader2["Vendedor"].ToString();
                    MetododePago = MyReader2["MetodoDePago"].ToString();
                    // TipoCambio stays at 1 for PESOS. The comparison uses the trimmed name,
                    // before it is replaced by the currency code.
                    if (Moneda != "PESOS")
                    {
                        TipoCambio = (decimal)MyReader2["TipoCambio"];
                    }
                    // From here on Moneda holds the currency code, or an empty string if the name
                    // was not found.
                    Moneda = ObtieneClaveMoneda(Moneda, Coneccion1);
                    Sucursal = MyReader2["Sucursal"].ToString();
                    FechaStr = MyReader2["Fecha"].ToString();
                    FormaPago = MyReader2["FormaDePago"].ToString();
                    Tipo = MyReader2["Tipo"].ToString();
                    FechaStr = MyReader2["FechaC"].ToString();
                    // Swapping slashes for dashes lets "2020/01/31 14:05:09.000" parse under the
                    // es-ES culture set above.
                    FechaStr = FechaStr.Replace("/", "-");
                    Fecha = DateTime.Parse(FechaStr);
                    // A null FechaCFDI becomes an empty string and is skipped, leaving FechaCFDI
                    // as it was.
                    if (MyReader2["FechaCFDI"].ToString() != "")
                    {
                        FechaStr = MyReader2["FechaCFDI"].ToString();
                        FechaStr = FechaStr.Replace("/", "-");
                        FechaCFDI = DateTime.Parse(FechaStr);
                    }
                    Periodicidad = MyReader2["Periodicidad"].ToString();
                    Meses = MyReader2["Meses"].ToString();
                    // Any failure here stops the remaining fields, leaving earlier fields set and
                    // later ones unchanged.
                    Anio = (int)MyReader2["Anio"];
                }
                MyReader2.Close();
            }
            catch (Exception Ex)
            {
                Error = "Error." + Ex.Message;
            }
        }

        /// <summary>
        /// Marks the invoice as processed and stores its stamping data. The date is passed as text.
        /// </summary>
        public void ActualizaFactC(string Oficina, string Serie, string Factura,
            string UUID, string FechaCFDI, string NombreCFDI, string RFCEmisor, string ProcesadaCapturo, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlCommand CommandM2 = new SqlCommand("Update SACFactC " +
                        "Set  Procesada = 1,  UUIDCFDI = @UUIDCFDI,  FechaCFDI = @FechaCFDI,  NombreCFDI = @NombreCFDI,  RFCEmisor = @RFCEmisor,  ProcesadaCapturo = @ProcesadaCapturo " +
                        "Where Oficina = @Oficina " +
                        "  And Serie = @Serie " +
                        "  And Factura = @Factura ", Coneccion);
                CommandM2.Parameters.Add("@UUIDCFDI", System.Data.SqlDbType.VarChar).Value = UUID;
                CommandM2.Parameters.Add("@FechaCFDI", System.Data.SqlDbType.VarChar).Value = FechaCFDI;
                CommandM2.Parameters.Add("@NombreCFDI", System.Data.SqlDbType.VarChar).Value = NombreCFDI;
                CommandM2.Parameters.Add("@RFCEmisor", System.Data.SqlDbType.VarChar).Value = RFCEmisor;
                CommandM2.Parameters.Add("@ProcesadaCapturo", System.Data.SqlDbType.VarChar).Value = ProcesadaCapturo;
                CommandM2.Parameters.Add("@Oficina", System.Data.SqlDbType.VarChar).Value = Oficina;
                CommandM2.Parameters.Add("@Serie", System.Data.SqlDbType.VarChar).Value = Serie;
                CommandM2.Parameters.Add("@Factura", System.Data.SqlDbType.VarChar).Value = Factura;
                CommandM2.ExecuteNonQuery();
            }
            catch (Exception Ex)
            {
                Error = "Error." + Ex.Message;
            }
        }

        /// <summary>
        /// Flags the invoice as cancelled with the server's current time.
        /// </summary>
        public void ActualizaFactCCancelacion(string Oficina, string Serie, string Factura, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlCommand CommandM2 = new SqlCommand("Update SACFactC " +
                        "SET  CFDCancelado = 1,  CFDICanceladoFecha = GetDate()" +
                        "Where Oficina = @Oficina " +
                        "  And Serie = @Serie " +
                        "  And Factura = @Factura", Coneccion);
                CommandM2.Parameters.Add("@Oficina", System.Data.SqlDbType.VarChar).Value = Oficina;
                CommandM2.Parameters.Add("@Serie", System.Data.SqlDbType.VarChar).Value = Serie;
                CommandM2.Parameters.Add("@Factura", System.Data.SqlDbType.VarChar).Value = Factura;
                CommandM2.ExecuteNonQuery();
            }
            catch (Exception Ex)
            {
                Error = "Error." + Ex.Message;
            }
        }
    }
}
