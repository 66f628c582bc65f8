using System;
using System.Data.SqlClient;
using System.Data;
using System.Security.Cryptography;
using System.Xml;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// Stamped invoice record kept in SACFactCFD.
    /// </summary>
    public class SACFactCFD
    {
        public string NombreCFD = "";
        public string UUID = "";
        public bool ExisteFolio;
        public string Error = "";
        public DateTime FechaFactura;

        /// <summary>
        /// ExisteFolio tells the caller whether this invoice has already been stamped.
        /// </summary>
        public void LeeFactCFD(string Oficina, string Serie, string Factura, SqlConnection Coneccion)
        {
            SqlDataReader MyReader2 = null;
            try
            {
                Error = "";
                SqlCommand CommandM2 = new SqlCommand("Select * From SACFactCFD " +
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
                    ExisteFolio = true;
                    NombreCFD = MyReader2["NombreCFDI"].ToString();
                    UUID = MyReader2["UUIDCFDI"].ToString();
                    // A null FechaTimbrado throws here, so Error is set while ExisteFolio stays
                    // true.
                    FechaFactura = (DateTime)MyReader2["FechaTimbrado"];
                }
                else
                {
                    ExisteFolio = false;
                }
                MyReader2.Close();
            }
            catch (Exception Ex)
            {
                Error = "Error." + Ex.Message;
            }
            finally
            {
                if (MyReader2 != null && !MyReader2.IsClosed)
                    MyReader2.Close();
            }
        }

        /// <summary>
        /// Stores the stamped XML, seals and certificates. The row starts as not cancelled.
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
                SqlCommand CommandM2 = new SqlCommand("Insert Into SACFactCFD " +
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
                CommandM2.Parameters.Add("@Oficina", System.Data.SqlDbType.VarChar).Value = Oficina;
                CommandM2.Parameters.Add("@Serie", System.Data.SqlDbType.VarChar).Value = Serie;
                CommandM2.Parameters.Add("@Factura", System.Data.SqlDbType.VarChar).Value = Factura;
                // Stores the PDF name with ".pdf" appended, to match what ActualizaCliente stores.
                CommandM2.Parameters.Add("@NombreCFDI", System.Data.SqlDbType.VarChar).Value = NombreArchivoPdf + ".pdf";

                CommandM2.Parameters.Add("@CFDISelloDigital", System.Data.SqlDbType.VarChar).Value = SelloDigital;
                CommandM2.Parameters.Add("@CFDIXml", System.Data.SqlDbType.VarChar).Value = Xml;
                CommandM2.Parameters.Add("@CFDICadenaOriginal", System.Data.SqlDbType.VarChar).Value = CadenaOriginal;
                CommandM2.Parameters.Add("@CFDICertificado", System.Data.SqlDbType.VarChar).Value = Certificado;

                CommandM2.Parameters.Add("@FacturaTotal", System.Data.SqlDbType.Decimal).Value = Total;
                CommandM2.Parameters.Add("@Capturo", System.Data.SqlDbType.VarChar).Value = Capturo;

                CommandM2.Parameters.Add("@UUIDCFDI", System.Data.SqlDbType.VarChar).Value = UUID;
                CommandM2.Parameters.Add("@FechaTimbrado", System.Data.SqlDbType.VarChar).Value = FechaTimbrado;
                CommandM2.Parameters.Add("@CFDICertificadoSAT", System.Data.SqlDbType.VarChar).Value = NoCertificadoSAT;
                CommandM2.Parameters.Add("@CFDISelloDigitalSAT", System.Data.SqlDbType.VarChar).Value = SelloSAT;

                // A second insert for the same invoice depends on the table's keys to be rejected.
                CommandM2.ExecuteNonQuery();
            }
            catch (Exception Ex)
            {
                Error = "Error." + Ex.Message;
            }
        }

        public void ActualizaFactCFDCancelacion(string Oficina, string Serie, string Factura, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlCommand CommandM2 = new SqlCommand("Update SACFactCFD " +
                        "SET  CFDICancelado = 1,  CFDICanceladoFecha = GetDate(), CFDICanceladoHora = GetDate() " +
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
