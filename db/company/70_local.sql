-- What inicio's sincronizar reads to copy the company's data to the local server.

-- Group 1: the serial numbers (IMEIs) of the company's purchased products, with their count:
-- 0 DOC_COMP, 1 COMPANY, 2 PTO, 3 CODE1, 4 rows in all.
CREATE PROCEDURE spProcedimiento162
    @emp VARCHAR(10)
AS
BEGIN
    SELECT D.DOC_COMP, D.COMPANY, D.PTO, D.CODE1, (SELECT COUNT(*) FROM cr_table16det2 WHERE COMPANY = @emp)
    FROM cr_table16det2 D
    WHERE D.COMPANY = @emp
    ORDER BY D.DOC_COMP
END
GO

-- Group 6: the company's numbering series, in the column order of the local Consecutivos, with
-- consLocal the last number the series has used on the main server (the local invoices go on
-- from it): 0 TIP_CONS, 1 COMPANY, 2 DESDE#, 3 HASTA#, 4 RESOLUCION, 5 #COPIAS, 6 IVA, 7 SEL,
-- 8 VIGENCIA, 9-11 TEXTO1-3, 12 TITULO, 13 NEIFRA, 14 consLocal, 15 HAB_CysaRio.
CREATE PROCEDURE spProcedimiento20TEMP
    @emp VARCHAR(10),
    @usuario VARCHAR(100)
AS
BEGIN
    SELECT C.TIP_CONS, C.COMPANY, C.[DESDE#], C.[HASTA#], C.RESOLUCION, C.[#COPIAS], C.IVA, C.SEL, C.VIGENCIA,
        C.TEXTO1, C.TEXTO2, C.TEXTO3, C.TITULO, C.NEIFRA,
        ISNULL((SELECT MAX(F.DOC_COMP) FROM cr_table7 F WHERE F.COMPANY = C.COMPANY AND F.TIP_CONS = C.TIP_CONS), C.[DESDE#] - 1),
        C.HAB_CysaRio
    FROM cr_table30 C
    WHERE C.COMPANY = @emp
    ORDER BY C.TIP_CONS
END
GO
