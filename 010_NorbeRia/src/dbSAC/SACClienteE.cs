/*
 * Logs an e-mail sent to a customer as a new SACClienteE row. InsertaSACClienteE first asks
 * SiguienteFolio for the next per-customer folio number, then inserts the row with the server's
 * current date and time. Both steps use the caller's connection, and failures are reported through
 * Error instead of being thrown.
 */
using System;
using System.Data.SqlClient;

namespace NorbeRia.dbSAC
{
    public class SACClienteE
    {
        public string Error = "";


        /// <summary>
        /// Returns one more than the highest folio for the customer; for example, existing folios
        /// 1, 2 and 5 give 6. IsNull turns the empty-set Max into 0, so a customer with no rows
        /// gets 1. On an exception it returns 0.
        /// </summary>
        private int SiguienteFolio(string Cliente, SqlConnection Coneccion)
        {
            int SigFol = 0;
            try
            {
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand("Select IsNull(Max(Folio),0) As Folio From SACClienteE " +
                    " Where Cliente = @Cliente", Coneccion);
                command.Parameters.Add("@Cliente", System.Data.SqlDbType.VarChar).Value = Cliente;
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    // The cast assumes the Folio column is an int. Any other numeric type would
                    // throw, and the method would return 0.
                    SigFol = (int)reader["Folio"] + 1;
                    reader.Close();
                }
                else
                {
                    SigFol = 1;
                    reader.Close();
                }

                return SigFol;
            }
            catch (Exception)
            {
                return SigFol;
            }
        }

        public void InsertaSACClienteE(string Cliente, string Email, string EmailCopia, string Asunto, string Mensaje,
            string Caja, string Venta, string SerieCFD, string FacturaCFD, string Sucursal, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                int SigFol = SiguienteFolio(Cliente, Coneccion);

                // Fecha receives today's date truncated to midnight by DATEADD/DATEDIFF. Hora
                // receives the time as hh:mm:ss text from style 108.
                SqlCommand command = new SqlCommand("Insert Into SACClienteE " +
                    "(Cliente, Folio, Fecha, Hora, Email, EmailCopia, Asunto, Mensaje, Caja, Venta, SerieCFD, FacturaCFD, Sucursal)" +
                    "Select @Cliente, @Folio, DATEADD(dd, 0, DATEDIFF(dd, 0, GetDate())), "+
                    "Convert(varchar(8),GetDate(),108), @Email, @EmailCopia, @Asunto, @Mensaje, @Caja, @Venta, @SerieCFD, @FacturaCFD, @Sucursal ", Coneccion);

                command.Parameters.Add("@Cliente", System.Data.SqlDbType.VarChar).Value = Cliente;
                command.Parameters.Add("@Folio", System.Data.SqlDbType.Int).Value = SigFol;
                command.Parameters.Add("@Email", System.Data.SqlDbType.VarChar).Value = Email;
                command.Parameters.Add("@EmailCopia", System.Data.SqlDbType.VarChar).Value = EmailCopia;
                command.Parameters.Add("@Asunto", System.Data.SqlDbType.VarChar).Value = Asunto;
                command.Parameters.Add("@Mensaje", System.Data.SqlDbType.VarChar).Value = Mensaje;
                command.Parameters.Add("@Caja", System.Data.SqlDbType.VarChar).Value = Caja;
                command.Parameters.Add("@Venta", System.Data.SqlDbType.VarChar).Value = Venta;
                command.Parameters.Add("@SerieCFD", System.Data.SqlDbType.VarChar).Value = SerieCFD;
                command.Parameters.Add("@FacturaCFD", System.Data.SqlDbType.VarChar).Value = FacturaCFD;
                command.Parameters.Add("@Sucursal", System.Data.SqlDbType.VarChar).Value = Sucursal;
                command.ExecuteNonQuery();
            }
            catch (Exception Ex)
            {
                Error = "Error. " + Ex.Message;
            }
        }
    }
}
