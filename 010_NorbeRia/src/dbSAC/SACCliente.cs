/*
 * Reads and updates customer records on a caller-supplied open SqlConnection. LeeCliente fills the
 * public fields from SACCliente by key and RFC, falling back to SACClienteRFC. LeeClienteEmail
 * fills only name, office and email by key. ActualizaCliente stamps the last invoice data and
 * recounts invoices. Failures are caught and written into Error instead of being thrown, and
 * fields that are not read keep their previous values, so a reused object can carry data from an
 * earlier lookup.
 */
using System;
using System.Data.SqlClient;

namespace NorbeRia.dbSAC
{
    public class SACCliente
    {
        public string Oficina = "";
        public string Nombre = "";
        public string Calle = "";
        public string NumExterior = "";
        public string NumInterior = "";
        public string Colonia = "";
        public string Municipio = "";
        public string Ciudad = "";
        public string Estado = "";
        public string Pais = "";
        public string CP = "";
        public string Delegacion = "";
        public string Telefono = "";
        public string Celular = "";
        public string Email = "";
        public string Error = "";
        public string UsoCFDI = "";
        /// <summary>
        /// Unlike the other fields it has no initial value, so it stays null until a lookup finds a
        /// row.
        /// </summary>
        public string RegimenFiscal;

        /// <summary>
        /// Both the key and the RFC must match. Only the first matching row is read. If SACCliente
        /// has none, the same filter runs against SACClienteRFC, and that branch does not set
        /// Oficina.
        /// </summary>
        public void LeeCliente(string Cliente, string RFC, SqlConnection Coneccion)
        {
            try
            {
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand("Select * From SACCliente " +
                    " Where Clave = @Cliente " +
                    "   And RFC = @RFC", Coneccion);
                command.Parameters.Add("@Cliente", System.Data.SqlDbType.VarChar).Value = Cliente;
                command.Parameters.Add("@RFC", System.Data.SqlDbType.VarChar).Value = RFC;
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    Oficina = reader["Oficina"].ToString();
                    Nombre = reader["Empresa"].ToString();
                    Calle = reader["Direccion"].ToString();
                    NumExterior = reader["NumExterior"].ToString();
                    NumInterior = reader["NumInterior"].ToString();
                    Colonia = reader["Colonia"].ToString();
                    Ciudad = reader["Ciudad"].ToString();
                    Estado = reader["Estado"].ToString();
                    Pais = reader["Pais"].ToString();
                    CP = reader["CP"].ToString();
                    Delegacion = reader["Delegacion"].ToString();
                    Telefono = reader["Telefono"].ToString();
                    Celular = reader["Celular"].ToString();
                    Email = reader["Email"].ToString();
                    UsoCFDI = reader["UsoCFDI"].ToString();
                    RegimenFiscal = reader["RegimenFiscalClave"].ToString();
                }
                else
                {
                    // The first reader must be closed here because SqlClient allows one open
                    // reader per connection unless multiple active result sets are enabled, and
                    // the second command uses the same connection.
                    reader.Close();
                    command = new SqlCommand("Select * From SACClienteRFC " +
                    " Where Clave = @Cliente " +
                    "   And RFC = @RFC", Coneccion);
                    command.Parameters.Add("@Cliente", System.Data.SqlDbType.VarChar).Value = Cliente;
                    command.Parameters.Add("@RFC", System.Data.SqlDbType.VarChar).Value = RFC;
                    reader = command.ExecuteReader();
                    if (reader.HasRows)
                    {
                        reader.Read();
                        Nombre = reader["Empresa"].ToString();
                        Calle = reader["Direccion"].ToString();
                        NumExterior = reader["NumExterior"].ToString();
                        NumInterior = reader["NumInterior"].ToString();
                        Colonia = reader["Colonia"].ToString();
                        Ciudad = reader["Ciudad"].ToString();
                        Estado = reader["Estado"].ToString();
                        Pais = reader["Pais"].ToString();
                        CP = reader["CP"].ToString();
                        Delegacion = reader["Delegacion"].ToString();
                        Telefono = reader["Telefono"].ToString();
                        Celular = reader["Celular"].ToString();
                        Email = reader["Email"].ToString();
                        UsoCFDI = reader["UsoCFDI"].ToString();
                        RegimenFiscal = reader["RegimenFiscalClave"].ToString();
                    }
                    else
                    {
                        // When neither table has the row, the message ends with the SQL text of
                        // the second query.
                        Error = "Error. Cliente no encontrado." + command.CommandText;
                    }
                }
                reader.Close();

            }
            catch (Exception Ex)
            {
                // This catches everything, including a missing column name in the indexer, so
                // partly filled fields may remain.
                Error = "Error. " + Ex.Message;
            }
        }

        /// <summary>
        /// Matches on the key only and reads just Nombre, Oficina and Email from the first row.
        /// When no row matches, nothing changes and Error stays as it was.
        /// </summary>
        public void LeeClienteEmail(string Cliente, SqlConnection Coneccion)
        {
            try
            {
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand("Select * From SACCliente " +
                    " Where Clave = @Cliente ", Coneccion);
                command.Parameters.Add("@Cliente", System.Data.SqlDbType.VarChar).Value = Cliente;
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    Nombre = reader["Empresa"].ToString();
                    Oficina = reader["Oficina"].ToString();
                    Email = reader["Email"].ToString();
                }
                reader.Close();
            }
            catch (Exception Ex)
            {
                Error = "Error. " + Ex.Message;
            }
        }

        /// <summary>
        /// Records the last invoice for the customer and sets NumFacturas to the count of
        /// SACConsolidaVtaC rows for that customer with Facturado = 1, computed by the server in
        /// the same statement. Error is cleared first so the caller can test it afterwards. An
        /// unknown key updates no row and raises no error.
        /// </summary>
        public void ActualizaCliente(string Cliente, string UltimaFactura, DateTime UltimaFacturaFecha, string NombreCFD, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlCommand command = new SqlCommand("Update SACCliente " +
                        " SET UltimaFactura = @UltimaFactura, " +
                        " UltimaFacturaFecha = @UltimaFacturaFecha, " +
                        " NombreCFD = @NombreCFD, " +
                        " NumFacturas = (Select Count(*) From SACConsolidaVtaC Where Cliente = @Cliente And Facturado = 1) " +
                        " Where Clave = @Cliente", Coneccion);
                command.Parameters.Add("@UltimaFactura", System.Data.SqlDbType.VarChar).Value = UltimaFactura;
                command.Parameters.Add("@UltimaFacturaFecha", System.Data.SqlDbType.DateTime).Value = UltimaFacturaFecha;
                // The stored name always gets a .pdf suffix, so callers pass the name without an
                // extension. For example, NombreCFD "F-100" is saved as "F-100.pdf".
                command.Parameters.Add("@NombreCFD", System.Data.SqlDbType.VarChar).Value = NombreCFD + ".pdf";
                command.Parameters.Add("@Cliente", System.Data.SqlDbType.VarChar).Value = Cliente;
                command.ExecuteNonQuery();
            }
            catch (Exception Ex)
            {
                Error = "Error." + Ex.Message;
            }
        }
    }
}
