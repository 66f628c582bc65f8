-- VELVALOR Visualización e Indicadores, script v1.0 (run by the launcher on every start).
-- Adds the coordinates the geolocation step fills in, and the views the Qlik Sense app loads.
IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'empresas' AND LOWER(COLUMN_NAME) = 'latitud')
    ALTER TABLE empresas ADD latitud FLOAT NULL
GO
IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'empresas' AND LOWER(COLUMN_NAME) = 'longitud')
    ALTER TABLE empresas ADD longitud FLOAT NULL
GO
IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'empresas' AND LOWER(COLUMN_NAME) = 'googleplaceid')
    ALTER TABLE empresas ADD googlePlaceId VARCHAR(300) NULL
GO
DROP VIEW IF EXISTS qlik_kardex_anual
GO
CREATE VIEW qlik_kardex_anual AS SELECT ka.* FROM kardex_anual ka
GO
DROP VIEW IF EXISTS qlik_empresas
GO
CREATE VIEW qlik_empresas AS SELECT e.* FROM empresas e
GO
DROP VIEW IF EXISTS qlik_ayos
GO
CREATE VIEW qlik_ayos AS SELECT DISTINCT ayo_operacion FROM kardex_anual
GO
