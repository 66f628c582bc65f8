<?xml version="1.0" encoding="UTF-8"?>
<!-- Cadena original de un CFDI 3.3: las reglas de cadenaoriginal_4_0.xslt sirven para ambas versiones. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:include href="cadenaoriginal_4_0.xslt"/>
</xsl:stylesheet>
