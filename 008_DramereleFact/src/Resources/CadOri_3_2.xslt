<?xml version="1.0" encoding="UTF-8"?>
<!-- Cadena original de un CFD/CFDI 3.2 (Anexo 20, atributos en minúsculas): comprobante, emisor, receptor, conceptos e impuestos. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns:cfdi="http://www.sat.gob.mx/cfd/3">
  <xsl:output method="text" version="1.0" encoding="UTF-8" indent="no"/>
  <xsl:template match="@*">|<xsl:value-of select="normalize-space(.)"/></xsl:template>
  <xsl:template match="/">|<xsl:apply-templates select="/cfdi:Comprobante"/>||</xsl:template>
  <xsl:template match="cfdi:Comprobante">
    <xsl:apply-templates select="@version"/><xsl:apply-templates select="@fecha"/><xsl:apply-templates select="@tipoDeComprobante"/>
    <xsl:apply-templates select="@formaDePago"/><xsl:apply-templates select="@condicionesDePago"/><xsl:apply-templates select="@subTotal"/>
    <xsl:apply-templates select="@descuento"/><xsl:apply-templates select="@TipoCambio"/><xsl:apply-templates select="@Moneda"/>
    <xsl:apply-templates select="@total"/><xsl:apply-templates select="@metodoDePago"/><xsl:apply-templates select="@LugarExpedicion"/>
    <xsl:apply-templates select="@NumCtaPago"/>
    <xsl:for-each select="cfdi:Emisor">
      <xsl:apply-templates select="@rfc"/><xsl:apply-templates select="@nombre"/><xsl:apply-templates select="cfdi:RegimenFiscal/@Regimen"/>
    </xsl:for-each>
    <xsl:apply-templates select="cfdi:Receptor/@rfc"/><xsl:apply-templates select="cfdi:Receptor/@nombre"/>
    <xsl:for-each select="cfdi:Conceptos/cfdi:Concepto">
      <xsl:apply-templates select="@cantidad"/><xsl:apply-templates select="@unidad"/><xsl:apply-templates select="@noIdentificacion"/>
      <xsl:apply-templates select="@descripcion"/><xsl:apply-templates select="@valorUnitario"/><xsl:apply-templates select="@importe"/>
    </xsl:for-each>
    <xsl:for-each select="cfdi:Impuestos">
      <xsl:for-each select="cfdi:Retenciones/cfdi:Retencion">
        <xsl:apply-templates select="@impuesto"/><xsl:apply-templates select="@importe"/>
      </xsl:for-each>
      <xsl:apply-templates select="@totalImpuestosRetenidos"/>
      <xsl:for-each select="cfdi:Traslados/cfdi:Traslado">
        <xsl:apply-templates select="@impuesto"/><xsl:apply-templates select="@tasa"/><xsl:apply-templates select="@importe"/>
      </xsl:for-each>
      <xsl:apply-templates select="@totalImpuestosTrasladados"/>
    </xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
