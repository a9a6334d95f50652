-- Cash, banks and payroll (PEDIDO from SubMenu_4): customer receipts and advances, supplier
-- payments and advances, cash movements, cash-to-bank transfers, expenses, support documents and
-- electronic payroll with its adjustment notes, loans and their repayments. The procedures are
-- written from their callers in PEDIDO (the argument order and the columns read by ordinal), the
-- layout rows make each mode's fields visible, the report rows feed the pending-document lists and
-- the print rows the printed receipts.

-- shared with issue 8 and issue 9 part 1: the search list of PEDIDO's TB_14 (customers,
-- suppliers, accounts) and of TB_16 for accounts, five rows from @camp6 on. Arguments: nameform,
-- company, '%text%', Lb_12, tipoemp or 'NOMIN', first row, source field. Column 0 is the code
-- without the company, 1 the name, 2 the type.
CREATE PROCEDURE spProcedimiento13 @camp1 VARCHAR(30), @camp2 VARCHAR(10), @camp3 VARCHAR(200), @camp4 VARCHAR(30), @camp5 VARCHAR(10), @camp6 VARCHAR(10), @camp7 VARCHAR(10)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @ini INT
    SET @ini = CAST(@camp6 AS INT)
    IF @camp7 = 'TB_14' AND @camp1 = 'GASTO'
        SELECT CODE, DESCR, TIPO FROM (SELECT SUBSTRING(DOCUMENT, 6, 25) AS CODE, DESCR, TIPO, ROW_NUMBER() OVER (ORDER BY DESCR) AS fila FROM cr_table11 WHERE COMPANY = @camp2 AND ISNULL(ACTIVO, '1') <> '0' AND DESCR LIKE @camp3) A WHERE fila > @ini AND fila <= @ini + 5
    ELSE IF @camp7 = 'TB_14' AND @camp1 IN ('PAGO', 'PAGO2', 'COMPRA', 'NUEVO_GASTO', 'CRUCE_PV', 'ANTICIPO_PV')
        SELECT CODE, NAME, TIPO FROM (SELECT SUBSTRING(DOCUMENT, 6, 25) AS CODE, NAME, TIPO, ROW_NUMBER() OVER (ORDER BY NAME) AS fila FROM cr_table12 WHERE COMPANY = @camp2 AND ISNULL(ACTIVO, '1') <> '0' AND (NAME LIKE @camp3 OR DOCUMENT LIKE @camp3)) A WHERE fila > @ini AND fila <= @ini + 5
    ELSE IF @camp7 = 'TB_14' AND @camp1 IN ('PRESTAMO', 'PAGOPRESTAMO')
        SELECT APTO, NAME, TIPO FROM (SELECT APTO, NAME, TIPO, ROW_NUMBER() OVER (ORDER BY NAME) AS fila FROM cr_table2 WHERE COMPANY = @camp2 AND (NAME LIKE @camp3 OR PASSW LIKE @camp3)) A WHERE fila > @ini AND fila <= @ini + 5
    ELSE IF @camp7 = 'TB_14'
        SELECT APTO, NAME, TIPO, PASSW, DCTO, DIAS, 0, 0, 0, TIP_TRIB FROM (SELECT APTO, NAME, TIPO, PASSW, ISNULL(DCTO_CCIAL, 0) AS DCTO, ISNULL(DAYS_PAYMENT, 0) AS DIAS, ISNULL(TIP_TRIB, '1') AS TIP_TRIB, ROW_NUMBER() OVER (ORDER BY NAME) AS fila FROM cr_table2 WHERE COMPANY = @camp2 AND TIPO <> 'V' AND TIPO <> 'A' AND (NAME LIKE @camp3 OR PASSW LIKE @camp3)) A WHERE fila > @ini AND fila <= @ini + 5
    ELSE IF @camp1 IN ('PAGO2', 'NUEVO_GASTO', 'AJUSTE_ANE')
        SELECT CODE, DESCR, TIPO FROM (SELECT SUBSTRING(DOCUMENT, 6, 25) AS CODE, DESCR, TIPO, ROW_NUMBER() OVER (ORDER BY DESCR) AS fila FROM cr_table11 WHERE COMPANY = CASE WHEN @camp5 = 'NOMIN' THEN 'NOMIN' ELSE @camp2 END AND ISNULL(ACTIVO, '1') <> '0' AND DESCR LIKE @camp3) A WHERE fila > @ini AND fila <= @ini + 5
END
GO

-- shared with issue 8 and issue 9 part 1: the cash boxes and banks of the company (CB_30), the
-- code without the company prefix.
CREATE PROCEDURE spProcedimiento139 @company VARCHAR(10), @usuario VARCHAR(100)
AS
BEGIN
    SET NOCOUNT ON
    SELECT RTRIM(SUBSTRING(DOCUMENT, 6, 25)) FROM cr_table15 WHERE COMPANY = @company AND ISNULL(ACTIVO, '1') <> '0' ORDER BY DOCUMENT
END
GO

-- shared with issue 8 and issue 9 part 1: voids a document (PEDIDO anular). @camp4 says which:
-- venta (cr_table7 of series @camp5), compra, gasto (series @camp5), nomina, prestamo. One row:
-- 'S' when voided, otherwise the reason.
CREATE PROCEDURE spProcedimiento46 @camp1 VARCHAR(20), @camp2 VARCHAR(10), @camp3 VARCHAR(100), @camp4 VARCHAR(20), @camp5 VARCHAR(20), @camp6 VARCHAR(100)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @n INT
    SET @n = 0
    IF @camp4 = 'venta'
    BEGIN
        UPDATE cr_table7 SET ANNUL = 'S', [CAUSE ANNUL] = @camp3, [NOW ANNUL] = GETDATE(), [USER ANNUL] = @camp6 WHERE COMPANY = @camp2 AND DOC_COMP = @camp1 AND ISNULL(TIP_CONS, '') = @camp5
        SET @n = @@ROWCOUNT
    END
    ELSE IF @camp4 = 'compra'
    BEGIN
        UPDATE cr_table16 SET ANNUL = 'S', [CAUSE ANNUL] = @camp3, [NOW ANNUL] = GETDATE(), [USER ANNUL] = @camp6 WHERE COMPANY = @camp2 AND DOC_COMP = @camp1 AND TIPO = 'C'
        SET @n = @@ROWCOUNT
    END
    ELSE IF @camp4 = 'gasto'
    BEGIN
        UPDATE cr_table16 SET ANNUL = 'S', [CAUSE ANNUL] = @camp3, [NOW ANNUL] = GETDATE(), [USER ANNUL] = @camp6 WHERE COMPANY = @camp2 AND DOC_COMP = @camp1 AND ISNULL(TIP_CONS, '') = @camp5 AND (TIPO = 'G' OR TIPO = 'E')
        SET @n = @@ROWCOUNT
    END
    ELSE IF @camp4 = 'nomina'
    BEGIN
        UPDATE cr_table16 SET ANNUL = 'S', [CAUSE ANNUL] = @camp3, [NOW ANNUL] = GETDATE(), [USER ANNUL] = @camp6 WHERE COMPANY = @camp2 AND DOC_COMP = @camp1 AND TIPO = 'E'
        SET @n = @@ROWCOUNT
    END
    ELSE IF @camp4 = 'prestamo'
    BEGIN
        UPDATE cr_table32 SET ANNUL = 'S', [CAUSE ANNUL] = @camp3, [NOW ANNUL] = GETDATE(), [USER ANNUL] = @camp6 WHERE COMPANY = @camp2 AND DOC_COMP = @camp1
        SET @n = @@ROWCOUNT
    END
    IF @n > 0
        SELECT 'S'
    ELSE
        SELECT 'No existe el documento ' + @camp1
