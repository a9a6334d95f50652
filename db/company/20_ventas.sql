-- Selling: the stored procedures of PEDIDO's modes FACTURA, PEDIDO, NC and NDE,
-- of CASH and CHANGE_PRICES, their screen layouts and the printed invoice and order.
-- Procedures take their arguments as the callers pass them (text), and answer in the column
-- order the callers read. Lines of a document come packed in one text argument:
-- '1~' line '¬' ... '2~' line ... '¤¤' count, fields of a line separated by '¬'.

-- Search of the pop-up list rrLbx_3 (TB_14 people, TB_16 products or accounts), five rows a page
-- from row @camp6 + 1. @camp1 is the form's mode, @camp3 the text with % around it, @camp5 the
-- company's type ('NOMIN' for the payroll concepts), @camp7 the box searched.
CREATE PROCEDURE spProcedimiento13 @camp1 VARCHAR(30), @camp2 VARCHAR(10), @camp3 VARCHAR(200), @camp4 VARCHAR(30), @camp5 VARCHAR(20), @camp6 VARCHAR(10), @camp7 VARCHAR(10)
AS
BEGIN
    DECLARE @desde INT
    SET @desde = CAST(@camp6 AS INT)
    IF @camp7 = 'TB_14' AND @camp1 IN ('FACTURA', 'PEDIDO', 'COBRO', 'CRUCE_CL', 'ANTICIPO_CL', 'PRESTAMO', 'PAGOPRESTAMO')
        -- Clients: code, name, type, NIT, discount, days of credit, withholding rates, tax type.
        SELECT APTO, NAME, TIPO, PASSW, DCTO, DAYS, RTE_FTE, RTE_IVA, RTE_ICA, TIP_TRIB FROM
            (SELECT APTO, NAME, TIPO, PASSW, ISNULL(DCTO_CCIAL, 0) DCTO, ISNULL(DAYS_PAYMENT, 0) DAYS,
                    ISNULL(RUTA, '0') RTE_FTE, ISNULL(SINC_I, '0') RTE_IVA, ISNULL(SINC_W, '0') RTE_ICA, ISNULL(TIP_TRIB, '1') TIP_TRIB,
                    ROW_NUMBER() OVER (ORDER BY NAME) FILA
             FROM cr_table2 WHERE COMPANY = @camp2 AND TIPO <> 'A' AND TIPO <> 'V' AND ISNULL(ACTIVO, '1') = '1'
               AND (NAME LIKE @camp3 OR PASSW LIKE @camp3 OR APTO LIKE @camp3)) T
        WHERE FILA > @desde AND FILA <= @desde + 5 ORDER BY FILA
    ELSE IF @camp7 = 'TB_14' AND @camp1 = 'GASTO'
        SELECT CODIGO, DESCR, TIPO FROM
            (SELECT SUBSTRING(DOCUMENT, 6, 25) CODIGO, DESCR, TIPO, ROW_NUMBER() OVER (ORDER BY DESCR) FILA
             FROM cr_table11 WHERE COMPANY = @camp2 AND ISNULL(ACTIVO, '1') = '1' AND (DESCR LIKE @camp3 OR DOCUMENT LIKE @camp3)) T
        WHERE FILA > @desde AND FILA <= @desde + 5 ORDER BY FILA
    ELSE IF @camp7 = 'TB_14' AND @camp1 = 'ASIGNNOV'
        SELECT CODIGO, DESCR, GRUPO1 FROM
            (SELECT SUBSTRING(DOCUMENT, 6, 25) CODIGO, DESCR, GRUPO1, ROW_NUMBER() OVER (ORDER BY DESCR) FILA
             FROM cr_table5 WHERE COMPANY = @camp2 AND (DESCR LIKE @camp3 OR DOCUMENT LIKE @camp3)) T
        WHERE FILA > @desde AND FILA <= @desde + 5 ORDER BY FILA
    ELSE IF @camp7 = 'TB_14'
        -- Suppliers and employees: the code after the company, name, type.
        SELECT CODIGO, NAME, TIPO FROM
            (SELECT SUBSTRING(DOCUMENT, 6, 25) CODIGO, NAME, TIPO, ROW_NUMBER() OVER (ORDER BY NAME) FILA
             FROM cr_table12 WHERE COMPANY = @camp2 AND ISNULL(ACTIVO, '1') = '1' AND (NAME LIKE @camp3 OR DOCUMENT LIKE @camp3)) T
        WHERE FILA > @desde AND FILA <= @desde + 5 ORDER BY FILA
    ELSE IF @camp1 IN ('PAGO2', 'NUEVO_GASTO', 'AJUSTE_ANE')
        -- Accounts; payroll concepts belong to the company NOMIN.
        SELECT CODIGO, DESCR FROM
            (SELECT SUBSTRING(DOCUMENT, LEN(COMPANY) + 1, 25) CODIGO, DESCR, ROW_NUMBER() OVER (ORDER BY DESCR) FILA
             FROM cr_table11 WHERE COMPANY = CASE WHEN @camp5 = 'NOMIN' THEN 'NOMIN' ELSE @camp2 END
               AND ISNULL(ACTIVO, '1') = '1' AND (DESCR LIKE @camp3 OR DOCUMENT LIKE @camp3)) T
        WHERE FILA > @desde AND FILA <= @desde + 5 ORDER BY FILA
    ELSE
        -- Products: code, name, then by mode: retail and wholesale price, stock, VAT (FACTURA,
        -- PEDIDO); stock, VAT (NC, NDE); stock, VAT, last cost (COMPRA); stock (the others).
        SELECT CODIGO, DESCR,
               CASE WHEN @camp1 IN ('FACTURA', 'PEDIDO') THEN VALOR1 ELSE EXISTENCIA END,
               CASE WHEN @camp1 IN ('FACTURA', 'PEDIDO') THEN VALOR2 ELSE IVA END,
               CASE WHEN @camp1 IN ('FACTURA', 'PEDIDO') THEN EXISTENCIA ELSE COSTO END,
               IVA
        FROM (SELECT SUBSTRING(A5.DOCUMENT, 6, 25) CODIGO, A5.DESCR, ISNULL(A5.VALOR1, 0) VALOR1, ISNULL(A5.VALOR2, 0) VALOR2,
                     ISNULL((SELECT SUM(V1.CANT) FROM cr_view1 V1 WHERE V1.PTO = A5.DOCUMENT), 0) EXISTENCIA,
                     ISNULL(A5.IVA, 0) IVA,
                     ISNULL((SELECT TOP 1 V1.PRECIO FROM cr_view1 V1 WHERE V1.PTO = A5.DOCUMENT AND V1.MVTO = 'COMPRA' ORDER BY V1.DOC_COMP DESC), ISNULL(A5.VALOR3, 0)) COSTO,
                     ROW_NUMBER() OVER (ORDER BY A5.DESCR) FILA
              FROM cr_table5 A5 WHERE A5.COMPANY = @camp2 AND ISNULL(A5.ACTIVO, '1') = '1'
                AND (A5.DESCR LIKE @camp3 OR A5.DOCUMENT LIKE @camp3 OR A5.REFERENCIA LIKE @camp3)) T
        WHERE FILA > @desde AND FILA <= @desde + 5 ORDER BY FILA
END
GO
-- A product or account by its exact code (TB_16 left with a number): the columns of
-- spProcedimiento13 for that box.
CREATE PROCEDURE spProcedimiento95 @camp1 VARCHAR(30), @camp2 VARCHAR(10), @camp3 VARCHAR(100), @camp4 VARCHAR(30), @camp5 VARCHAR(20), @camp7 VARCHAR(10)
AS
BEGIN
    IF @camp1 IN ('PAGO2', 'NUEVO_GASTO')
        SELECT SUBSTRING(DOCUMENT, 6, 25), DESCR FROM cr_table11 WHERE COMPANY = @camp2 AND DOCUMENT = @camp2 + @camp3
    ELSE
        SELECT SUBSTRING(A5.DOCUMENT, 6, 25), A5.DESCR,
               CASE WHEN @camp1 IN ('FACTURA', 'PEDIDO') THEN ISNULL(A5.VALOR1, 0) ELSE ISNULL((SELECT SUM(V1.CANT) FROM cr_view1 V1 WHERE V1.PTO = A5.DOCUMENT), 0) END,
               ISNULL(A5.VALOR2, 0),
               ISNULL((SELECT SUM(V1.CANT) FROM cr_view1 V1 WHERE V1.PTO = A5.DOCUMENT), 0),
               ISNULL(A5.IVA, 0)
        FROM cr_table5 A5
        WHERE A5.COMPANY = @camp2 AND ISNULL(A5.ACTIVO, '1') = '1' AND (A5.DOCUMENT = @camp2 + @camp3 OR A5.REFERENCIA = @camp3)
