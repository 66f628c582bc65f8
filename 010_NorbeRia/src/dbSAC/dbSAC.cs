using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Xml.Serialization;
using Dramerel.eFact.SDK4.CFDI;

namespace NorbeRia.dbSAC
{
	/// <summary>
	/// Namespace de Acceso a datos del Sistema SAC.
	/// </summary>

public class SACVtaD
{

	public string Modelo = "";
	public string ErrorC = "";
	public string ErrorI = "";
	public string ErrorR = "";
	public decimal TotalSubtotal;
	public decimal TotalDescuento;
	public decimal TotalImporteConceptoTraslado;
	public decimal TotalImporteTraslado;
	public decimal TotalImpuestoTrasladado;
	public decimal Descuento;
	public decimal SubTotalIva16;
	public decimal SubTotalIEPS01;
	public decimal SubTotalIEPS02;
	public decimal SubTotalIEPS03;
	public decimal SubTotalIEPS04;
	public decimal SubTotalIEPS05;
	public decimal PorcIva16;
	public decimal PorcIEPS01;
	public decimal PorcIEPS02;
	public decimal PorcIEPS03;
	public decimal PorcIEPS04;
	public decimal PorcIEPS05;
	public decimal IVAR;
	public decimal IEPSR;
	public decimal SubTotalIvaCero;
	private Int32 j;
	public bool ExisteIvaCero;
	public decimal BaseIva16;
	public decimal BaseIEPS01;
	public decimal BaseIEPS02;
	public decimal BaseIEPS03;
	public decimal BaseIEPS04;
	public decimal BaseIEPS05;
	public decimal BaseIva8;
	public decimal BaseImp;
	public decimal BaseRetencion;
	public decimal BaseISR;
	public decimal BaseIvaCero;
	public decimal BaseIvaExento;
	public decimal SubTotalIva8;
	private EspaciosBlanco espaciosblanco = new EspaciosBlanco();
	private StrWrite Str = new StrWrite();
	private string R = Globales.R;
	//Carga de objetos

