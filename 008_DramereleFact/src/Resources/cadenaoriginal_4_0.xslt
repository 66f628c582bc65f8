<?xml version="1.0" encoding="UTF-8"?>
<!-- Cadena original de un CFDI 4.0 y 3.3 (Anexo 20): nodos del comprobante y nómina 1.2.
     Los atributos ausentes no aparecen; cadenaoriginal_3_3.xslt incluye esta hoja. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
  xmlns:cfdi="http://www.sat.gob.mx/cfd/4" xmlns:c3="http://www.sat.gob.mx/cfd/3" xmlns:nomina12="http://www.sat.gob.mx/nomina12">
  <xsl:output method="text" version="1.0" encoding="UTF-8" indent="no"/>
  <xsl:template match="@*">|<xsl:value-of select="normalize-space(.)"/></xsl:template>
  <xsl:template match="/">|<xsl:apply-templates select="/cfdi:Comprobante | /c3:Comprobante"/>||</xsl:template>
  <xsl:template match="cfdi:Comprobante | c3:Comprobante">
    <xsl:apply-templates select="@Version"/><xsl:apply-templates select="@Serie"/><xsl:apply-templates select="@Folio"/>
    <xsl:apply-templates select="@Fecha"/><xsl:apply-templates select="@FormaPago"/><xsl:apply-templates select="@NoCertificado"/>
    <xsl:apply-templates select="@CondicionesDePago"/><xsl:apply-templates select="@SubTotal"/><xsl:apply-templates select="@Descuento"/>
    <xsl:apply-templates select="@Moneda"/><xsl:apply-templates select="@TipoCambio"/><xsl:apply-templates select="@Total"/>
    <xsl:apply-templates select="@TipoDeComprobante"/><xsl:apply-templates select="@Exportacion"/><xsl:apply-templates select="@MetodoPago"/>
    <xsl:apply-templates select="@LugarExpedicion"/><xsl:apply-templates select="@Confirmacion"/>
    <xsl:for-each select="cfdi:InformacionGlobal | c3:InformacionGlobal">
      <xsl:apply-templates select="@Periodicidad"/><xsl:apply-templates select="@Meses"/><xsl:apply-templates select="@Año"/>
    </xsl:for-each>
    <xsl:for-each select="cfdi:CfdiRelacionados | c3:CfdiRelacionados">
      <xsl:apply-templates select="@TipoRelacion"/><xsl:apply-templates select="cfdi:CfdiRelacionado/@UUID | c3:CfdiRelacionado/@UUID"/>
    </xsl:for-each>
    <xsl:for-each select="cfdi:Emisor | c3:Emisor">
      <xsl:apply-templates select="@Rfc"/><xsl:apply-templates select="@Nombre"/><xsl:apply-templates select="@RegimenFiscal"/>
      <xsl:apply-templates select="@FacAtrAdquirente"/>
    </xsl:for-each>
    <xsl:for-each select="cfdi:Receptor | c3:Receptor">
      <xsl:apply-templates select="@Rfc"/><xsl:apply-templates select="@Nombre"/><xsl:apply-templates select="@DomicilioFiscalReceptor"/>
      <xsl:apply-templates select="@ResidenciaFiscal"/><xsl:apply-templates select="@NumRegIdTrib"/>
      <xsl:apply-templates select="@RegimenFiscalReceptor"/><xsl:apply-templates select="@UsoCFDI"/>
    </xsl:for-each>
    <xsl:for-each select="cfdi:Conceptos/cfdi:Concepto | c3:Conceptos/c3:Concepto">
      <xsl:apply-templates select="@ClaveProdServ"/><xsl:apply-templates select="@NoIdentificacion"/><xsl:apply-templates select="@Cantidad"/>
      <xsl:apply-templates select="@ClaveUnidad"/><xsl:apply-templates select="@Unidad"/><xsl:apply-templates select="@Descripcion"/>
      <xsl:apply-templates select="@ValorUnitario"/><xsl:apply-templates select="@Importe"/><xsl:apply-templates select="@Descuento"/>
      <xsl:apply-templates select="@ObjetoImp"/>
      <xsl:for-each select="cfdi:Impuestos/cfdi:Traslados/cfdi:Traslado | cfdi:Impuestos/cfdi:Retenciones/cfdi:Retencion | c3:Impuestos/c3:Traslados/c3:Traslado | c3:Impuestos/c3:Retenciones/c3:Retencion">
        <xsl:apply-templates select="@Base"/><xsl:apply-templates select="@Impuesto"/><xsl:apply-templates select="@TipoFactor"/>
        <xsl:apply-templates select="@TasaOCuota"/><xsl:apply-templates select="@Importe"/>
      </xsl:for-each>
      <xsl:for-each select="cfdi:ACuentaTerceros | c3:ACuentaTerceros">
        <xsl:apply-templates select="@RfcACuentaTerceros"/><xsl:apply-templates select="@NombreACuentaTerceros"/>
        <xsl:apply-templates select="@RegimenFiscalACuentaTerceros"/><xsl:apply-templates select="@DomicilioFiscalACuentaTerceros"/>
      </xsl:for-each>
      <xsl:apply-templates select="cfdi:InformacionAduanera/@NumeroPedimento | c3:InformacionAduanera/@NumeroPedimento"/>
      <xsl:apply-templates select="cfdi:CuentaPredial/@Numero | c3:CuentaPredial/@Numero"/>
    </xsl:for-each>
    <xsl:for-each select="cfdi:Impuestos | c3:Impuestos">
      <xsl:for-each select="cfdi:Retenciones/cfdi:Retencion | c3:Retenciones/c3:Retencion">
        <xsl:apply-templates select="@Impuesto"/><xsl:apply-templates select="@Importe"/>
      </xsl:for-each>
      <xsl:apply-templates select="@TotalImpuestosRetenidos"/>
      <xsl:for-each select="cfdi:Traslados/cfdi:Traslado | c3:Traslados/c3:Traslado">
        <xsl:apply-templates select="@Base"/><xsl:apply-templates select="@Impuesto"/><xsl:apply-templates select="@TipoFactor"/>
        <xsl:apply-templates select="@TasaOCuota"/><xsl:apply-templates select="@Importe"/>
      </xsl:for-each>
      <xsl:apply-templates select="@TotalImpuestosTrasladados"/>
    </xsl:for-each>
    <xsl:apply-templates select="cfdi:Complemento/* | c3:Complemento/*"/>
  </xsl:template>
  <xsl:template match="nomina12:Nomina">
    <xsl:apply-templates select="@Version"/><xsl:apply-templates select="@TipoNomina"/><xsl:apply-templates select="@FechaPago"/>
    <xsl:apply-templates select="@FechaInicialPago"/><xsl:apply-templates select="@FechaFinalPago"/><xsl:apply-templates select="@NumDiasPagados"/>
    <xsl:apply-templates select="@TotalPercepciones"/><xsl:apply-templates select="@TotalDeducciones"/><xsl:apply-templates select="@TotalOtrosPagos"/>
    <xsl:for-each select="nomina12:Emisor">
      <xsl:apply-templates select="@Curp"/><xsl:apply-templates select="@RegistroPatronal"/><xsl:apply-templates select="@RfcPatronOrigen"/>
      <xsl:apply-templates select="nomina12:EntidadSNCF/@OrigenRecurso"/><xsl:apply-templates select="nomina12:EntidadSNCF/@MontoRecursoPropio"/>
    </xsl:for-each>
    <xsl:for-each select="nomina12:Receptor">
      <xsl:apply-templates select="@Curp"/><xsl:apply-templates select="@NumSeguridadSocial"/><xsl:apply-templates select="@FechaInicioRelLaboral"/>
      <xsl:apply-templates select="@Antigüedad"/><xsl:apply-templates select="@TipoContrato"/><xsl:apply-templates select="@Sindicalizado"/>
      <xsl:apply-templates select="@TipoJornada"/><xsl:apply-templates select="@TipoRegimen"/><xsl:apply-templates select="@NumEmpleado"/>
      <xsl:apply-templates select="@Departamento"/><xsl:apply-templates select="@Puesto"/><xsl:apply-templates select="@RiesgoPuesto"/>
      <xsl:apply-templates select="@PeriodicidadPago"/><xsl:apply-templates select="@Banco"/><xsl:apply-templates select="@CuentaBancaria"/>
      <xsl:apply-templates select="@SalarioBaseCotApor"/><xsl:apply-templates select="@SalarioDiarioIntegrado"/><xsl:apply-templates select="@ClaveEntFed"/>
      <xsl:for-each select="nomina12:SubContratacion">
        <xsl:apply-templates select="@RfcLabora"/><xsl:apply-templates select="@PorcentajeTiempo"/>
      </xsl:for-each>
    </xsl:for-each>
    <xsl:for-each select="nomina12:Percepciones">
      <xsl:apply-templates select="@TotalSueldos"/><xsl:apply-templates select="@TotalSeparacionIndemnizacion"/>
      <xsl:apply-templates select="@TotalJubilacionPensionRetiro"/><xsl:apply-templates select="@TotalGravado"/><xsl:apply-templates select="@TotalExento"/>
      <xsl:for-each select="nomina12:Percepcion">
        <xsl:apply-templates select="@TipoPercepcion"/><xsl:apply-templates select="@Clave"/><xsl:apply-templates select="@Concepto"/>
        <xsl:apply-templates select="@ImporteGravado"/><xsl:apply-templates select="@ImporteExento"/>
        <xsl:apply-templates select="nomina12:AccionesOTitulos/@ValorMercado"/><xsl:apply-templates select="nomina12:AccionesOTitulos/@PrecioAlOtorgarse"/>
        <xsl:for-each select="nomina12:HorasExtra">
          <xsl:apply-templates select="@Dias"/><xsl:apply-templates select="@TipoHoras"/><xsl:apply-templates select="@HorasExtra"/>
          <xsl:apply-templates select="@ImportePagado"/>
        </xsl:for-each>
      </xsl:for-each>
      <xsl:for-each select="nomina12:JubilacionPensionRetiro">
        <xsl:apply-templates select="@TotalUnaExhibicion"/><xsl:apply-templates select="@TotalParcialidad"/><xsl:apply-templates select="@MontoDiario"/>
        <xsl:apply-templates select="@IngresoAcumulable"/><xsl:apply-templates select="@IngresoNoAcumulable"/>
      </xsl:for-each>
      <xsl:for-each select="nomina12:SeparacionIndemnizacion">
        <xsl:apply-templates select="@TotalPagado"/><xsl:apply-templates select="@NumAñosServicio"/><xsl:apply-templates select="@UltimoSueldoMensOrd"/>
        <xsl:apply-templates select="@IngresoAcumulable"/><xsl:apply-templates select="@IngresoNoAcumulable"/>
      </xsl:for-each>
    </xsl:for-each>
    <xsl:for-each select="nomina12:Deducciones">
      <xsl:apply-templates select="@TotalOtrasDeducciones"/><xsl:apply-templates select="@TotalImpuestosRetenidos"/>
      <xsl:for-each select="nomina12:Deduccion">
        <xsl:apply-templates select="@TipoDeduccion"/><xsl:apply-templates select="@Clave"/><xsl:apply-templates select="@Concepto"/>
        <xsl:apply-templates select="@Importe"/>
      </xsl:for-each>
    </xsl:for-each>
    <xsl:for-each select="nomina12:OtrosPagos/nomina12:OtroPago">
      <xsl:apply-templates select="@TipoOtroPago"/><xsl:apply-templates select="@Clave"/><xsl:apply-templates select="@Concepto"/>
      <xsl:apply-templates select="@Importe"/><xsl:apply-templates select="nomina12:SubsidioAlEmpleo/@SubsidioCausado"/>
      <xsl:for-each select="nomina12:CompensacionSaldosAFavor">
        <xsl:apply-templates select="@SaldoAFavor"/><xsl:apply-templates select="@Año"/><xsl:apply-templates select="@RemanenteSalFav"/>
      </xsl:for-each>
    </xsl:for-each>
    <xsl:for-each select="nomina12:Incapacidades/nomina12:Incapacidad">
      <xsl:apply-templates select="@DiasIncapacidad"/><xsl:apply-templates select="@TipoIncapacidad"/><xsl:apply-templates select="@ImporteMonetario"/>
    </xsl:for-each>
  </xsl:template>
  <xsl:template match="*"/>
</xsl:stylesheet>
