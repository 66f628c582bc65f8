/* VELVALOR Visualización e Indicadores, script v2.0 (run when kardex_anual is too large).
   The launcher replaces <*1*>, <*2*> and <*3*> with the companies and years the user selected,
   so the Qlik Sense app loads only those. The launcher joins a batch's lines without a line
   break where the line break is a single character, so each statement stays on one line and
   comments are block comments. */
DROP VIEW IF EXISTS qlik_kardex_anual
GO
CREATE VIEW qlik_kardex_anual AS SELECT ka.* FROM kardex_anual ka <*1*>
GO
DROP VIEW IF EXISTS qlik_empresas
GO
CREATE VIEW qlik_empresas AS SELECT e.* FROM empresas e WHERE e.empresa IN (SELECT empresa FROM kardex_anual WHERE 1 = 1 <*2*>)
GO
DROP VIEW IF EXISTS qlik_ayos
GO
CREATE VIEW qlik_ayos AS SELECT DISTINCT ayo_operacion FROM kardex_anual WHERE 1 = 1 <*3*>
GO