	/// <summary>
	///  Obtiene la lista de objetos : SACVtaD 
	/// </summary>
	public List<ComprobanteConcepto> LeeConceptos(string Sucursal, string Caja, string CorteD, string CorteT, string Venta, int TipoIva, SqlConnection Coneccion, SqlConnection Coneccion1)
	{
	 ComprobanteConcepto Concepto = new ComprobanteConcepto();
	 var VConceptos = new List<ComprobanteConcepto>();

	 try
	 {
	  SqlDataReader Resultado = null;
	  SqlCommand Qry = new SqlCommand("Select distinct IepsPorc " +
		  " From SACConsolidaVtaD " +
		  "      Where Sucursal = @Sucursal " +
		  "		   And Caja = @Caja " +
		  "		   And CorteD = @CorteD " +
		  "		   And CorteT = @CorteT " +
		  "		   And Venta = @Venta " +
		  "		   And IepsPorc > 0 " +
		  "      Order By 1", Coneccion);
	  Qry.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
	  Qry.Parameters.AddWithValue("@Caja", Caja ?? "");
	  Qry.Parameters.AddWithValue("@CorteD", CorteD ?? "");
	  Qry.Parameters.AddWithValue("@CorteT", CorteT ?? "");
	  Qry.Parameters.AddWithValue("@Venta", Venta ?? "");
	  Resultado = Qry.ExecuteReader();
	  if (Resultado.HasRows)
	  {
	   while (Resultado.Read())
	   {
		j += 1;
		switch (j)
		{
		 case 1:
		  PorcIEPS01 = (decimal)Resultado["IepsPorc"];
		  break;
		 case 2:
		  PorcIEPS02 = (decimal)Resultado["IepsPorc"];
		  break;
		 case 3:
		  PorcIEPS03 = (decimal)Resultado["IepsPorc"];
		  break;
		 case 4:
		  PorcIEPS04 = (decimal)Resultado["IepsPorc"];
		  break;
		 case 5:
		  PorcIEPS05 = (decimal)Resultado["IepsPorc"];
		  break;
		}
		if (j > 5)
		{
		 break;
		}
	   }
	  }
	  Resultado.Close();
	  Resultado = null;

	  SqlCommand Consulta = new SqlCommand("Select *, " +
		"                        (((Cantidad*Precio*(1-PorcDesc/100)*(PorcIva/100)))) As IVA, " +
		"                        (((Cantidad*Precio*(1-PorcDesc/100)*(IEPSPorc/100)))) As IEPS " +
		"                  From SACConsolidaVtaD " +
		"                  Where Sucursal = @Sucursal " +
		"                   And Caja = @Caja " +
		"                   And CorteD = @CorteD " +
		"                   And CorteT = @CorteT " +
		"                   And Venta = @Venta", Coneccion);
	  Consulta.Parameters.AddWithValue("@Sucursal", Sucursal ?? "");
	  Consulta.Parameters.AddWithValue("@Caja", Caja ?? "");
	  Consulta.Parameters.AddWithValue("@CorteD", CorteD ?? "");
	  Consulta.Parameters.AddWithValue("@CorteT", CorteT ?? "");
	  Consulta.Parameters.AddWithValue("@Venta", Venta ?? "");
	  Resultado = Consulta.ExecuteReader();
	  if (Resultado.HasRows)
	  {
	   while (Resultado.Read())
	   {

		Concepto = new ComprobanteConcepto();
		IEPSR = 0;
		Concepto.Cantidad = Math.Round((decimal)Resultado["Cantidad"], 4, MidpointRounding.AwayFromZero);
		Concepto.Unidad = espaciosblanco.QuitaEspaciosBlanco(Resultado["Unidad"].ToString());
		Concepto.NoIdentificacion = Resultado["Producto"].ToString();
		Concepto.Descripcion = espaciosblanco.QuitaEspaciosBlanco(Resultado["ProductoNombre"].ToString());
		Concepto.ValorUnitario = Math.Round((decimal)Resultado["Precio"], 4, MidpointRounding.AwayFromZero);
		Concepto.Importe = Math.Round((decimal)Resultado["Cantidad"] * (decimal)Resultado["Precio"], 2, MidpointRounding.AwayFromZero);
		Concepto.Descuento = Math.Round((decimal)Resultado["Cantidad"] * (decimal)Resultado["Precio"] * (((decimal)Resultado["PorcDesc"]) / 100), 2, MidpointRounding.AwayFromZero);
		if (Concepto.Descuento > 0)
		{
		 Concepto.DescuentoSpecified = true;
		}
		Concepto.ClaveUnidad = Resultado["UnidadSAT"].ToString();
		Concepto.ClaveProdServ = Resultado["CodigoSAT"].ToString();
		if (Concepto.ClaveProdServ == "")
		{
		 Concepto.ClaveProdServ = "01010101";
		}

		Descuento = Concepto.Descuento;
		TotalSubtotal += Concepto.Importe;
		TotalDescuento += Concepto.Descuento;

		if ((decimal)Resultado["PorcDesc"] < 100)
		{
		 if (Math.Round((decimal)Resultado["PorcIva"], 2, MidpointRounding.AwayFromZero) > 0 ||
		  Math.Round((decimal)Resultado["IEPSPorc"], 2, MidpointRounding.AwayFromZero) > 0)
		 {
		  Concepto.Impuestos = new ComprobanteConceptoImpuestos();
		  Concepto.Impuestos.Traslados = new List<ComprobanteConceptoImpuestosTraslado>();
		  Concepto.ObjetoImp = "02";
		 }
		 else
		 {
		  Concepto.Impuestos = new ComprobanteConceptoImpuestos();
		  Concepto.Impuestos.Traslados = new List<ComprobanteConceptoImpuestosTraslado>();
		  Concepto.ObjetoImp = "02";
		 }
		}

		#region Calculo IEPS

		if (Math.Round((decimal)Resultado["IEPSPorc"], 2, MidpointRounding.AwayFromZero) > 0 && (decimal)Resultado["PorcDesc"] < 100)
		{
		 IEPSR = Math.Round((Concepto.Importe - Concepto.Descuento) * ((decimal)Resultado["IepsPorc"] / 100), 2, MidpointRounding.AwayFromZero);
		 TotalImporteConceptoTraslado += IEPSR;
		 Concepto.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado(){Base = Math.Round(Concepto.Importe - Concepto.Descuento, 4, MidpointRounding.AwayFromZero),
						   Impuesto = "003",
						   TipoFactor = "Tasa",
						   TasaOCuota = (Math.Round(((decimal)Resultado["IEPSPorc"]), 2, MidpointRounding.AwayFromZero) / 100).ToString().Replace(",", ".").PadRight(8, '0'),
						   Importe = IEPSR,
						   ImporteSpecified = true
		 });
		 if ((decimal)Resultado["IepsPorc"] == PorcIEPS01)
		 {
		  SubTotalIEPS01 += IEPSR;
		 }
		 else if ((decimal)Resultado["IepsPorc"] == PorcIEPS02)
		 {
		  SubTotalIEPS02 += IEPSR;
		 }
		 else if ((decimal)Resultado["IepsPorc"] == PorcIEPS03)
		 {
		  SubTotalIEPS03 += IEPSR;
		 }
		 else if ((decimal)Resultado["IepsPorc"] == PorcIEPS04)
		 {
		  SubTotalIEPS04 += IEPSR;
		 }
		 else if ((decimal)Resultado["IepsPorc"] == PorcIEPS05)
		 {
		  SubTotalIEPS05 += IEPSR;
		 }
		 if ((decimal)Resultado["IepsPorc"] == PorcIEPS01)
		 {
		  BaseIEPS01 += Math.Round(Concepto.Importe - Concepto.Descuento, 4, MidpointRounding.AwayFromZero);
		 }
		 else if ((decimal)Resultado["IepsPorc"] == PorcIEPS02)
		 {
		  BaseIEPS02 += Math.Round(Concepto.Importe - Concepto.Descuento, 4, MidpointRounding.AwayFromZero);
		 }
		 else if ((decimal)Resultado["IepsPorc"] == PorcIEPS03)
		 {
		  BaseIEPS03 += Math.Round(Concepto.Importe - Concepto.Descuento, 4, MidpointRounding.AwayFromZero);
		 }
		 else if ((decimal)Resultado["IepsPorc"] == PorcIEPS04)
		 {
		  BaseIEPS04 += Math.Round(Concepto.Importe - Concepto.Descuento, 4, MidpointRounding.AwayFromZero);
		 }
		 else if ((decimal)Resultado["IepsPorc"] == PorcIEPS05)
		 {
		  BaseIEPS05 += Math.Round(Concepto.Importe - Concepto.Descuento, 4, MidpointRounding.AwayFromZero);
		 }
		}

		#endregion

		#region CalculoIVA

		if (Math.Round((decimal)Resultado["PorcIva"], 2, MidpointRounding.AwayFromZero) > 0 && (decimal)Resultado["PorcDesc"] < 100)
		{
		 IVAR = Math.Round((Concepto.Importe - Concepto.Descuento + IEPSR) * ((decimal)Resultado["PorcIva"] / 100), 2, MidpointRounding.AwayFromZero);
		 TotalImporteConceptoTraslado += IVAR;
		 if (IVAR > 0)
		 {
		  Concepto.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado(){Base = Math.Round(Concepto.Importe - Concepto.Descuento + IEPSR, 2, MidpointRounding.AwayFromZero),
						   Impuesto = "002",
						   TipoFactor = "Tasa",
						   TasaOCuota = (Math.Round(((decimal)Resultado["PorcIva"]), 2, MidpointRounding.AwayFromZero) / 100).ToString().Replace(",", ".").PadRight(8, '0'),
						   Importe = IVAR,
						   ImporteSpecified = true
		  });
		  if ((decimal)Resultado["PorcIva"] == 16)
		  {
		   SubTotalIva16 += IVAR;
		  }
		  if ((decimal)Resultado["PorcIva"] == 8)
		  {
		   SubTotalIva8 += IVAR;
		  }
		  if ((decimal)Resultado["PorcIva"] == 16)
		  {
		   BaseIva16 += Math.Round(Concepto.Importe - Concepto.Descuento + IEPSR, 2, MidpointRounding.AwayFromZero);
		  }
		  if ((decimal)Resultado["PorcIva"] == 8)
		  {
		   BaseIva8 += Math.Round(Concepto.Importe - Concepto.Descuento + IEPSR, 2, MidpointRounding.AwayFromZero);
		  }
		 }
		}

		#endregion

		if ((decimal)Resultado["IVA"] > 0)
		{
		}
		else if (TipoIva == 0 && (Concepto.Importe - Concepto.Descuento + IEPSR) > 0)
		{
		 ExisteIvaCero = true;
		 Concepto.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado(){Base = Math.Round(Concepto.Importe - Concepto.Descuento + IEPSR, 2, MidpointRounding.AwayFromZero),
						   Impuesto = "002",
						   TipoFactor = "Tasa",
						   TasaOCuota = "0.000000",
						   Importe = 0,
						   ImporteSpecified = true
		 });
		 SubTotalIvaCero += Math.Round(Concepto.Importe - Concepto.Descuento + IEPSR, 2, MidpointRounding.AwayFromZero);
		 BaseIvaCero += Math.Round(Concepto.Importe - Concepto.Descuento + IEPSR, 2, MidpointRounding.AwayFromZero);
		}
		else if (TipoIva == 1 && (Concepto.Importe - Concepto.Descuento + IEPSR) > 0)
		{
		 Concepto.Impuestos.Traslados.Add(new ComprobanteConceptoImpuestosTraslado(){Base = Math.Round(Concepto.Importe - Concepto.Descuento + IEPSR, 2, MidpointRounding.AwayFromZero),
						   Impuesto = "002",
						   TipoFactor = "Exento",
						   ImporteSpecified = false
		 });
		 BaseIvaExento += Math.Round(Concepto.Importe - Concepto.Descuento + IEPSR, 4, MidpointRounding.AwayFromZero);
		}
		else
		{
		 Concepto.ObjetoImp = "01";
		}


		VConceptos.Add(Concepto);
	   }
	  }
	  else
	  {
	   ErrorC = "Error.Datos de la Factura SACVtaD-Conceptos vacios";
	  }
	  Resultado.Close();
	  return VConceptos;
	 }
	 catch (Exception ex)
	 {
	  ErrorC = "Error." + ex.Message;
	  return VConceptos;
	 }
	}

	/// <summary>
	///  Obtiene la lista de objetos : SACVtaD 
	/// </summary>
	public List<ComprobanteImpuestosTraslado> LeeImpuestos(string Sucursal, string Caja, string CorteD, string CorteT, string Venta, decimal PorcIEPS01, decimal PorcIEPS02,
	 decimal PorcIEPS03, decimal PorcIEPS04, decimal PorcIEPS05, decimal SubTotalIva16, decimal SubTotalIEPS01, decimal SubTotalIEPS02,
	 decimal SubTotalIEPS03, decimal SubTotalIEPS04, decimal SubTotalIEPS05, bool ExisteIvaCero, decimal SubTotalIvaCero, decimal SubTotalIva8,
	 decimal BaseIva16, decimal BaseIEPS01, decimal BaseIEPS02, decimal BaseIEPS03, decimal BaseIEPS04, decimal BaseIEPS05, decimal BaseIva8,
	 decimal BaseIvaCero, decimal BaseIvaExento, SqlConnection Coneccion)
	{
	 ComprobanteImpuestosTraslado Impuesto = new ComprobanteImpuestosTraslado();
	 var VImpuestos = new List<ComprobanteImpuestosTraslado>();

	 try
	 {

	  ErrorI = "";



	  if (SubTotalIEPS01 > 0)
	  {
	   Impuesto = new ComprobanteImpuestosTraslado();
	   Impuesto.Importe = Math.Round(SubTotalIEPS01, 2, MidpointRounding.AwayFromZero);
	   Impuesto.ImporteSpecified = true;
	   Impuesto.Impuesto = "003";
	   Impuesto.TasaOCuota = (PorcIEPS01 / 100).ToString().Replace(",", ".").PadRight(8, '0');
	   Impuesto.TasaOCuotaSpecified = true;
	   Impuesto.TipoFactor = "Tasa";
	   Impuesto.Base = Math.Round(BaseIEPS01, 2, MidpointRounding.AwayFromZero);
	   TotalImpuestoTrasladado += Impuesto.Importe;
	   VImpuestos.Add(Impuesto);
	  }
	  if (SubTotalIEPS02 > 0)
	  {
	   Impuesto = new ComprobanteImpuestosTraslado();
	   Impuesto.Importe = Math.Round(SubTotalIEPS02, 2, MidpointRounding.AwayFromZero);
	   Impuesto.ImporteSpecified = true;
	   Impuesto.Impuesto = "003";
	   Impuesto.TasaOCuota = (PorcIEPS02 / 100).ToString().Replace(",", ".").PadRight(8, '0');
	   Impuesto.TasaOCuotaSpecified = true;
	   Impuesto.TipoFactor = "Tasa";
	   Impuesto.Base = Math.Round(BaseIEPS02, 2, MidpointRounding.AwayFromZero);

	   TotalImpuestoTrasladado += Impuesto.Importe;
	   VImpuestos.Add(Impuesto);
	  }
	  if (SubTotalIEPS03 > 0)
	  {
	   Impuesto = new ComprobanteImpuestosTraslado();
	   Impuesto.Importe = Math.Round(SubTotalIEPS03, 2, MidpointRounding.AwayFromZero);
	   Impuesto.ImporteSpecified = true;
	   Impuesto.Impuesto = "003";
	   Impuesto.TasaOCuota = (PorcIEPS03 / 100).ToString().Replace(",", ".").PadRight(8, '0');
	   Impuesto.TasaOCuotaSpecified = true;
	   Impuesto.TipoFactor = "Tasa";
	   Impuesto.Base = Math.Round(BaseIEPS03, 2, MidpointRounding.AwayFromZero);

	   TotalImpuestoTrasladado += Impuesto.Importe;
	   VImpuestos.Add(Impuesto);
	  }
	  if (SubTotalIEPS04 > 0)
	  {
	   Impuesto = new ComprobanteImpuestosTraslado();
	   Impuesto.Importe = Math.Round(SubTotalIEPS04, 2, MidpointRounding.AwayFromZero);
	   Impuesto.ImporteSpecified = true;
	   Impuesto.Impuesto = "003";
	   Impuesto.TasaOCuota = (PorcIEPS04 / 100).ToString().Replace(",", ".").PadRight(8, '0');
	   Impuesto.TasaOCuotaSpecified = true;
	   Impuesto.TipoFactor = "Tasa";
	   Impuesto.Base = Math.Round(BaseIEPS04, 2, MidpointRounding.AwayFromZero);

	   TotalImpuestoTrasladado += Impuesto.Importe;
	   VImpuestos.Add(Impuesto);
	  }
	  if (SubTotalIEPS05 > 0)
	  {
	   Impuesto = new ComprobanteImpuestosTraslado();
	   Impuesto.Importe = Math.Round(SubTotalIEPS05, 2, MidpointRounding.AwayFromZero);
	   Impuesto.ImporteSpecified = true;
	   Impuesto.Impuesto = "003";
	   Impuesto.TasaOCuota = (PorcIEPS05 / 100).ToString().Replace(",", ".").PadRight(8, '0');
	   Impuesto.TasaOCuotaSpecified = true;
	   Impuesto.TipoFactor = "Tasa";
	   Impuesto.Base = Math.Round(BaseIEPS05, 2, MidpointRounding.AwayFromZero);

	   TotalImpuestoTrasladado += Impuesto.Importe;
	   VImpuestos.Add(Impuesto);
	  }
	  if (SubTotalIva16 > 0)
	  {
	   Impuesto = new ComprobanteImpuestosTraslado();
	   Impuesto.Importe = Math.Round(SubTotalIva16, 2, MidpointRounding.AwayFromZero);
	   Impuesto.ImporteSpecified = true;
	   Impuesto.Impuesto = "002";
	   Impuesto.TasaOCuota = (0.1600).ToString().Replace(",", ".").PadRight(8, '0');
	   Impuesto.TasaOCuotaSpecified = true;
	   Impuesto.TipoFactor = "Tasa";
	   Impuesto.Base = Math.Round(BaseIva16, 2, MidpointRounding.AwayFromZero);
	   TotalImpuestoTrasladado += Impuesto.Importe;
	   VImpuestos.Add(Impuesto);
	  }
	  if (SubTotalIva8 > 0)
	  {
	   Impuesto = new ComprobanteImpuestosTraslado();
	   Impuesto.Importe = Math.Round(SubTotalIva8, 2, MidpointRounding.AwayFromZero);
	   Impuesto.ImporteSpecified = true;
	   Impuesto.Impuesto = "002";
	   Impuesto.TasaOCuota = (0.0800).ToString().Replace(",", ".").PadRight(8, '0');
	   Impuesto.TasaOCuotaSpecified = true;
	   Impuesto.TipoFactor = "Tasa";
	   Impuesto.Base = Math.Round(BaseIva8, 2, MidpointRounding.AwayFromZero);
	   TotalImpuestoTrasladado += Impuesto.Importe;
	   VImpuestos.Add(Impuesto);
	  }
	  if (ExisteIvaCero)
	  {
	   Impuesto = new ComprobanteImpuestosTraslado();
	   Impuesto.Importe = 0;
	   Impuesto.ImporteSpecified = true;
	   Impuesto.Impuesto = "002";
	   Impuesto.TasaOCuota = "0.000000";
	   Impuesto.TasaOCuotaSpecified = true;
	   Impuesto.TipoFactor = "Tasa";
	   Impuesto.Base = Math.Round(BaseIvaCero, 2, MidpointRounding.AwayFromZero);
	   VImpuestos.Add(Impuesto);
	  }
	  if (BaseIvaExento > 0)
	  {
	   Impuesto = new ComprobanteImpuestosTraslado();
	   Impuesto.Importe = 0;
	   Impuesto.ImporteSpecified = false;
	   Impuesto.Impuesto = "002";
	   Impuesto.TasaOCuota = "0.000000";
	   Impuesto.TasaOCuotaSpecified = false;
	   Impuesto.TipoFactor = "Exento";
	   Impuesto.Base = Math.Round(BaseIvaExento, 2, MidpointRounding.AwayFromZero);
	   VImpuestos.Add(Impuesto);
	  }
	  return VImpuestos;
	 }
	 catch (Exception ex)
	 {
	  ErrorI = "Error." + ex.Message;
	  return VImpuestos;
	 }
	}
	#region Lee Claves

	/// <summary>
	/// Con la unidad obtiene la clave segun tabla SAT
	/// </summary>

	private string ObtieneClaveUnidad(string Unidad, SqlConnection Coneccion)
	{
	 string RtClaveUnidad = "";
	 try
	 {


	  SqlDataReader Resultado = null;
	  SqlCommand Qry = new SqlCommand("Select CodigoSAT " +
		"  From SACUnidad Where Nombre = @Nombre ", Coneccion);
	  Qry.Parameters.AddWithValue("@Nombre", Unidad ?? "");
	  Resultado = Qry.ExecuteReader();
	  if (Resultado.HasRows)
	  {
	   Resultado.Read();
	   RtClaveUnidad = Resultado["CodigoSAT"].ToString();
	   Resultado.Close();
	  }
	  else
	  {
	   RtClaveUnidad = "ZZ";
	  }
	  Resultado.Close();

	  return RtClaveUnidad;
	 }
	 catch (Exception)
	 {
	  return "";
	 }
	}
	#endregion
}
}

	/// <remarks/>
	[System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.buzonfiscal.com/ns/addenda/bf/2")]
	[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    
[System.SerializableAttribute()]
public enum DescripcionType {
    
    /// <remarks/>
    Factura,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Nota de Credito")]
    NotadeCredito,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Nota de Cargo")]
    NotadeCargo,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Recibo de Honorarios")]
    RecibodeHonorarios,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Recibo de Arrendamiento")]
    RecibodeArrendamiento,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Carta Porte")]
    CartaPorte,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Comprobante Simplificado")]
    ComprobanteSimplificado,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Donativo Deducible")]
    DonativoDeducible,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Estado de Cuenta")]
    EstadodeCuenta,
    
    /// <remarks/>
    [System.Xml.Serialization.XmlEnumAttribute("Comprobante Fiscal Digital para el Sector Primario")]
    ComprobanteFiscalDigitalparaelSectorPrimario,
}

/// <remarks/>
[System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.buzonfiscal.com/ns/addenda/bf/2")]
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
[System.SerializableAttribute()]
public enum NombreCortoType {
    
    /// <remarks/>
    FAC,
    
    /// <remarks/>
    NCR,
    
    /// <remarks/>
    NCA,
    
    /// <remarks/>
    RHO,
    
    /// <remarks/>
    RAR,
    
    /// <remarks/>
    CPO,
    
    /// <remarks/>
    CSI,
    
    /// <remarks/>
    DDE,
    
    /// <remarks/>
    SP,
}

/// <remarks/>
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.buzonfiscal.com/ns/addenda/bf/2")]
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
[System.SerializableAttribute()]
public enum RetencionTypeImpuesto {
    
    /// <remarks/>
    ISR,
    
    /// <remarks/>
    IVA,
}
