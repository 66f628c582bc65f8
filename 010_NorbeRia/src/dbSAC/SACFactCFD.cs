/*
 * Stores and reads the CFDI record of an invoice in SACFactCFD, keyed by office, series and
 * invoice number. LeeFactCFD tells whether a record exists and returns its file name, UUID and
 * stamping date. InsertaCFDI writes a new record with the seal, XML, original string, certificates
 * and SAT stamp data. ActualizaFactCFDCancelacion flags the record cancelled. All three use the
 * caller's open connection and report failures through Error.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using System.Security.Cryptography;
using System.Xml;

namespace NorbeRia.dbSAC
{
    public class SACFactCFD
    {
        public string NombreCFD = "";
        public string UUID = "";
        public bool ExisteFolio;
        public string Error = "";
        public DateTime FechaFactura;

        /// <summary>
        /// Sets ExisteFolio from whether any row matches, and reads only the first row.
        /// </summary>
        public void LeeFactCFD(string Oficina, string Serie, string Factura, SqlConnection Coneccion)
        {
            SqlDataReader reader = null;
            try
            {
                Error = "";
                SqlCommand command = new SqlCommand("Select * From SACFactCFD " +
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
                    ExisteFolio = true;
                    NombreCFD = reader["NombreCFDI"].ToString();
                    UUID = reader["UUIDCFDI"].ToString();
                    // A NULL FechaTimbrado makes this cast throw. ExisteFolio is then true while
                    // Error is set and FechaFactura is left unchanged.
                    FechaFactura = (DateTime)reader["FechaTimbrado"];
                }
                else
                {
                    ExisteFolio = false;
                }
                reader.Close();
            }
            catch (Exception Ex)
            {
                Error = "Error." + Ex.Message;
            }
            finally
            {
                // Runs on both paths. It closes the reader when an exception left it open, so the
                // connection can run another command.
                if (reader != null && !reader.IsClosed)
                    reader.Close();
            }
        }

        /// <summary>
        /// Inserts one new SACFactCFD row with CFDICancelado set to 0. A failed insert, such as a
        /// constraint violation, is caught and reported in Error, which is cleared before the
        /// attempt.
        /// </summary>
        public void InsertaCFDI(string Oficina, string Serie, string Factura,
            string SelloDigital, string Xml, string CadenaOriginal, string Certificado, string Capturo,
            DateTime FechaEmision, decimal Total, decimal TotalImpuestos,
            string UUID, string FechaTimbrado,
            string NoCertificadoSAT, string SelloSAT, string RFC,
            string Anio, string Mes, string Dia,
            string NombreArchivoPdf,
            SqlConnection Coneccion)
        {
            Error = "";
            try
            {
                // FechaAlta gets today's date at midnight and FechaAltaHora the current time as
                // hh:mm:ss text. Both come from the database server's clock, not this machine's.
                SqlCommand command = new SqlCommand("Insert Into SACFactCFD " +
                    "(Oficina, Serie, Factura, " +
                    " NombreCFDI, CFDISelloDigital,CFDIXML,CFDICadenaOriginal,CFDICertificado, FacturaTotal,Capturo, " +
                    " FechaAlta,FechaAltaHora, " +
                    " UUIDCFDI,FechaTimbrado,CFDICertificadoSAT, CFDISelloDigitalSAT, CFDICancelado)" +
                    "Values(@Oficina, @Serie, @Factura, " +
                    " @NombreCFDI, " +
                    " @CFDISelloDigital,@CFDIXml,@CFDICadenaOriginal,@CFDICertificado, " +
                    " @FacturaTotal,@Capturo, " +
                    " DATEADD(dd, 0, DATEDIFF(dd, 0, GetDate())), Convert(varchar(8),GetDate(),108), " +
                    " @UUIDCFDI, @FechaTimbrado, @CFDICertificadoSAT, @CFDISelloDigitalSAT, 0)", Coneccion);
                command.Parameters.Add("@Oficina", System.Data.SqlDbType.VarChar).Value = Oficina;
                command.Parameters.Add("@Serie", System.Data.SqlDbType.VarChar).Value = Serie;
                command.Parameters.Add("@Factura", System.Data.SqlDbType.VarChar).Value = Factura;
                // The stored CFDI name is the PDF file name plus .pdf; for example, "A-100"
                // becomes "A-100.pdf".
                command.Parameters.Add("@NombreCFDI", System.Data.SqlDbType.VarChar).Value = NombreArchivoPdf + ".pdf";

                command.Parameters.Add("@CFDISelloDigital", System.Data.SqlDbType.VarChar).Value = SelloDigital;
                command.Parameters.Add("@CFDIXml", System.Data.SqlDbType.VarChar).Value = Xml;
                command.Parameters.Add("@CFDICadenaOriginal", System.Data.SqlDbType.VarChar).Value = CadenaOriginal;
                command.Parameters.Add("@CFDICertificado", System.Data.SqlDbType.VarChar).Value = Certificado;

                command.Parameters.Add("@FacturaTotal", System.Data.SqlDbType.Decimal).Value = Total;
                command.Parameters.Add("@Capturo", System.Data.SqlDbType.VarChar).Value = Capturo;

                command.Parameters.Add("@UUIDCFDI", System.Data.SqlDbType.VarChar).Value = UUID;
                // FechaTimbrado arrives as text and is passed as varchar. LeeFactCFD reads the
                // column back as a DateTime, so the server does the conversion according to its
                // date format settings.
                command.Parameters.Add("@FechaTimbrado", System.Data.SqlDbType.VarChar).Value = FechaTimbrado;
                command.Parameters.Add("@CFDICertificadoSAT", System.Data.SqlDbType.VarChar).Value = NoCertificadoSAT;
                command.Parameters.Add("@CFDISelloDigitalSAT", System.Data.SqlDbType.VarChar).Value = SelloSAT;

                command.ExecuteNonQuery();
            }
            catch (Exception Ex)
            {
                Error = "Error." + Ex.Message;
            }
        }

        /// <summary>
        /// Flags the record cancelled, and CFDICanceladoFecha and CFDICanceladoHora both receive
        /// the full current server date and time. Error is cleared first, and a key with no row
        /// updates nothing without an error.
        /// </summary>
        public void ActualizaFactCFDCancelacion(string Oficina, string Serie, string Factura, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlCommand command = new SqlCommand("Update SACFactCFD " +
                        "SET  CFDICancelado = 1,  CFDICanceladoFecha = GetDate(), CFDICanceladoHora = GetDate() " +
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
