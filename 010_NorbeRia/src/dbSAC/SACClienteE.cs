using System;
using System.Data.SqlClient;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// Log of e-mails sent to a customer, numbered per customer by Folio.
    /// </summary>
    public class SACClienteE
    {
        public string Error = "";


        /// <summary>
        /// Next folio is the highest existing one plus one, so a customer with no rows starts at 1.
        /// </summary>
        private int SiguienteFolio(string Cliente, SqlConnection Coneccion)
        {
            int SigFol = 0;
            try
            {
                SqlDataReader MyReader2 = null;
                SqlCommand CommandM2 = new SqlCommand("Select IsNull(Max(Folio),0) As Folio From SACClienteE " +
                    " Where Cliente = @Cliente", Coneccion);
                CommandM2.Parameters.Add("@Cliente", System.Data.SqlDbType.VarChar).Value = Cliente;
                MyReader2 = CommandM2.ExecuteReader();
                // MAX with IsNull always returns one row, so the else branch is a fallback only.
                if (MyReader2.HasRows)
                {
                    MyReader2.Read();
                    SigFol = (int)MyReader2["Folio"] + 1;
                    MyReader2.Close();
                }
                else
                {
                    SigFol = 1;
                    MyReader2.Close();
                }

                return SigFol;
            }
            catch (Exception)
            {
                // Any failure returns 0, which then gets inserted as the folio.
                return SigFol;
            }
        }

        public void InsertaSACClienteE(string Cliente, string Email, string EmailCopia, string Asunto, string Mensaje,
            string Caja, string Venta, string SerieCFD, string FacturaCFD, string Sucursal, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                // The read and the insert are separate statements, so two concurrent sends for the
                // same customer can get the same folio.
                int SigFol = SiguienteFolio(Cliente, Coneccion);

                // The date column gets today's date with the time set to midnight, and the time
                // column gets hh:mm:ss text (style 108).
                SqlCommand CommandM2 = new SqlCommand("Insert Into SACClienteE " +
                    "(Cliente, Folio, Fecha, Hora, Email, EmailCopia, Asunto, Mensaje, Caja, Venta, SerieCFD, FacturaCFD, Sucursal)" +
                    "Select @Cliente, @Folio, DATEADD(dd, 0, DATEDIFF(dd, 0, GetDate())), "+
                    "Convert(varchar(8),GetDate(),108), @Email, @EmailCopia, @Asunto, @Mensaje, @Caja, @Venta, @SerieCFD, @FacturaCFD, @Sucursal ", Coneccion);

                CommandM2.Parameters.Add("@Cliente", System.Data.SqlDbType.VarChar).Value = Cliente;
                CommandM2.Parameters.Add("@Folio", System.Data.SqlDbType.Int).Value = SigFol;
                CommandM2.Parameters.Add("@Email", System.Data.SqlDbType.VarChar).Value = Email;
                CommandM2.Parameters.Add("@EmailCopia", System.Data.SqlDbType.VarChar).Value = EmailCopia;
                CommandM2.Parameters.Add("@Asunto", System.Data.SqlDbType.VarChar).Value = Asunto;
                CommandM2.Parameters.Add("@Mensaje", System.Data.SqlDbType.VarChar).Value = Mensaje;
                CommandM2.Parameters.Add("@Caja", System.Data.SqlDbType.VarChar).Value = Caja;
                CommandM2.Parameters.Add("@Venta", System.Data.SqlDbType.VarChar).Value = Venta;
                CommandM2.Parameters.Add("@SerieCFD", System.Data.SqlDbType.VarChar).Value = SerieCFD;
                CommandM2.Parameters.Add("@FacturaCFD", System.Data.SqlDbType.VarChar).Value = FacturaCFD;
                CommandM2.Parameters.Add("@Sucursal", System.Data.SqlDbType.VarChar).Value = Sucursal;
                CommandM2.ExecuteNonQuery();
            }
            catch (Exception Ex)
            {
                Error = "Error. " + Ex.Message;
            }
        }
    }
}