END
GO
-- The numbering series a user may sell with (every column of cr_table30: 0 TIP_CONS, 6 IVA,
-- 15 HAB_CysaRio, 'N' when null). The company's default series (SEL '1') comes last, so it
-- stays selected.
CREATE PROCEDURE spProcedimiento220 @emp VARCHAR(10), @usr VARCHAR(100)
AS
BEGIN
    SELECT TIP_CONS, COMPANY, [DESDE#], [HASTA#], RESOLUCION, [#COPIAS], IVA, SEL, VIGENCIA, TEXTO1, TEXTO2, TEXTO3, TITULO, NEIFRA, CONTABILIDAD, ISNULL(HAB_CysaRio, 'N') HAB_CysaRio,
           T_AMB, CERTIFICADO_FIRMA, STRING1, FECHA_CAD_CERTIFI, FECHA_RES, CLAVE_TECNICA FROM cr_table30 WHERE COMPANY = @emp ORDER BY SEL ASC, TIP_CONS ASC
END
GO
-- The last number used in an invoice series (the next one is this plus 1).
CREATE PROCEDURE spProcedimiento112 @camp1 VARCHAR(10), @camp2 VARCHAR(20)
AS
BEGIN
    DECLARE @ultimo INT, @desde INT
    SELECT @desde = ISNULL([DESDE#], 1) FROM cr_table30 WHERE COMPANY = @camp1 AND TIP_CONS = @camp2
    SELECT @ultimo = MAX(DOC_COMP) FROM cr_table7 WHERE COMPANY = @camp1 AND ISNULL(TIP_CONS, '') = @camp2
    IF @ultimo IS NULL OR @ultimo < ISNULL(@desde, 1) - 1 SET @ultimo = ISNULL(@desde, 1) - 1
    SELECT @ultimo
END
GO
-- A new invoice: the header with the next number of its series, its lines, the customer's
-- advance applied when @camp21 is '1'; answers the invoice's DOCUMENT.
CREATE PROCEDURE spProcedimiento52_windows_2 @camp2 VARCHAR(10), @camp3 VARCHAR(30), @camp4 VARCHAR(500), @camp5 VARCHAR(1), @camp6 VARCHAR(10),
    @camp7 VARCHAR(20), @camp8 VARCHAR(30), @camp9 VARCHAR(100), @camp10 VARCHAR(30), @camp11 VARCHAR(30), @camp111 VARCHAR(30), @camp112 VARCHAR(30),
    @camp113 VARCHAR(30), @camp12 VARCHAR(20), @camp13 VARCHAR(20), @camp14 VARCHAR(20), @camp16 VARCHAR(30), @camp17 VARCHAR(20), @camp18 VARCHAR(30),
    @camp21 VARCHAR(1), @camp22 VARCHAR(30), @camp23 VARCHAR(30), @camp24 VARCHAR(100), @camp25 VARCHAR(10), @camp26 VARCHAR(30), @camp27 VARCHAR(30),
    @camp28 VARCHAR(30), @camp29 VARCHAR(30), @camp30 VARCHAR(8000)
AS
BEGIN
    DECLARE @numero INT, @hasta BIGINT, @doc INT, @resto VARCHAR(8000), @orden INT, @p INT
    DECLARE @pto VARCHAR(30), @v1 VARCHAR(30), @v2 VARCHAR(30), @v3 VARCHAR(30), @v4 VARCHAR(30), @v5 VARCHAR(30), @v6 VARCHAR(30), @v7 VARCHAR(30),
        @dato1 VARCHAR(100), @dato2 VARCHAR(200), @fecha VARCHAR(20), @iva VARCHAR(30)
    DECLARE @saldo FLOAT, @ant INT, @pend FLOAT, @cruce FLOAT
    SELECT @numero = MAX(DOC_COMP) FROM cr_table7 WHERE COMPANY = @camp2 AND ISNULL(TIP_CONS, '') = @camp12
    SELECT @hasta = [HASTA#], @p = [DESDE#] FROM cr_table30 WHERE COMPANY = @camp2 AND TIP_CONS = @camp12
    IF @numero IS NULL OR @numero < ISNULL(@p, 1) - 1 SET @numero = ISNULL(@p, 1) - 1
    SET @numero = @numero + 1
    IF @hasta IS NOT NULL AND @numero > @hasta
    BEGIN
        RAISERROR('La numeración autorizada de este consecutivo está agotada.', 16, 1)
        RETURN
    END
    INSERT INTO cr_table7 (DOC_COMP, COMPANY, TIP_CONS, CLIENTE, VENDEDOR, FECHA_FRA, FORMA_PAGO, CAMPO1, CAMPO2, TOTAL_FACT, DCTO,
        VALT1, VALT2, VALT3, VALT4, VALT5, RTE_ICA, FLETE, MONEDA, TRM, IMP, OBSERV)
    VALUES (@numero, @camp2, @camp12, @camp13, @camp6, @camp14, @camp7, @camp8, @camp9, CAST(@camp3 AS FLOAT), CAST(@camp16 AS FLOAT),
        CAST(@camp10 AS FLOAT), CAST(@camp11 AS FLOAT), CAST(@camp111 AS FLOAT), CAST(@camp112 AS FLOAT), CAST(@camp113 AS FLOAT), CAST(@camp18 AS FLOAT),
        CAST(@camp27 AS FLOAT), @camp25, CAST(@camp26 AS FLOAT), @camp5, @camp4)
    SET @doc = SCOPE_IDENTITY()
    SET @resto = SUBSTRING(@camp30, 1, CHARINDEX('¤¤', @camp30 + '¤¤') - 1)
    SET @orden = 0
    WHILE CHARINDEX('~', @resto) > 0
    BEGIN
        SET @resto = SUBSTRING(@resto, CHARINDEX('~', @resto) + 1, 8000)
        IF CHARINDEX('¬', @resto) = 0 BREAK
        SET @orden = @orden + 1
        SET @p = CHARINDEX('¬', @resto) SET @pto = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v1 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v2 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v3 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v4 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v5 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v6 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v7 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @dato1 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @dato2 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @fecha = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @iva = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        INSERT INTO cr_table7det (DOCUMENT, COMPANY, APTO, PTO, VALOR1, VALOR2, VALOR3, VALOR4, VALOR5, VALOR6, VALOR7, DATO1, DATO2, FECHA_ENTREGA, ORDENPTOS, IVA_PTO)
        VALUES (@doc, @camp2, @camp13, @pto, CAST(@v1 AS FLOAT), CAST(@v2 AS FLOAT), CAST(@v3 AS FLOAT), CAST(@v4 AS FLOAT), CAST(@v5 AS FLOAT),
            CAST(@v6 AS FLOAT), CAST(@v7 AS FLOAT), CASE WHEN @dato1 = '_' THEN '' ELSE @dato1 END, @dato2, @fecha, @orden, CAST(@iva AS FLOAT))
    END
    -- The advance: the amount given is taken from the customer's pending advances, oldest first.
    SET @saldo = CAST(ISNULL(NULLIF(@camp23, ''), '0') AS FLOAT)
    WHILE @camp21 = '1' AND @saldo > 0
    BEGIN
        SET @ant = NULL
        SELECT TOP 1 @ant = A8.DOCUMENT, @pend = D8.VR_1 - ISNULL((SELECT SUM(C.VR_1) FROM cr_table8det_cr C WHERE C.DOCUMENT = A8.DOCUMENT AND C.COMPANY = A8.COMPANY AND ISNULL(C.ANNUL, '') <> 'S'), 0)
        FROM cr_table8 A8, cr_table8det D8
        WHERE D8.DOCUMENT = A8.DOCUMENT AND D8.COMPANY = A8.COMPANY AND D8.FACTURA = 0 AND A8.COMPANY = @camp2 AND A8.NIT_CLIENT = @camp13
          AND ISNULL(A8.ANNUL, '') <> 'S'
          AND D8.VR_1 - ISNULL((SELECT SUM(C.VR_1) FROM cr_table8det_cr C WHERE C.DOCUMENT = A8.DOCUMENT AND C.COMPANY = A8.COMPANY AND ISNULL(C.ANNUL, '') <> 'S'), 0) > 0
        ORDER BY A8.DOCUMENT
        IF @ant IS NULL BREAK
        SET @cruce = CASE WHEN @pend < @saldo THEN @pend ELSE @saldo END
        INSERT INTO cr_table8det_cr (DOCUMENT, COMPANY, FACTURA, TIP_CONS, VR_1, USUARIO) VALUES (@ant, @camp2, @numero, @camp12, @cruce, @camp24)
        SET @saldo = @saldo - @cruce
    END
    SELECT @doc
END
GO
-- A save that ended in an error is checked before trying again: '3' and the number when the
-- document was stored after all (the form is cleared), '1' when it was not.
CREATE PROCEDURE spProcedimiento183 @camp1 VARCHAR(10), @camp2 VARCHAR(100), @camp3 FLOAT, @camp4 INT, @camp5 VARCHAR(20), @camp6 VARCHAR(30), @camp7 VARCHAR(1)
AS
BEGIN
    DECLARE @numero INT
    IF @camp7 = '2'
        SELECT TOP 1 @numero = A7.DOC_COMP FROM cr_table7 A7
        WHERE A7.COMPANY = @camp1 AND ISNULL(A7.TIP_CONS, '') = @camp5 AND A7.CLIENTE = @camp6
          AND (SELECT COUNT(*) FROM cr_table7det B7 WHERE B7.DOCUMENT = A7.DOCUMENT) = @camp4
          AND ABS(ISNULL((SELECT SUM(B7.VALOR1 * B7.VALOR7) FROM cr_table7det B7 WHERE B7.DOCUMENT = A7.DOCUMENT), 0) - @camp3) < 1
        ORDER BY A7.DOCUMENT DESC
    ELSE
        SELECT TOP 1 @numero = A16.DOC_COMP FROM cr_table16 A16
        WHERE A16.COMPANY = @camp1 AND A16.TIPO = @camp5 AND A16.PROVEEDOR = @camp6
          AND (SELECT COUNT(*) FROM cr_table16det B16 WHERE B16.DOCUMENT = A16.DOCUMENT) = @camp4
        ORDER BY A16.DOCUMENT DESC
    IF @numero IS NULL
        SELECT '1', 'El documento no quedó guardado; grábelo de nuevo.'
    ELSE
        SELECT '3', 'El documento quedó guardado con el número ' + CAST(@numero AS VARCHAR(20)) + '.'
END
GO
-- An edited invoice's header; 'S' when it was updated, otherwise the reason.
CREATE PROCEDURE spProcedimiento122_W @camp2 VARCHAR(20), @camp6 VARCHAR(10), @total FLOAT, @iva FLOAT, @val2 FLOAT, @camp7 VARCHAR(100), @camp4 VARCHAR(20),
    @camp1 VARCHAR(500), @camp3 VARCHAR(30), @rte_fte FLOAT, @rte_iva FLOAT, @camp8 VARCHAR(20), @fecha VARCHAR(20), @dcto FLOAT, @camp14 VARCHAR(20),
    @tipo VARCHAR(10), @camp17 VARCHAR(10), @camp18 VARCHAR(20)
AS
BEGIN
    IF NOT EXISTS (SELECT 1 FROM cr_table7 WHERE DOC_COMP = @camp2 AND COMPANY = @camp6 AND ISNULL(TIP_CONS, '') = @camp14)
        SELECT 'La factura no existe.'
    ELSE IF EXISTS (SELECT 1 FROM cr_table7 WHERE DOC_COMP = @camp2 AND COMPANY = @camp6 AND ISNULL(TIP_CONS, '') = @camp14 AND ANNUL = 'S')
        SELECT 'La factura está anulada: no se puede modificar.'
    ELSE
    BEGIN
        UPDATE cr_table7 SET TOTAL_FACT = @total, VALT1 = @iva, VALT2 = @val2, FORMA_PAGO = @camp4, OBSERV = @camp1, CAMPO1 = @camp3,
            VALT4 = @rte_fte, VALT5 = @rte_iva, CLIENTE = @camp8, FECHA_FRA = @fecha, DCTO = @dcto, VENDEDOR = @camp17,
            [NOW MODIFI] = GETDATE(), [USER MODIFIC] = @camp7, P_VERS_MODIF = @camp18
        WHERE DOC_COMP = @camp2 AND COMPANY = @camp6 AND ISNULL(TIP_CONS, '') = @camp14
        SELECT 'S'
    END
END
GO
-- The last invoice of a series, in the columns of PEDIDO.call_fraInv's own query.
CREATE PROCEDURE spProcedimiento108 @camp2 VARCHAR(20), @camp3 VARCHAR(10)
AS
BEGIN
    SELECT TOP 1 A.DOCUMENT, A.[NOW], A.[CAUSE ANNUL], A.[ANNUL], A.[OBSERV], A.[FORMA_PAGO], A.[CAMPO1], A.[VALT1], A.[VALT2], A.[VALT4], A.[VALT5], A.DOC_COMP,
        A.FECHA_FRA, A.DCTO, C.HAB_CysaRio, C.TITULO, C.NEIFRA, ISNULL(A.RTE_ICA, 0), A.VENDEDOR, ISNULL(A.MONEDA, 'COP'), ISNULL(A.TRM, 0), ISNULL(A.FLETE, 0), A.CLIENTE
    FROM cr_table7 A, cr_table30 C
    WHERE C.COMPANY = A.COMPANY AND A.TIP_CONS = C.TIP_CONS AND A.COMPANY = @camp3 AND ISNULL(A.TIP_CONS, '') = @camp2
    ORDER BY A.DOC_COMP DESC
END
GO
-- Voids a document by number: @camp4 'venta' an invoice of series @camp5, 'compra', 'gasto'
-- (series @camp5) and 'nomina' purchases and expenses, 'prestamo' a loan. 'S' when voided,
-- otherwise the reason. With '' as fifth argument the user comes in @camp5.
CREATE PROCEDURE spProcedimiento46 @camp1 VARCHAR(20), @camp2 VARCHAR(10), @camp3 VARCHAR(100), @camp4 VARCHAR(20), @camp5 VARCHAR(100), @camp6 VARCHAR(100) = ''
AS
BEGIN
    DECLARE @usuario VARCHAR(100), @estado VARCHAR(1)
    SET @usuario = CASE WHEN @camp6 = '' THEN @camp5 ELSE @camp6 END
    IF @camp4 = 'venta'
    BEGIN
        SET @estado = NULL
        SELECT @estado = ISNULL(ANNUL, '') FROM cr_table7 WHERE DOC_COMP = @camp1 AND COMPANY = @camp2 AND ISNULL(TIP_CONS, '') = @camp5
        IF @estado IS NULL SELECT 'la factura ' + @camp1 + ' no existe.'
        ELSE IF @estado = 'S' SELECT 'la factura ' + @camp1 + ' ya está anulada.'
        ELSE
        BEGIN
            UPDATE cr_table7 SET ANNUL = 'S', [CAUSE ANNUL] = @camp3, [NOW ANNUL] = GETDATE(), [USER ANNUL] = @usuario
            WHERE DOC_COMP = @camp1 AND COMPANY = @camp2 AND ISNULL(TIP_CONS, '') = @camp5
            SELECT 'S'
        END
    END
    ELSE IF @camp4 = 'prestamo'
    BEGIN
        IF NOT EXISTS (SELECT 1 FROM cr_table32 WHERE DOC_COMP = @camp1 AND COMPANY = @camp2) SELECT 'el préstamo ' + @camp1 + ' no existe.'
        ELSE IF EXISTS (SELECT 1 FROM cr_table33 A33, cr_table33det B33 WHERE B33.DOCUMENT = A33.DOCUMENT AND A33.COMPANY = @camp2 AND B33.PRESTAMO = @camp1 AND ISNULL(A33.ANNUL, '') <> 'S')
            SELECT 'el préstamo ' + @camp1 + ' tiene abonos.'
        ELSE
        BEGIN
            UPDATE cr_table32 SET ANNUL = 'S', [CAUSE ANNUL] = @camp3, [NOW ANNUL] = GETDATE(), [USER ANNUL] = @usuario WHERE DOC_COMP = @camp1 AND COMPANY = @camp2
            SELECT 'S'
        END
    END
    ELSE
    BEGIN
        -- Purchases (TIPO C), payroll (E) and other expenses (G, or the series' document type).
        DECLARE @tipo VARCHAR(1)
        SET @tipo = CASE WHEN @camp4 = 'compra' THEN 'C' WHEN @camp4 = 'nomina' THEN 'E' ELSE 'G' END
        SET @estado = NULL
        SELECT @estado = ISNULL(ANNUL, '') FROM cr_table16 WHERE DOC_COMP = @camp1 AND COMPANY = @camp2
            AND (TIPO = @tipo OR (@camp4 = 'gasto' AND TIPO <> 'C' AND ISNULL(TIP_CONS, '') = @camp5))
        IF @estado IS NULL SELECT 'el documento ' + @camp1 + ' no existe.'
        ELSE IF @estado = 'S' SELECT 'el documento ' + @camp1 + ' ya está anulado.'
        ELSE
        BEGIN
            UPDATE cr_table16 SET ANNUL = 'S', [CAUSE ANNUL] = @camp3, [NOW ANNUL] = GETDATE(), [USER ANNUL] = @usuario
            WHERE DOC_COMP = @camp1 AND COMPANY = @camp2 AND (TIPO = @tipo OR (@camp4 = 'gasto' AND TIPO <> 'C' AND ISNULL(TIP_CONS, '') = @camp5))
            SELECT 'S'
        END
    END
END
GO
-- Moving an invoice to another series (Alt+T): the last number of its series, the series and
-- its own number. Only the last invoice of a series can move, so no number is left unused.
CREATE PROCEDURE spProcedimiento114 @camp1 VARCHAR(10), @camp3 VARCHAR(20)
AS
BEGIN
    SELECT (SELECT MAX(B.DOC_COMP) FROM cr_table7 B WHERE B.COMPANY = A.COMPANY AND ISNULL(B.TIP_CONS, '') = ISNULL(A.TIP_CONS, '')),
        ISNULL(A.TIP_CONS, ''), CAST(A.DOC_COMP AS VARCHAR(20))
    FROM cr_table7 A WHERE A.DOCUMENT = @camp3 AND A.COMPANY = @camp1
END
GO
-- The invoice @camp3 takes the next number of the series @camp2; answers that number.
CREATE PROCEDURE spProcedimiento113 @camp1 VARCHAR(10), @camp2 VARCHAR(20), @camp3 VARCHAR(20)
AS
BEGIN
    DECLARE @numero INT, @desde INT
    SELECT @desde = ISNULL([DESDE#], 1) FROM cr_table30 WHERE COMPANY = @camp1 AND TIP_CONS = @camp2
    IF @desde IS NULL RETURN
    SELECT @numero = MAX(DOC_COMP) FROM cr_table7 WHERE COMPANY = @camp1 AND ISNULL(TIP_CONS, '') = @camp2
    IF @numero IS NULL OR @numero < @desde - 1 SET @numero = @desde - 1
    SET @numero = @numero + 1
    UPDATE cr_table7 SET TIP_CONS = @camp2, DOC_COMP = @numero WHERE DOCUMENT = @camp3 AND COMPANY = @camp1
    SELECT @numero
END
GO
-- Checks before an electronic invoice: a blocking text, and two warnings ('N' = none).
CREATE PROCEDURE spProcedimiento131_N @camp1 VARCHAR(10), @camp2 VARCHAR(20), @camp3 VARCHAR(30), @camp4 VARCHAR(10)
AS
BEGIN
    DECLARE @error VARCHAR(300), @aviso VARCHAR(300)
    SET @error = 'N' SET @aviso = 'N'
    IF NOT EXISTS (SELECT 1 FROM cr_table30 WHERE COMPANY = @camp1 AND TIP_CONS = @camp2)
        SET @error = 'El consecutivo ' + @camp2 + ' no existe.'
    ELSE IF EXISTS (SELECT 1 FROM cr_table30 WHERE COMPANY = @camp1 AND TIP_CONS = @camp2 AND VIGENCIA < @camp4)
        SET @error = 'La resolución del consecutivo ' + @camp2 + ' está vencida.'
    ELSE IF NOT EXISTS (SELECT 1 FROM cr_table2 WHERE COMPANY = @camp1 AND APTO = @camp3)
        SET @error = 'El cliente ' + @camp3 + ' no existe.'
    ELSE IF EXISTS (SELECT 1 FROM cr_table2 WHERE COMPANY = @camp1 AND APTO = @camp3 AND ISNULL(MAIL, '') = '')
        SET @aviso = 'El cliente no tiene correo: la factura electrónica no se le enviará.'
    SELECT @error, @aviso, 'N'
END
GO
-- Checks before sending a credit or debit note (and DIALOGO1's sending): a blocking text and two
-- warnings, 'N' for none.
CREATE PROCEDURE spProcedimiento131 @camp1 VARCHAR(10), @camp2 VARCHAR(20), @camp3 VARCHAR(30)
AS
BEGIN
    IF NOT EXISTS (SELECT 1 FROM cr_table2 WHERE COMPANY = @camp1 AND APTO = @camp3)
        SELECT 'El cliente no existe: ', 'N', 'N'
    ELSE IF NOT EXISTS (SELECT 1 FROM cr_table30 WHERE COMPANY = @camp1 AND TIP_CONS = @camp2)
        SELECT 'El consecutivo ' + @camp2 + ' no existe: ', 'N', 'N'
    ELSE
        SELECT 'N', 'N', 'N'
END
GO
-- A note's line refers to invoice @camp4 of series @camp2: 'N' when it is a valid invoice of the
-- customer @camp3, otherwise the reason (the caller adds the customer's name).
CREATE PROCEDURE spProcedimiento132 @camp1 VARCHAR(10), @camp2 VARCHAR(20), @camp3 VARCHAR(30), @camp4 VARCHAR(20)
AS
BEGIN
    IF NOT EXISTS (SELECT 1 FROM cr_table7 WHERE COMPANY = @camp1 AND DOC_COMP = @camp4 AND ISNULL(TIP_CONS, '') = @camp2 AND CLIENTE = @camp3)
        SELECT 'La factura ' + @camp2 + ' ' + @camp4 + ' no es del cliente '
    ELSE IF EXISTS (SELECT 1 FROM cr_table7 WHERE COMPANY = @camp1 AND DOC_COMP = @camp4 AND ISNULL(TIP_CONS, '') = @camp2 AND ANNUL = 'S')
        SELECT 'La factura ' + @camp2 + ' ' + @camp4 + ' está anulada; cliente '
    ELSE
        SELECT 'N'
END
GO
-- A product by its serial (sold lines keep it in DATO2, bought ones in cr_table16det2) or its
-- barcode: code, name, retail and wholesale price, VAT, and the date and number of the last
-- invoice that sold that serial (0 when none).
CREATE PROCEDURE spProcedimiento124 @camp1 VARCHAR(100), @camp2 VARCHAR(10)
AS
BEGIN
    DECLARE @pto VARCHAR(30), @fecha DATETIME, @factura INT
    SELECT TOP 1 @pto = @camp2 + PTO FROM cr_table16det2 WHERE COMPANY = @camp2 AND CODE1 = @camp1 ORDER BY DOC_COMP DESC
    IF @pto IS NULL SELECT TOP 1 @pto = DOCUMENT FROM cr_table5 WHERE COMPANY = @camp2 AND REFERENCIA = @camp1
    IF @pto IS NULL SELECT TOP 1 @pto = B7.PTO FROM cr_table7det B7 WHERE B7.COMPANY = @camp2 AND B7.DATO2 = @camp1
    SELECT TOP 1 @fecha = A7.[NOW], @factura = A7.DOC_COMP FROM cr_table7 A7, cr_table7det B7
    WHERE B7.DOCUMENT = A7.DOCUMENT AND A7.COMPANY = @camp2 AND B7.DATO2 = @camp1 AND ISNULL(A7.ANNUL, '') <> 'S' ORDER BY A7.DOCUMENT DESC
    SELECT SUBSTRING(DOCUMENT, 6, 25), DESCR, ISNULL(VALOR1, 0), ISNULL(VALOR2, 0), ISNULL(IVA, 0),
        ISNULL(CONVERT(VARCHAR(10), @fecha, 111), ''), ISNULL(@factura, 0)
    FROM cr_table5 WHERE DOCUMENT = @pto
END
GO
-- A customer's credit invoices: number, series, amount, paid, credited, date.
CREATE PROCEDURE spConsultaCarteraXCliente @emp VARCHAR(10), @camp1 VARCHAR(30)
AS
BEGIN
    SELECT CAST(A7.DOC_COMP AS VARCHAR(20)), ISNULL(A7.TIP_CONS, ''), ISNULL(A7.TOTAL_FACT, 0),
        ISNULL((SELECT SUM(B8.VR_1 + B8.VR_2 + B8.VR_3 + B8.VR_4 + B8.VR_5) FROM cr_table8 A8, cr_table8det B8
                WHERE B8.DOCUMENT = A8.DOCUMENT AND B8.COMPANY = A7.COMPANY AND B8.FACTURA = A7.DOC_COMP AND ISNULL(B8.TIP_CONS, '') = ISNULL(A7.TIP_CONS, '')
                  AND ISNULL(A8.ANNUL, '') <> 'S'), 0)
        + ISNULL((SELECT SUM(C.VR_1) FROM cr_table8det_cr C WHERE C.COMPANY = A7.COMPANY AND C.FACTURA = CAST(A7.DOC_COMP AS VARCHAR(20))
                  AND ISNULL(C.TIP_CONS, '') = ISNULL(A7.TIP_CONS, '') AND ISNULL(C.ANNUL, '') <> 'S'), 0),
        ISNULL((SELECT SUM(B9.VR_1 * B9.VR_5 * (1 + ISNULL(B9.IVA_PTO, 0) / 100)) FROM cr_table9 A9, cr_table9det B9
                WHERE B9.DOCUMENT = A9.DOCUMENT AND B9.COMPANY = A7.COMPANY AND B9.FACTURA = CAST(A7.DOC_COMP AS VARCHAR(20))
                  AND ISNULL(B9.TIP_CONS, '') = ISNULL(A7.TIP_CONS, '') AND ISNULL(A9.ANNUL, '') <> 'S'), 0),
        CONVERT(VARCHAR(10), ISNULL(A7.FECHA_FRA, A7.[NOW]), 111)
    FROM cr_table7 A7
    WHERE A7.COMPANY = @emp AND A7.CLIENTE = @camp1 AND ISNULL(A7.ANNUL, '') <> 'S' AND CAST(ISNULL(A7.FORMA_PAGO, '0') AS FLOAT) > 0
    ORDER BY A7.DOC_COMP
END
GO
-- A supplier's purchases and expenses: number, date, supplier's invoice, amount, paid, debit
-- notes, advances applied, type.
CREATE PROCEDURE spProcedimiento2 @emp VARCHAR(10), @camp1 VARCHAR(30)
AS
BEGIN
    SELECT CAST(A16.DOC_COMP AS VARCHAR(20)), CONVERT(VARCHAR(10), ISNULL(A16.FECHA_M, A16.[NOW]), 111), ISNULL(A16.FACTURA, ''), ISNULL(A16.VAL_TOTAL, 0),
        ISNULL((SELECT SUM(B19.VR_1) FROM cr_table19 A19, cr_table19det B19 WHERE B19.DOCUMENT = A19.DOCUMENT AND B19.COMPANY = A16.COMPANY
                AND B19.COMPRA = A16.DOC_COMP AND B19.TIPO = A16.TIPO AND ISNULL(A19.ANNUL, '') <> 'S'), 0),
        ISNULL((SELECT SUM(B17.PRECIO * B17.CANT * (1 + ISNULL(A17.IVA, 0) / 100)) FROM cr_table17 A17, cr_table17det B17 WHERE B17.DOCUMENT = A17.DOCUMENT AND B17.COMPANY = A16.COMPANY
                AND B17.COMPRA = CAST(A16.DOC_COMP AS VARCHAR(20)) AND ISNULL(A17.ANNUL, '') <> 'S'), 0),
        ISNULL((SELECT SUM(C.VR_1) FROM cr_table19det_cr C WHERE C.COMPANY = A16.COMPANY AND C.COMPRA = A16.DOC_COMP AND C.TIPO = A16.TIPO
                AND ISNULL(C.ANNUL, '') <> 'S'), 0),
        A16.TIPO
    FROM cr_table16 A16
    WHERE A16.COMPANY = @emp AND A16.PROVEEDOR = @camp1 AND ISNULL(A16.ANNUL, '') <> 'S' AND CAST(ISNULL(A16.FORMA_PAGO, '0') AS FLOAT) > 0
    ORDER BY A16.DOC_COMP
END
GO
-- A new order with its lines (code, prices, quantity, place, delivery date, VAT).
CREATE PROCEDURE spProcedimiento67 @emp VARCHAR(10), @total FLOAT, @camp1 VARCHAR(500), @campo1 VARCHAR(1), @usr VARCHAR(10), @camp3 VARCHAR(20),
    @vacio VARCHAR(10), @camp6 VARCHAR(20), @camp5 VARCHAR(20), @camp2 VARCHAR(50), @camp4 VARCHAR(200), @camp7 VARCHAR(8000), @fecha VARCHAR(20),
    @dcto FLOAT, @iva FLOAT, @camp17 VARCHAR(20)
AS
BEGIN
    DECLARE @numero INT, @doc INT, @resto VARCHAR(8000), @p INT
    DECLARE @pto VARCHAR(30), @v1 VARCHAR(30), @v2 VARCHAR(30), @v3 VARCHAR(30), @v4 VARCHAR(30), @v6 VARCHAR(30), @v7 VARCHAR(30),
        @dato1 VARCHAR(100), @entrega VARCHAR(20), @dato2 VARCHAR(200), @ivapto VARCHAR(30)
    SELECT @numero = ISNULL(MAX(DOC_COMP), 0) + 1 FROM cr_table22 WHERE COMPANY = @emp
    INSERT INTO cr_table22 (DOC_COMP, COMPANY, FECHA_PED, VENDEDOR, CLIENTE, FORMA_PAGO, OBSERV, TOTAL_PED, VALT1, VALT2, DCTO, CAMPO1, O_COMPRA, ADRESS)
    VALUES (@numero, @emp, @fecha, @usr, @camp6, @camp3, @camp1, @total, @iva, 0, @dcto, @campo1, @camp2, @camp4)
    SET @doc = SCOPE_IDENTITY()
    SET @resto = SUBSTRING(@camp7, 1, CHARINDEX('¤¤', @camp7 + '¤¤') - 1)
    WHILE CHARINDEX('~', @resto) > 0
    BEGIN
        SET @resto = SUBSTRING(@resto, CHARINDEX('~', @resto) + 1, 8000)
        IF CHARINDEX('¬', @resto) = 0 BREAK
        SET @p = CHARINDEX('¬', @resto) SET @pto = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v1 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v2 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v3 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v4 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v6 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @v7 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @dato1 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @entrega = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @dato2 = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        SET @p = CHARINDEX('¬', @resto) SET @ivapto = SUBSTRING(@resto, 1, @p - 1) SET @resto = SUBSTRING(@resto, @p + 1, 8000)
        INSERT INTO cr_table22det (DOCUMENT, COMPANY, PTO, VALOR1, VALOR2, VALOR3, VALOR4, VALOR5, VALOR6, VALOR7, DATO1, DATO2, FECHA_ENTREGA, IVA)
        VALUES (@doc, @emp, @pto, CAST(@v1 AS FLOAT), CAST(@v2 AS FLOAT), CAST(@v3 AS FLOAT), CAST(@v4 AS FLOAT), 0, CAST(@v6 AS FLOAT), CAST(@v7 AS FLOAT),
            @dato1, CASE WHEN @dato2 = '_' THEN '' ELSE @dato2 END, @entrega, CAST(@ivapto AS FLOAT))
    END
END
GO
-- Screen layout of PEDIDO in the mode FACTURA (sales invoice): captions above their fields, the
-- lines in rLbx_2 (the program adds the VAT column), the totals on the right.
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES
('CR001FACTURArLb_39', 'CR001', 'CONSECUTIVO', 18, 10, 55, 180, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURACB_39', 'CR001', '', 22, 10, 73, 180, 20, 9, 'Arial', '1', 'Black', 'White', 'T', 1, 'Alt+T pasa la factura cargada a este consecutivo', 'FACTURA'),
('CR001FACTURArLb_3', 'CR001', 'FECHA', 18, 200, 55, 100, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURALb_3', 'CR001', '', 22, 200, 73, 100, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURArLb_11', 'CR001', 'SIGUIENTE NÚMERO', 18, 310, 55, 120, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURALb_11', 'CR001', '', 22, 310, 73, 120, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURArLb_31', 'CR001', 'DÍAS DE CRÉDITO', 18, 440, 55, 110, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURACB_31', 'CR001', '', 22, 440, 73, 110, 5, 9, 'Arial', '1', 'Black', 'White', 'T', 2, '0 para venta de contado', 'FACTURA'),
('CR001FACTURArLb_30', 'CR001', 'BANCO', 18, 560, 55, 160, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURACB_30', 'CR001', '', 22, 560, 73, 160, 30, 9, 'Arial', '1', 'Black', 'White', 'T', 3, 'Caja o banco que recibe el pago', 'FACTURA'),
('CR001FACTURArLb_14', 'CR001', 'CLIENTE (NOMBRE O NIT + ENTER)', 18, 10, 105, 300, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURATB_14', 'CR001', '', 22, 10, 123, 300, 100, 9, 'Arial', '1', 'Black', 'White', 'T', 4, 'N', 'FACTURA'),
('CR001FACTURArLb_12', 'CR001', '', 18, 320, 105, 130, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURALb_12', 'CR001', '', 22, 320, 123, 130, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'Doble clic abre el cliente', 'FACTURA'),
('CR001FACTURArLb_10', 'CR001', 'OBSERVACIONES', 18, 10, 155, 710, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURATB_10', 'CR001', '', 22, 10, 173, 710, 400, 9, 'Arial', '1', 'Black', 'White', 'T', 5, 'N', 'FACTURA'),
('CR001FACTURArLb_16', 'CR001', 'PRODUCTO (NOMBRE O CÓDIGO + ENTER)', 18, 10, 205, 400, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURATB_16', 'CR001', '', 22, 10, 223, 400, 100, 9, 'Arial', '1', 'Black', 'White', 'T', 6, 'N', 'FACTURA'),
('CR001FACTURArLb_8', 'CR001', 'CANTIDAD', 18, 420, 205, 100, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURATB_8', 'CR001', '', 22, 420, 223, 100, 12, 9, 'Arial', '3', 'Black', 'White', 'T', 7, 'N', 'FACTURA'),
('CR001FACTURArLb_9', 'CR001', 'PRECIO', 18, 530, 205, 120, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURATB_9', 'CR001', '', 22, 530, 223, 120, 15, 9, 'Arial', '3', 'Black', 'White', 'T', 8, 'N', 'FACTURA'),
('CR001FACTURArLbx_2', 'CR001', '', 380, 10, 255, 860, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 9, 'Supr borra la línea; clic la corrige', 'FACTURA'),
('CR001FACTURACLV2_1', 'CR001', 'No.', 0, 0, 0, 40, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURACLV2_2', 'CR001', 'CÓDIGO', 0, 0, 0, 90, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURACLV2_3', 'CR001', 'DESCRIPCIÓN', 0, 0, 0, 320, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURACLV2_4', 'CR001', 'CANTIDAD', 0, 0, 0, 90, 0, 9, 'Arial', '3', 'Black', 'White', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURACLV2_5', 'CR001', 'PRECIO', 0, 0, 0, 110, 0, 9, 'Arial', '3', 'Black', 'White', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURACLV2_6', 'CR001', 'TOTAL', 0, 0, 0, 120, 0, 9, 'Arial', '3', 'Black', 'White', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURACLV2_7', 'CR001', 'SERIAL', 0, 0, 0, 0, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURArLb_13', 'CR001', 'SUBTOTAL', 22, 890, 255, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURALb_13', 'CR001', '', 22, 1040, 255, 150, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURArLb_42', 'CR001', 'DESCUENTO (%)', 22, 890, 283, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURATB_42', 'CR001', '', 22, 1040, 283, 55, 6, 9, 'Arial', '3', 'Black', 'White', 'T', 10, 'N', 'FACTURA'),
('CR001FACTURALb_42', 'CR001', '', 22, 1100, 283, 90, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURArLb_43', 'CR001', 'NETO', 22, 890, 311, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURALb_43', 'CR001', '', 22, 1040, 311, 150, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURArLb_18', 'CR001', 'IVA', 22, 890, 339, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURALb_18', 'CR001', '', 22, 1040, 339, 150, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURArLb_36', 'CR001', 'RETEFUENTE (%)', 22, 890, 367, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURATB_36', 'CR001', '', 22, 1040, 367, 55, 6, 9, 'Arial', '3', 'Black', 'White', 'T', 11, 'N', 'FACTURA'),
('CR001FACTURALb_33', 'CR001', '', 22, 1100, 367, 90, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURArLb_38', 'CR001', 'RETEICA (POR MIL)', 22, 890, 395, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURATB_38', 'CR001', '', 22, 1040, 395, 55, 6, 9, 'Arial', '3', 'Black', 'White', 'T', 12, 'N', 'FACTURA'),
('CR001FACTURALb_38', 'CR001', '', 22, 1100, 395, 90, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURArLb_15', 'CR001', 'TOTAL A PAGAR', 26, 890, 427, 150, 0, 11, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'FACTURA'),
('CR001FACTURALb_15', 'CR001', '', 26, 1040, 427, 150, 0, 11, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'Alt+4 calcula el cambio', 'FACTURA')
GO
-- Screen layout of PEDIDO in the mode PEDIDO (sales order).
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES
('CR001PEDIDOrLb_39', 'CR001', 'CONSECUTIVO', 18, 10, 55, 180, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOCB_39', 'CR001', '', 22, 10, 73, 180, 20, 9, 'Arial', '1', 'Black', 'White', 'T', 1, 'N', 'PEDIDO'),
('CR001PEDIDOrLb_3', 'CR001', 'FECHA', 18, 200, 55, 100, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOLb_3', 'CR001', '', 22, 200, 73, 100, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOrLb_11', 'CR001', 'SIGUIENTE NÚMERO', 18, 310, 55, 120, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOLb_11', 'CR001', '', 22, 310, 73, 120, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOrLb_31', 'CR001', 'DÍAS DE CRÉDITO', 18, 440, 55, 110, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOCB_31', 'CR001', '', 22, 440, 73, 110, 5, 9, 'Arial', '1', 'Black', 'White', 'T', 2, '0 para pago de contado', 'PEDIDO'),
('CR001PEDIDOrLb_14', 'CR001', 'CLIENTE (NOMBRE O NIT + ENTER)', 18, 10, 105, 300, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOTB_14', 'CR001', '', 22, 10, 123, 300, 100, 9, 'Arial', '1', 'Black', 'White', 'T', 3, 'N', 'PEDIDO'),
('CR001PEDIDOrLb_12', 'CR001', 'CÓDIGO DEL CLIENTE', 18, 320, 105, 130, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOLb_12', 'CR001', '', 22, 320, 123, 130, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOrLb_10', 'CR001', 'OBSERVACIONES', 18, 10, 155, 710, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOTB_10', 'CR001', '', 22, 10, 173, 710, 400, 9, 'Arial', '1', 'Black', 'White', 'T', 4, 'N', 'PEDIDO'),
('CR001PEDIDOrLb_16', 'CR001', 'PRODUCTO (NOMBRE O CÓDIGO + ENTER)', 18, 10, 205, 400, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOTB_16', 'CR001', '', 22, 10, 223, 400, 100, 9, 'Arial', '1', 'Black', 'White', 'T', 5, 'N', 'PEDIDO'),
('CR001PEDIDOrLb_8', 'CR001', 'CANTIDAD', 18, 420, 205, 100, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOTB_8', 'CR001', '', 22, 420, 223, 100, 12, 9, 'Arial', '3', 'Black', 'White', 'T', 6, 'N', 'PEDIDO'),
('CR001PEDIDOrLb_9', 'CR001', 'PRECIO', 18, 530, 205, 120, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOTB_9', 'CR001', '', 22, 530, 223, 120, 15, 9, 'Arial', '3', 'Black', 'White', 'T', 7, 'N', 'PEDIDO'),
('CR001PEDIDOrLbx_2', 'CR001', '', 380, 10, 255, 860, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 8, 'Supr borra la línea; clic la corrige', 'PEDIDO'),
('CR001PEDIDOCLV2_1', 'CR001', 'No.', 0, 0, 0, 40, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOCLV2_2', 'CR001', 'CÓDIGO', 0, 0, 0, 90, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOCLV2_3', 'CR001', 'DESCRIPCIÓN', 0, 0, 0, 360, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOCLV2_4', 'CR001', 'CANTIDAD', 0, 0, 0, 90, 0, 9, 'Arial', '3', 'Black', 'White', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOCLV2_5', 'CR001', 'PRECIO', 0, 0, 0, 110, 0, 9, 'Arial', '3', 'Black', 'White', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOCLV2_6', 'CR001', 'TOTAL', 0, 0, 0, 120, 0, 9, 'Arial', '3', 'Black', 'White', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOrLb_13', 'CR001', 'SUBTOTAL', 22, 890, 255, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOLb_13', 'CR001', '', 22, 1040, 255, 150, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOrLb_18', 'CR001', 'IVA', 22, 890, 283, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOLb_18', 'CR001', '', 22, 1040, 283, 150, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOrLb_15', 'CR001', 'TOTAL DEL PEDIDO', 22, 890, 311, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO'),
('CR001PEDIDOLb_15', 'CR001', '', 22, 1040, 311, 150, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'PEDIDO')
GO
-- Screen layout of PEDIDO in the mode NC (credit note against an invoice).
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES
('CR001NCrLb_39', 'CR001', 'CONSECUTIVO DE LA FACTURA', 18, 10, 55, 180, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCCB_39', 'CR001', '', 22, 10, 73, 180, 20, 9, 'Arial', '1', 'Black', 'White', 'T', 1, 'N', 'NC'),
('CR001NCrLb_1', 'CR001', 'FACTURA No. (ENTER)', 18, 200, 55, 130, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCTB_1', 'CR001', '', 22, 200, 73, 130, 20, 9, 'Arial', '1', 'Black', 'White', 'T', 2, 'Enter carga las líneas de la factura', 'NC'),
('CR001NCrLb_3', 'CR001', 'FECHA', 18, 340, 55, 100, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCLb_3', 'CR001', '', 22, 340, 73, 100, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCrLb_51', 'CR001', 'CONCEPTO', 18, 450, 55, 420, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCCB_51', 'CR001', '', 22, 450, 73, 420, 100, 9, 'Arial', '1', 'Black', 'White', 'T', 3, 'N', 'NC'),
('CR001NCrLb_14', 'CR001', 'CLIENTE', 18, 10, 105, 300, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCTB_14', 'CR001', '', 22, 10, 123, 300, 100, 9, 'Arial', '1', 'Black', 'White', 'T', 4, 'N', 'NC'),
('CR001NCrLb_12', 'CR001', 'CÓDIGO DEL CLIENTE', 18, 320, 105, 130, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCLb_12', 'CR001', '', 22, 320, 123, 130, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCrLb_10', 'CR001', 'OBSERVACIONES', 18, 10, 155, 710, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCTB_10', 'CR001', '', 22, 10, 173, 710, 400, 9, 'Arial', '1', 'Black', 'White', 'T', 5, 'N', 'NC'),
('CR001NCrLb_16', 'CR001', 'PRODUCTO (NOMBRE O CÓDIGO + ENTER)', 18, 10, 235, 400, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCTB_16', 'CR001', '', 22, 10, 253, 400, 100, 9, 'Arial', '1', 'Black', 'White', 'T', 6, 'N', 'NC'),
('CR001NCrLb_8', 'CR001', 'CANTIDAD', 18, 420, 235, 100, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCTB_8', 'CR001', '', 22, 420, 253, 100, 12, 9, 'Arial', '3', 'Black', 'White', 'T', 7, 'N', 'NC'),
('CR001NCrLb_9', 'CR001', 'PRECIO', 18, 530, 235, 120, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCTB_9', 'CR001', '', 22, 530, 253, 120, 15, 9, 'Arial', '3', 'Black', 'White', 'T', 8, 'N', 'NC'),
('CR001NCrLbx_2', 'CR001', '', 350, 10, 285, 860, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 9, 'Supr borra la línea; clic la corrige', 'NC'),
('CR001NCCLV2_1', 'CR001', 'No.', 0, 0, 0, 40, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'NC'),
('CR001NCCLV2_2', 'CR001', 'FACTURA', 0, 0, 0, 80, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'NC'),
('CR001NCCLV2_3', 'CR001', 'CÓDIGO', 0, 0, 0, 80, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'NC'),
('CR001NCCLV2_4', 'CR001', 'DESCRIPCIÓN', 0, 0, 0, 280, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'NC'),
('CR001NCCLV2_5', 'CR001', 'REF.', 0, 0, 0, 0, 0, 9, 'Arial', '3', 'Black', 'White', 'T', 0, 'N', 'NC'),
('CR001NCCLV2_6', 'CR001', 'CANTIDAD', 0, 0, 0, 90, 0, 9, 'Arial', '3', 'Black', 'White', 'T', 0, 'N', 'NC'),
('CR001NCCLV2_7', 'CR001', 'PRECIO', 0, 0, 0, 110, 0, 9, 'Arial', '3', 'Black', 'White', 'T', 0, 'N', 'NC'),
('CR001NCCLV2_8', 'CR001', 'CONSECUTIVO', 0, 0, 0, 80, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'NC'),
('CR001NCrLb_13', 'CR001', 'SUBTOTAL', 22, 890, 285, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCLb_13', 'CR001', '', 22, 1040, 285, 150, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCrLb_18', 'CR001', 'IVA', 22, 890, 313, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCLb_18', 'CR001', '', 22, 1040, 313, 150, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCrLb_15', 'CR001', 'TOTAL NOTA CRÉDITO', 22, 890, 341, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NC'),
('CR001NCLb_15', 'CR001', '', 22, 1040, 341, 150, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'NC')
GO
-- Screen layout of PEDIDO in the mode NDE (electronic debit note against an invoice).
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES
('CR001NDErLb_39', 'CR001', 'CONSECUTIVO DE LA FACTURA', 18, 10, 55, 180, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDECB_39', 'CR001', '', 22, 10, 73, 180, 20, 9, 'Arial', '1', 'Black', 'White', 'T', 1, 'N', 'NDE'),
('CR001NDErLb_1', 'CR001', 'FACTURA No. (ENTER)', 18, 200, 55, 130, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDETB_1', 'CR001', '', 22, 200, 73, 130, 20, 9, 'Arial', '1', 'Black', 'White', 'T', 2, 'Enter carga las líneas de la factura', 'NDE'),
('CR001NDErLb_3', 'CR001', 'FECHA', 18, 340, 55, 100, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDELb_3', 'CR001', '', 22, 340, 73, 100, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDErLb_51', 'CR001', 'CONCEPTO', 18, 450, 55, 420, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDECB_51', 'CR001', '', 22, 450, 73, 420, 100, 9, 'Arial', '1', 'Black', 'White', 'T', 3, 'N', 'NDE'),
('CR001NDErLb_14', 'CR001', 'CLIENTE', 18, 10, 105, 300, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDETB_14', 'CR001', '', 22, 10, 123, 300, 100, 9, 'Arial', '1', 'Black', 'White', 'T', 4, 'N', 'NDE'),
('CR001NDErLb_12', 'CR001', 'CÓDIGO DEL CLIENTE', 18, 320, 105, 130, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDELb_12', 'CR001', '', 22, 320, 123, 130, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDErLb_10', 'CR001', 'OBSERVACIONES', 18, 10, 155, 710, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDETB_10', 'CR001', '', 22, 10, 173, 710, 400, 9, 'Arial', '1', 'Black', 'White', 'T', 5, 'N', 'NDE'),
('CR001NDErLb_16', 'CR001', 'PRODUCTO (NOMBRE O CÓDIGO + ENTER)', 18, 10, 235, 400, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDETB_16', 'CR001', '', 22, 10, 253, 400, 100, 9, 'Arial', '1', 'Black', 'White', 'T', 6, 'N', 'NDE'),
('CR001NDErLb_8', 'CR001', 'CANTIDAD', 18, 420, 235, 100, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDETB_8', 'CR001', '', 22, 420, 253, 100, 12, 9, 'Arial', '3', 'Black', 'White', 'T', 7, 'N', 'NDE'),
('CR001NDErLb_9', 'CR001', 'PRECIO', 18, 530, 235, 120, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDETB_9', 'CR001', '', 22, 530, 253, 120, 15, 9, 'Arial', '3', 'Black', 'White', 'T', 8, 'N', 'NDE'),
('CR001NDErLbx_2', 'CR001', '', 350, 10, 285, 860, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 9, 'Supr borra la línea; clic la corrige', 'NDE'),
('CR001NDECLV2_1', 'CR001', 'No.', 0, 0, 0, 40, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'NDE'),
('CR001NDECLV2_2', 'CR001', 'FACTURA', 0, 0, 0, 80, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'NDE'),
('CR001NDECLV2_3', 'CR001', 'CÓDIGO', 0, 0, 0, 80, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'NDE'),
('CR001NDECLV2_4', 'CR001', 'DESCRIPCIÓN', 0, 0, 0, 280, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'NDE'),
('CR001NDECLV2_5', 'CR001', 'REF.', 0, 0, 0, 0, 0, 9, 'Arial', '3', 'Black', 'White', 'T', 0, 'N', 'NDE'),
('CR001NDECLV2_6', 'CR001', 'CANTIDAD', 0, 0, 0, 90, 0, 9, 'Arial', '3', 'Black', 'White', 'T', 0, 'N', 'NDE'),
('CR001NDECLV2_7', 'CR001', 'PRECIO', 0, 0, 0, 110, 0, 9, 'Arial', '3', 'Black', 'White', 'T', 0, 'N', 'NDE'),
('CR001NDECLV2_8', 'CR001', 'CONSECUTIVO', 0, 0, 0, 80, 0, 9, 'Arial', '1', 'Black', 'White', 'T', 0, 'N', 'NDE'),
('CR001NDErLb_13', 'CR001', 'SUBTOTAL', 22, 890, 285, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDELb_13', 'CR001', '', 22, 1040, 285, 150, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDErLb_18', 'CR001', 'IVA', 22, 890, 313, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDELb_18', 'CR001', '', 22, 1040, 313, 150, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDErLb_15', 'CR001', 'TOTAL NOTA DÉBITO', 22, 890, 341, 150, 0, 9, 'Arial', '1', 'Black', 'Transp', 'T', 0, 'N', 'NDE'),
('CR001NDELb_15', 'CR001', '', 22, 1040, 341, 150, 0, 9, 'Arial', '3', 'Black', 'Transp', 'T', 0, 'N', 'NDE')
GO
-- The printed invoice (PrintDocument1): cr_parametrorep FACTURAIMP is the header, FACTURAIMPDET
-- one line per item, FACTURAIMPFIN the totals under the last line; the same for the order
-- (PEDIDOIMP...). The program adds the document's number (and the invoice's series) to the
-- criteria. Each field is four columns: the value; its place 'left top width height NOR|NEG
-- size box' (a line's top has three digits; a last 'L' writes the amount in words); its format;
-- its alignment. Everything fits a width of 560, which prints whole on A4 and letter paper.
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, FILTER1, FILTER2, TITTLE, DBTITTLE, FILTERDATE, SUBDETALLE, ORDEN) VALUES
('CR001FACTURAIMP', 'CR001', 'IMPRESION', 'FROM cr_table7 A7, cr_table1 A1, cr_table30 A30, cr_table2 A2',
 'WHERE A7.COMPANY = ''CR001'' AND A1.COMPANY = A7.COMPANY AND A30.COMPANY = A7.COMPANY AND A30.TIP_CONS = A7.TIP_CONS AND A2.DOCUMENT = A7.COMPANY + ''_'' + A7.CLIENTE', '', '', '', '', '', '', '', 0),
('CR001FACTURAIMPDET', 'CR001', 'IMPRESION', 'FROM cr_table7 A7, cr_table7det B7, cr_table5 A5',
 'WHERE A7.COMPANY = ''CR001'' AND B7.DOCUMENT = A7.DOCUMENT AND A5.DOCUMENT = B7.PTO', ' ORDER BY ISNULL(B7.ORDENPTOS, 0)', '', '', '', '', '', '1', 0),
('CR001FACTURAIMPFIN', 'CR001', 'IMPRESION', 'FROM cr_table7 A7, cr_table30 A30',
 'WHERE A7.COMPANY = ''CR001'' AND A30.COMPANY = A7.COMPANY AND A30.TIP_CONS = A7.TIP_CONS', '', '', '', '', '', '', '', 0),
('CR001PEDIDOIMP', 'CR001', 'IMPRESION', 'FROM cr_table22 A7, cr_table1 A1, cr_table2 A2',
 'WHERE A7.COMPANY = ''CR001'' AND A1.COMPANY = A7.COMPANY AND A2.DOCUMENT = A7.COMPANY + ''_'' + A7.CLIENTE', '', '', '', '', '', '', '', 0),
('CR001PEDIDOIMPDET', 'CR001', 'IMPRESION', 'FROM cr_table22 A7, cr_table22det B7, cr_table5 A5',
 'WHERE A7.COMPANY = ''CR001'' AND B7.DOCUMENT = A7.DOCUMENT AND A5.DOCUMENT = B7.PTO', '', '', '', '', '', '', '1', 0),
('CR001PEDIDOIMPFIN', 'CR001', 'IMPRESION', 'FROM cr_table22 A7', 'WHERE A7.COMPANY = ''CR001''', '', '', '', '', '', '', '', 0)
GO
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001FACTURAIMP', 'CR001', 1, 'A1.NAME, ''020 0030 540 030 NEG 16 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 2, 'A30.TITULO + '' No. '' + CAST(A7.DOC_COMP AS VARCHAR(20)), ''020 0060 540 025 NEG 12 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 3, 'ISNULL(A30.TEXTO1, ''''), ''020 0085 540 018 NOR 08 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 4, 'CASE WHEN A7.ANNUL = ''S'' THEN ''ANULADA'' ELSE '''' END, ''400 0095 160 018 NEG 11 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 5, '''CLIENTE:'', ''020 0115 080 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 6, 'A2.NAME, ''100 0115 290 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 7, '''NIT / CC:'', ''020 0133 080 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 8, 'A2.PASSW, ''100 0133 290 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 9, '''FECHA:'', ''400 0115 070 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 10, 'ISNULL(A7.FECHA_FRA, A7.[NOW]), ''470 0115 090 018 NOR 09 NN'', ''yyyy/MM/dd'', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 11, '''DÍAS CRÉDITO:'', ''400 0133 090 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 12, 'A7.FORMA_PAGO, ''490 0133 070 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 13, '''CÓDIGO'', ''020 0160 060 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 14, '''DESCRIPCIÓN'', ''080 0160 220 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 15, '''CANT.'', ''300 0160 060 018 NEG 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 16, '''PRECIO'', ''360 0160 090 018 NEG 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001FACTURAIMP', 'CR001', 17, '''TOTAL'', ''450 0160 110 018 NEG 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001FACTURAIMPDET', 'CR001', 1, 'SUBSTRING(B7.PTO, 6, 20), ''020 180 060 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMPDET', 'CR001', 2, 'A5.DESCR, ''080 180 220 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMPDET', 'CR001', 3, 'B7.VALOR7, ''300 180 060 018 NOR 09 NN'', ''#,##0.##'', ''xlRight''', '', '', '', ''),
('CR001FACTURAIMPDET', 'CR001', 4, 'B7.VALOR1, ''360 180 090 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001FACTURAIMPDET', 'CR001', 5, 'B7.VALOR1 * B7.VALOR7, ''450 180 110 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001FACTURAIMPFIN', 'CR001', 1, '''SUBTOTAL'', ''300 0030 120 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMPFIN', 'CR001', 2, 'ISNULL((SELECT SUM(B.VALOR1 * B.VALOR7) FROM cr_table7det B WHERE B.DOCUMENT = A7.DOCUMENT), 0), ''420 0030 140 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001FACTURAIMPFIN', 'CR001', 3, '''IVA'', ''300 0050 120 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMPFIN', 'CR001', 4, 'ISNULL((SELECT SUM(B.VALOR1 * B.VALOR7 * ISNULL(B.IVA_PTO, 0) / 100) FROM cr_table7det B WHERE B.DOCUMENT = A7.DOCUMENT), 0), ''420 0050 140 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001FACTURAIMPFIN', 'CR001', 5, '''TOTAL A PAGAR'', ''300 0070 120 018 NEG 10 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001FACTURAIMPFIN', 'CR001', 6, 'A7.TOTAL_FACT, ''420 0070 140 018 NEG 10 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001FACTURAIMPFIN', 'CR001', 7, 'A7.TOTAL_FACT, ''020 0100 540 018 NOR 09 NN L'', '''', ''''', '', '', '', ''),
('CR001FACTURAIMPFIN', 'CR001', 8, 'ISNULL(A30.TEXTO3, ''''), ''020 0125 540 018 NOR 09 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 1, 'A1.NAME, ''020 0030 540 030 NEG 16 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 2, '''PEDIDO No. '' + CAST(A7.DOC_COMP AS VARCHAR(20)), ''020 0060 540 025 NEG 12 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 3, 'CASE WHEN A7.ANNUL = ''S'' THEN ''ANULADO'' ELSE '''' END, ''400 0095 160 018 NEG 11 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 4, '''CLIENTE:'', ''020 0115 080 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 5, 'A2.NAME, ''100 0115 290 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 6, '''NIT / CC:'', ''020 0133 080 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 7, 'A2.PASSW, ''100 0133 290 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 8, '''FECHA:'', ''400 0115 070 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 9, 'A7.FECHA_PED, ''470 0115 090 018 NOR 09 NN'', ''yyyy/MM/dd'', ''xlLeft''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 10, '''CÓDIGO'', ''020 0160 060 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 11, '''DESCRIPCIÓN'', ''080 0160 220 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 12, '''CANT.'', ''300 0160 060 018 NEG 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 13, '''PRECIO'', ''360 0160 090 018 NEG 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001PEDIDOIMP', 'CR001', 14, '''TOTAL'', ''450 0160 110 018 NEG 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001PEDIDOIMPDET', 'CR001', 1, 'SUBSTRING(B7.PTO, 6, 20), ''020 180 060 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001PEDIDOIMPDET', 'CR001', 2, 'A5.DESCR, ''080 180 220 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001PEDIDOIMPDET', 'CR001', 3, 'B7.VALOR7, ''300 180 060 018 NOR 09 NN'', ''#,##0.##'', ''xlRight''', '', '', '', ''),
('CR001PEDIDOIMPDET', 'CR001', 4, 'B7.VALOR1, ''360 180 090 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001PEDIDOIMPDET', 'CR001', 5, 'B7.VALOR1 * B7.VALOR7, ''450 180 110 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001PEDIDOIMPFIN', 'CR001', 1, '''TOTAL PEDIDO'', ''300 0030 120 018 NEG 10 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001PEDIDOIMPFIN', 'CR001', 2, 'A7.TOTAL_PED, ''420 0030 140 018 NEG 10 NN'', ''#,##0.00'', ''xlRight''', '', '', '', '')
GO

-- The printed credit note (NC) and electronic debit note (NDE), laid out as the invoice: the
-- header with the invoice the note refers to and its concept, one line per item of cr_table9det or
-- cr_table34det (VR_1 the price, VR_5 the quantity), the totals and the amount in words.
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, FILTER1, FILTER2, TITTLE, DBTITTLE, FILTERDATE, SUBDETALLE, ORDEN) VALUES
('CR001NCIMP', 'CR001', 'IMPRESION', 'FROM cr_table9 A7, cr_table1 A1, cr_table2 A2',
 'WHERE A7.COMPANY = ''CR001'' AND A1.COMPANY = A7.COMPANY AND A2.DOCUMENT = A7.COMPANY + ''_'' + A7.CLIENTE', '', '', '', '', '', '', '', 0),
('CR001NCIMPDET', 'CR001', 'IMPRESION', 'FROM cr_table9 A7, cr_table9det B7, cr_table5 A5',
 'WHERE A7.COMPANY = ''CR001'' AND B7.DOCUMENT = A7.DOCUMENT AND A5.DOCUMENT = B7.PTO', ' ORDER BY ISNULL(B7.ORDENPTOS, 0)', '', '', '', '', '', '1', 0),
('CR001NCIMPFIN', 'CR001', 'IMPRESION', 'FROM cr_table9 A7', 'WHERE A7.COMPANY = ''CR001''', '', '', '', '', '', '', '', 0),
('CR001NDEIMP', 'CR001', 'IMPRESION', 'FROM cr_table34 A7, cr_table1 A1, cr_table2 A2',
 'WHERE A7.COMPANY = ''CR001'' AND A1.COMPANY = A7.COMPANY AND A2.DOCUMENT = A7.COMPANY + ''_'' + A7.CLIENTE', '', '', '', '', '', '', '', 0),
('CR001NDEIMPDET', 'CR001', 'IMPRESION', 'FROM cr_table34 A7, cr_table34det B7, cr_table5 A5',
 'WHERE A7.COMPANY = ''CR001'' AND B7.DOCUMENT = A7.DOCUMENT AND A5.DOCUMENT = B7.PTO', ' ORDER BY B7.PTO', '', '', '', '', '', '1', 0),
('CR001NDEIMPFIN', 'CR001', 'IMPRESION', 'FROM cr_table34 A7', 'WHERE A7.COMPANY = ''CR001''', '', '', '', '', '', '', '', 0)
GO

INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001NCIMP', 'CR001', 1, 'A1.NAME, ''020 0030 540 030 NEG 16 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001NCIMP', 'CR001', 2, '''NOTA CRÉDITO No. '' + CAST(A7.DOC_COMP AS VARCHAR(20)), ''020 0060 540 025 NEG 12 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001NCIMP', 'CR001', 3, 'CASE WHEN A7.ANNUL = ''S'' THEN ''ANULADA'' ELSE '''' END, ''400 0095 160 018 NEG 11 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001NCIMP', 'CR001', 4, '''CLIENTE:'', ''020 0115 080 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMP', 'CR001', 5, 'A2.NAME, ''100 0115 290 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMP', 'CR001', 6, '''NIT / CC:'', ''020 0133 080 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMP', 'CR001', 7, 'A2.PASSW, ''100 0133 290 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMP', 'CR001', 8, '''FECHA:'', ''400 0115 070 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMP', 'CR001', 9, 'A7.[NOW], ''470 0115 090 018 NOR 09 NN'', ''yyyy/MM/dd'', ''xlLeft''', '', '', '', ''),
('CR001NCIMP', 'CR001', 10, '''FACTURA:'', ''400 0133 070 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMP', 'CR001', 11, 'ISNULL((SELECT TOP 1 ISNULL(B.TIP_CONS, '''') + '' '' + B.FACTURA FROM cr_table9det B WHERE B.DOCUMENT = A7.DOCUMENT), ''''), ''470 0133 090 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMP', 'CR001', 12, '''CONCEPTO:'', ''020 0151 080 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMP', 'CR001', 13, 'CASE A7.RESPONSECODE WHEN ''1'' THEN ''DEVOLUCIÓN PARCIAL'' WHEN ''2'' THEN ''ANULACIÓN DE FACTURA'' WHEN ''3'' THEN ''REBAJA O DESCUENTO'' WHEN ''4'' THEN ''AJUSTE DE PRECIO'' ELSE ''OTROS'' END + '' '' + ISNULL(A7.OBSERV, ''''), ''100 0151 460 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMP', 'CR001', 14, '''CÓDIGO'', ''020 0178 060 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMP', 'CR001', 15, '''DESCRIPCIÓN'', ''080 0178 220 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMP', 'CR001', 16, '''CANT.'', ''300 0178 060 018 NEG 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001NCIMP', 'CR001', 17, '''PRECIO'', ''360 0178 090 018 NEG 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001NCIMP', 'CR001', 18, '''TOTAL'', ''450 0178 110 018 NEG 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001NCIMPDET', 'CR001', 1, 'SUBSTRING(B7.PTO, 6, 20), ''020 198 060 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMPDET', 'CR001', 2, 'A5.DESCR, ''080 198 220 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMPDET', 'CR001', 3, 'B7.VR_5, ''300 198 060 018 NOR 09 NN'', ''#,##0.##'', ''xlRight''', '', '', '', ''),
('CR001NCIMPDET', 'CR001', 4, 'B7.VR_1, ''360 198 090 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NCIMPDET', 'CR001', 5, 'B7.VR_1 * B7.VR_5, ''450 198 110 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NCIMPFIN', 'CR001', 1, '''SUBTOTAL'', ''260 0030 160 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMPFIN', 'CR001', 2, 'ISNULL((SELECT SUM(B.VR_1 * B.VR_5) FROM cr_table9det B WHERE B.DOCUMENT = A7.DOCUMENT), 0), ''420 0030 140 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NCIMPFIN', 'CR001', 3, '''IVA'', ''260 0050 160 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMPFIN', 'CR001', 4, 'ISNULL((SELECT SUM(B.VR_1 * B.VR_5 * ISNULL(B.IVA_PTO, 0) / 100) FROM cr_table9det B WHERE B.DOCUMENT = A7.DOCUMENT), 0), ''420 0050 140 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NCIMPFIN', 'CR001', 5, '''TOTAL NOTA CRÉDITO'', ''260 0070 160 018 NEG 10 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NCIMPFIN', 'CR001', 6, 'A7.TOTAL_NC, ''420 0070 140 018 NEG 10 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NCIMPFIN', 'CR001', 7, 'A7.TOTAL_NC, ''020 0100 540 018 NOR 09 NN L'', '''', ''''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 1, 'A1.NAME, ''020 0030 540 030 NEG 16 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 2, '''NOTA DÉBITO No. '' + CAST(A7.DOC_COMP AS VARCHAR(20)), ''020 0060 540 025 NEG 12 NN'', '''', ''xlCenter''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 3, 'CASE WHEN A7.ANNUL = ''S'' THEN ''ANULADA'' ELSE '''' END, ''400 0095 160 018 NEG 11 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 4, '''CLIENTE:'', ''020 0115 080 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 5, 'A2.NAME, ''100 0115 290 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 6, '''NIT / CC:'', ''020 0133 080 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 7, 'A2.PASSW, ''100 0133 290 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 8, '''FECHA:'', ''400 0115 070 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 9, 'A7.[NOW], ''470 0115 090 018 NOR 09 NN'', ''yyyy/MM/dd'', ''xlLeft''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 10, '''FACTURA:'', ''400 0133 070 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 11, 'ISNULL((SELECT TOP 1 ISNULL(B.TIP_CONS, '''') + '' '' + B.FACTURA FROM cr_table34det B WHERE B.DOCUMENT = A7.DOCUMENT), ''''), ''470 0133 090 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 12, '''CONCEPTO:'', ''020 0151 080 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 13, 'CASE A7.RESPONSECODE WHEN ''1'' THEN ''INTERESES'' WHEN ''2'' THEN ''GASTOS POR COBRAR'' WHEN ''3'' THEN ''CAMBIO DEL VALOR'' ELSE ''OTROS'' END + '' '' + ISNULL(A7.OBSERV, ''''), ''100 0151 460 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 14, '''CÓDIGO'', ''020 0178 060 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 15, '''DESCRIPCIÓN'', ''080 0178 220 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 16, '''CANT.'', ''300 0178 060 018 NEG 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 17, '''PRECIO'', ''360 0178 090 018 NEG 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001NDEIMP', 'CR001', 18, '''TOTAL'', ''450 0178 110 018 NEG 09 NN'', '''', ''xlRight''', '', '', '', ''),
('CR001NDEIMPDET', 'CR001', 1, 'SUBSTRING(B7.PTO, 6, 20), ''020 198 060 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMPDET', 'CR001', 2, 'A5.DESCR, ''080 198 220 018 NOR 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMPDET', 'CR001', 3, 'B7.VR_5, ''300 198 060 018 NOR 09 NN'', ''#,##0.##'', ''xlRight''', '', '', '', ''),
('CR001NDEIMPDET', 'CR001', 4, 'B7.VR_1, ''360 198 090 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NDEIMPDET', 'CR001', 5, 'B7.VR_1 * B7.VR_5, ''450 198 110 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NDEIMPFIN', 'CR001', 1, '''SUBTOTAL'', ''260 0030 160 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMPFIN', 'CR001', 2, 'ISNULL((SELECT SUM(B.VR_1 * B.VR_5) FROM cr_table34det B WHERE B.DOCUMENT = A7.DOCUMENT), 0), ''420 0030 140 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NDEIMPFIN', 'CR001', 3, '''IVA'', ''260 0050 160 018 NEG 09 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMPFIN', 'CR001', 4, 'A7.TOTAL_ND - ISNULL((SELECT SUM(B.VR_1 * B.VR_5) FROM cr_table34det B WHERE B.DOCUMENT = A7.DOCUMENT), 0), ''420 0050 140 018 NOR 09 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NDEIMPFIN', 'CR001', 5, '''TOTAL NOTA DÉBITO'', ''260 0070 160 018 NEG 10 NN'', '''', ''xlLeft''', '', '', '', ''),
('CR001NDEIMPFIN', 'CR001', 6, 'A7.TOTAL_ND, ''420 0070 140 018 NEG 10 NN'', ''#,##0.00'', ''xlRight''', '', '', '', ''),
('CR001NDEIMPFIN', 'CR001', 7, 'A7.TOTAL_ND, ''020 0100 540 018 NOR 09 NN L'', '''', ''''', '', '', '', '')
GO
