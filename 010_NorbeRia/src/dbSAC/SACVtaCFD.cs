/*
 * Keeps the stamped invoice records of sales in SACConsolidaVtaCFD, keyed by the sale's Sucursal,
 * Caja, CorteD, CorteT and Venta plus SerieCFD and FacturaCFD. InsertaCFDI first asks
 * SiguienteFolioCFD for the sale's next Folio, then inserts the XML, seals, certificates and stamp
 * data. LeeVtaCFD finds the sale's record that is not cancelled, LeeVtaCFDC finds one by series
 * and number whether cancelled or not, and LeeVtaCFDUUID finds one by its fiscal folio. The update
 * methods record a cancellation request, a completed cancellation, or only the SAT status. Each
 * public method clears Error first and, on an exception, stores "Error." plus the message instead
 * of throwing.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// One instance can serve several calls. The read methods overwrite fields only when a row is
    /// found, so earlier values remain otherwise.
    /// </summary>
    public class SACVtaCFD
    {
        public string NombreCFD = "";
        /// <summary>
        /// Set only by LeeVtaCFD and LeeVtaCFDC; LeeVtaCFDUUID leaves it as it was.
        /// </summary>
        public bool ExisteFolio;
        public string UUID = "";
        public DateTime Fecha;
        public string SerieCFD = "";
        public DateTime TimbradoFechaHora;
        public string Error = "";
        public string FacturaCFD = "";
        public string Xml = "";
        /// <summary>
        /// Holds the text of the last UPDATE built by one of the update methods.
        /// </summary>
        public string FolioUpdate = "";

        /// <summary>
        /// A null argument is bound as an empty string, so the query compares against '' rather
        /// than going without a value.
        /// </summary>
        private static void AgregaParametro(SqlCommand cmd, String Nombre, String Valor)
        {
            cmd.Parameters.AddWithValue(Nombre, Valor ?? "");
        }

        /// <summary>
        /// Binds the five key columns of a sale under the names every single-sale query here uses.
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
        /// Reads the sale's record that is not cancelled (CFDCancelado = 0); only the first
        /// returned row is read. ExisteFolio tells whether one was found. When it is false, Xml,
        /// NombreCFD, UUID and SerieCFD keep their previous values.
        /// </summary>
        public void LeeVtaCFD(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlDataReader dr = null;
                SqlCommand cmd = new SqlCommand("Select * " +
                                                "  From SACConsolidaVtaCFD " +
                                                "  Where Sucursal = @Sucursal " +
                                                "   And Caja = @Caja " +
                                                "   And CorteD = @CorteD " +
                                                "   And CorteT = @CorteT " +
                                                "   And Venta = @Venta " +
                                                "   And CFDCancelado = 0", Coneccion);
                AgregaParametrosVenta(cmd, Sucursal, Caja, CorteD, CorteT, Venta);
                dr = cmd.ExecuteReader();


                if (dr.HasRows)
                {
                    dr.Read();
                    ExisteFolio = true;
                    Xml = dr["CFDXML"].ToString();
                    NombreCFD = dr["NombreCFD"].ToString();
                    // UUID comes from TimbradoFolioFiscal, the column InsertaCFDI fills from its
                    // UUID argument.
                    UUID = dr["TimbradoFolioFiscal"].ToString();
                    SerieCFD = dr["SerieCFD"].ToString();
                }
                else
                    ExisteFolio = false;

                dr.Close();
            }
            catch (Exception ex)
            {
                Error = "Error." + ex.Message;
            }
        }

        /// <summary>
        /// Returns one more than the highest Folio stored for the sale, counting cancelled records
        /// too; folios 1 and 2, for example, give 3. With no records, Max yields NULL and IsNull
        /// turns it into 1. An aggregate without GROUP BY always returns one row, so HasRows holds
        /// even then. On an exception it returns 0 and sets Error.
        /// </summary>
        private int SiguienteFolioCFD(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, SqlConnection Coneccion)
        {
            int Folio = 0;
            // Clearing Error here also wipes any message the caller left in the shared field.
            Error = "";
            try
            {
                SqlCommand cmdfolio = new SqlCommand("Select IsNull(Max(Folio + 1),1) As Folio " +
                                                                 "  From SACConsolidaVtaCFD  " +
                                                                "Where Sucursal = @Sucursal " +
                                                                "   And Caja = @Caja " +
                                                                "   And CorteD = @CorteD " +
                                                                "   And CorteT = @CorteT " +
                                                                "   And Venta = @Venta ",
                                                                Coneccion);
                AgregaParametrosVenta(cmdfolio, Sucursal, Caja, CorteD, CorteT, Venta);

                SqlDataReader drFolio = cmdfolio.ExecuteReader();

                if (drFolio.HasRows)
                {
                    drFolio.Read();
                    Folio = (int)drFolio["Folio"];
                    drFolio.Close();
                }
                return Folio;
            }
            catch (Exception ex)
            {
                Error = "Error." + ex.Message;
                return Folio;
            }
        }


        /// <summary>
        /// Stores one stamped invoice. Folio is taken first from SiguienteFolioCFD; if that fails,
        /// nothing is inserted and Error keeps its message. The row starts with CFDCancelado = 0
        /// and both Aprobacion columns at 0.
        /// </summary>
        public void InsertaCFDI(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, String Serie, string FolioFactura, String SelloDigital,
                                String Xml, String CadenaOriginal, String Certificado, String Capturo, DateTime FechaEmision, decimal Total, decimal TotalImpuestos,
                                String UUID, String FechaTimbrado, String NoCertificadoSAT, String SelloSAT, String RFCEmisor, String Anio, String Mes, String Dia,
                                String NombreArchivoPdf, string RFCReceptor, SqlConnection Coneccion)
        {

            // Cleared first so the check below sees only errors from this call.
            Error = "";

            try
            {
                // A non-empty Error here means the folio query threw and Folio is 0, so the method
                // returns without inserting.
                Int32 Folio = SiguienteFolioCFD(Sucursal, Caja, CorteD, CorteT, Venta, Coneccion);
                if (Error != "")
                    return;

                SqlCommand cmd = new SqlCommand("Insert Into SACConsolidaVtaCFD " +
                                      "(Sucursal, Caja, CorteD, CorteT, Venta, SerieCFD, FacturaCFD, NombreCFD, CFDCancelado, CFDSelloDigital, " +
                                      " CFDXML, CFDCadenaOriginal, CFDCertificado, AprobacionNumero, AprobacionAge,   " +
                                      " Capturo, FechaAlta, FechaAltaHora, FacturaTotal, FacturaIva, TimbradoFolioFiscal, TimbradoFechaHora, CFDCertificadoSAT, " +
                                      " CFDSelloDigitalSAT, Folio,  RFCEmisor, RFCReceptor)" +
                                      "Values" +
                                      "(@Sucursal, @Caja, @CorteD, @CorteT, @Venta, @CFDSerie,  @CFDFactura,  @NombreCFD," +
                                      " 0, @CFDSelloDigital," +
                                      " @CFDXml," +
                                      " @CFDCadenaOriginal," +
                                      " @CFDCertificado, 0, 0," +
                                      " @Capturo," +
                                      " DATEADD(dd, 0, DATEDIFF(dd, 0, GetDate())),Convert(varchar(8),GetDate(),108)," +
                                      " @FacturaTotal," +
                                      " @FacturaIva," +
                                      " @TimbradoFolioFiscal," +
                                      " @TimbradoFechaHora," +
                                      " @CFDCertificadoSAT,  @CFDSelloDigitalSAT, @Folio, @RFCEmisor, @RFCReceptor)", Coneccion);

                // Key values arrive as strings but are bound as Int. The conversion happens when
                // the command runs, so a non-numeric string makes ExecuteNonQuery throw, and the
                // message ends up in Error.
                cmd.Parameters.Add("@Sucursal", SqlDbType.Int);
                cmd.Parameters["@Sucursal"].Value = Sucursal;

                cmd.Parameters.Add("@Caja", SqlDbType.Int);
                cmd.Parameters["@Caja"].Value = Caja;

                cmd.Parameters.Add("@CorteD", SqlDbType.Int);
                cmd.Parameters["@CorteD"].Value = CorteD;

                cmd.Parameters.Add("@CorteT", SqlDbType.Int);
                cmd.Parameters["@CorteT"].Value = CorteT;

                cmd.Parameters.Add("@Venta", SqlDbType.Int);
                cmd.Parameters["@Venta"].Value = Venta;

                cmd.Parameters.Add("@CFDSerie", SqlDbType.VarChar);
                cmd.Parameters["@CFDSerie"].Value = Serie;

                // The invoice number FolioFactura is also converted to Int, while Serie stays
                // text.
                cmd.Parameters.Add("@CFDFactura", SqlDbType.Int);
                cmd.Parameters["@CFDFactura"].Value = FolioFactura;

                // The stored name gets the .pdf extension appended, so A100 is stored as A100.pdf.
                cmd.Parameters.Add("@NombreCFD", SqlDbType.VarChar).Value = NombreArchivoPdf + ".pdf";

                cmd.Parameters.Add("@CFDSelloDigital", SqlDbType.VarChar);
                cmd.Parameters["@CFDSelloDigital"].Value = SelloDigital;

                cmd.Parameters.Add("@CFDXml", SqlDbType.VarChar);
                cmd.Parameters["@CFDXml"].Value = Xml;

                cmd.Parameters.Add("@CFDCadenaOriginal", SqlDbType.VarChar);
                cmd.Parameters["@CFDCadenaOriginal"].Value = CadenaOriginal;

                cmd.Parameters.Add("@CFDCertificado", SqlDbType.VarChar);
                cmd.Parameters["@CFDCertificado"].Value = Certificado;

                cmd.Parameters.Add("@Capturo", SqlDbType.VarChar);
                cmd.Parameters["@Capturo"].Value = Capturo;

                cmd.Parameters.Add("@FacturaTotal", SqlDbType.Decimal);
                cmd.Parameters["@FacturaTotal"].Value = Total;

                // The tax total passed in is stored in FacturaIva, and FechaTimbrado is sent as
                // text for TimbradoFechaHora. FechaAlta and FechaAltaHora come from the server
                // clock at insert time, not from FechaEmision.
                cmd.Parameters.Add("@FacturaIva", SqlDbType.Decimal);
                cmd.Parameters["@FacturaIva"].Value = TotalImpuestos;

                cmd.Parameters.Add("@TimbradoFolioFiscal", SqlDbType.VarChar);
                cmd.Parameters["@TimbradoFolioFiscal"].Value = UUID;

                cmd.Parameters.Add("@TimbradoFechaHora", SqlDbType.VarChar);
                cmd.Parameters["@TimbradoFechaHora"].Value = FechaTimbrado;

                cmd.Parameters.Add("@CFDCertificadoSAT", SqlDbType.VarChar);
                cmd.Parameters["@CFDCertificadoSAT"].Value = NoCertificadoSAT;

                cmd.Parameters.Add("@CFDSelloDigitalSAT", SqlDbType.VarChar);
                cmd.Parameters["@CFDSelloDigitalSAT"].Value = SelloSAT;

                // Folio is the next number after the highest one stored for this sale, as computed
                // by SiguienteFolioCFD.
                cmd.Parameters.Add("@Folio", System.Data.SqlDbType.Int).Value = Folio;

                cmd.Parameters.Add("@RFCEmisor", System.Data.SqlDbType.VarChar).Value = RFCEmisor;

                cmd.Parameters.Add("@RFCReceptor", System.Data.SqlDbType.VarChar).Value = RFCReceptor;

                cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                Error = "Error." + ex.Message;
            }
        }

        /// <summary>
        /// Finds a record by sale key, series and invoice number. There is no CFDCancelado filter,
        /// so cancelled records are found too. Fecha receives FechaAlta, the date-only insert date
        /// set by InsertaCFDI.
        /// </summary>
        public void LeeVtaCFDC(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, String SerieCFD, String FacturaCFD,SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlDataReader dr = null;
                SqlCommand cmd = new SqlCommand("Select * " +
                                                "  From SACConsolidaVtaCFD " +
                                                "  Where Sucursal = @Sucursal " +
                                                "   And Caja = @Caja " +
                                                "   And CorteD = @CorteD " +
                                                "   And CorteT = @CorteT " +
                                                "   And Venta = @Venta " +
                                                "   And SerieCFD = @SerieCFD " +                                               
                                                "   And FacturaCFD = @FacturaCFD", Coneccion);
                AgregaParametrosVenta(cmd, Sucursal, Caja, CorteD, CorteT, Venta);
                AgregaParametro(cmd, "@SerieCFD", SerieCFD);
                AgregaParametro(cmd, "@FacturaCFD", FacturaCFD);
                
                dr = cmd.ExecuteReader();


                if (dr.HasRows)
                {
                    dr.Read();
                    ExisteFolio = true;
                    NombreCFD = dr["NombreCFD"].ToString();
                    Fecha = (DateTime)dr["FechaAlta"];
                }
                else
                    ExisteFolio = false;

                dr.Close();
            }
            catch (Exception ex)
            {
                Error = "Error." + ex.Message;
            }
        }

        /// <summary>
        /// Marks the record cancelled with today's date at midnight and the current hh:mi:ss, and
        /// stores the cancellation reason and SAT status. Afterwards LeeVtaCFD no longer returns
        /// the record, while SiguienteFolioCFD still counts its Folio. A key that matches nothing
        /// leaves the table unchanged and Error empty.
        /// </summary>
        public void ActualizaVtaCFDCancelacion(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, String SerieCFD, String FacturaCFD,
            String MotivoCancelacionClave, String EstatusSAT, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                FolioUpdate = "Update SACConsolidaVtaCFD " +
                             "  SET  CFDCancelado = 1, " +
                             "  CFDCanceladoFecha = DATEADD(dd, 0, DATEDIFF(dd, 0, GetDate())), " +
                             "  CFDCanceladoHora = Convert(varchar(8),GetDate(),108), " +
                             "  MotivoCancelacionClave = @MotivoCancelacionClave, " +
                             "  EstatusSAT = @EstatusSAT " +
                             " Where Sucursal = @Sucursal " +
                             "   And Caja = @Caja " +
                             "   And CorteD = @CorteD " +
                             "   And CorteT = @CorteT " +
                             "   And Venta = @Venta " +
                             "   And SerieCFD = @SerieCFD " +
                             "   And FacturaCFD = @FacturaCFD";

                SqlCommand cmd = new SqlCommand(FolioUpdate, Coneccion);
                AgregaParametro(cmd, "@MotivoCancelacionClave", MotivoCancelacionClave);
                AgregaParametro(cmd, "@EstatusSAT", EstatusSAT);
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


        /// <summary>
        /// Records only that cancellation was requested, with today's date and the reason.
        /// CFDCancelado stays 0, so LeeVtaCFD keeps returning the record until
        /// ActualizaVtaCFDCancelacion runs.
        /// </summary>
        public void ActualizaVtaCFDSolCancelacion(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, String SerieCFD, String FacturaCFD,
            String MotivoCancelacionClave, SqlConnection Coneccion)
        {
         try
         {
             Error = "";
             FolioUpdate = "Update SACConsolidaVtaCFD " +
                           "  SET  SolicitudCancelacion = 1, " +
                           "  SolicitudCancelacionFecha = DATEADD(dd, 0, DATEDIFF(dd, 0, GetDate())), " +
                           "  MotivoCancelacionClave = @MotivoCancelacionClave " +
                           " Where Sucursal = @Sucursal " +
                           "   And Caja = @Caja " +
                           "   And CorteD = @CorteD " +
                           "   And CorteT = @CorteT " +
                           "   And Venta = @Venta " +
                           "   And SerieCFD = @SerieCFD " +
                           "   And FacturaCFD = @FacturaCFD";

             SqlCommand cmd = new SqlCommand(FolioUpdate, Coneccion);
             AgregaParametro(cmd, "@MotivoCancelacionClave", MotivoCancelacionClave);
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



        /// <summary>
        /// Looks a record up by its fiscal folio alone and does not set ExisteFolio. When nothing
        /// matches, Error stays empty and the fields keep their previous values, so a miss looks
        /// like a success.
        /// </summary>
        public void LeeVtaCFDUUID(String UUID,  SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlDataReader dr = null;
                SqlCommand cmd = new SqlCommand("Select * " +
                                                "  From SACConsolidaVtaCFD " +
                                                "  Where TimbradoFolioFiscal = @UUID", Coneccion);
                AgregaParametro(cmd, "@UUID", UUID);

                dr = cmd.ExecuteReader();

                if (dr.HasRows)
                {
                    dr.Read();
                    // TimbradoFechaHora is filled from FechaAlta, the insert date, rather than
                    // from the table's TimbradoFechaHora column.
                    TimbradoFechaHora = (DateTime)dr["FechaAlta"];
                    FacturaCFD = dr["FacturaCFD"].ToString();
                    NombreCFD = dr["NombreCFD"].ToString();
                }

                dr.Close();
            }
            catch (Exception ex)
            {
                Error = "Error." + ex.Message;
            }
        }


        /// <summary>
        /// Changes only EstatusSAT on the record matching the sale key, series and invoice number;
        /// cancellation flags and dates stay as they are.
        /// </summary>
        public void ActualizaVtaCFDEstatusSAT(String Sucursal, String Caja, String CorteD, String CorteT, String Venta, String SerieCFD, String FacturaCFD, String EstatusSAT, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                FolioUpdate = "Update SACConsolidaVtaCFD " +
                              "  SET EstatusSAT = @EstatusSAT " +
                              " Where Sucursal = @Sucursal " +
                              "   And Caja = @Caja " +
                              "   And CorteD = @CorteD " +
                              "   And CorteT = @CorteT " +
                              "   And Venta = @Venta " +
                              "   And SerieCFD = @SerieCFD " +
                              "   And FacturaCFD = @FacturaCFD";

                SqlCommand cmd = new SqlCommand(FolioUpdate, Coneccion);
                AgregaParametro(cmd, "@EstatusSAT", EstatusSAT);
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
