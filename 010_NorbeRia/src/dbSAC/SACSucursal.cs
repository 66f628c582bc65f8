/*
 * Resolves branch, office and series links from SACSucursal. Each method runs a parameterized
 * query on the caller's open connection and copies one column of the first matching row into a
 * public field. It leaves the query text in Sql and any problem in Error, which is cleared at the
 * start of each call. LeeSucursal is the only method with a fallback: it retries by branch alone
 * when the office and branch pair is missing.
 */
using System;
using System.Web;
using System.Data.SqlClient;
using System.Configuration;

namespace NorbeRia.dbSAC
{
    public class SACSucursal
    {
        public string Oficina = "";
        public string Sucursal = "";
        public string SerieCFD = "";
        public string Error = "";
        public string Sql = "";
        StrWrite Str = new StrWrite();
        string R = Globales.R;
        /// <summary>
        /// SerieCFD receives the Serie column. For example, if office 01 has no row for branch 5,
        /// the result is the series of the first branch-5 row under any office, and Error stays
        /// empty.
        /// </summary>
        public void LeeSucursal(string Oficina, string Sucursal, System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                EspaciosBlanco eb = new EspaciosBlanco();

                string Ruta = System.Configuration.ConfigurationManager.AppSettings["DirectorioDefault"];
                R = Ruta + R;

                Sql = "Select * From SACSucursal " +
                     " Where Oficina = @Oficina " +
                      "  And Sucursal = @Sucursal ";
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand(Sql, Coneccion);
                command.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                command.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    SerieCFD = reader["Serie"].ToString();
                }
                else
               {
                   Sql = "Select * From SACSucursal " +
                     " Where Sucursal = @Sucursal ";
                    // The first reader is closed before the fallback runs, because a SqlConnection
                    // without MARS allows only one open reader at a time.
                    reader.Close();
                    reader = null;
                    SqlCommand Tmp = new SqlCommand(Sql, Coneccion);
                    Tmp.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                    reader = Tmp.ExecuteReader();
                    if (reader.HasRows)
                    {
                        reader.Read();
                        SerieCFD = reader["Serie"].ToString();
                    }
                    else
                    {
                     // The message includes the fallback query text, which carries parameter names
                     // rather than values.
                     Error = "Error.Sucursal no encontrada. Sql: " + Sql;
                    }
                }

 


                reader.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }

        /// <summary>
        /// Finds the office of a branch. When several rows share the branch, the first row returned
        /// wins.
        /// </summary>
        public void LeeSucursalOficina(string Sucursal, System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                Sql = "Select * From SACSucursal " +
                     " Where Sucursal = @Sucursal ";
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand(Sql, Coneccion);
                command.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    Oficina = reader["Oficina"].ToString();
                }
                else
                {
                     Error = "Error.Sucursal no encontrada.Sql:" + Sql;
                }
                reader.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }

        /// <summary>
        /// Works the other way from LeeSucursalOficina: puts one branch of the office into
        /// Sucursal, taken from the first row returned.
        /// </summary>
        public void LeeSucursalSucursal(string Oficina, System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                Sql = "Select * From SACSucursal " +
                     " Where Oficina = @Oficina ";
                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand(Sql, Coneccion);
                command.Parameters.AddWithValue("@Oficina", Oficina ?? "");
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    Sucursal = reader["Sucursal"].ToString();
                }
                else
                {
                         Error = "Error.Oficina no encontrada. Sql:" + Sql;
                }
                reader.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }

        /// <summary>
        /// Finds the office of the branch whose credit-note series matches. Only Oficina is set,
        /// and it keeps its previous value when nothing matches.
        /// </summary>
        public void LeeSucursalNCredito(string Sucursal, string SerieNCredito, System.Data.SqlClient.SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                EspaciosBlanco eb = new EspaciosBlanco();

                string Ruta = System.Configuration.ConfigurationManager.AppSettings["DirectorioDefault"];
                R = Ruta + R;

                SqlDataReader reader = null;
                SqlCommand command = new SqlCommand("Select * From SACSucursal " +
                     " Where Sucursal = @Sucursal " +
                     " And SerieNCredito = @SerieNCredito ", Coneccion);
                command.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
                command.Parameters.AddWithValue("@SerieNCredito", SerieNCredito ?? "");
                reader = command.ExecuteReader();
                if (reader.HasRows)
                {
                    reader.Read();
                    Oficina = reader["Oficina"].ToString();
                }
                else
                {
                    Error = "Error.Sucursal no encontrada.";
                }
                reader.Close();
            }
            catch (Exception e)
            {
                Error = "Error." + e.Message;
            }
        }
    }
}
