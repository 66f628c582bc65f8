-- Sample rows for trying the NorbeRia pages by hand: session DEMO, office 01 with series F,
-- customer C001 and its stamped sale 01-1-1-1-100 (invoice F21), mail through 127.0.0.1:2525.
-- Loading it again replaces them.
DELETE FROM SACSesion WHERE SesionId = 'DEMO'
DELETE FROM SACParam
DELETE FROM SACOficina WHERE Clave = '01'
DELETE FROM SACSucursal WHERE Sucursal = '01'
DELETE FROM SACOficinaSerie WHERE Oficina = '01'
DELETE FROM SACCliente WHERE Clave = 'C001'
DELETE FROM SACConsolidaVtaC WHERE Sucursal = '01'
DELETE FROM SACConsolidaVtaCFD WHERE Sucursal = '01'
INSERT INTO SACSesion (SesionId, Usuario) VALUES ('DEMO', 'CAJERO1')
INSERT INTO SACParam (DirectorioFactElectronica, DirectorioFacElectronicaAgeMes, MailServer, MailServerPort, ParamTicket, LlaveMaestra)
    VALUES ('/var/lib/NorbeRia/Archivos', 1, '127.0.0.1', 2525, 0, 0)
INSERT INTO SACOficina (Clave, Serie, CorreoFactElect, NombreFactElect, AsuntoFactElect, TextoFactElect, MailServer, MailServerPort, MailEnableSsl, MailEnableTls12)
    VALUES ('01', 'F', 'facturas@empresa.test', 'Empresa Ejemplo', 'Factura electronica', 'Gracias por su compra.', '127.0.0.1', 2525, 0, 0)
INSERT INTO SACSucursal (Sucursal, Oficina, Serie, SerieNCredito) VALUES ('01', '01', 'F', 'NC')
INSERT INTO SACOficinaSerie (Oficina, Serie, SerieNCredito, RFC, Emisor, CFDDirectorio, CFDPathDirFormatosSalida)
    VALUES ('01', 'F', 'NC', 'EKU9003173C9', 'Empresa Ejemplo', '/var/lib/NorbeRia/Certificados/', '/var/lib/NorbeRia/Archivos/')
INSERT INTO SACCliente (Clave, RFC, Oficina, Empresa, Email) VALUES ('C001', 'XAXX010101000', '01', 'Cliente Ejemplo', 'cliente@correo.test')
INSERT INTO SACConsolidaVtaC (Sucursal, Caja, CorteD, CorteT, Venta, Fecha, Hora, Cliente, Moneda, SubTotal, Total, IvaIncluido, NumFac, SerieCFD, FacturaCFD, Facturado, FechaFactura, AuxVta1)
    VALUES ('01', '1', '1', '1', '100', '2024-02-09', '2024-02-09 12:30:00', 'C001', 'PESOS', 100, 116, 16, 21, 'F', '21', 1, '2024-02-09', 'T-100')
INSERT INTO SACConsolidaVtaCFD (Sucursal, Caja, CorteD, CorteT, Venta, Folio, SerieCFD, FacturaCFD, NombreCFD, FechaAlta, TimbradoFolioFiscal, RFCEmisor, RFCReceptor)
    VALUES ('01', '1', '1', '1', '100', 1, 'F', '21', 'EKU9003173C9_FAC_F21_20240209.pdf', '2024-02-09', '6F1D7C2A-4B3E-4E8A-9C1D-2A5B7E9F0C31', 'EKU9003173C9', 'XAXX010101000')
GO
