using System;
using System.Data.SqlClient;

namespace NorbeRia.dbSAC
{
    /// <summary>
    /// Customer data for an invoice. Every field defaults to empty, so a failed read leaves blanks
    /// rather than nulls, except RegimenFiscal.
    /// </summary>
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
        public string RegimenFiscal;

        /// <summary>
        /// Looks in SACCliente first and falls back to SACClienteRFC, both matched on key and RFC.
        /// Oficina is only filled from the first table.
        /// </summary>
        public void LeeCliente(string Cliente, string RFC, SqlConnection Coneccion)
        {
            try
            {
                SqlDataReader MyReader2 = null;
                SqlCommand CommandM2 = new SqlCommand("Select * From SACCliente " +
                    " Where Clave = @Cliente " +
                    "   And RFC = @RFC", Coneccion);
                CommandM2.Parameters.Add("@Cliente", System.Data.SqlDbType.VarChar).Value = Cliente;
                CommandM2.Parameters.Add("@RFC", System.Data.SqlDbType.VarChar).Value = RFC;
                MyReader2 = CommandM2.ExecuteReader();
                // Only the first matching row is read; duplicates are ignored.
                if (MyReader2.HasRows)
                {
                    MyReader2.Read();
                    Oficina = MyReader2["Oficina"].ToString();
                    Nombre = MyReader2["Empresa"].ToString();
                    Calle = MyReader2["Direccion"].ToString();
                    NumExterior = MyReader2["NumExterior"].ToString();
                    NumInterior = MyReader2["NumInterior"].ToString();
                    Colonia = MyReader2["Colonia"].ToString();
                    Ciudad = MyReader2["Ciudad"].ToString();
                    Estado = MyReader2["Estado"].ToString();
                    Pais = MyReader2["Pais"].ToString();
                    CP = MyReader2["CP"].ToString();
                    Delegacion = MyReader2["Delegacion"].ToString();
                    Telefono = MyReader2["Telefono"].ToString();
                    Celular = MyReader2["Celular"].ToString();
                    Email = MyReader2["Email"].ToString();
                    UsoCFDI = MyReader2["UsoCFDI"].ToString();
                    RegimenFiscal = MyReader2["RegimenFiscalClave"].ToString();
                }
                else
                {
                    // The first reader must be closed before the second command runs, because the
                    // connection allows only one open reader at a time.
                    MyReader2.Close();
                    CommandM2 = new SqlCommand("Select * From SACClienteRFC " +
                    " Where Clave = @Cliente " +
                    "   And RFC = @RFC", Coneccion);
                    CommandM2.Parameters.Add("@Cliente", System.Data.SqlDbType.VarChar).Value = Cliente;
                    CommandM2.Parameters.Add("@RFC", System.Data.SqlDbType.VarChar).Value = RFC;
                    MyReader2 = CommandM2.ExecuteReader();
                    if (MyReader2.HasRows)
                    {
                        MyReader2.Read();
                        Nombre = MyReader2["Empresa"].ToString();
                        Calle = MyReader2["Direccion"].ToString();
                        NumExterior = MyReader2["NumExterior"].ToString();
                        NumInterior = MyReader2["NumInterior"].ToString();
                        Colonia = MyReader2["Colonia"].ToString();
                        Ciudad = MyReader2["Ciudad"].ToString();
                        Estado = MyReader2["Estado"].ToString();
                        Pais = MyReader2["Pais"].ToString();
                        CP = MyReader2["CP"].ToString();
                        Delegacion = MyReader2["Delegacion"].ToString();
                        Telefono = MyReader2["Telefono"].ToString();
                        Celular = MyReader2["Celular"].ToString();
                        Email = MyReader2["Email"].ToString();
                        UsoCFDI = MyReader2["UsoCFDI"].ToString();
                        RegimenFiscal = MyReader2["RegimenFiscalClave"].ToString();
                    }
                    else
                    {
                        // Error is never cleared on entry, so an earlier message stays visible
                        // after a later successful read.
                        Error = "Error. Cliente no encontrado." + CommandM2.CommandText;
                    }
                }
                MyReader2.Close();

            }
            catch (Exception Ex)
            {
                Error = "Error. " + Ex.Message;
            }
        }

        /// <summary>
        /// Matches on the key alone. When nothing is found, Error stays as it was and the fields
        /// keep their previous values.
        /// </summary>
        public void LeeClienteEmail(string Cliente, SqlConnection Coneccion)
        {
            try
            {
                SqlDataReader MyReader2 = null;
                SqlCommand CommandM2 = new SqlCommand("Select * From SACCliente " +
                    " Where Clave = @Cliente ", Coneccion);
                CommandM2.Parameters.Add("@Cliente", System.Data.SqlDbType.VarChar).Value = Cliente;
                MyReader2 = CommandM2.ExecuteReader();
                if (MyReader2.HasRows)
                {
                    MyReader2.Read();
                    Nombre = MyReader2["Empresa"].ToString();
                    Oficina = MyReader2["Oficina"].ToString();
                    Email = MyReader2["Email"].ToString();
                }
                MyReader2.Close();
            }
            catch (Exception Ex)
            {
                Error = "Error. " + Ex.Message;
            }
        }

        /// <summary>
        /// Records the latest invoice, its date, PDF name and a count of billed rows from
        /// SACConsolidaVtaC, all in one statement.
        /// </summary>
        public void ActualizaCliente(string Cliente, string UltimaFactura, DateTime UltimaFacturaFecha, string NombreCFD, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlCommand CommandM2 = new SqlCommand("Update SACCliente " +
                        " SET UltimaFactura = @UltimaFactura, " +
                        " UltimaFacturaFecha = @UltimaFacturaFecha, " +
                        " NombreCFD = @NombreCFD, " +
                        " NumFacturas = (Select Count(*) From SACConsolidaVtaC Where Cliente = @Cliente And Facturado = 1) " +
                        " Where Clave = @Cliente", Coneccion);
                CommandM2.Parameters.Add("@UltimaFactura", System.Data.SqlDbType.VarChar).Value = UltimaFactura;
                CommandM2.Parameters.Add("@UltimaFacturaFecha", System.Data.SqlDbType.DateTime).Value = UltimaFacturaFecha;
                // Only the base name is passed in; for example "F123" is stored as "F123.pdf".
                CommandM2.Parameters.Add("@NombreCFD", System.Data.SqlDbType.VarChar).Value = NombreCFD + ".pdf";
                CommandM2.Parameters.Add("@Cliente", System.Data.SqlDbType.VarChar).Value = Cliente;
                // When no customer matches the key, no rows change and no error is reported.
                CommandM2.ExecuteNonQuery();
            }
            catch (Exception Ex)
            {
                Error = "Error." + Ex.Message;
            }
        }
    }
}