END
GO

-- The electronic series of expenses and payroll (CB_39 of NUEVO_GASTO and AJUSTE_ANE): column 0
-- the series, column 16 its kind (D support document, E electronic payroll).
CREATE PROCEDURE spProcedimiento185 @empresa VARCHAR(10), @usuario VARCHAR(100)
AS
BEGIN
    SET NOCOUNT ON
    SELECT TIP_CONS, COMPANY, [DESDE#], [HASTA#], RESOLUCION, [#COPIAS], IVA, SEL, VIGENCIA, TEXTO1, TEXTO2, TEXTO3, TITULO, NEIFRA, CONTABILIDAD, T_AMB, HAB_CysaRio
    FROM cr_table30 WHERE COMPANY = @empresa AND (HAB_CysaRio = 'D' OR HAB_CysaRio = 'E') ORDER BY TIP_CONS
END
GO

-- Checks before an electronic payroll or its adjustment note: column 0 blocks the adjustment
-- note, columns 1 and 2 are warnings; 'N' means nothing to say.
CREATE PROCEDURE spProcedimiento186 @emp VARCHAR(10), @tcons VARCHAR(20), @prov VARCHAR(30)
AS
BEGIN
    SET NOCOUNT ON
    SELECT CASE WHEN NOT EXISTS (SELECT 1 FROM cr_table30 WHERE COMPANY = @emp AND TIP_CONS = @tcons) THEN 'La numeración ' + @tcons + ' no existe'
                WHEN EXISTS (SELECT 1 FROM cr_table30 WHERE COMPANY = @emp AND TIP_CONS = @tcons AND VIGENCIA < GETDATE()) THEN 'La numeración ' + @tcons + ' está vencida'
                ELSE 'N' END,
           CASE WHEN NOT EXISTS (SELECT 1 FROM cr_table12 WHERE DOCUMENT = @emp + @prov) THEN 'El empleado ' + @prov + ' no existe' ELSE 'N' END,
           CASE WHEN EXISTS (SELECT 1 FROM cr_table12 WHERE DOCUMENT = @emp + @prov AND ISNULL(SALARY, 0) = 0) THEN 'El empleado ' + @prov + ' no tiene salario' ELSE 'N' END
END
GO

-- Checks before a support document (the same three columns as spProcedimiento186).
CREATE PROCEDURE spProcedimiento210 @emp VARCHAR(10), @tipcons VARCHAR(20), @nit VARCHAR(30)
AS
BEGIN
    SET NOCOUNT ON
    SELECT CASE WHEN NOT EXISTS (SELECT 1 FROM cr_table30 WHERE COMPANY = @emp AND TIP_CONS = @tipcons) THEN 'La numeración ' + @tipcons + ' no existe'
                WHEN EXISTS (SELECT 1 FROM cr_table30 WHERE COMPANY = @emp AND TIP_CONS = @tipcons AND VIGENCIA < GETDATE()) THEN 'La numeración ' + @tipcons + ' está vencida'
                ELSE 'N' END,
           CASE WHEN NOT EXISTS (SELECT 1 FROM cr_table12 WHERE DOCUMENT = @emp + @nit) THEN 'El proveedor ' + @nit + ' no existe' ELSE 'N' END,
           'N'
END
GO

-- Saves an expense (TIPO G), support document or electronic payroll (TIPO E) as a new cr_table16
-- row with its lines in cr_table16det3. @campfinal packs the lines: '1~' then per line the
-- fields joined by '¬' and the next line number with '~', then '¤¤' and the count; a line is
-- account, value, note (expense) or account, value, note, percent, quantity, unit value, start,
-- end (payroll).
CREATE PROCEDURE spProcedimiento187 @emp VARCHAR(10), @c2 VARCHAR(10), @c3 VARCHAR(10), @nitpv VARCHAR(30), @bank VARCHAR(30), @dias VARCHAR(20), @observ VARCHAR(500), @total FLOAT, @factura VARCHAR(50), @iva FLOAT, @usuario VARCHAR(100), @campfinal VARCHAR(MAX), @rtefte FLOAT, @rteiva FLOAT, @fecha VARCHAR(20), @version VARCHAR(20), @tipcons VARCHAR(20), @tipo VARCHAR(1), @trm VARCHAR(30), @moneda VARCHAR(10), @salario VARCHAR(30), @dias_nom VARCHAR(10), @fini VARCHAR(20), @ffin VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @doc INT, @id INT, @s VARCHAR(MAX), @line VARCHAR(MAX), @p INT
    DECLARE @cuenta VARCHAR(30), @vr VARCHAR(30), @obs VARCHAR(500), @porc VARCHAR(30), @cant VARCHAR(30), @vrund VARCHAR(30), @ini VARCHAR(30), @fin VARCHAR(30)
    SELECT @doc = ISNULL(MAX(DOC_COMP), 0) + 1 FROM cr_table16 WHERE COMPANY = @emp AND ISNULL(TIP_CONS, '') = @tipcons AND (TIPO = 'G' OR TIPO = 'E')
    INSERT INTO cr_table16 (DOC_COMP, COMPANY, FACTURA, VALOR1, PROVEEDOR, VALOR2, BANK, FORMA_PAGO, OBSERV, VAL_1, VAL_2, VAL_3, VAL_TOTAL, FECHA_M, TIPO, TIP_CONS, USUARIO, PLATAFORMA_VERSION, TRM, MONEDA)
    VALUES (@doc, @emp, @factura, 0, @nitpv, 0, @bank, @dias, @observ, @iva, @rtefte, @rteiva, @total, @fecha, @tipo, @tipcons, @usuario, @version, CAST(@trm AS FLOAT), @moneda)
    SELECT @id = MAX(DOCUMENT) FROM cr_table16 WHERE COMPANY = @emp
    SET @s = SUBSTRING(@campfinal, CHARINDEX('~', @campfinal) + 1, LEN(@campfinal))
    WHILE CHARINDEX('~', @s) > 0
    BEGIN
        SET @p = CHARINDEX('~', @s)
        SET @line = LEFT(@s, @p - 1)
        SET @s = SUBSTRING(@s, @p + 1, LEN(@s))
        SET @cuenta = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        SET @vr = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        SET @obs = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        IF CHARINDEX('¬', @line) > 0
        BEGIN
            SET @porc = LEFT(@line, CHARINDEX('¬', @line) - 1)
            SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
            SET @cant = LEFT(@line, CHARINDEX('¬', @line) - 1)
            SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
            SET @vrund = LEFT(@line, CHARINDEX('¬', @line) - 1)
            SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
            SET @ini = LEFT(@line, CHARINDEX('¬', @line) - 1)
            SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
            SET @fin = LEFT(@line, CHARINDEX('¬', @line) - 1)
            INSERT INTO cr_table16det3 (DOCUMENT, COMPANY, FACTURA, CUENTA, VR_1, OBSERV, CANTIDAD, VR_UND, PORCENT, FECHA_HORA_INI, FECHA_HORA_FIN)
            VALUES (@id, @emp, @factura, @cuenta, CAST(@vr AS FLOAT), @obs, CAST(@cant AS FLOAT), CAST(@vrund AS FLOAT), CAST(@porc AS FLOAT), @ini, @fin)
        END
        ELSE
            INSERT INTO cr_table16det3 (DOCUMENT, COMPANY, FACTURA, CUENTA, VR_1, OBSERV) VALUES (@id, @emp, @factura, @cuenta, CAST(@vr AS FLOAT), @obs)
    END
END
GO

-- Saves an electronic payroll adjustment note (cr_table17, TIP0 E) with its lines in
-- cr_table17det3; @campfin packs the payroll lines as for spProcedimiento187.
CREATE PROCEDURE spProcedimiento192 @emp VARCHAR(10), @c2 VARCHAR(10), @rtefte FLOAT, @prov VARCHAR(30), @bank VARCHAR(30), @c6 VARCHAR(10), @observ VARCHAR(500), @total FLOAT, @nomina VARCHAR(50), @iva FLOAT, @usuario VARCHAR(100), @campfin VARCHAR(MAX), @tipo_ajuste VARCHAR(5), @fecha VARCHAR(20), @version VARCHAR(20), @tipcons VARCHAR(20), @tip0 VARCHAR(1)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @doc INT, @id INT, @s VARCHAR(MAX), @line VARCHAR(MAX), @p INT
    DECLARE @cuenta VARCHAR(30), @vr VARCHAR(30), @obs VARCHAR(500), @porc VARCHAR(30), @cant VARCHAR(30), @vrund VARCHAR(30), @ini VARCHAR(30), @fin VARCHAR(30)
    SELECT @doc = ISNULL(MAX(DOC_COMP), 0) + 1 FROM cr_table17 WHERE COMPANY = @emp AND TIP0 = @tip0
    INSERT INTO cr_table17 (DOC_COMP, COMPANY, OBSERV, BANK, TOTAL_ND, PROVEEDOR, IVA, VR_1, VR_2, FORMA_PAGO, FECHA_FRA, TIP_CONS, TIP0, TIPO_AJUSTE_NOMINA, GASTO, PAGO, ESTADO_CUNE)
    VALUES (@doc, @emp, @observ, @bank, @total, @prov, @iva, @rtefte, @rtefte, @c6, @fecha, @tipcons, @tip0, CAST(@tipo_ajuste AS INT), @nomina, @nomina, '1')
    SELECT @id = MAX(DOCUMENT) FROM cr_table17 WHERE COMPANY = @emp
    SET @s = SUBSTRING(@campfin, CHARINDEX('~', @campfin) + 1, LEN(@campfin))
    WHILE CHARINDEX('~', @s) > 0
    BEGIN
        SET @p = CHARINDEX('~', @s)
        SET @line = LEFT(@s, @p - 1)
        SET @s = SUBSTRING(@s, @p + 1, LEN(@s))
        SET @cuenta = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        SET @vr = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        SET @obs = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        SET @porc = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        SET @cant = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        SET @vrund = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        SET @ini = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        SET @fin = LEFT(@line, CHARINDEX('¬', @line) - 1)
        INSERT INTO cr_table17det3 (DOCUMENT, COMPANY, FACTURA, CUENTA, VR_1, OBSERV, OBSEERV, CANTIDAD, VR_UND, PORCENT, FECHA_HORA_INI, FECHA_HORA_FIN)
        VALUES (@id, @emp, @nomina, @cuenta, CAST(@vr AS FLOAT), @obs, @obs, CAST(@cant AS FLOAT), CAST(@vrund AS FLOAT), CAST(@porc AS FLOAT), @ini, @fin)
    END
END
GO

-- Saves a loan (cr_table32): @camp1 '0' new, '1' changes loan @camp12. Amounts come as the
-- form shows them (group separators are dropped). Returns the loan number.
CREATE PROCEDURE spProcedimiento96 @camp1 VARCHAR(1), @camp2 VARCHAR(10), @camp3 VARCHAR(100), @camp4 VARCHAR(30), @camp5 VARCHAR(30), @camp6 VARCHAR(10), @camp7 VARCHAR(30), @camp8 VARCHAR(30), @camp9 VARCHAR(30), @camp10 VARCHAR(500), @camp11 VARCHAR(20), @camp12 VARCHAR(20), @camp13 VARCHAR(100)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @doc INT
    IF @camp1 = '1'
    BEGIN
        UPDATE cr_table32 SET EMPLEADO = @camp4, BANK = @camp5, CUOTAS = CAST(REPLACE(@camp6, ',', '') AS FLOAT), VALOR = CAST(REPLACE(@camp7, ',', '') AS FLOAT), INTERES = CAST(REPLACE(@camp8, ',', '') AS FLOAT), VALOR_CUOTA = CAST(REPLACE(@camp9, ',', '') AS FLOAT), OBSERV = @camp10, FECHA = @camp11, [NOW MODIFI] = GETDATE(), [USER MODIFIC] = @camp13
        WHERE COMPANY = @camp2 AND DOC_COMP = @camp12
        RETURN CAST(@camp12 AS INT)
    END
    SELECT @doc = ISNULL(MAX(DOC_COMP), 0) + 1 FROM cr_table32 WHERE COMPANY = @camp2
    INSERT INTO cr_table32 (DOC_COMP, COMPANY, USUARIO, EMPLEADO, BANK, CUOTAS, VALOR, INTERES, VALOR_CUOTA, OBSERV, FECHA)
    VALUES (@doc, @camp2, @camp3, @camp4, @camp5, CAST(REPLACE(@camp6, ',', '') AS FLOAT), CAST(REPLACE(@camp7, ',', '') AS FLOAT), CAST(REPLACE(@camp8, ',', '') AS FLOAT), CAST(REPLACE(@camp9, ',', '') AS FLOAT), @camp10, @camp11)
    RETURN @doc
END
GO

-- The loans of a person still owed (PAGOPRESTAMO): 0 loan, 1 value, 2 repaid, 3 date, 4
-- instalments, 5 interest, 6 instalment value.
CREATE PROCEDURE spProcedimiento97 @camp0 VARCHAR(10), @camp1 VARCHAR(30)
AS
BEGIN
    SET NOCOUNT ON
    SELECT A32.DOC_COMP, A32.VALOR,
           ISNULL((SELECT SUM(B33.ABONO) FROM cr_table33 A33, cr_table33det B33 WHERE A33.DOCUMENT = B33.DOCUMENT AND B33.COMPANY = A32.COMPANY AND B33.PRESTAMO = A32.DOC_COMP AND ISNULL(A33.ANNUL, '') <> 'S'), 0),
           CONVERT(VARCHAR(10), A32.FECHA, 120), A32.CUOTAS, A32.INTERES, A32.VALOR_CUOTA
    FROM cr_table32 A32
    WHERE A32.COMPANY = @camp0 AND A32.EMPLEADO = @camp1 AND ISNULL(A32.ANNUL, '') <> 'S'
    ORDER BY A32.DOC_COMP
END
GO

-- Saves a loan repayment (cr_table33 and its lines): @camp8 '0' new, '1' changes repayment @camp9.
-- @campFinal packs per line the loan, repayment, interest, late interest and 0. Returns the
-- repayment number.
CREATE PROCEDURE spProcedimiento98 @camp1 VARCHAR(100), @camp2 VARCHAR(10), @camp3 VARCHAR(30), @camp4 VARCHAR(30), @camp5 VARCHAR(30), @camp6 VARCHAR(500), @camp7 VARCHAR(20), @campFinal VARCHAR(MAX), @camp8 VARCHAR(1), @camp9 VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @doc INT, @id INT, @s VARCHAR(MAX), @line VARCHAR(MAX), @p INT
    DECLARE @prestamo VARCHAR(20), @abono VARCHAR(30), @interes VARCHAR(30), @mora VARCHAR(30)
    IF @camp8 = '1'
    BEGIN
        SET @doc = CAST(@camp9 AS INT)
        UPDATE cr_table33 SET BANCO = @camp4, OBSERV = @camp6, FECHA_PAGO = @camp7 WHERE COMPANY = @camp2 AND DOC_COMP = @doc
        SELECT @id = DOCUMENT FROM cr_table33 WHERE COMPANY = @camp2 AND DOC_COMP = @doc
        DELETE FROM cr_table33det WHERE DOCUMENT = @id AND COMPANY = @camp2
    END
    ELSE
    BEGIN
        SELECT @doc = ISNULL(MAX(DOC_COMP), 0) + 1 FROM cr_table33 WHERE COMPANY = @camp2
        INSERT INTO cr_table33 (DOC_COMP, COMPANY, EMPLEADO, BANCO, OBSERV, FECHA_PAGO) VALUES (@doc, @camp2, @camp3, @camp4, @camp6, @camp7)
        SELECT @id = MAX(DOCUMENT) FROM cr_table33 WHERE COMPANY = @camp2
    END
    SET @s = SUBSTRING(@campFinal, CHARINDEX('~', @campFinal) + 1, LEN(@campFinal))
    WHILE CHARINDEX('~', @s) > 0
    BEGIN
        SET @p = CHARINDEX('~', @s)
        SET @line = LEFT(@s, @p - 1)
        SET @s = SUBSTRING(@s, @p + 1, LEN(@s))
        SET @prestamo = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        SET @abono = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        SET @interes = LEFT(@line, CHARINDEX('¬', @line) - 1)
        SET @line = SUBSTRING(@line, CHARINDEX('¬', @line) + 1, LEN(@line))
        SET @mora = LEFT(@line, CHARINDEX('¬', @line) - 1)
        INSERT INTO cr_table33det (DOCUMENT, COMPANY, PRESTAMO, ABONO, INTERES, INT_MORA) VALUES (@id, @camp2, @prestamo, CAST(@abono AS FLOAT), CAST(@interes AS FLOAT), CAST(@mora AS FLOAT))
    END
    RETURN @doc
END
GO

-- Moves money from one cash box or bank to another: two cash movements (cr_table14), the amount
-- out of @camp4 and into @camp5. Returns the number of the second.
CREATE PROCEDURE spProcedimiento99TEMP @camp2 VARCHAR(10), @camp3 VARCHAR(100), @camp4 VARCHAR(30), @camp5 VARCHAR(30), @camp6 VARCHAR(30), @camp7 VARCHAR(500), @camp8 VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @doc INT, @valor FLOAT
    SET @valor = CAST(REPLACE(@camp6, ',', '') AS FLOAT)
    SELECT @doc = ISNULL(MAX(DOC_COMP), 0) + 1 FROM cr_table14 WHERE COMPANY = @camp2
    INSERT INTO cr_table14 (DOC_COMP, USUARIO, PERIODO, CUENTA, COMPANY, VALOR, OBSERV, BANK, FECHA_FRA) VALUES (@doc, @camp3, '', '', @camp2, 0 - @valor, @camp7, @camp4, @camp8)
    INSERT INTO cr_table14 (DOC_COMP, USUARIO, PERIODO, CUENTA, COMPANY, VALOR, OBSERV, BANK, FECHA_FRA) VALUES (@doc + 1, @camp3, '', '', @camp2, @valor, @camp7, @camp5, @camp8)
    RETURN @doc + 1
END
GO

-- Screen layouts of the cash modes (AJUSTE_ANE places its fields itself).
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_3', 'CR001', 'Fecha', 20, 460, 6, 130, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROLb_3', 'CR001', '', 24, 460, 26, 130, 0, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_14', 'CR001', 'Cliente (nombre o identificación y Enter)', 20, 0, 60, 560, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROTB_14', 'CR001', '', 26, 0, 80, 560, 80, 11, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_15', 'CR001', 'Código', 20, 560, 60, 110, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROLb_15', 'CR001', '', 26, 560, 80, 110, 20, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_30', 'CR001', 'Caja o banco', 20, 670, 60, 170, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCB_30', 'CR001', '', 26, 670, 80, 170, 25, 11, 'Arial', '1', 'Black', 'White', '', 2, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_4', 'CR001', 'Fecha de pago', 20, 840, 60, 160, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROTB_4', 'CR001', '', 26, 840, 80, 160, 10, 11, 'Arial', '2', 'Black', 'White', '', 3, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_10', 'CR001', 'Observaciones', 20, 0, 115, 1000, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROTB_10', 'CR001', '', 26, 0, 135, 1000, 200, 11, 'Arial', '1', 'Black', 'White', '', 4, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLbx_1', 'CR001', '', 160, 0, 170, 1000, 0, 11, 'Arial', '1', 'Black', 'White', '', 5, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_12', 'CR001', 'Factura', 20, 0, 340, 120, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROLb_12', 'CR001', '', 26, 0, 360, 120, 20, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_5', 'CR001', 'Abono', 20, 120, 340, 150, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROTB_5', 'CR001', '', 26, 120, 360, 150, 20, 11, 'Arial', '3', 'Black', 'White', '', 6, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_6', 'CR001', 'Descuento', 20, 270, 340, 140, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROTB_6', 'CR001', '', 26, 270, 360, 140, 20, 11, 'Arial', '3', 'Black', 'White', '', 7, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_7', 'CR001', 'Retención fuente', 20, 410, 340, 140, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROTB_7', 'CR001', '', 26, 410, 360, 140, 20, 11, 'Arial', '3', 'Black', 'White', '', 8, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_8', 'CR001', 'Retención IVA', 20, 550, 340, 140, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROTB_8', 'CR001', '', 26, 550, 360, 140, 20, 11, 'Arial', '3', 'Black', 'White', '', 9, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_9', 'CR001', 'Retención ICA', 20, 690, 340, 140, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROTB_9', 'CR001', '', 26, 690, 360, 140, 20, 11, 'Arial', '3', 'Black', 'White', '', 10, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_22', 'CR001', 'Intereses', 20, 830, 340, 140, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROTB_22', 'CR001', '', 26, 830, 360, 140, 20, 11, 'Arial', '3', 'Black', 'White', '', 11, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLbx_2', 'CR001', '', 250, 0, 395, 1000, 0, 11, 'Arial', '1', 'Black', 'White', '', 12, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROrLb_13', 'CR001', 'Total', 20, 1010, 395, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROLb_13', 'CR001', '', 26, 1010, 415, 200, 20, 11, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLrLb_3', 'CR001', 'Fecha', 20, 460, 6, 130, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLLb_3', 'CR001', '', 24, 460, 26, 130, 0, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLrLb_14', 'CR001', 'Cliente (nombre o identificación y Enter)', 20, 0, 60, 560, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLTB_14', 'CR001', '', 26, 0, 80, 560, 80, 11, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLrLb_15', 'CR001', 'Código', 20, 560, 60, 110, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLLb_15', 'CR001', '', 26, 560, 80, 110, 20, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLrLb_30', 'CR001', 'Caja o banco', 20, 670, 60, 170, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLCB_30', 'CR001', '', 26, 670, 80, 170, 25, 11, 'Arial', '1', 'Black', 'White', '', 2, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLrLb_4', 'CR001', 'Fecha de pago', 20, 840, 60, 160, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLTB_4', 'CR001', '', 26, 840, 80, 160, 10, 11, 'Arial', '2', 'Black', 'White', '', 3, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLrLb_10', 'CR001', 'Observaciones', 20, 0, 115, 1000, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLTB_10', 'CR001', '', 26, 0, 135, 1000, 200, 11, 'Arial', '1', 'Black', 'White', '', 4, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLrLbx_1', 'CR001', '', 160, 0, 170, 1000, 0, 11, 'Arial', '1', 'Black', 'White', '', 5, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLrLb_5', 'CR001', 'Valor del anticipo', 20, 0, 340, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLTB_5', 'CR001', '', 26, 0, 360, 200, 20, 11, 'Arial', '3', 'Black', 'White', '', 6, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_3', 'CR001', 'Fecha', 20, 460, 6, 130, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOLb_3', 'CR001', '', 24, 460, 26, 130, 0, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_14', 'CR001', 'Proveedor (nombre o identificación y Enter)', 20, 0, 60, 560, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOTB_14', 'CR001', '', 26, 0, 80, 560, 80, 11, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_15', 'CR001', 'Código', 20, 560, 60, 110, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOLb_15', 'CR001', '', 26, 560, 80, 110, 20, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_30', 'CR001', 'Caja o banco', 20, 670, 60, 170, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCB_30', 'CR001', '', 26, 670, 80, 170, 25, 11, 'Arial', '1', 'Black', 'White', '', 2, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_4', 'CR001', 'Fecha de pago', 20, 840, 60, 160, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOTB_4', 'CR001', '', 26, 840, 80, 160, 10, 11, 'Arial', '2', 'Black', 'White', '', 3, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_10', 'CR001', 'Observaciones', 20, 0, 115, 1000, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOTB_10', 'CR001', '', 26, 0, 135, 1000, 200, 11, 'Arial', '1', 'Black', 'White', '', 4, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLbx_1', 'CR001', '', 160, 0, 170, 1000, 0, 11, 'Arial', '1', 'Black', 'White', '', 5, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_12', 'CR001', 'Compra', 20, 0, 340, 120, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOLb_12', 'CR001', '', 26, 0, 360, 120, 20, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_5', 'CR001', 'Abono', 20, 120, 340, 150, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOTB_5', 'CR001', '', 26, 120, 360, 150, 20, 11, 'Arial', '3', 'Black', 'White', '', 6, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_6', 'CR001', 'Descuento', 20, 270, 340, 140, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOTB_6', 'CR001', '', 26, 270, 360, 140, 20, 11, 'Arial', '3', 'Black', 'White', '', 7, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_7', 'CR001', 'Retención fuente', 20, 410, 340, 140, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOTB_7', 'CR001', '', 26, 410, 360, 140, 20, 11, 'Arial', '3', 'Black', 'White', '', 8, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_8', 'CR001', 'Retención IVA', 20, 550, 340, 140, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOTB_8', 'CR001', '', 26, 550, 360, 140, 20, 11, 'Arial', '3', 'Black', 'White', '', 9, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_9', 'CR001', 'Retención ICA', 20, 690, 340, 140, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOTB_9', 'CR001', '', 26, 690, 360, 140, 20, 11, 'Arial', '3', 'Black', 'White', '', 10, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLbx_2', 'CR001', '', 250, 0, 395, 1000, 0, 11, 'Arial', '1', 'Black', 'White', '', 12, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOrLb_13', 'CR001', 'Total', 20, 1010, 395, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOLb_13', 'CR001', '', 26, 1010, 415, 200, 20, 11, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVrLb_3', 'CR001', 'Fecha', 20, 460, 6, 130, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVLb_3', 'CR001', '', 24, 460, 26, 130, 0, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVrLb_14', 'CR001', 'Proveedor (nombre o identificación y Enter)', 20, 0, 60, 560, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVTB_14', 'CR001', '', 26, 0, 80, 560, 80, 11, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVrLb_15', 'CR001', 'Código', 20, 560, 60, 110, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVLb_15', 'CR001', '', 26, 560, 80, 110, 20, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVrLb_30', 'CR001', 'Caja o banco', 20, 670, 60, 170, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVCB_30', 'CR001', '', 26, 670, 80, 170, 25, 11, 'Arial', '1', 'Black', 'White', '', 2, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVrLb_4', 'CR001', 'Fecha de pago', 20, 840, 60, 160, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVTB_4', 'CR001', '', 26, 840, 80, 160, 10, 11, 'Arial', '2', 'Black', 'White', '', 3, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVrLb_10', 'CR001', 'Observaciones', 20, 0, 115, 1000, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVTB_10', 'CR001', '', 26, 0, 135, 1000, 200, 11, 'Arial', '1', 'Black', 'White', '', 4, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVrLbx_1', 'CR001', '', 160, 0, 170, 1000, 0, 11, 'Arial', '1', 'Black', 'White', '', 5, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVrLb_5', 'CR001', 'Valor del anticipo', 20, 0, 340, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVTB_5', 'CR001', '', 26, 0, 360, 200, 20, 11, 'Arial', '3', 'Black', 'White', '', 6, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GASTOrLb_3', 'CR001', 'Fecha', 20, 460, 6, 130, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GASTOLb_3', 'CR001', '', 24, 460, 26, 130, 0, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GASTOrLb_11', 'CR001', 'Número', 20, 600, 6, 110, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GASTOLb_11', 'CR001', '', 24, 600, 26, 110, 0, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GASTOrLb_30', 'CR001', 'Caja o banco', 20, 0, 60, 250, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GASTOCB_30', 'CR001', '', 26, 0, 80, 250, 25, 11, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GASTOrLb_5', 'CR001', 'Valor (negativo si sale dinero)', 20, 250, 60, 250, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GASTOTB_5', 'CR001', '', 26, 250, 80, 250, 20, 11, 'Arial', '3', 'Black', 'White', '', 2, 'N', 'GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GASTOrLb_10', 'CR001', 'Observaciones', 20, 0, 115, 1000, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GASTOTB_10', 'CR001', '', 26, 0, 135, 1000, 200, 11, 'Arial', '1', 'Black', 'White', '', 3, 'N', 'GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001TRASLADO_C_BrLb_3', 'CR001', 'Fecha', 20, 460, 6, 130, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'TRASLADO_C_B')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001TRASLADO_C_BLb_3', 'CR001', '', 24, 460, 26, 130, 0, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'TRASLADO_C_B')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001TRASLADO_C_BrLb_30', 'CR001', 'Sale de (caja o banco)', 20, 0, 60, 250, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'TRASLADO_C_B')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001TRASLADO_C_BCB_30', 'CR001', '', 26, 0, 80, 250, 25, 11, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'TRASLADO_C_B')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001TRASLADO_C_BrLb_39', 'CR001', 'Entra a (caja o banco)', 20, 250, 60, 250, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'TRASLADO_C_B')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001TRASLADO_C_BCB_39', 'CR001', '', 26, 250, 80, 250, 25, 11, 'Arial', '1', 'Black', 'White', '', 2, 'N', 'TRASLADO_C_B')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001TRASLADO_C_BrLb_5', 'CR001', 'Valor', 20, 500, 60, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'TRASLADO_C_B')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001TRASLADO_C_BTB_5', 'CR001', '', 26, 500, 80, 200, 20, 11, 'Arial', '3', 'Black', 'White', '', 3, 'N', 'TRASLADO_C_B')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001TRASLADO_C_BrLb_10', 'CR001', 'Observaciones', 20, 0, 115, 1000, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'TRASLADO_C_B')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001TRASLADO_C_BTB_10', 'CR001', '', 26, 0, 135, 1000, 200, 11, 'Arial', '1', 'Black', 'White', '', 4, 'N', 'TRASLADO_C_B')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOrLb_3', 'CR001', 'Fecha', 20, 460, 6, 130, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOLb_3', 'CR001', '', 24, 460, 26, 130, 0, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOrLb_14', 'CR001', 'Persona que recibe el préstamo (nombre y Enter)', 20, 0, 60, 560, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOTB_14', 'CR001', '', 26, 0, 80, 560, 80, 11, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOrLb_12', 'CR001', 'Código', 20, 560, 60, 110, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOLb_12', 'CR001', '', 26, 560, 80, 110, 20, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOrLb_30', 'CR001', 'BANCO', 20, 670, 60, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOCB_30', 'CR001', '', 26, 670, 80, 200, 25, 11, 'Arial', '1', 'Black', 'White', '', 2, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOrLb_8', 'CR001', 'Valor del préstamo', 20, 0, 115, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOTB_8', 'CR001', '', 26, 0, 135, 200, 20, 11, 'Arial', '3', 'Black', 'White', '', 3, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOrLb_41', 'CR001', 'Número de cuotas', 20, 200, 115, 160, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOTB_41', 'CR001', '', 26, 200, 135, 160, 5, 11, 'Arial', '3', 'Black', 'White', '', 4, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOrLb_7', 'CR001', 'Interés %', 20, 360, 115, 140, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOTB_7', 'CR001', '', 26, 360, 135, 140, 10, 11, 'Arial', '3', 'Black', 'White', '', 5, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOrLb_9', 'CR001', 'Valor de la cuota', 20, 500, 115, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOTB_9', 'CR001', '', 26, 500, 135, 200, 20, 11, 'Arial', '3', 'Black', 'White', '', 6, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOrLb_10', 'CR001', 'Observaciones', 20, 0, 170, 1000, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PRESTAMOTB_10', 'CR001', '', 26, 0, 190, 1000, 200, 11, 'Arial', '1', 'Black', 'White', '', 7, 'N', 'PRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLb_3', 'CR001', 'Fecha', 20, 460, 6, 130, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOLb_3', 'CR001', '', 24, 460, 26, 130, 0, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLb_14', 'CR001', 'Persona que paga (nombre y Enter)', 20, 0, 60, 560, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOTB_14', 'CR001', '', 26, 0, 80, 560, 80, 11, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLb_15', 'CR001', 'Código', 20, 560, 60, 110, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOLb_15', 'CR001', '', 26, 560, 80, 110, 20, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLb_30', 'CR001', 'BANCO', 20, 670, 60, 170, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCB_30', 'CR001', '', 26, 670, 80, 170, 25, 11, 'Arial', '1', 'Black', 'White', '', 2, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLb_4', 'CR001', 'Fecha de pago', 20, 840, 60, 160, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOTB_4', 'CR001', '', 26, 840, 80, 160, 10, 11, 'Arial', '2', 'Black', 'White', '', 3, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLb_10', 'CR001', 'Observaciones', 20, 0, 115, 1000, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOTB_10', 'CR001', '', 26, 0, 135, 1000, 200, 11, 'Arial', '1', 'Black', 'White', '', 4, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLbx_1', 'CR001', '', 160, 0, 170, 1000, 0, 11, 'Arial', '1', 'Black', 'White', '', 5, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLb_12', 'CR001', 'Préstamo', 20, 0, 340, 120, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOLb_12', 'CR001', '', 26, 0, 360, 120, 20, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLb_5', 'CR001', 'Abono a capital', 20, 120, 340, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOTB_5', 'CR001', '', 26, 120, 360, 200, 20, 11, 'Arial', '3', 'Black', 'White', '', 6, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLb_6', 'CR001', 'Intereses', 20, 320, 340, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOTB_6', 'CR001', '', 26, 320, 360, 200, 20, 11, 'Arial', '3', 'Black', 'White', '', 7, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLb_7', 'CR001', 'Interés de mora', 20, 520, 340, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOTB_7', 'CR001', '', 26, 520, 360, 200, 20, 11, 'Arial', '3', 'Black', 'White', '', 8, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLbx_2', 'CR001', '', 250, 0, 395, 1000, 0, 11, 'Arial', '1', 'Black', 'White', '', 9, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOrLb_13', 'CR001', 'Total', 20, 1010, 395, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOLb_13', 'CR001', '', 26, 1010, 415, 200, 20, 11, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_3', 'CR001', 'Fecha', 20, 460, 6, 130, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOLb_3', 'CR001', '', 24, 460, 26, 130, 0, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_11', 'CR001', 'Número', 20, 600, 6, 110, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOLb_11', 'CR001', '', 24, 600, 26, 110, 0, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_14', 'CR001', 'Proveedor o empleado (nombre y Enter)', 20, 0, 60, 480, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOTB_14', 'CR001', '', 26, 0, 80, 480, 80, 11, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_12', 'CR001', 'Código', 20, 480, 60, 140, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOLb_12', 'CR001', '', 26, 480, 80, 140, 20, 11, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_40', 'CR001', 'Factura del proveedor', 20, 620, 60, 170, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOTB_40', 'CR001', '', 26, 620, 80, 170, 30, 11, 'Arial', '1', 'Black', 'White', '', 2, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_31', 'CR001', 'Días de pago', 20, 790, 60, 110, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOCB_31', 'CR001', '', 26, 790, 80, 110, 5, 11, 'Arial', '3', 'Black', 'White', '', 3, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_30', 'CR001', 'Caja o banco', 20, 900, 60, 170, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOCB_30', 'CR001', '', 26, 900, 80, 170, 25, 11, 'Arial', '1', 'Black', 'White', '', 4, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_4', 'CR001', 'Fecha de pago', 20, 1070, 60, 140, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOTB_4', 'CR001', '', 26, 1070, 80, 140, 10, 11, 'Arial', '2', 'Black', 'White', '', 5, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_10', 'CR001', 'Detalle', 20, 0, 115, 883, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOTB_10', 'CR001', '', 26, 0, 135, 883, 200, 11, 'Arial', '1', 'Black', 'White', '', 6, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_16', 'CR001', 'Cuenta o concepto (nombre y Enter)', 20, 0, 170, 583, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOTB_16', 'CR001', '', 26, 0, 190, 583, 80, 11, 'Arial', '1', 'Black', 'White', '', 7, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_9', 'CR001', 'Valor', 20, 583, 170, 300, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOTB_9', 'CR001', '', 26, 583, 190, 300, 20, 11, 'Arial', '3', 'Black', 'White', '', 8, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLbx_2', 'CR001', '', 330, 0, 230, 883, 0, 11, 'Arial', '1', 'Black', 'White', '', 9, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_13', 'CR001', 'Subtotal', 20, 900, 230, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOLb_13', 'CR001', '', 26, 900, 250, 200, 20, 11, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_18', 'CR001', 'IVA', 20, 900, 285, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOLb_18', 'CR001', '', 26, 900, 305, 200, 20, 11, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOrLb_15', 'CR001', 'Total', 20, 900, 340, 200, 0, 11, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOLb_15', 'CR001', '', 26, 900, 360, 200, 20, 11, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV1_1', 'CR001', 'Item', 0, 0, 0, 40, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV1_2', 'CR001', 'Factura', 0, 0, 0, 100, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV1_3', 'CR001', 'Fecha', 0, 0, 0, 120, 0, 0, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV1_4', 'CR001', 'Valor', 0, 0, 0, 160, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV1_5', 'CR001', 'Abonos', 0, 0, 0, 160, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV1_6', 'CR001', 'Saldo', 0, 0, 0, 160, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV1_7', 'CR001', 'Tipo', 0, 0, 0, 80, 0, 0, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLCLV1_1', 'CR001', 'Item', 0, 0, 0, 40, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLCLV1_2', 'CR001', 'Factura', 0, 0, 0, 100, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLCLV1_3', 'CR001', 'Fecha', 0, 0, 0, 120, 0, 0, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLCLV1_4', 'CR001', 'Valor', 0, 0, 0, 160, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLCLV1_5', 'CR001', 'Abonos', 0, 0, 0, 160, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLCLV1_6', 'CR001', 'Saldo', 0, 0, 0, 160, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_CLCLV1_7', 'CR001', 'Tipo', 0, 0, 0, 80, 0, 0, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_CL')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV1_1', 'CR001', 'Item', 0, 0, 0, 40, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV1_2', 'CR001', 'Compra', 0, 0, 0, 90, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV1_3', 'CR001', 'Fecha', 0, 0, 0, 110, 0, 0, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV1_4', 'CR001', 'Valor', 0, 0, 0, 150, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV1_5', 'CR001', 'Abonos', 0, 0, 0, 150, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV1_6', 'CR001', 'Saldo', 0, 0, 0, 150, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV1_7', 'CR001', 'Factura proveedor', 0, 0, 0, 150, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV1_8', 'CR001', 'Tipo', 0, 0, 0, 60, 0, 0, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVCLV1_1', 'CR001', 'Item', 0, 0, 0, 40, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVCLV1_2', 'CR001', 'Compra', 0, 0, 0, 90, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVCLV1_3', 'CR001', 'Fecha', 0, 0, 0, 110, 0, 0, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVCLV1_4', 'CR001', 'Valor', 0, 0, 0, 150, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVCLV1_5', 'CR001', 'Abonos', 0, 0, 0, 150, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVCLV1_6', 'CR001', 'Saldo', 0, 0, 0, 150, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVCLV1_7', 'CR001', 'Factura proveedor', 0, 0, 0, 150, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001ANTICIPO_PVCLV1_8', 'CR001', 'Tipo', 0, 0, 0, 60, 0, 0, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'ANTICIPO_PV')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV2_1', 'CR001', 'Item', 0, 0, 0, 40, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV2_2', 'CR001', 'Factura', 0, 0, 0, 90, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV2_3', 'CR001', 'Abono', 0, 0, 0, 120, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV2_4', 'CR001', 'Descuento', 0, 0, 0, 110, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV2_5', 'CR001', 'Rete fuente', 0, 0, 0, 110, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV2_6', 'CR001', 'Rete IVA', 0, 0, 0, 110, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV2_7', 'CR001', 'Rete ICA', 0, 0, 0, 110, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV2_8', 'CR001', 'Intereses', 0, 0, 0, 110, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001COBROCLV2_9', 'CR001', 'Tipo', 0, 0, 0, 80, 0, 0, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'COBRO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV2_1', 'CR001', 'Item', 0, 0, 0, 40, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV2_2', 'CR001', 'Compra', 0, 0, 0, 90, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV2_3', 'CR001', 'Abono', 0, 0, 0, 130, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV2_4', 'CR001', 'Descuento', 0, 0, 0, 120, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV2_5', 'CR001', 'Rete fuente', 0, 0, 0, 120, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV2_6', 'CR001', 'Rete IVA', 0, 0, 0, 120, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV2_7', 'CR001', 'Rete ICA', 0, 0, 0, 120, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOCLV2_8', 'CR001', 'Tipo', 0, 0, 0, 60, 0, 0, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'PAGO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV1_1', 'CR001', 'Item', 0, 0, 0, 40, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV1_2', 'CR001', 'Préstamo', 0, 0, 0, 90, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV1_3', 'CR001', 'Fecha', 0, 0, 0, 110, 0, 0, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV1_4', 'CR001', 'Cuotas', 0, 0, 0, 80, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV1_5', 'CR001', 'Interés %', 0, 0, 0, 90, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV1_6', 'CR001', 'Valor', 0, 0, 0, 140, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV1_7', 'CR001', 'Valor cuota', 0, 0, 0, 130, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV1_8', 'CR001', 'Abonado', 0, 0, 0, 140, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV1_9', 'CR001', 'Saldo', 0, 0, 0, 140, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV2_1', 'CR001', 'Item', 0, 0, 0, 40, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV2_2', 'CR001', 'Préstamo', 0, 0, 0, 110, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV2_3', 'CR001', 'Abono', 0, 0, 0, 180, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV2_4', 'CR001', 'Intereses', 0, 0, 0, 180, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001PAGOPRESTAMOCLV2_5', 'CR001', 'Mora', 0, 0, 0, 180, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'PAGOPRESTAMO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOCLV2_1', 'CR001', 'Item', 0, 0, 0, 40, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOCLV2_2', 'CR001', 'Cuenta', 0, 0, 0, 90, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOCLV2_3', 'CR001', 'Descripción', 0, 0, 0, 300, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOCLV2_4', 'CR001', 'Valor', 0, 0, 0, 150, 0, 0, 'Arial', '3', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001NUEVO_GASTOCLV2_5', 'CR001', 'Detalle', 0, 0, 0, 290, 0, 0, 'Arial', '1', 'Black', 'Transp', '', 0, 'N', 'NUEVO_GASTO')
GO

