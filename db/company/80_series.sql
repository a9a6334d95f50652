-- Numbering-series settings: the procedure of SINC's TIP_CONS mode.

-- spProcedimiento203 (series, company, program version, user), SINC CBTf5: creates the company's
-- ACR series, the numbering of the RADIAN events (acknowledgements of receipt), from the chosen
-- e-invoice series: its environment, certificate and validity. It answers one row, the message
-- SINC shows.
CREATE PROCEDURE spProcedimiento203 @tip_cons VARCHAR(20), @company VARCHAR(10), @equipo VARCHAR(20), @usuario VARCHAR(100)
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM cr_table30 WHERE COMPANY = @company AND TIP_CONS = @tip_cons)
        SELECT 'No existe el consecutivo ' + @tip_cons + '.'
    ELSE IF EXISTS (SELECT 1 FROM cr_table30 WHERE COMPANY = @company AND TIP_CONS = 'ACR')
        SELECT 'El prefijo ACR ya existe.'
    ELSE
    BEGIN
        INSERT INTO cr_table30 (TIP_CONS, COMPANY, [DESDE#], [HASTA#], RESOLUCION, [#COPIAS], IVA, SEL, VIGENCIA, TEXTO1, TEXTO2, TEXTO3,
            TITULO, NEIFRA, CONTABILIDAD, HAB_CysaRio, T_AMB, CERTIFICADO_FIRMA, STRING1, FECHA_CAD_CERTIFI)
        SELECT 'ACR', COMPANY, 1, 99999999, '0', 1, 0, '0', VIGENCIA, '', '', '',
            'ACUSE DE RECIBO', 'ACR', 'N', 'N', T_AMB, CERTIFICADO_FIRMA, STRING1, FECHA_CAD_CERTIFI
        FROM cr_table30 WHERE COMPANY = @company AND TIP_CONS = @tip_cons
        EXEC spProcedimiento21_N @company, '6', @usuario, 'W'
        SELECT 'Se creó el prefijo ACR con los datos del consecutivo ' + @tip_cons + '.'
    END
END
GO
