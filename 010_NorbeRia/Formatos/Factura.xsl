<?xml version="1.0" encoding="UTF-8"?>
<!-- Printed form of a stamped invoice (SACOficinaSerie.CFDxsl): text lines for the PDF. Each %Campo%
     is written in by EspecialesPdf.ActualizaXsl; a line "[imagen]path" draws the QR code. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="text" encoding="UTF-8"/>
  <xsl:template match="/*">
    <xsl:text>%TipoDocumento% </xsl:text><xsl:value-of select="@Serie"/><xsl:value-of select="@Folio"/>
    <xsl:text>&#10;</xsl:text><xsl:value-of select="*[local-name()='Emisor']/@Nombre"/>
    <xsl:text>&#10;RFC: </xsl:text><xsl:value-of select="*[local-name()='Emisor']/@Rfc"/>
    <xsl:text>  Régimen fiscal: %RegimenFiscal_L%&#10;%cfdiEmisorDIR1% %cfdiEmisorDIR2% %cfdiEmisorDIR3% %cfdiEmisorDIR4%&#10;Tel. %Telefono%  %Email%  %Web%&#10;Expedido en: %cfdiEmisorExpedidoEn%&#10;Lugar de expedición: %LugarExpedicion_L%  Fecha: </xsl:text><xsl:value-of select="@Fecha"/>
    <xsl:text>&#10;&#10;Cliente: %Cliente%  </xsl:text><xsl:value-of select="*[local-name()='Receptor']/@Nombre"/>
    <xsl:text>&#10;RFC: </xsl:text><xsl:value-of select="*[local-name()='Receptor']/@Rfc"/>
    <xsl:text>  Uso CFDI: %UsoCFDI_L%&#10;%CFDIReceptorCalle% %CFDIReceptorColonia% %CFDIReceptorCiudad% %CFDIReceptorEstado% %CFDIReceptorPais% C.P. %CFDIReceptorCP%&#10;Tel. %TelefonoCliente%  %EmailCliente%&#10;Venta: %Sucursal%-%Caja%-%Venta%  Boleto: %Boleto%  Fecha de venta: %FechaVtaC%  Vendedor: %Vendedor%  Referencia: %Referencia%&#10;&#10;Cantidad  Unidad  Clave  Descripción  Precio  Importe&#10;</xsl:text>
    <xsl:for-each select="*[local-name()='Conceptos']/*">
      <xsl:value-of select="@Cantidad"/><xsl:text>  </xsl:text><xsl:value-of select="@ClaveUnidad"/><xsl:text>  </xsl:text><xsl:value-of select="@ClaveProdServ"/><xsl:text>  </xsl:text>
      <xsl:value-of select="@Descripcion"/><xsl:text>  </xsl:text><xsl:value-of select="@ValorUnitario"/><xsl:text>  </xsl:text><xsl:value-of select="@Importe"/><xsl:text>&#10;</xsl:text>
    </xsl:for-each>
    <xsl:text>&#10;Subtotal: </xsl:text><xsl:value-of select="@SubTotal"/>
    <xsl:if test="@Descuento"><xsl:text>&#10;Descuento: </xsl:text><xsl:value-of select="@Descuento"/></xsl:if>
    <xsl:for-each select="*[local-name()='Impuestos']/*[local-name()='Traslados']/*">
      <xsl:text>&#10;Impuesto </xsl:text><xsl:value-of select="@Impuesto"/><xsl:text> </xsl:text><xsl:value-of select="@TasaOCuota"/><xsl:text>: </xsl:text><xsl:value-of select="@Importe"/>
    </xsl:for-each>
    <xsl:text>&#10;Total: </xsl:text><xsl:value-of select="@Total"/><xsl:text> </xsl:text><xsl:value-of select="@Moneda"/>
    <xsl:text>&#10;%TolandeTro%&#10;Forma de pago: %FormaPago_L%  Método de pago: %MetodoPago_L%  Cuenta: %NumCtaPago%&#10;%Comentario%&#10;</xsl:text>
    <xsl:for-each select="*[local-name()='Complemento']/*[local-name()='TimbreFiscalDigital']">
      <xsl:text>&#10;Folio fiscal: </xsl:text><xsl:value-of select="@UUID"/>
      <xsl:text>&#10;Fecha de certificación: </xsl:text><xsl:value-of select="@FechaTimbrado"/>
      <xsl:text>&#10;Certificado del SAT: </xsl:text><xsl:value-of select="@NoCertificadoSAT"/>
      <xsl:text>&#10;Sello del SAT: </xsl:text><xsl:value-of select="@SelloSAT"/>
    </xsl:for-each>
    <xsl:text>&#10;Certificado del emisor: </xsl:text><xsl:value-of select="@NoCertificado"/>
    <xsl:text>&#10;Sello digital del CFDI: </xsl:text><xsl:value-of select="@Sello"/>
    <xsl:text>&#10;[imagen]%CodigoQR%&#10;Este documento es una representación impresa de un CFDI.&#10;%Cancelado%</xsl:text>
  </xsl:template>
</xsl:stylesheet>
