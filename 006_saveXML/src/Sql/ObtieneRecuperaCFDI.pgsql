-- Stored procedure ObtieneRecuperaCFDI of <BD>_CFDI, as the PostgreSQL function of that name that
-- the SQL Server stand-in calls: the stored receipt(s) of one company, code, payroll, period and year.
CREATE OR REPLACE FUNCTION dbo.ObtieneRecuperaCFDI(p_empresa int, p_codigo int, p_nomina varchar,
                                                   p_periodo int, p_ayo_operacion int)
RETURNS SETOF dbo.CFDI LANGUAGE sql AS $$
    SELECT * FROM dbo.CFDI
    WHERE empresa = p_empresa AND codigo = p_codigo AND nomina = p_nomina
      AND periodo = p_periodo AND ayo_operacion = p_ayo_operacion
$$;
