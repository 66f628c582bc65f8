/*
 * Reads the detail lines of one invoice, keyed by office, series and number, and turns them into
 * CFDI concept objects, invoice-level transferred-tax summaries, and raw concept XML for
 * consolidated ticket sales and returns. LeeConceptos walks each line, builds its IEPS and IVA
 * traslados, adds to the public total fields and raises ExisteIvaCero, which LeeImpuestos takes as
 * a parameter for its zero-rate block. The public read methods catch every exception, store it in
 * ErrorC, ErrorI or ErrorCG and return what they built so far. Each caller must pass an already
 * open connection, since no method opens one.
 */
using System;
using System.Data.SqlClient;
using Dramerel.eFact.SDK4.CFDI;
using System.Collections.Generic;
namespace NorbeRia.dbSAC
{
    /// <summary>
    /// One instance carries running totals and error texts between calls, so callers read what each
    /// method leaves in the public fields instead of getting it back as a result.
    /// </summary>
    public class SACFactD
    {
        #region Variables
        /// <summary>
        /// Set by LeeConceptos: empty on success, the fixed "Conceptos vacios" text when the
        /// invoice has no lines, or "Error." plus the exception message.
        /// </summary>
        public string ErrorC = "";
        /// <summary>
        /// Set by LeeImpuestos: cleared on entry and filled with "Error." plus the exception
        /// message if any of its queries fails.
        /// </summary>
        public string ErrorI = "";
        public string ErrorR = "";
        public string Modelo = "";
        /// <summary>
        /// Shared by LeeConceptosAgrupado and LeeConceptosAgrupadoDev; each clears it on entry, so
        /// only the error of the later of the two calls survives.
        /// </summary>
        public string ErrorCG = "";
        /// <summary>
        /// Its QuitaEspaciosBlanco is applied to every concept Descripcion read in LeeConceptos.
        /// </summary>
        private EspaciosBlanco espaciosblanco = new EspaciosBlanco();

        /// <summary>
        /// Sum of the gross concept Importe values (SubTotal + Descuento per line) from
        /// LeeConceptos, rounded to 2 places after the reader closes; no method resets these
        /// totals, so a second call on the same instance adds to the first.
        /// </summary>
        public decimal TotalSubtotal = 0;
        /// <summary>
        /// Sum of the line discounts from LeeConceptos, rounded to 2 places at the end of that
        /// method.
        /// </summary>
        public decimal TotalDescuento = 0;
        /// <summary>
        /// Sum of every per-line IEPS and 16% IVA amount that LeeConceptos adds as a traslado, each
        /// taken at 4 places before summing.
        /// </summary>
        public decimal TotalImporteConceptoTraslado = 0;
        /// <summary>
        /// LeeImpuestos adds the same summary amounts here as to TotalImpuestoTrasladado, but
        /// unlike that field this one is not rounded at the end; each summand already has 2
        /// decimals.
        /// </summary>
        public decimal TotalImporteTraslado = 0;
        public decimal TotalImpuestoTrasladado = 0;
        /// <summary>
        /// Raised by LeeConceptos when TipoIva is 0 and a line has SubTotalIva0 above zero; no
        /// method here sets it back to false.
        /// </summary>
        public bool ExisteIvaCero = false;
        #endregion

        #region "Funciones"
        /// <summary>
        /// Binds the three key values used by every SACFactD query, sending an empty string in
        /// place of null so each parameter always carries a value.
        /// </summary>
        private static void AgregaParametros(SqlCommand DCommand, string Oficina, string Serie, string Factura)
        {
            DCommand.Parameters.Add("@Oficina", System.Data.SqlDbType.VarChar).Value = Oficina ?? "";
            DCommand.Parameters.Add("@Serie", System.Data.SqlDbType.VarChar).Value = Serie ?? "";
            DCommand.Parameters.Add("@Factura", System.Data.SqlDbType.VarChar).Value = Factura ?? "";
        }

        /// <summary>
        /// Maps every SACFactD line of one invoice to a ComprobanteConcepto with its own traslado
        /// list and adds to the class totals as it goes. Only TipoIva 0 adds the zero-rate IVA
        /// traslado. An invoice without lines sets ErrorC and returns an empty list; an exception
        /// returns the concepts read up to that point.
        /// </summary>
        public List<ComprobanteConcepto> LeeConceptos(string Oficina, string Serie, string Factura,int TipoIva, SqlConnection Coneccion, SqlConnection Coneccion1)

