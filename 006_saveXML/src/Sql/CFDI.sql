-- Receipts database <BD>_CFDI (BD from APSIADO.INI): each payroll receipt's XML and PDF.
CREATE TABLE dbo.CFDI (
    empresa int NOT NULL,
    codigo int NOT NULL,
    tiponom int NOT NULL,
    nomina varchar(10) NOT NULL,
    periodo int NOT NULL,
    ayo_operacion int NOT NULL,
    serial int NOT NULL,
    fileXml varbinary(max) NULL,
    nameXml varchar(255) NULL,
    filePdf varbinary(max) NULL,
    namePdf varchar(255) NULL,
    fileQr varbinary(max) NULL,
    nameQr varchar(255) NULL,
    fecha datetime NULL,
    usuario varchar(50) NULL,
    CONSTRAINT PK_CFDI PRIMARY KEY (empresa, codigo, tiponom, nomina, periodo, ayo_operacion)
)
GO
