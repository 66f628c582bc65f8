<?xml version="1.0" encoding="UTF-8"?>
<!-- Cadena original del TimbreFiscalDigital 1.0: las reglas de cadenaoriginal_TFD_1_1.xslt sirven para ambas versiones. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:include href="cadenaoriginal_TFD_1_1.xslt"/>
</xsl:stylesheet>
