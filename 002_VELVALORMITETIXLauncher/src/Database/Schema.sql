-- VELVALOR tables the launcher reads: the companies and the yearly inventory kardex.
-- Run once when the database is created; script v1.0 adds the rest on every start.
CREATE TABLE empresas (
    empresa INT NOT NULL PRIMARY KEY,
    nombre_empresa VARCHAR(100) NOT NULL,
    direccion_empresa VARCHAR(150) NULL,
    colonia_empresa VARCHAR(100) NULL,
    poblacion_empresa VARCHAR(100) NULL
)
GO
CREATE TABLE kardex_anual (
    empresa INT NOT NULL,
    ayo_operacion INT NOT NULL,
    mes_operacion INT NOT NULL,
    articulo VARCHAR(30) NOT NULL,
    entradas DECIMAL(18, 4) NOT NULL,
    salidas DECIMAL(18, 4) NOT NULL,
    existencia DECIMAL(18, 4) NOT NULL
)
GO