-- The pending invoices of a customer and purchases of a supplier (rLbx_1 of COBRO, ANTICIPO_CL,
-- PAGO, ANTICIPO_PV): PEDIDO appends the customer or supplier filter and the order.
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, FILTER1, FILTER2, TITTLE, DBTITTLE, FILTERDATE, SUBDETALLE, ORDEN) VALUES ('CR001rLbx_1COBRO', 'CR001', 'PEDIDO', 'from cr_table7 A7, cr_table2 A2', 'where A7.COMPANY = ''CR001'' AND A2.COMPANY = A7.COMPANY AND A2.APTO = A7.CLIENTE AND ISNULL(A7.ANNUL, '''') <> ''S'' AND A7.FORMA_PAGO > 0 AND ABS(A7.TOTAL_FACT - (ISNULL((SELECT SUM(B8.VR_1 + B8.VR_2 + B8.VR_3 + B8.VR_4 + B8.VR_5) FROM cr_table8 A8, cr_table8det B8 WHERE A8.DOCUMENT = B8.DOCUMENT AND B8.COMPANY = A7.COMPANY AND B8.FACTURA = A7.DOC_COMP AND ISNULL(B8.TIP_CONS, '''') = ISNULL(A7.TIP_CONS, '''') AND ISNULL(A8.ANNUL, '''') <> ''S''), 0) + ISNULL((SELECT SUM(B9.VR_1 * B9.VR_5) FROM cr_table9 A9, cr_table9det B9 WHERE A9.DOCUMENT = B9.DOCUMENT AND B9.COMPANY = A7.COMPANY AND B9.FACTURA = A7.DOC_COMP AND ISNULL(A9.ANNUL, '''') <> ''S''), 0))) >= 1', ' ORDER BY A7.DOC_COMP', '', '', '', '', '', '', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1COBRO', 'CR001', 1, 'A7.DOC_COMP', '', '', '', '')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1COBRO', 'CR001', 2, 'CONVERT(VARCHAR(10), A7.FECHA_FRA, 120)', '', '', '', '')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1COBRO', 'CR001', 3, 'A7.TOTAL_FACT', '', '', '', '')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1COBRO', 'CR001', 4, '(ISNULL((SELECT SUM(B8.VR_1 + B8.VR_2 + B8.VR_3 + B8.VR_4 + B8.VR_5) FROM cr_table8 A8, cr_table8det B8 WHERE A8.DOCUMENT = B8.DOCUMENT AND B8.COMPANY = A7.COMPANY AND B8.FACTURA = A7.DOC_COMP AND ISNULL(B8.TIP_CONS, '''') = ISNULL(A7.TIP_CONS, '''') AND ISNULL(A8.ANNUL, '''') <> ''S''), 0) + ISNULL((SELECT SUM(B9.VR_1 * B9.VR_5) FROM cr_table9 A9, cr_table9det B9 WHERE A9.DOCUMENT = B9.DOCUMENT AND B9.COMPANY = A7.COMPANY AND B9.FACTURA = A7.DOC_COMP AND ISNULL(A9.ANNUL, '''') <> ''S''), 0))', '', '', '', '')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1COBRO', 'CR001', 5, 'A7.TOTAL_FACT - (ISNULL((SELECT SUM(B8.VR_1 + B8.VR_2 + B8.VR_3 + B8.VR_4 + B8.VR_5) FROM cr_table8 A8, cr_table8det B8 WHERE A8.DOCUMENT = B8.DOCUMENT AND B8.COMPANY = A7.COMPANY AND B8.FACTURA = A7.DOC_COMP AND ISNULL(B8.TIP_CONS, '''') = ISNULL(A7.TIP_CONS, '''') AND ISNULL(A8.ANNUL, '''') <> ''S''), 0) + ISNULL((SELECT SUM(B9.VR_1 * B9.VR_5) FROM cr_table9 A9, cr_table9det B9 WHERE A9.DOCUMENT = B9.DOCUMENT AND B9.COMPANY = A7.COMPANY AND B9.FACTURA = A7.DOC_COMP AND ISNULL(A9.ANNUL, '''') <> ''S''), 0))', '', '', '', '')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1COBRO', 'CR001', 6, 'A7.TIP_CONS', '', '', '', '')
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, FILTER1, FILTER2, TITTLE, DBTITTLE, FILTERDATE, SUBDETALLE, ORDEN) VALUES ('CR001rLbx_1PAGO', 'CR001', 'PEDIDO', 'from cr_table16 A16, cr_table12 A12', 'where A16.COMPANY = ''CR001'' AND A12.DOCUMENT = A16.COMPANY + A16.PROVEEDOR AND (A16.TIPO = ''C'' OR A16.TIPO = ''G'') AND ISNULL(A16.ANNUL, '''') <> ''S'' AND A16.FORMA_PAGO > 0 AND ABS(A16.VAL_TOTAL - ISNULL((SELECT SUM(B19.VR_1 + B19.VR_2 + B19.VR_3 + B19.VR_4 + B19.VR_5) FROM cr_table19 A19, cr_table19det B19 WHERE A19.DOCUMENT = B19.DOCUMENT AND B19.COMPANY = A16.COMPANY AND B19.COMPRA = A16.DOC_COMP AND B19.TIPO = A16.TIPO AND ISNULL(A19.ANNUL, '''') <> ''S''), 0)) >= 1', ' ORDER BY A16.DOC_COMP', '', '', '', '', '', '', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1PAGO', 'CR001', 1, 'A16.DOC_COMP', '', '', '', '')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1PAGO', 'CR001', 2, 'CONVERT(VARCHAR(10), ISNULL(A16.FECHA_M, A16.[NOW]), 120)', '', '', '', '')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1PAGO', 'CR001', 3, 'A16.VAL_TOTAL', '', '', 'N2', '')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1PAGO', 'CR001', 4, 'ISNULL((SELECT SUM(B19.VR_1 + B19.VR_2 + B19.VR_3 + B19.VR_4 + B19.VR_5) FROM cr_table19 A19, cr_table19det B19 WHERE A19.DOCUMENT = B19.DOCUMENT AND B19.COMPANY = A16.COMPANY AND B19.COMPRA = A16.DOC_COMP AND B19.TIPO = A16.TIPO AND ISNULL(A19.ANNUL, '''') <> ''S''), 0)', '', '', 'N2', '')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1PAGO', 'CR001', 5, 'A16.VAL_TOTAL - ISNULL((SELECT SUM(B19.VR_1 + B19.VR_2 + B19.VR_3 + B19.VR_4 + B19.VR_5) FROM cr_table19 A19, cr_table19det B19 WHERE A19.DOCUMENT = B19.DOCUMENT AND B19.COMPANY = A16.COMPANY AND B19.COMPRA = A16.DOC_COMP AND B19.TIPO = A16.TIPO AND ISNULL(A19.ANNUL, '''') <> ''S''), 0)', '', '', 'N2', '')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1PAGO', 'CR001', 6, 'A16.FACTURA', '', '', '', '')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1PAGO', 'CR001', 7, 'A16.TIPO', '', '', '', '')
GO
