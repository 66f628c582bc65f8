-- DBSAC7: the tables of the SAC database that the NorbeRia pages read and write,
-- with the columns their code uses. Plain T-SQL, loaded through the SQL Server stand-in;
-- loading it again keeps the tables that exist.

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sac')
CREATE TABLE SAC (
    DBVersionFecha varchar(20) NULL
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacsesion')
CREATE TABLE SACSesion (
    SesionId varchar(50) NOT NULL PRIMARY KEY,
    Usuario varchar(30) NULL
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacparam')
CREATE TABLE SACParam (
    DirectorioFactElectronica varchar(255) NULL,
    DirectorioFacElectronicaAgeMes bit NOT NULL DEFAULT 0,
    MailServer varchar(100) NULL,
    MailServerPort int NULL,
    ParamTicket bit NOT NULL DEFAULT 0,
    LlaveMaestra bit NOT NULL DEFAULT 0
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacoficina')
CREATE TABLE SACOficina (
    Clave varchar(10) NOT NULL PRIMARY KEY,
    LugarExpedicion varchar(100) NULL,
    Telefono varchar(30) NULL,
    Email varchar(100) NULL,
    Serie varchar(10) NULL,
    CorreoFactElect varchar(100) NULL,
    PasswordCorreoFactElect varchar(100) NULL,
    NombreFactElect varchar(100) NULL,
    AsuntoFactElect varchar(200) NULL,
    CorreoCopiaFactElect varchar(255) NULL,
    TextoFactElect varchar(1000) NULL,
    MailServer varchar(100) NULL,
    MailServerPort int NULL,
    MailEnableSsl bit NOT NULL DEFAULT 0,
    MailEnableTls12 bit NOT NULL DEFAULT 0
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacsucursal')
CREATE TABLE SACSucursal (
    Sucursal varchar(10) NOT NULL,
    Oficina varchar(10) NOT NULL,
    Serie varchar(10) NULL,
    SerieNCredito varchar(10) NULL,
    PRIMARY KEY (Sucursal, Oficina)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacoficinaserie')
CREATE TABLE SACOficinaSerie (
    Oficina varchar(10) NOT NULL,
    Serie varchar(10) NOT NULL,
    SerieNCredito varchar(10) NULL,
    FolioFactura int NOT NULL DEFAULT 0,
    FacturaCFD int NOT NULL DEFAULT 0,
    RFC varchar(15) NULL,
    Emisor varchar(200) NULL,
    Calle varchar(100) NULL,
    NumExterior varchar(20) NULL,
    NumInterior varchar(20) NULL,
    Colonia varchar(100) NULL,
    Municipio varchar(100) NULL,
    Ciudad varchar(100) NULL,
    Estado varchar(100) NULL,
    Pais varchar(50) NULL,
    CP varchar(10) NULL,
    Telefono varchar(30) NULL,
    Email varchar(100) NULL,
    PaginaWeb varchar(100) NULL,
    Calle1 varchar(100) NULL,
    NumExterior1 varchar(20) NULL,
    NumInterior1 varchar(20) NULL,
    Colonia1 varchar(100) NULL,
    Municipio1 varchar(100) NULL,
    Ciudad1 varchar(100) NULL,
    Estado1 varchar(100) NULL,
    Pais1 varchar(50) NULL,
    CP1 varchar(10) NULL,
    Telefono1 varchar(30) NULL,
    Email1 varchar(100) NULL,
    PaginaWeb1 varchar(100) NULL,
    RegimenFiscal varchar(200) NULL,
    RegimenFiscalClave varchar(5) NULL,
    CFDDirectorio varchar(255) NULL,
    CFDPathDirFormatosSalida varchar(255) NULL,
    CFDCertificado varchar(100) NULL,
    CFDLlavePrivada varchar(100) NULL,
    CFDLlavePrivadaPass varchar(100) NULL,
    CFDCertificadoVigenteDesde varchar(10) NULL,
    CFDCertificadoVigenteHasta varchar(10) NULL,
    CFDxsl varchar(100) NULL,
    CFDxslNT varchar(100) NULL,
    UsernamePac varchar(100) NULL,
    PasswordPac varchar(100) NULL,
    ModoPrueba bit NOT NULL DEFAULT 0,
    DiferenciaHoras int NOT NULL DEFAULT 0,
    SerieValida varchar(10) NULL,
    FolioIniValida int NULL,
    FolioFinValida int NULL,
    LlaveValida varchar(500) NULL,
    CapturoCambio varchar(30) NULL,
    UltimoCambio datetime NULL,
    UltimoCambioHora varchar(5) NULL,
    PRIMARY KEY (Oficina, Serie)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacoficinaserief')
CREATE TABLE SACOficinaSerieF (
    Oficina varchar(10) NOT NULL,
    Serie varchar(10) NULL,
    SerieCFD varchar(10) NULL,
    FolioInicial int NOT NULL,
    FolioFinal int NOT NULL,
    AprobacionNumero int NOT NULL DEFAULT 0,
    AprobacionAge int NOT NULL DEFAULT 0,
    Llave varchar(500) NULL
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'saccliente')
CREATE TABLE SACCliente (
    Clave varchar(20) NOT NULL PRIMARY KEY,
    RFC varchar(15) NULL,
    Oficina varchar(10) NULL,
    Empresa varchar(200) NULL,
    Direccion varchar(100) NULL,
    NumExterior varchar(20) NULL,
    NumInterior varchar(20) NULL,
    Colonia varchar(100) NULL,
    Ciudad varchar(100) NULL,
    Estado varchar(100) NULL,
    Pais varchar(50) NULL,
    CP varchar(10) NULL,
    Delegacion varchar(100) NULL,
    Telefono varchar(30) NULL,
    Celular varchar(30) NULL,
    Email varchar(100) NULL,
    UsoCFDI varchar(5) NULL,
    RegimenFiscalClave varchar(5) NULL,
    UltimaFactura varchar(20) NULL,
    UltimaFacturaFecha datetime NULL,
    NombreCFD varchar(200) NULL,
    NumFacturas int NULL
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacclienterfc')
CREATE TABLE SACClienteRFC (
    Clave varchar(20) NOT NULL,
    RFC varchar(15) NOT NULL,
    Empresa varchar(200) NULL,
    Direccion varchar(100) NULL,
    NumExterior varchar(20) NULL,
    NumInterior varchar(20) NULL,
    Colonia varchar(100) NULL,
    Ciudad varchar(100) NULL,
    Estado varchar(100) NULL,
    Pais varchar(50) NULL,
    CP varchar(10) NULL,
    Delegacion varchar(100) NULL,
    Telefono varchar(30) NULL,
    Celular varchar(30) NULL,
    Email varchar(100) NULL,
    UsoCFDI varchar(5) NULL,
    RegimenFiscalClave varchar(5) NULL,
    PRIMARY KEY (Clave, RFC)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacclientee')
CREATE TABLE SACClienteE (
    Cliente varchar(20) NOT NULL,
    Folio int NOT NULL,
    Fecha datetime NULL,
    Hora varchar(8) NULL,
    Email varchar(255) NULL,
    EmailCopia varchar(255) NULL,
    Asunto varchar(255) NULL,
    Mensaje varchar(max) NULL,
    Caja varchar(10) NULL,
    Venta varchar(10) NULL,
    SerieCFD varchar(10) NULL,
    FacturaCFD varchar(20) NULL,
    Sucursal varchar(10) NULL
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacerrorsat')
CREATE TABLE SACErrorSAT (
    Codigo varchar(10) NOT NULL,
    Error varchar(500) NULL,
    Solucion varchar(500) NULL
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacmoneda')
CREATE TABLE SACMoneda (
    Moneda varchar(20) NOT NULL PRIMARY KEY,
    CodigoSAT varchar(5) NULL
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacunidad')
CREATE TABLE SACUnidad (
    Nombre varchar(50) NOT NULL PRIMARY KEY,
    CodigoSAT varchar(5) NULL
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sactipousocfdi')
CREATE TABLE SACTipoUsoCFDI (
    UsoCFDI varchar(5) NOT NULL PRIMARY KEY,
    Nombre varchar(200) NULL
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacmetodopago')
CREATE TABLE SACMetodoPago (
    CodigoSAT varchar(5) NOT NULL PRIMARY KEY,
    Nombre varchar(100) NULL
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacconsolidavtac')
CREATE TABLE SACConsolidaVtaC (
    Sucursal varchar(10) NOT NULL,
    Caja varchar(10) NOT NULL,
    CorteD varchar(10) NOT NULL,
    CorteT varchar(10) NOT NULL,
    Venta varchar(10) NOT NULL,
    Fecha datetime NULL,
    Hora datetime NULL,
    CondicionesPago varchar(100) NULL,
    SubTotal decimal(18,4) NOT NULL DEFAULT 0,
    DescuentoIncluido decimal(18,4) NOT NULL DEFAULT 0,
    Total decimal(18,4) NOT NULL DEFAULT 0,
    IvaIncluido decimal(18,4) NOT NULL DEFAULT 0,
    IepsIncluido decimal(18,4) NOT NULL DEFAULT 0,
    Cliente varchar(20) NULL,
    Moneda varchar(20) NULL,
    Paridad decimal(18,4) NULL,
    MontoLetra varchar(255) NULL,
    Vendedor varchar(50) NULL,
    FormaDePago varchar(50) NULL,
    FormaPago1 varchar(5) NULL,
    NumCtaPago varchar(30) NULL,
    AuxVta1 varchar(50) NULL,
    NumFac int NULL,
    SerieCFD varchar(10) NULL,
    FacturaCFD varchar(20) NULL,
    Facturado bit NOT NULL DEFAULT 0,
    FechaFactura datetime NULL,
    FechaCFD datetime NULL,
    HoraCFD varchar(8) NULL,
    RFCReceptor varchar(15) NULL,
    PRIMARY KEY (Sucursal, Caja, CorteD, CorteT, Venta)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacconsolidavtad')
CREATE TABLE SACConsolidaVtaD (
    Sucursal varchar(10) NOT NULL,
    Caja varchar(10) NOT NULL,
    CorteD varchar(10) NOT NULL,
    CorteT varchar(10) NOT NULL,
    Venta varchar(10) NOT NULL,
    Renglon int NOT NULL,
    Producto varchar(30) NULL,
    ProductoNombre varchar(200) NULL,
    Cantidad decimal(18,4) NOT NULL DEFAULT 0,
    Unidad varchar(50) NULL,
    UnidadSAT varchar(5) NULL,
    CodigoSAT varchar(10) NULL,
    Precio decimal(18,4) NOT NULL DEFAULT 0,
    PorcDesc decimal(18,4) NOT NULL DEFAULT 0,
    PorcIva decimal(18,4) NOT NULL DEFAULT 0,
    IepsPorc decimal(18,4) NOT NULL DEFAULT 0,
    PRIMARY KEY (Sucursal, Caja, CorteD, CorteT, Venta, Renglon)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacconsolidavtacfd')
CREATE TABLE SACConsolidaVtaCFD (
    Sucursal varchar(10) NOT NULL,
    Caja varchar(10) NOT NULL,
    CorteD varchar(10) NOT NULL,
    CorteT varchar(10) NOT NULL,
    Venta varchar(10) NOT NULL,
    Folio int NOT NULL,
    SerieCFD varchar(10) NULL,
    FacturaCFD varchar(20) NULL,
    NombreCFD varchar(200) NULL,
    CFDCancelado bit NOT NULL DEFAULT 0,
    CFDCanceladoFecha datetime NULL,
    CFDCanceladoHora varchar(8) NULL,
    CFDSelloDigital varchar(max) NULL,
    CFDXML varchar(max) NULL,
    CFDCadenaOriginal varchar(max) NULL,
    CFDCertificado varchar(max) NULL,
    AprobacionNumero int NULL,
    AprobacionAge int NULL,
    Capturo varchar(30) NULL,
    FechaAlta datetime NULL,
    FechaAltaHora varchar(8) NULL,
    FacturaTotal decimal(18,4) NULL,
    FacturaIva decimal(18,4) NULL,
    TimbradoFolioFiscal varchar(40) NULL,
    TimbradoFechaHora varchar(30) NULL,
    CFDCertificadoSAT varchar(30) NULL,
    CFDSelloDigitalSAT varchar(max) NULL,
    RFCEmisor varchar(15) NULL,
    RFCReceptor varchar(15) NULL,
    MotivoCancelacionClave varchar(5) NULL,
    EstatusSAT varchar(50) NULL,
    SolicitudCancelacion bit NOT NULL DEFAULT 0,
    SolicitudCancelacionFecha datetime NULL,
    PRIMARY KEY (Sucursal, Caja, CorteD, CorteT, Venta, Folio)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacconsolidadevc')
CREATE TABLE SACConsolidaDevC (
    Sucursal varchar(10) NOT NULL,
    Caja varchar(10) NOT NULL,
    CorteD varchar(10) NOT NULL,
    CorteT varchar(10) NOT NULL,
    Venta varchar(10) NOT NULL,
    Fecha datetime NULL,
    SubTotal decimal(18,4) NOT NULL DEFAULT 0,
    DescuentoIncluido decimal(18,4) NOT NULL DEFAULT 0,
    SerieCFD varchar(10) NULL,
    FacturaCFD varchar(20) NULL,
    PRIMARY KEY (Sucursal, Caja, CorteD, CorteT, Venta)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'saclogoperacionh')
CREATE TABLE SACLogOperacionH (
    Sucursal varchar(10) NOT NULL,
    Caja varchar(10) NOT NULL,
    CorteD varchar(10) NOT NULL,
    CorteT varchar(10) NOT NULL,
    Venta varchar(10) NOT NULL,
    Folio int NOT NULL,
    Facturado bit NOT NULL DEFAULT 0,
    SerieCFD varchar(10) NULL,
    FacturaCFD varchar(20) NULL,
    PRIMARY KEY (Sucursal, Caja, CorteD, CorteT, Venta, Folio)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacfactc')
CREATE TABLE SACFactC (
    Oficina varchar(10) NOT NULL,
    Serie varchar(10) NOT NULL,
    Factura varchar(20) NOT NULL,
    Sucursal varchar(10) NULL,
    Cliente varchar(20) NULL,
    RFC varchar(15) NULL,
    Fecha datetime NULL,
    FechaAltaHora datetime NULL,
    Condiciones varchar(100) NULL,
    SubTotal1 decimal(18,4) NOT NULL DEFAULT 0,
    Descuento decimal(18,4) NOT NULL DEFAULT 0,
    Total decimal(18,4) NOT NULL DEFAULT 0,
    IVA decimal(18,4) NOT NULL DEFAULT 0,
    IEPS decimal(18,4) NOT NULL DEFAULT 0,
    Moneda varchar(20) NULL,
    TipoCambio decimal(18,4) NULL,
    TolandeTro varchar(255) NULL,
    Vendedor varchar(50) NULL,
    MetodoDePago varchar(5) NULL,
    FormaDePago varchar(5) NULL,
    Tipo varchar(10) NULL,
    Periodicidad varchar(5) NULL,
    Meses varchar(5) NULL,
    Anio int NULL,
    Procesada bit NOT NULL DEFAULT 0,
    ProcesadaCapturo varchar(30) NULL,
    UUIDCFDI varchar(40) NULL,
    FechaCFDI datetime NULL,
    NombreCFDI varchar(200) NULL,
    RFCEmisor varchar(15) NULL,
    CFDCancelado bit NOT NULL DEFAULT 0,
    CFDICanceladoFecha datetime NULL,
    PRIMARY KEY (Oficina, Serie, Factura)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacfactd')
CREATE TABLE SACFactD (
    Oficina varchar(10) NOT NULL,
    Serie varchar(10) NOT NULL,
    Factura varchar(20) NOT NULL,
    Renglon int NOT NULL,
    Producto varchar(30) NULL,
    Nombre varchar(200) NULL,
    CodigoSAT varchar(10) NULL,
    Cantidad decimal(18,4) NOT NULL DEFAULT 0,
    SubTotal decimal(18,4) NOT NULL DEFAULT 0,
    Descuento decimal(18,4) NOT NULL DEFAULT 0,
    SubTotalIva16 decimal(18,4) NOT NULL DEFAULT 0,
    SubTotalIva0 decimal(18,4) NOT NULL DEFAULT 0,
    SubTotalIEPS01 decimal(18,4) NOT NULL DEFAULT 0,
    PorcIeps01 decimal(18,4) NOT NULL DEFAULT 0,
    SubTotalIEPS02 decimal(18,4) NOT NULL DEFAULT 0,
    PorcIeps02 decimal(18,4) NOT NULL DEFAULT 0,
    SubTotalIEPS03 decimal(18,4) NOT NULL DEFAULT 0,
    PorcIeps03 decimal(18,4) NOT NULL DEFAULT 0,
    SubTotalIEPS04 decimal(18,4) NOT NULL DEFAULT 0,
    PorcIeps04 decimal(18,4) NOT NULL DEFAULT 0,
    SubTotalIEPS05 decimal(18,4) NOT NULL DEFAULT 0,
    PorcIeps05 decimal(18,4) NOT NULL DEFAULT 0,
    PRIMARY KEY (Oficina, Serie, Factura, Renglon)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacfactcfd')
CREATE TABLE SACFactCFD (
    Oficina varchar(10) NOT NULL,
    Serie varchar(10) NOT NULL,
    Factura varchar(20) NOT NULL,
    NombreCFDI varchar(200) NULL,
    CFDISelloDigital varchar(max) NULL,
    CFDIXML varchar(max) NULL,
    CFDICadenaOriginal varchar(max) NULL,
    CFDICertificado varchar(max) NULL,
    FacturaTotal decimal(18,4) NULL,
    Capturo varchar(30) NULL,
    FechaAlta datetime NULL,
    FechaAltaHora varchar(8) NULL,
    UUIDCFDI varchar(40) NULL,
    FechaTimbrado datetime NULL,
    CFDICertificadoSAT varchar(30) NULL,
    CFDISelloDigitalSAT varchar(max) NULL,
    CFDICancelado bit NOT NULL DEFAULT 0,
    CFDICanceladoFecha datetime NULL,
    CFDICanceladoHora datetime NULL,
    PRIMARY KEY (Oficina, Serie, Factura)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacncreditoc')
CREATE TABLE SACNCreditoC (
    Sucursal varchar(10) NOT NULL,
    Caja varchar(10) NOT NULL,
    CorteD varchar(10) NOT NULL,
    CorteT varchar(10) NOT NULL,
    Venta varchar(10) NOT NULL,
    NCreditoC int NOT NULL,
    Fecha datetime NULL,
    Hora datetime NULL,
    CondicionesPago varchar(100) NULL,
    SubTotal decimal(18,4) NOT NULL DEFAULT 0,
    DescuentoIncluido decimal(18,4) NOT NULL DEFAULT 0,
    Total decimal(18,4) NOT NULL DEFAULT 0,
    IvaIncluido decimal(18,4) NOT NULL DEFAULT 0,
    IepsIncluido decimal(18,4) NOT NULL DEFAULT 0,
    Cliente varchar(20) NULL,
    Moneda varchar(20) NULL,
    MontoLetra varchar(255) NULL,
    Vendedor varchar(50) NULL,
    FormaPago1 varchar(5) NULL,
    NumCtaPago varchar(30) NULL,
    AuxVta1 varchar(50) NULL,
    SerieCFD varchar(10) NULL,
    NCreditoCFD varchar(20) NULL,
    FechaCFD datetime NULL,
    HoraCFD varchar(8) NULL,
    RFCReceptor varchar(15) NULL,
    UUIDCFDIRelacionado varchar(40) NULL,
    PRIMARY KEY (Sucursal, Caja, CorteD, CorteT, Venta)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacncreditod')
CREATE TABLE SACNCreditoD (
    Sucursal varchar(10) NOT NULL,
    Caja varchar(10) NOT NULL,
    CorteD varchar(10) NOT NULL,
    CorteT varchar(10) NOT NULL,
    Venta varchar(10) NOT NULL,
    Renglon int NOT NULL,
    ProductoNombre varchar(200) NULL,
    Cantidad decimal(18,4) NOT NULL DEFAULT 0,
    Precio decimal(18,4) NOT NULL DEFAULT 0,
    PorcDesc decimal(18,4) NOT NULL DEFAULT 0,
    PorcIva decimal(18,4) NOT NULL DEFAULT 0,
    IepsPorc decimal(18,4) NOT NULL DEFAULT 0,
    PRIMARY KEY (Sucursal, Caja, CorteD, CorteT, Venta, Renglon)
)
GO

IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'sacncreditocfd')
CREATE TABLE SACNCreditoCFD (
    Sucursal varchar(10) NOT NULL,
    Caja varchar(10) NOT NULL,
    CorteD varchar(10) NOT NULL,
    CorteT varchar(10) NOT NULL,
    Venta varchar(10) NOT NULL,
    Folio int NOT NULL,
    SerieCFD varchar(10) NULL,
    NCreditoCFD varchar(20) NULL,
    NombreCFD varchar(200) NULL,
    CFDCancelado bit NOT NULL DEFAULT 0,
    CFDCanceladoFecha datetime NULL,
    CFDCanceladoHora varchar(8) NULL,
    CFDSelloDigital varchar(max) NULL,
    CFDXML varchar(max) NULL,
    CFDCadenaOriginal varchar(max) NULL,
    CFDCertificado varchar(max) NULL,
    AprobacionNumero int NULL,
    AprobacionAge int NULL,
    Capturo varchar(30) NULL,
    FechaAlta datetime NULL,
    FechaAltaHora varchar(8) NULL,
    Total decimal(18,4) NULL,
    Iva decimal(18,4) NULL,
    TimbradoFolioFiscal varchar(40) NULL,
    TimbradoFechaHora varchar(30) NULL,
    CFDCertificadoSAT varchar(30) NULL,
    CFDSelloDigitalSAT varchar(max) NULL,
    PRIMARY KEY (Sucursal, Caja, CorteD, CorteT, Venta, Folio)
)
GO