        {
            ErrorC = "";
            ComprobanteConcepto information = new ComprobanteConcepto();
            List<ComprobanteConcepto> ListaConceptos = new List<ComprobanteConcepto>();
           
            SqlDataReader DReader = null;
            try
            {
                // The query computes each tax per line in SQL, IVA as SubTotalIva16 × 0.16 and
                // each IEPSnn as its subtotal × PorcIepsnn / 100, and returns them next to all
                // stored columns through the trailing *. For example SubTotalIEPS01 200 at
                // PorcIeps01 8 gives IEPS01 16.
                SqlCommand DCommand = new SqlCommand("Select SubTotalIva16*(0.16) As IVA, SubTotalIEPS01, SubTotalIEPS01*(PorcIeps01/100) As IEPS01, SubTotalIEPS02, " +
                                                     "SubTotalIEPS02*(PorcIeps02/100) As IEPS02, SubTotalIEPS03, SubTotalIEPS03*(PorcIeps03/100) As IEPS03, " +
                                                     "SubTotalIEPS04, SubTotalIEPS04*(PorcIeps04/100) As IEPS04, SubTotalIEPS05, SubTotalIEPS05*(PorcIeps05/100) As IEPS05, * " +
                                                     "From SACFactD Where Oficina = @Oficina  And Serie = @Serie" + 
                                                     "  And Factura = @Factura",
                                                      Coneccion);
                AgregaParametros(DCommand, Oficina, Serie, Factura);
                DReader = DCommand.ExecuteReader();
                if (DReader.HasRows)
                {
                    while (DReader.Read())
                    {
                        // A new object per row; reusing the one created before the loop would make
                        // every list entry refer to the same concept.
                        information = new ComprobanteConcepto();
                        // Quantity keeps 4 decimals and is also the divisor for ValorUnitario, so
                        // a line with Cantidad 0 throws on the division and ends the whole read in
                        // the catch block.
                        information.Cantidad = Math.Round((decimal)DReader["Cantidad"],4, MidpointRounding.AwayFromZero);
                        information.NoIdentificacion = DReader["Producto"].ToString();
                        information.Descripcion = espaciosblanco.QuitaEspaciosBlanco(DReader["Nombre"].ToString());
                        // The amount is the gross line amount before discount (SubTotal +
                        // Descuento), and the unit value that amount over the quantity; the
                        // discount goes in its own field. For example, Cantidad 2, SubTotal 90 and
                        // Descuento 10 give ValorUnitario 50.00, Importe 100.0000 and Descuento
                        // 10.0000.
                        information.ValorUnitario = Math.Round(((decimal)DReader["SubTotal"] + (decimal)DReader["Descuento"]) / information.Cantidad, 2, MidpointRounding.AwayFromZero);
                        information.Importe = Math.Round((decimal)DReader["SubTotal"] + (decimal)DReader["Descuento"],4, MidpointRounding.AwayFromZero);
                        // DescuentoSpecified stays false for a zero or negative discount, so only
                        // positive discounts are flagged.
                        information.Descuento = Math.Round((decimal)DReader["Descuento"], 4, MidpointRounding.AwayFromZero);
                        if (information.Descuento > 0)
                        { 
                            information.DescuentoSpecified = true;
                        }
                        // The unit key is the same fixed value for every line, while the product
                        // key falls back to "01010101" when the CodigoSAT column is empty.
                        information.ClaveUnidad = "ACT";
                        information.ClaveProdServ = DReader["CodigoSAT"].ToString();
                        if (information.ClaveProdServ == "") 
                        { 
                            information.ClaveProdServ = "01010101";
                        }
                        // The totals take the 4-decimal line values and are rounded to 2 places
                        // only after the loop, so per-line rounding does not build up: three lines
                        // of 0.3333 sum to 0.9999 and round to 1.00, where rounding each first
                        // would give 0.99.
                        TotalSubtotal = TotalSubtotal + information.Importe;
                        TotalDescuento = TotalDescuento + information.Descuento;
                        // A line gets an Impuestos object and ObjetoImp "02" when any tax amount
                        // or the zero-rate subtotal is positive, and "01" otherwise. The blocks
                        // below add to information.Impuestos.Traslados with no null check, so each
                        // of their conditions must stay implied by this test.
                        if (Math.Round((decimal)DReader["IVA"], 2) > 0 ||
                            (decimal)DReader["IEPS01"] > 0 ||
                            (decimal)DReader["IEPS02"] > 0 ||
                            (decimal)DReader["IEPS03"] > 0 ||
                            (decimal)DReader["IEPS04"] > 0 ||
                            (decimal)DReader["IEPS05"] > 0 ||
                            (decimal)DReader["SubTotalIva0"] > 0
                        ) 
                        {
                            information.Impuestos= new ComprobanteConceptoImpuestos();
                            information.Impuestos.Traslados= new List<ComprobanteConceptoImpuestosTraslado>();
                            information.ObjetoImp = "02";
                        }
                        else 
                        { 
                            information.ObjetoImp = "01";
                        }
                        // Each IEPS slot becomes one traslado with tax code 003: Base is the slot
                        // subtotal at 4 places, Importe the computed IEPS at 2 places, and
                        // TasaOCuota the percentage over 100 with a dot separator, padded with
                        // zeros to 8 characters, so PorcIeps01 8 gives "0.080000". Slot 01 tests
                        // the raw amount, whereas slots 02 to 05 test it after rounding to 2
                        // places, so there an amount below 0.005 adds no traslado.
                        if ((decimal)DReader["IEPS01"] > 0)
                        {
                            TotalImporteConceptoTraslado = TotalImporteConceptoTraslado + Math.Round((decimal)DReader["IEPS01"],4, MidpointRounding.AwayFromZero);
                           
                            information.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado { 
                                Base = Math.Round((decimal)DReader["SubTotalIEPS01"], 4, MidpointRounding.AwayFromZero),
                                Impuesto = "003",
                                TipoFactor = "Tasa",
                                TasaOCuota = (Math.Round((decimal)DReader["PorcIeps01"], 2, MidpointRounding.AwayFromZero) / 100m).ToString().Replace(",", ".").PadRight(8,'0'),
                                Importe = Math.Round((decimal)DReader["IEPS01"],2, MidpointRounding.AwayFromZero),
                                ImporteSpecified=true
                                
                            });

                        }
                        // Same mapping for slot 02, except that its rate is rounded with the
                        // default to-even mode rather than away from zero.
                        if (Math.Round((decimal)DReader["IEPS02"], 2) > 0)
                        {
                            TotalImporteConceptoTraslado = TotalImporteConceptoTraslado + Math.Round((decimal)DReader["IEPS02"],4, MidpointRounding.AwayFromZero);
                            information.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado
                            {
                                Base = Math.Round((decimal)DReader["SubTotalIEPS02"], 4, MidpointRounding.AwayFromZero),
                                Impuesto = "003",
                                TipoFactor = "Tasa",
                                TasaOCuota = (Math.Round((decimal)DReader["PorcIeps02"], 2) / 100m).ToString().Replace(",", ".").PadRight(8, '0'),
                                Importe = Math.Round((decimal)DReader["IEPS02"],2, MidpointRounding.AwayFromZero),
                                ImporteSpecified = true
                            });
                        }
                        // Slot 03; here the running total rounds the amount to 4 places with the
                        // default to-even mode.
                        if (Math.Round((decimal)DReader["IEPS03"], 2) > 0)
                        {
                            TotalImporteConceptoTraslado = TotalImporteConceptoTraslado + Math.Round((decimal)DReader["IEPS03"], 4);
                            information.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado
                            {
                                Base = Math.Round((decimal)DReader["SubTotalIEPS03"], 4, MidpointRounding.AwayFromZero),
                                Impuesto = "003",
                                TipoFactor = "Tasa",
                                TasaOCuota = (Math.Round((decimal)DReader["PorcIeps03"], 2, MidpointRounding.AwayFromZero) / 100m).ToString().Replace(",", ".").PadRight(8, '0'),
                                Importe = Math.Round((decimal)DReader["IEPS03"], 2, MidpointRounding.AwayFromZero),
                                ImporteSpecified = true
                            });
                        }
                        // Slot 04 follows the slot 01 mapping exactly.
                        if (Math.Round((decimal)DReader["IEPS04"], 2) > 0)
                        {
                            TotalImporteConceptoTraslado = TotalImporteConceptoTraslado + Math.Round((decimal)DReader["IEPS04"], 4, MidpointRounding.AwayFromZero);
                            information.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado
                            {
                                Base = Math.Round((decimal)DReader["SubTotalIEPS04"],4, MidpointRounding.AwayFromZero),
                                Impuesto = "003",
                                TipoFactor = "Tasa",
                                TasaOCuota = (Math.Round((decimal)DReader["PorcIeps04"],2, MidpointRounding.AwayFromZero) / 100m).ToString().Replace(",", ".").PadRight(8, '0'),
                                Importe = Math.Round((decimal)DReader["IEPS04"],2, MidpointRounding.AwayFromZero),
                                ImporteSpecified = true
                            });
                        }
                        // Slot 05 is the last IEPS slot, so IEPS traslados come before the IVA
                        // ones in each concept's list.
                        if (Math.Round((decimal)DReader["IEPS05"], 2) > 0)
                        {
                            TotalImporteConceptoTraslado = TotalImporteConceptoTraslado + Math.Round((decimal)DReader["IEPS05"], 4, MidpointRounding.AwayFromZero);
                            information.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado
                            {
                                Base = Math.Round((decimal)DReader["SubTotalIEPS05"], 4, MidpointRounding.AwayFromZero),
                                Impuesto = "003",
                                TipoFactor = "Tasa",
                                TasaOCuota = (Math.Round((decimal)DReader["PorcIeps05"], 2, MidpointRounding.AwayFromZero) / 100m).ToString().Replace(",", ".").PadRight(8, '0'),
                                Importe = Math.Round((decimal)DReader["IEPS05"], 2, MidpointRounding.AwayFromZero),
                                ImporteSpecified = true
                            });
                        }
                        // The 16% IVA traslado uses tax code 002 and the fixed rate "0.160000"
                        // (0.16 padded to 8 characters), with SubTotalIva16 as Base; for
                        // SubTotalIva16 100 the query gives IVA 16 and the traslado Importe is
                        // 16.00.
                        if (Math.Round((decimal)DReader["IVA"], 2) > 0)
                        {
                            TotalImporteConceptoTraslado = TotalImporteConceptoTraslado + Math.Round((decimal)DReader["IVA"], 4, MidpointRounding.AwayFromZero);
                            information.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado
                            {
                                Base = Math.Round((decimal)DReader["SubTotalIva16"], 4, MidpointRounding.AwayFromZero),
                                Impuesto = "002",
                                TipoFactor = "Tasa",
                                TasaOCuota = (0.16m).ToString().Replace(",", ".").PadRight(8, '0'),
                                Importe = Math.Round((decimal)DReader["IVA"], 2, MidpointRounding.AwayFromZero),
                                ImporteSpecified = true
                            });
                        }
                        // The zero-rate IVA traslado is added only when the caller passes TipoIva
                        // 0; it carries Importe 0 and rate "0.000000", is not added to any total,
                        // and raises ExisteIvaCero for the matching summary in LeeImpuestos.
                        if (TipoIva == 0)
                        {
                            if ((decimal)DReader["SubTotalIva0"] > 0)
                            {
                                ExisteIvaCero = true;
                                information.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado
                                {
                                    Base = Math.Round((decimal)DReader["SubTotalIva0"], 4),
                                    Impuesto = "002",
                                    TipoFactor = "Tasa",
                                    TasaOCuota = "0.000000",
                                    Importe = 0M,
                                    ImporteSpecified = true
                                });
                            }
                        }


                        // Each row adds exactly one concept, whether or not it carries taxes.
                        ListaConceptos.Add(information);
                    }
                }
                else
                {
                    // No lines: the list stays empty and the message in ErrorC takes the place of
                    // an exception.
                    ErrorC = "Error.Datos de la Factura SACFactDR-Conceptos vacios";
                }
                // The reader is closed before returning because the caller's connection is reused
                // by later queries, and a SqlConnection allows one open reader at a time unless
                // MARS is enabled.
                DReader.Close();
                TotalSubtotal = Math.Round(TotalSubtotal, 2, MidpointRounding.AwayFromZero);
                TotalDescuento = Math.Round(TotalDescuento, 2, MidpointRounding.AwayFromZero);
                // This total is rounded with the default to-even mode: 12.345 becomes 12.34 here,
                // where the two lines above would give 12.35.
                TotalImporteConceptoTraslado = Math.Round(TotalImporteConceptoTraslado, 2);
                return ListaConceptos;
            }
            catch (Exception ex)
            {
                // Any failure lands here, including the cast of a NULL column to decimal; the
                // concepts added before the failing row are still returned, so callers must check
                // ErrorC rather than the list.
                ErrorC = "Error." + ex.Message;
                if (DReader != null) DReader.Close();
                return ListaConceptos;
            }
        }


        /// <summary>
        /// Builds the invoice-level transferred-tax summary from one grouped query per IEPS slot,
        /// one for 16% IVA and, when ExisteIvaCero is true, one for zero-rate IVA, run in turn on
        /// the same connection with each reader closed before the next command. This parameter, not
        /// the class field of the same name, decides whether the zero-rate block runs.
        /// </summary>
        public List<ComprobanteImpuestosTraslado> LeeImpuestos(string Oficina, string Serie, string Factura, bool ExisteIvaCero, SqlConnection Coneccion)
        {
            ErrorI = "";
            decimal Importe;
            ComprobanteImpuestosTraslado information = new ComprobanteImpuestosTraslado();
            List<ComprobanteImpuestosTraslado> ListaImpuestos = new List<ComprobanteImpuestosTraslado>();

            SqlDataReader DReader = null;
            try
            {
                // Grouping by rate gives one summary entry per distinct PorcIeps01. Importe is the
                // sum of the unrounded subtotal × rate, rounded once to 2 places below, so two
                // lines of 10.03 at 8% give 1.6048, written as 1.60.
                SqlCommand DCommand = new SqlCommand("Select PorcIeps01,SUM(SubTotalIEPS01) As SubTotalIEPS01,SUM(SubTotalIEPS01*(PorcIeps01/100)) As Importe From SACFactD Where Oficina = @Oficina  And Serie = @Serie  And Factura = @Factura  And PorcIeps01 > 0 Group by PorcIeps01",
                                                     Coneccion);
                AgregaParametros(DCommand, Oficina, Serie, Factura);
                DReader = DCommand.ExecuteReader();
                if (DReader.HasRows)
                { 
                    while (DReader.Read())
                    {
                        information = new ComprobanteImpuestosTraslado();
                        // Base is rounded to 2 places here, while the concept traslados keep 4.
                        information.Importe = Math.Round((decimal)DReader["Importe"],2, MidpointRounding.AwayFromZero);
                        information.ImporteSpecified = true;
                        information.Impuesto = "003";
                        information.TasaOCuota = (Math.Round((decimal)DReader["PorcIeps01"],2, MidpointRounding.AwayFromZero) / 100m).ToString().Replace(",", ".").PadRight(8,'0');
                        information.TasaOCuotaSpecified = true;
                        information.TipoFactor = "Tasa";
                        information.Base = Math.Round((decimal)DReader["SubTotalIEPS01"], 2, MidpointRounding.AwayFromZero);
                        // Both totals get every Importe, but only entries above zero reach the
                        // list, so a rate whose sum rounds to 0.00 changes nothing.
                        TotalImporteTraslado = TotalImporteTraslado + information.Importe;
                        TotalImpuestoTrasladado = TotalImpuestoTrasladado + information.Importe;
                        if (information.Importe > 0) 
                        { 
                            ListaImpuestos.Add(information);
                        }
                    }
                }
                // Setting DReader to null after Close means the catch block only closes a reader
                // opened by a query that was still running when it failed.
                DReader.Close();
                DReader = null;

                // Slots 02 to 05 repeat the slot 01 query and mapping with their own column names.
                DCommand = new SqlCommand("Select PorcIeps02,SUM(SubTotalIEPS02) As SubTotalIEPS02,SUM(SubTotalIEPS02*(PorcIeps02/100)) As Importe From SACFactD Where Oficina = @Oficina  And Serie = @Serie  And Factura = @Factura  And PorcIeps02 > 0 Group by PorcIeps02",
                                                      Coneccion);
                AgregaParametros(DCommand, Oficina, Serie, Factura);
                DReader = DCommand.ExecuteReader();
                if (DReader.HasRows)
                {
                    while (DReader.Read())
                    {
                        information = new ComprobanteImpuestosTraslado();
                        information.Importe = Math.Round((decimal)DReader["Importe"],2, MidpointRounding.AwayFromZero);
                        information.ImporteSpecified = true;
                        information.Impuesto = "003";
                        information.TasaOCuota = (Math.Round((decimal)DReader["PorcIeps02"],2, MidpointRounding.AwayFromZero) / 100m).ToString().Replace(",", ".").PadRight(8,'0');
                        information.TasaOCuotaSpecified = true;
                        information.TipoFactor = "Tasa";
                        information.Base = Math.Round((decimal)DReader["SubTotalIEPS02"], 2, MidpointRounding.AwayFromZero);
                        TotalImporteTraslado = TotalImporteTraslado + information.Importe;
                        TotalImpuestoTrasladado = TotalImpuestoTrasladado + information.Importe;
                        if (information.Importe > 0)
                        { 
                            ListaImpuestos.Add(information);
                        }
                    }
                }
                DReader.Close();
                DReader = null;

                DCommand = new SqlCommand("Select PorcIeps03,SUM(SubTotalIEPS03) As SubTotalIEPS03,SUM(SubTotalIEPS03*(PorcIeps03/100)) As Importe From SACFactD Where Oficina = @Oficina  And Serie = @Serie  And Factura = @Factura  And PorcIeps03 > 0 Group by PorcIeps03",
                                                      Coneccion);
                AgregaParametros(DCommand, Oficina, Serie, Factura);
                DReader = DCommand.ExecuteReader();
                if (DReader.HasRows)
                {
                    while (DReader.Read())
                    {
                        information = new ComprobanteImpuestosTraslado();
                        information.Importe = Math.Round((decimal)DReader["Importe"], 2, MidpointRounding.AwayFromZero);
                        information.ImporteSpecified = true;
                        information.Impuesto = "003";
                        information.TasaOCuota = (Math.Round((decimal)DReader["PorcIeps03"],2, MidpointRounding.AwayFromZero) / 100m).ToString().Replace(",", ".").PadRight(8,'0');
                        information.TasaOCuotaSpecified = true;
                        information.TipoFactor = "Tasa";
                        information.Base = Math.Round((decimal)DReader["SubTotalIEPS03"], 2, MidpointRounding.AwayFromZero);
                        TotalImporteTraslado = TotalImporteTraslado + information.Importe;
                        TotalImpuestoTrasladado = TotalImpuestoTrasladado + information.Importe;
                        if (information.Importe > 0)
                        { 
                            ListaImpuestos.Add(information);
                        }
                    }
                }
                DReader.Close();
                DReader = null;

                DCommand = new SqlCommand("Select PorcIeps04,SUM(SubTotalIEPS04) As SubTotalIEPS04,SUM(SubTotalIEPS04*(PorcIeps04/100)) As Importe From SACFactD Where Oficina = @Oficina  And Serie = @Serie  And Factura = @Factura  And PorcIeps04 > 0 Group by PorcIeps04",
                                                      Coneccion);
                AgregaParametros(DCommand, Oficina, Serie, Factura);
                DReader = DCommand.ExecuteReader();
                if (DReader.HasRows)
                {
                    while (DReader.Read())
                    {
                        information = new ComprobanteImpuestosTraslado();
                        information.Importe = Math.Round((decimal)DReader["Importe"],2, MidpointRounding.AwayFromZero);
                        information.ImporteSpecified = true;
                        information.Impuesto = "003";
                        information.TasaOCuota = (Math.Round((decimal)DReader["PorcIeps04"],2, MidpointRounding.AwayFromZero) / 100m).ToString().Replace(",", ".").PadRight(8, '0');
                        information.TasaOCuotaSpecified = true;
                        information.TipoFactor = "Tasa";
                        information.Base = Math.Round((decimal)DReader["SubTotalIEPS04"], 2, MidpointRounding.AwayFromZero);
                        TotalImporteTraslado = TotalImporteTraslado + information.Importe;
                        TotalImpuestoTrasladado = TotalImpuestoTrasladado + information.Importe;
                        if (information.Importe > 0)
                        { 
                            ListaImpuestos.Add(information);
                        }
                    }
                }
                DReader.Close();
                DReader = null;

                DCommand = new SqlCommand("Select PorcIeps05,SUM(SubTotalIEPS05) As SubTotalIEPS05,SUM(SubTotalIEPS05*(PorcIeps05/100)) As Importe From SACFactD Where Oficina = @Oficina  And Serie = @Serie  And Factura = @Factura  And PorcIeps05 > 0 Group by PorcIeps05",
                                                      Coneccion);
                AgregaParametros(DCommand, Oficina, Serie, Factura);
                DReader = DCommand.ExecuteReader();
                if (DReader.HasRows)
                {
                    while (DReader.Read())
                    {
                        information = new ComprobanteImpuestosTraslado();
                        information.Importe = Math.Round((decimal)DReader["Importe"], 2, MidpointRounding.AwayFromZero);
                        information.ImporteSpecified = true;
                        information.Impuesto = "003";
                        information.TasaOCuota = (Math.Round((decimal)DReader["PorcIeps05"], 2, MidpointRounding.AwayFromZero) / 100m).ToString().Replace(",", ".").PadRight(8,'0');
                        information.TasaOCuotaSpecified = true;
                        information.TipoFactor = "Tasa";
                        information.Base = Math.Round((decimal)DReader["SubTotalIEPS05"], 2, MidpointRounding.AwayFromZero);
                        TotalImporteTraslado = TotalImporteTraslado + information.Importe;
                        TotalImpuestoTrasladado = TotalImpuestoTrasladado + information.Importe;
                        if (information.Importe > 0)
                        { 
                            ListaImpuestos.Add(information);
                        }
                    }
                }
                DReader.Close();
                DReader = null;

                // Unlike the IEPS queries, this one rounds each line's IVA to 2 places before
                // summing, which matches the per-line IVA written by LeeConceptos: two lines of
                // 10.03 give 1.60 + 1.60 = 3.20, where rounding the sum would give 3.21. With no
                // GROUP BY the aggregate returns a single row, and IsNull makes Importe 0 when no
                // line has SubTotalIva16.
                DCommand = new SqlCommand("Select IsNull(SUM(Round(SubTotalIva16 * 0.16,2)),0) As Importe,SUM(SubTotalIva16) As SubTotalIva16 From SACFactD Where Oficina = @Oficina  And Serie = @Serie  And Factura = @Factura  And SubTotalIva16 > 0 ",
                                                      Coneccion);
                AgregaParametros(DCommand, Oficina, Serie, Factura);
                DReader = DCommand.ExecuteReader();
                if (DReader.HasRows)
                {
                    while (DReader.Read())
                    {
                        Importe = Math.Round((decimal)DReader["Importe"], 2, MidpointRounding.AwayFromZero);
                        // The Importe > 0 test drops the entry for invoices without 16% lines, and
                        // with it the read of SubTotalIva16, whose SUM is NULL in that case.
                        if (Importe > 0)
                        {
                            information = new ComprobanteImpuestosTraslado();
                            information.Importe = Importe;
                            information.ImporteSpecified = true;
                            information.Impuesto = "002";
                            information.TasaOCuota = (0.16m).ToString().Replace(",", ".").PadRight(8,'0');
                            information.TasaOCuotaSpecified = true;
                            information.TipoFactor = "Tasa";
                            information.Base = Math.Round((decimal)DReader["SubTotalIva16"],2, MidpointRounding.AwayFromZero);
                            TotalImporteTraslado = TotalImporteTraslado + information.Importe;
                            TotalImpuestoTrasladado = TotalImpuestoTrasladado + information.Importe;
                            ListaImpuestos.Add(information);
                        }
                    }
                }
                DReader.Close();


                // The ungrouped SUM yields a single row, so only one Read is made; the entry has
                // Importe 0, rate "0.000000" and the summed SubTotalIva0 as Base, and it is not
                // added to either total.
                if (ExisteIvaCero)
                {
                    
                    DReader = null;
                    DCommand = new SqlCommand("Select SUM(SubTotalIva0) As SubTotalIva0 From SACFactD Where Oficina = @Oficina  And Serie = @Serie  And Factura = @Factura  And SubTotalIva0 > 0 ",
                                                          Coneccion);
                    AgregaParametros(DCommand, Oficina, Serie, Factura);
                    DReader = DCommand.ExecuteReader();
                    if (DReader.HasRows)
                    {
                        DReader.Read();
                        information = new ComprobanteImpuestosTraslado();
                        information.Importe = 0;
                        information.ImporteSpecified = true;
                        information.Impuesto = "002";
                        information.TasaOCuota = "0.000000";
                        information.TasaOCuotaSpecified = true;
                        information.TipoFactor = "Tasa";
                        information.Base = Math.Round((decimal)DReader["SubTotalIva0"], 2, MidpointRounding.AwayFromZero);
                        ListaImpuestos.Add(information);
                    }
                    DReader.Close();
                }


                // Only this total is rounded at the end; TotalImporteTraslado keeps the same sum
                // without the final rounding.
                TotalImpuestoTrasladado = Math.Round(TotalImpuestoTrasladado, 2, MidpointRounding.AwayFromZero);
                return ListaImpuestos;
            }
            catch (Exception ex)
            {
                // As in LeeConceptos, the entries built before the failure are returned, and
                // ErrorI is the only sign that the list is incomplete.
                ErrorI = "Error." + ex.Message;
                if (DReader != null) DReader.Close();
                return ListaImpuestos;
            }
        }


        /// <summary>
        /// Builds cfdi:Concepto elements as raw XML text, one per branch and date, from
        /// consolidated ticket sales whose SerieCFD and FacturaCFD point to this invoice. Each
        /// element has Cantidad 1.0000, so ValorUnitario and Importe both carry the group subtotal
        /// (SubTotal + DescuentoIncluido), followed by Iva and Ieps attributes with the group's
        /// included taxes.
        /// </summary>
        public string LeeConceptosAgrupado(string Oficina, string Serie, string Factura, string Sucursal,bool ParamTicket, SqlConnection Coneccion)
        {
            string xml="";
            ErrorCG = "";
            // The month abbreviation in the description comes from the current culture.
            string formatofecha = "dd-MMM-yyyy";
            try
            {
                // The lookup key is office plus series when ParamTicket is true and the series
                // alone otherwise: Oficina "01" and Serie "A" give "01A" or "A".
                if (ParamTicket == false) { Oficina = ""; }
                SqlDataReader DReader = null;
                SqlCommand DCommand = new SqlCommand("Select  Sucursal,Count(*) NumTickets, Fecha, Round(Sum(SubTotal+DescuentoIncluido),2) As SubTotal, Round(Sum(IvaIncluido),2) As Iva, Round(Sum(IepsIncluido),2) As Ieps From SACConsolidaVtaC " +
                                                     "Where SerieCFD = @SerieCFD" +
                                                     "    And FacturaCFD = @FacturaCFD" +
                                                     " Group By Sucursal, Fecha Order By Fecha "
                                                      ,Coneccion);
                // These parameters are bound here rather than through AgregaParametros because
                // this table is keyed by SerieCFD and FacturaCFD.
                DCommand.Parameters.Add("@SerieCFD", System.Data.SqlDbType.VarChar).Value = Oficina + Serie;
                DCommand.Parameters.Add("@FacturaCFD", System.Data.SqlDbType.VarChar).Value = Factura ?? "";
                DReader = DCommand.ExecuteReader();
                if (DReader.HasRows)
                {
                    while (DReader.Read())
                    {
                        DateTime fecha = (DateTime)DReader["Fecha"];
                        // Amounts are rounded to 4 places, written with the "G" format with any
                        // comma replaced by a dot, and each element ends with CRLF before the next
                        // is appended.
                        xml = xml + "<cfdi:Concepto Cantidad=\"1.0000\" ClaveUnidad=\"ACT\" NoIdentificacion=\"FACTDIARIA\" Descripcion=\"Suc:" + DReader["Sucursal"].ToString() +
                        " Fecha:" + fecha.ToString(formatofecha) + " Tickets:" + DReader["NumTickets"].ToString() +
                        "\" ValorUnitario=\"" + Math.Round((decimal)DReader["SubTotal"], 4, MidpointRounding.AwayFromZero).ToString("G").Replace(",", ".") + "\" Importe=\"" + Math.Round((decimal)DReader["SubTotal"], 4, MidpointRounding.AwayFromZero).ToString("G").Replace(",", ".") +
                        "\" Iva=\"" + Math.Round((decimal)DReader["Iva"], 4, MidpointRounding.AwayFromZero).ToString("G").Replace(",", ".") +
                        "\" Ieps=\"" + Math.Round((decimal)DReader["Ieps"], 4, MidpointRounding.AwayFromZero).ToString("G").Replace(",", ".") + "\"/>\r\n";
                    }
                }
                else
                {
                    // No sales groups sets ErrorCG, yet the method continues and returns the XML
                    // it has, here an empty string.
                    ErrorCG = "Error.Datos de la Factura SACFactDR-Conceptos vacios";
                }
                DReader.Close();

                DCommand = new SqlCommand("Select  Sucursal,Count(*) NumTickets, Fecha, Round(Sum((SubTotal+DescuentoIncluido)*-1),2) As SubTotal From SACConsolidaDevC " +
                                                     "Where SerieCFD = @SerieCFD" +
                                                     "    And FacturaCFD = @FacturaCFD" +
                                                    "    And 1 = 0 Group By Sucursal, Fecha Order By Fecha "
                                                      , Coneccion);
                DCommand.Parameters.Add("@SerieCFD", System.Data.SqlDbType.VarChar).Value = Oficina + Serie;
                DCommand.Parameters.Add("@FacturaCFD", System.Data.SqlDbType.VarChar).Value = Factura ?? "";
                DReader = DCommand.ExecuteReader();
                if (DReader.HasRows)
                {
                    while (DReader.Read())
                    {
                        DateTime fecha = (DateTime)DReader["Fecha"];
                        xml = xml + "<cfdi:Concepto Cantidad=\"1.0000\" ClaveUnidad=\"ACT\" NoIdentificacion=\"FACTDIARIA\" Descripcion=\"Suc:" + DReader["Sucursal"].ToString() +
                        " Fecha:" + fecha.ToString(formatofecha) + " DEV. Tickets:" + DReader["NumTickets"].ToString() +
                        "\" ValorUnitario=\"" + Math.Round((decimal)DReader["SubTotal"], 4, MidpointRounding.AwayFromZero).ToString("G").Replace(",", ".") + "\" Importe=\"" + Math.Round((decimal)DReader["SubTotal"], 4, MidpointRounding.AwayFromZero).ToString("G").Replace(",", ".") + "\"/>\r\n";
                    }
                }

                DReader.Close();

                return xml;
            }
            catch (Exception ex)
            {
                // On failure ErrorCG gets the message and the XML built so far is returned.
                ErrorCG = "Error." + ex.Message;
                return xml;
            }
        }


        /// <summary>
        /// Same grouping and element layout as LeeConceptosAgrupado, but over SACConsolidaDevC for
        /// returned tickets; the subtotal keeps the sign stored in the table, and no Iva or Ieps
        /// attributes are written.
        /// </summary>
        public string LeeConceptosAgrupadoDev(string Oficina, string Serie, string Factura, string Sucursal, bool ParamTicket, SqlConnection Coneccion)
        {
            string xml = "";
            ErrorCG = "";
            string formatofecha = "dd-MMM-yyyy";
            try
            {
                // Same key rule: SerieCFD is Oficina + Serie only when ParamTicket is true.
                if (ParamTicket == false) { Oficina = ""; }
                SqlDataReader DReader = null;
                SqlCommand DCommand = new SqlCommand("Select  Sucursal,Count(*) NumTickets, Fecha, Round(Sum(SubTotal+DescuentoIncluido),2) As SubTotal From SACConsolidaDevC " +
                                                     "Where SerieCFD = @SerieCFD" +
                                                     "    And FacturaCFD = @FacturaCFD" +
                                                     " Group By Sucursal, Fecha Order By Fecha "
                                                      , Coneccion);
                DCommand.Parameters.Add("@SerieCFD", System.Data.SqlDbType.VarChar).Value = Oficina + Serie;
                DCommand.Parameters.Add("@FacturaCFD", System.Data.SqlDbType.VarChar).Value = Factura ?? "";
                DReader = DCommand.ExecuteReader();
                if (DReader.HasRows)
                {
                    while (DReader.Read())
                    {
                        DateTime fecha = (DateTime)DReader["Fecha"];
                        xml = xml + "<cfdi:Concepto Cantidad=\"1.0000\" ClaveUnidad=\"ACT\" NoIdentificacion=\"FACTDIARIA\" Descripcion=\"Suc:" + DReader["Sucursal"].ToString() +
                        " Fecha:" + fecha.ToString(formatofecha) + " Tickets:" + DReader["NumTickets"].ToString() +
                        "\" ValorUnitario=\"" + Math.Round((decimal)DReader["SubTotal"], 4, MidpointRounding.AwayFromZero).ToString("G").Replace(",", ".") + "\" Importe=\"" + Math.Round((decimal)DReader["SubTotal"], 4, MidpointRounding.AwayFromZero).ToString("G").Replace(",", ".") +  "\"/>\r\n";
                    }
                }
                else
                {
                    // No return groups sets ErrorCG and leaves the returned XML empty.
                    ErrorCG = "Error.Datos de la Factura SACFactDR-Conceptos vacios";
                }
                DReader.Close();
                return xml;
            }
            catch (Exception ex)
            {
                ErrorCG = "Error." + ex.Message;
                return xml;
            }
        }


        /// <summary>
        /// Looks up the CodigoSAT of a unit by its Nombre in SACUnidad, returning the first
        /// matching row's code, "ZZ" when no row matches, or an empty string when the query throws.
        /// </summary>
        private string ObtieneClaveUnidad(string Unidad, SqlConnection Coneccion)
        {
            string clave;
            try
            {


                SqlDataReader DReader = null;
                SqlCommand DCommand = new SqlCommand("Select CodigoSAT  From SACUnidad Where Nombre = @Nombre" + 
                                                     " ",
                                                     Coneccion);
                DCommand.Parameters.Add("@Nombre", System.Data.SqlDbType.VarChar).Value = Unidad ?? "";
                DReader = DCommand.ExecuteReader();
                if (DReader.HasRows)
                {
                    DReader.Read();
                    clave = DReader["CodigoSAT"].ToString();
                    DReader.Close();
                }
                else
                {
                    clave = "ZZ";
                }
                DReader.Close();
                return clave;
            }
            catch (Exception)
            {
                return "";
            }
           
        }



        #endregion

    }
}
