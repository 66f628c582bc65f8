<?xml version="1.0" encoding="UTF-8"?>
<!-- Cadena original del complemento de certificación digital del SAT (TimbreFiscalDigital 1.1):
     ||Version|UUID|FechaTimbrado|RfcProvCertif|Leyenda|SelloCFD|NoCertificadoSAT||, sin los atributos ausentes.
     También da la del TimbreFiscalDigital 1.0: ||version|UUID|FechaTimbrado|selloCFD|noCertificadoSAT||. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform"
  xmlns:tfd="http://www.sat.gob.mx/TimbreFiscalDigital">
  <xsl:output method="text" version="1.0" encoding="UTF-8" indent="no"/>
  <xsl:template match="@*">|<xsl:value-of select="normalize-space(.)"/></xsl:template>
  <xsl:template match="/">|<xsl:apply-templates select="//tfd:TimbreFiscalDigital[1]"/>||</xsl:template>
  <xsl:template match="tfd:TimbreFiscalDigital">
    <xsl:apply-templates select="@Version | @version"/><xsl:apply-templates select="@UUID"/><xsl:apply-templates select="@FechaTimbrado"/>
    <xsl:apply-templates select="@RfcProvCertif"/><xsl:apply-templates select="@Leyenda"/><xsl:apply-templates select="@SelloCFD | @selloCFD"/>
    <xsl:apply-templates select="@NoCertificadoSAT | @noCertificadoSAT"/>
  </xsl:template>
</xsl:stylesheet>
