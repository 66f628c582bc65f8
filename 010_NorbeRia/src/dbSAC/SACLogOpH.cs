/*
 * Marks a point-of-sale operation log entry as invoiced by writing the CFDI series and number onto
 * it. ActualizaLogOpH reports failure only through the Error field, which it clears at the start
 * of each call.
 */
using System;
using System.Data.SqlClient;
namespace NorbeRia.dbSAC
{
    public class SACLogOpH
    {
        #region Variables
        public string Error = "";
        #endregion

        #region Funciones
        /// <summary>
        /// Updates only the row with the highest Folio among those sharing the given Sucursal,
        /// Caja, CorteD, CorteT and Venta, found through the correlated subquery on alias B;
        /// earlier folios of the same sale stay as they are. When no row matches, nothing changes
        /// and Error stays empty.
        /// </summary>
        public void ActualizaLogOpH(string Sucursal, string Caja, string CorteD, string CorteT, string Venta, string Serie, string Factura, SqlConnection Coneccion)
        {
            try
            {
                Error = "";
                SqlCommand DCommand = new SqlCommand("Update SACLogOperacionH Set Facturado = 1, SerieCFD = @SerieCFD, FacturaCFD = @FacturaCFD Where Sucursal = @Sucursal" +
                                                     "   And Caja = @Caja" +
                                                     "   And CorteD = @CorteD" +
                                                     "   And CorteT = @CorteT" +
                                                     "   And Venta = @Venta" +
                                                     "   And Folio = (Select Max(Folio) From SACLogOperacionH B " +
                                                     "   Where SACLogOperacionH.Sucursal = B.Sucursal " +
                                                     "     And SACLogOperacionH.Caja = B.Caja " +
                                                     "     And SACLogOperacionH.CorteD = B.CorteD " +
                                                     "     And SACLogOperacionH.CorteT = B.CorteT " +
                                                     "     And SACLogOperacionH.Venta = B.Venta)",
                                                     Coneccion);
                DCommand.Parameters.Add("@SerieCFD", System.Data.SqlDbType.VarChar).Value = Serie;
                DCommand.Parameters.Add("@FacturaCFD", System.Data.SqlDbType.VarChar).Value = Factura;
                DCommand.Parameters.Add("@Sucursal", System.Data.SqlDbType.VarChar).Value = Sucursal ?? "";
                DCommand.Parameters.Add("@Caja", System.Data.SqlDbType.VarChar).Value = Caja ?? "";
                DCommand.Parameters.Add("@CorteD", System.Data.SqlDbType.VarChar).Value = CorteD ?? "";
                DCommand.Parameters.Add("@CorteT", System.Data.SqlDbType.VarChar).Value = CorteT ?? "";
                DCommand.Parameters.Add("@Venta", System.Data.SqlDbType.VarChar).Value = Venta ?? "";
                DCommand.ExecuteNonQuery();
            }
            catch (Exception ex) 
            {
                // Any SQL error is caught and only recorded here, so callers must check Error
                // after the call to know whether the update ran.
                Error = "Error." + ex.Message;
            }

        }
        #endregion

    }
}
