-- A small VELVALOR data set to try the launcher with: three companies without coordinates and a
-- few kardex rows over two years.
INSERT INTO empresas (empresa, nombre_empresa, direccion_empresa, colonia_empresa, poblacion_empresa) VALUES (1, 'Hospicio Cabañas', 'Cabañas 8', 'Centro', 'Guadalajara')
INSERT INTO empresas (empresa, nombre_empresa, direccion_empresa, colonia_empresa, poblacion_empresa) VALUES (2, 'Ferretería Obispado', 'Hidalgo 2300', 'Obispado', 'Monterrey')
INSERT INTO empresas (empresa, nombre_empresa, direccion_empresa, colonia_empresa, poblacion_empresa) VALUES (3, 'Abarrotes La Roma', 'Orizaba 100', 'Roma Norte', 'Ciudad de México')
GO
INSERT INTO kardex_anual (empresa, ayo_operacion, mes_operacion, articulo, entradas, salidas, existencia) VALUES (1, 2023, 1, 'ART-001', 100, 40, 60)
INSERT INTO kardex_anual (empresa, ayo_operacion, mes_operacion, articulo, entradas, salidas, existencia) VALUES (1, 2024, 1, 'ART-001', 50, 70, 40)
INSERT INTO kardex_anual (empresa, ayo_operacion, mes_operacion, articulo, entradas, salidas, existencia) VALUES (2, 2023, 3, 'TOR-010', 500, 120, 380)
INSERT INTO kardex_anual (empresa, ayo_operacion, mes_operacion, articulo, entradas, salidas, existencia) VALUES (2, 2024, 6, 'TOR-010', 0, 200, 180)
INSERT INTO kardex_anual (empresa, ayo_operacion, mes_operacion, articulo, entradas, salidas, existencia) VALUES (3, 2023, 2, 'ARR-100', 80, 80, 0)
INSERT INTO kardex_anual (empresa, ayo_operacion, mes_operacion, articulo, entradas, salidas, existencia) VALUES (3, 2024, 9, 'FRJ-200', 60, 15, 45)
GO
