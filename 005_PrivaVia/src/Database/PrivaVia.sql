-- PrivaVia (005): the tables Data.GetConnexionData reads, in the <BD>_CFDI database
-- (APSIADO.INI's BD plus "_CFDI", as 006's Configuration builds it).
CREATE TABLE dbo.empresas (
    empresa            INT          NOT NULL PRIMARY KEY,
    nombre             VARCHAR(150) NULL,
    rfc_empresa        VARCHAR(13)  NULL,
    registro_patronal  VARCHAR(20)  NULL
)
GO
CREATE TABLE dbo.Parametros_Empresas (
    Empresa             INT           NOT NULL PRIMARY KEY,
    NombrePAC           VARCHAR(50)   NULL,
    EmisorPAC           VARCHAR(50)   NULL,
    UsuarioProveedor    VARCHAR(100)  NULL,
    ClaveProveedor      NVARCHAR(100) NULL,
    ClaveLicenciaSDK    VARCHAR(200)  NULL,
    TimbradoDePrueba    CHAR(1)       NULL,
    ArchivoCertificado  VARCHAR(260)  NULL,
    ClaveCertificado    VARCHAR(100)  NULL,
    RutaCFDIS           VARCHAR(260)  NULL
)
GO
