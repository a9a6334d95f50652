-- More selling: plates of the car park (PLACA), the agenda (AGENDA, ADD_TURNO), advances
-- applied to invoices (PEDIDO CRUCE_CL and the advance offer in FACTURA), invoice notes
-- (PEDIDO GESTION), the invoice lines a credit note starts from (NC) and the loans to repay
-- (PAGOPRESTAMO). Procedures are written from their callers: arguments by position, result
-- columns read by ordinal.

-- First data. The car park (CR008) charges by started hour: product 0 for cars, 1 for
-- motorcycles (PLACA takes the code from the last character of the plate: a digit is a car).
INSERT INTO cr_table5 (DOCUMENT, DESCR, COMPANY, OBSERV, VALOR1, VALOR2, GRUPO1, GRUPO2, GRUPO3, VALOR3, UND_MED, ACTIVO, REFERENCIA, IVA, [USER], TIP_IMPUESTO, BRANDNAME, MODELNAME, VALOR4, DESCUENTO) VALUES ('CR0080', 'PARQUEADERO CARRO', 'CR008', '', 3000, 3000, 'PARQUEADERO', '', '', 0, 'HORA', '1', '', 19, 'placas@calvato.co', '01', '', '', 0, 0)
INSERT INTO cr_table5 (DOCUMENT, DESCR, COMPANY, OBSERV, VALOR1, VALOR2, GRUPO1, GRUPO2, GRUPO3, VALOR3, UND_MED, ACTIVO, REFERENCIA, IVA, [USER], TIP_IMPUESTO, BRANDNAME, MODELNAME, VALOR4, DESCUENTO) VALUES ('CR0081', 'PARQUEADERO MOTO', 'CR008', '', 1500, 1500, 'PARQUEADERO', '', '', 0, 'HORA', '1', '', 19, 'placas@calvato.co', '01', '', '', 0, 0)
GO
-- The agenda's employees are the sellers of the company (TIPO V); their two-character APTO is
-- the employee code of the appointments (cr_table25.EMPLEADO). They have no password of their own.
INSERT INTO cr_table2 (DOCUMENT, MAIL, PERMISOS, PASSW, NAME, APTO, COMPANY, PHONE1, PHONE2, TIPO, CUOTA, ADRESS, LASTTIME, PARK, ENV_MAIL, IMPRM, RUTA, MAT_MERCANT, FECHA_NAC, ADRESS2, CODE_CITY, DCTO_CCIAL, DAYS_PAYMENT, ACTIVO, TIP_TRIB, MUNICIPIO, STRING1, STRING2, STRING3, STRING4, PAIS, BARRIO, SINC_I, SINC_W) VALUES ('CR002_01', 'ana@calvato.co', '', NULL, 'ANA ESTILISTA', '01', 'CR002', '3001111111', '', 'V', 0, '', GETDATE(), 0, 'N', 'N', 'N', 'N', NULL, 'N', '11001', 0, 0, '1', '', '', '', '', '', '', '', '', '0000000', '0000000')
INSERT INTO cr_table2 (DOCUMENT, MAIL, PERMISOS, PASSW, NAME, APTO, COMPANY, PHONE1, PHONE2, TIPO, CUOTA, ADRESS, LASTTIME, PARK, ENV_MAIL, IMPRM, RUTA, MAT_MERCANT, FECHA_NAC, ADRESS2, CODE_CITY, DCTO_CCIAL, DAYS_PAYMENT, ACTIVO, TIP_TRIB, MUNICIPIO, STRING1, STRING2, STRING3, STRING4, PAIS, BARRIO, SINC_I, SINC_W) VALUES ('CR002_02', 'luis@calvato.co', '', NULL, 'LUIS BARBERO', '02', 'CR002', '3002222222', '', 'V', 0, '', GETDATE(), 0, 'N', 'N', 'N', 'N', NULL, 'N', '11001', 0, 0, '1', '', '', '', '', '', '', '', '', '0000000', '0000000')
GO
-- PLACA TB_1: is the plate inside? Column 0 is the number (DOC_COMP) of the plate's open entry
-- order, 0 when it is not inside. For a plate inside: 2 the price before tax (started hours x
-- the hourly price of the product), 5 the total with tax, 6 the product, 7 the client, 8 the
-- remarks of the entry; 1 the plate, 3 the entry time, 4 the minutes inside.
CREATE PROCEDURE spProcedimiento119
    @emp VARCHAR(10), @placa VARCHAR(50)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @pedido INT = 0, @pto VARCHAR(30) = '', @cliente VARCHAR(20) = '', @observ VARCHAR(500) = ''
    DECLARE @ingreso DATETIME, @minutos INT = 0, @horas INT = 0, @precio FLOAT = 0, @iva FLOAT = 0
    SELECT @pedido = A22.DOC_COMP, @pto = B22.PTO, @cliente = ISNULL(A22.CLIENTE, ''), @observ = ISNULL(A22.OBSERV, ''), @ingreso = A22.[NOW]
    FROM cr_table22 A22, cr_table22det B22
    WHERE A22.DOCUMENT = B22.DOCUMENT AND A22.COMPANY = @emp AND A22.O_COMPRA = @placa
      AND ISNULL(A22.ANNUL, '') <> 'S' AND ISNULL(B22.ENTREGADO, '') <> 't'
    ORDER BY A22.DOCUMENT
    IF @pedido > 0
    BEGIN
        SET @minutos = DATEDIFF(minute, @ingreso, GETDATE())
        SET @horas = CEILING(@minutos / 60.0)
        IF @horas < 1 SET @horas = 1
        SELECT @precio = ISNULL(VALOR1, 0) * @horas, @iva = ISNULL(IVA, 0) FROM cr_table5 WHERE DOCUMENT = @pto
    END
    SELECT @pedido AS PEDIDO, @placa AS PLACA, @precio AS PRECIO, ISNULL(CONVERT(VARCHAR(19), @ingreso, 120), '') AS INGRESO,
           @minutos AS MINUTOS, ROUND(@precio * (1 + @iva / 100), 0) AS TOTAL, @pto AS PTO, @cliente AS CLIENTE, @observ AS OBSERV
END
GO
-- PLACA entry: an order (cr_table22) for the plate. Arguments as spProcedimiento67: company,
-- total, remarks, 'S', seller, payment days, CAMPO1, client, series, the plate (kept in
-- O_COMPRA), address, the line, date, discount, VAT. The line is "1S" + fields separated by ","
-- + ",2SFT1": product, price, 4 values, quantity, a value, delivery date, DATO1, VAT.
-- Returns the order's number.
CREATE PROCEDURE spProcedimiento67TEMP3
    @emp VARCHAR(10), @total VARCHAR(30), @observ VARCHAR(500), @imp VARCHAR(1), @vendedor VARCHAR(10),
    @formapago VARCHAR(20), @campo1 VARCHAR(30), @cliente VARCHAR(20), @tipcons VARCHAR(20), @placa VARCHAR(50),
    @adress VARCHAR(200), @linea VARCHAR(4000), @fecha VARCHAR(20), @dcto VARCHAR(30), @iva VARCHAR(30)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @num INT, @doc INT, @i INT = 1, @p INT, @campo VARCHAR(500)
    DECLARE @pto VARCHAR(30) = '', @v1 FLOAT = 0, @v2 FLOAT = 0, @v3 FLOAT = 0, @v4 FLOAT = 0, @v5 FLOAT = 0
    DECLARE @cant FLOAT = 0, @v6 FLOAT = 0, @entrega VARCHAR(20) = '', @dato1 VARCHAR(100) = '', @ivapto FLOAT = 0
    -- The record between "1S" and ",2S".
    SET @linea = SUBSTRING(@linea, 3, CHARINDEX(',2S', @linea + ',2S') - 3) + ','
    WHILE @i <= 11
    BEGIN
        SET @p = CHARINDEX(',', @linea)
        IF @p = 0 SET @campo = '' ELSE SET @campo = SUBSTRING(@linea, 1, @p - 1)
        IF @p > 0 SET @linea = SUBSTRING(@linea, @p + 1, 4000)
        IF @i = 1 SET @pto = @campo
        IF @i = 2 SET @v1 = CAST(@campo AS FLOAT)
        IF @i = 3 SET @v2 = CAST(@campo AS FLOAT)
        IF @i = 4 SET @v3 = CAST(@campo AS FLOAT)
        IF @i = 5 SET @v4 = CAST(@campo AS FLOAT)
        IF @i = 6 SET @v5 = CAST(@campo AS FLOAT)
        IF @i = 7 SET @cant = CAST(@campo AS FLOAT)
        IF @i = 8 SET @v6 = CAST(@campo AS FLOAT)
        IF @i = 9 SET @entrega = @campo
        IF @i = 10 SET @dato1 = @campo
        IF @i = 11 SET @ivapto = CAST(@campo AS FLOAT)
        SET @i = @i + 1
    END
    SELECT @num = ISNULL(MAX(DOC_COMP), 0) + 1 FROM cr_table22 WHERE COMPANY = @emp
    INSERT INTO cr_table22 (DOC_COMP, COMPANY, ANNUL, FECHA_PED, VENDEDOR, CLIENTE, FORMA_PAGO, OBSERV, TOTAL_PED, VALT1, VALT2, DCTO, CAMPO1, O_COMPRA, ADRESS)
    VALUES (@num, @emp, '', @fecha, @vendedor, @cliente, @formapago, @observ, CAST(@total AS FLOAT), CAST(@iva AS FLOAT), 0, CAST(@dcto AS FLOAT), @campo1, @placa, @adress)
    SELECT @doc = MAX(DOCUMENT) FROM cr_table22 WHERE COMPANY = @emp AND DOC_COMP = @num
    INSERT INTO cr_table22det (DOCUMENT, COMPANY, PTO, VALOR1, VALOR2, VALOR3, VALOR4, VALOR5, VALOR6, VALOR7, DATO1, DATO2, FECHA_ENTREGA, IVA, ENTREGADO)
    VALUES (@doc, @emp, @pto, @v1, @v2, @v3, @v4, @v5, @v6, @cant, @dato1, @placa, @entrega, @ivapto, '')
    SELECT @num AS NUMERO
END
GO
-- PLACA exit: the invoice (cr_table7) of the stay, and the entry order's line is marked
-- delivered (the vehicle left). Arguments: company, total, remarks, 'S', seller, payment days,
-- cash box (CAMPO1), CAMPO2, tip, series, client, date, VAT, discount, the line. The line is
-- "1S" + product, price, quantity, entry order, two empty fields, plate, VAT + ",2SFT1".
-- Returns the invoice's number in its series.
CREATE PROCEDURE spProcedimiento52TEMP
    @emp VARCHAR(10), @total VARCHAR(30), @observ VARCHAR(500), @imp VARCHAR(1), @vendedor VARCHAR(10),
    @formapago VARCHAR(20), @campo1 VARCHAR(30), @campo2 VARCHAR(100), @propina VARCHAR(30), @tipcons VARCHAR(20),
    @cliente VARCHAR(20), @fecha VARCHAR(20), @iva VARCHAR(30), @dcto VARCHAR(30), @linea VARCHAR(4000)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @num INT, @desde INT = 1, @doc INT, @i INT = 1, @p INT, @campo VARCHAR(500)
    DECLARE @pto VARCHAR(30) = '', @precio FLOAT = 0, @cant FLOAT = 0, @pedido INT = 0, @dato1 VARCHAR(100) = '', @placa VARCHAR(200) = '', @ivapto FLOAT = 0
    SET @linea = SUBSTRING(@linea, 3, CHARINDEX(',2S', @linea + ',2S') - 3) + ','
    WHILE @i <= 8
    BEGIN
        SET @p = CHARINDEX(',', @linea)
        IF @p = 0 SET @campo = '' ELSE SET @campo = SUBSTRING(@linea, 1, @p - 1)
        IF @p > 0 SET @linea = SUBSTRING(@linea, @p + 1, 4000)
        IF @i = 1 SET @pto = @campo
        IF @i = 2 SET @precio = CAST(@campo AS FLOAT)
        IF @i = 3 SET @cant = CAST(@campo AS FLOAT)
        IF @i = 4 SET @pedido = CAST(@campo AS INT)
        IF @i = 5 SET @dato1 = @campo
        IF @i = 7 SET @placa = @campo
        IF @i = 8 SET @ivapto = CAST(@campo AS FLOAT)
        SET @i = @i + 1
    END
    SELECT @desde = ISNULL([DESDE#], 1) FROM cr_table30 WHERE COMPANY = @emp AND TIP_CONS = @tipcons
    SELECT @num = ISNULL(MAX(DOC_COMP), 0) + 1 FROM cr_table7 WHERE COMPANY = @emp AND ISNULL(TIP_CONS, '') = @tipcons
    IF @num < @desde SET @num = @desde
    INSERT INTO cr_table7 (DOC_COMP, COMPANY, ANNUL, TIP_CONS, CLIENTE, VENDEDOR, FECHA_FRA, FORMA_PAGO, CAMPO1, CAMPO2, TOTAL_FACT, DCTO, VALT1, VALT2, VALT3, VALT4, VALT5, RTE_ICA, FLETE, MONEDA, TRM, IMP, OBSERV)
    VALUES (@num, @emp, '', @tipcons, @cliente, @vendedor, @fecha, @formapago, @campo1, @campo2, CAST(@total AS FLOAT), CAST(@dcto AS FLOAT), CAST(@iva AS FLOAT), CAST(@propina AS FLOAT), 0, 0, 0, 0, 0, 'COP', 0, @imp, @observ)
    SELECT @doc = MAX(DOCUMENT) FROM cr_table7 WHERE COMPANY = @emp AND DOC_COMP = @num AND TIP_CONS = @tipcons
    INSERT INTO cr_table7det (DOCUMENT, COMPANY, APTO, PTO, VALOR1, VALOR2, VALOR3, VALOR4, VALOR5, VALOR6, VALOR7, DATO1, DATO2, FECHA_ENTREGA, ORDENPTOS, IVA_PTO)
    VALUES (@doc, @emp, @cliente, @pto, @precio, 0, 0, 0, @pedido, 0, @cant, @dato1, @placa, @fecha, 1, @ivapto)
    UPDATE cr_table22det SET ENTREGADO = 't', NOW_TERMINATE = GETDATE(), USER_TERMINA = @vendedor
    WHERE COMPANY = @emp AND DOCUMENT IN (SELECT DOCUMENT FROM cr_table22 WHERE COMPANY = @emp AND DOC_COMP = @pedido)
    SELECT @num AS NUMERO
END
GO
-- PLACA exit ticket: the plate's last invoice. Read: 0 number, 1 series texts (header), 2 the
-- series' closing text, 4 company, 6 title before the number, 8 exit, 11 entry, 12 time inside
-- (HH:MM:SS), 16 cashier.
CREATE PROCEDURE spProcedimiento120
    @emp VARCHAR(10), @placa VARCHAR(50)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @doc INT = 0, @pedido INT = 0, @ingreso DATETIME, @salida DATETIME, @s INT = 0, @duracion VARCHAR(20) = ''
    SELECT @doc = A7.DOCUMENT, @pedido = B7.VALOR5, @salida = A7.[NOW]
    FROM cr_table7 A7, cr_table7det B7
    WHERE A7.DOCUMENT = B7.DOCUMENT AND A7.COMPANY = @emp AND B7.DATO2 = @placa
    ORDER BY A7.DOCUMENT
    SELECT @ingreso = [NOW] FROM cr_table22 WHERE COMPANY = @emp AND DOC_COMP = @pedido
    SET @s = ISNULL(DATEDIFF(second, @ingreso, @salida), 0)
    SET @duracion = RIGHT('0' + CAST(@s / 3600 AS VARCHAR), 2) + ':' + RIGHT('0' + CAST((@s % 3600) / 60 AS VARCHAR), 2) + ':' + RIGHT('0' + CAST(@s % 60 AS VARCHAR), 2)
    SELECT A7.DOC_COMP, ISNULL(A30.TEXTO1, '') + ' ' + ISNULL(A30.TEXTO2, ''), ISNULL(A30.TEXTO3, ''), A7.TIP_CONS, E.NAME,
           @placa, ISNULL(A30.TITULO, A7.TIP_CONS) + ' No. ', A7.TOTAL_FACT, CONVERT(VARCHAR(19), @salida, 120), B7.PTO,
           ISNULL(A5.DESCR, ''), ISNULL(CONVERT(VARCHAR(19), @ingreso, 120), ''), @duracion, B7.VALOR1, A7.VALT1, A7.CLIENTE,
           ISNULL((SELECT TOP 1 U.NAME FROM cr_table2 U WHERE U.COMPANY = A7.COMPANY AND U.TIPO IN ('A', 'V') AND U.MAIL LIKE A7.VENDEDOR + '%'), A7.VENDEDOR)
    FROM cr_table7 A7
    INNER JOIN cr_table7det B7 ON B7.DOCUMENT = A7.DOCUMENT
    INNER JOIN cr_table1 E ON E.COMPANY = A7.COMPANY
    LEFT JOIN cr_table30 A30 ON A30.COMPANY = A7.COMPANY AND A30.TIP_CONS = A7.TIP_CONS
    LEFT JOIN cr_table5 A5 ON A5.DOCUMENT = B7.PTO
    WHERE A7.DOCUMENT = @doc
END
GO
-- PLACA entry ticket: the plate's open entry order. Read: 1 ticket number, 3 conditions,
-- 4 company, 5 the default series' text, 8 entry, 11 place (the product: car or motorcycle),
-- 12 cashier.
CREATE PROCEDURE spProcedimiento121
    @emp VARCHAR(10), @placa VARCHAR(50)
AS
BEGIN
    SET NOCOUNT ON
    SELECT TOP 1 A22.DOC_COMP, 'TIQUETE DE INGRESO No. ' + CAST(A22.DOC_COMP AS VARCHAR), @placa,
           'Conserve este tiquete: se entrega el vehiculo a quien lo presente. Tarifa por hora o fraccion.',
           E.NAME, ISNULL((SELECT TOP 1 A30.TEXTO2 FROM cr_table30 A30 WHERE A30.COMPANY = A22.COMPANY AND A30.SEL = '1'), ''),
           B22.PTO, A22.OBSERV, CONVERT(VARCHAR(19), A22.[NOW], 120), A22.CLIENTE, A22.VENDEDOR, ISNULL(A5.DESCR, B22.PTO),
           ISNULL((SELECT TOP 1 U.NAME FROM cr_table2 U WHERE U.COMPANY = A22.COMPANY AND U.TIPO IN ('A', 'V') AND U.MAIL LIKE A22.VENDEDOR + '%'), A22.VENDEDOR)
    FROM cr_table22 A22
    INNER JOIN cr_table22det B22 ON B22.DOCUMENT = A22.DOCUMENT
    INNER JOIN cr_table1 E ON E.COMPANY = A22.COMPANY
    LEFT JOIN cr_table5 A5 ON A5.DOCUMENT = B22.PTO
    WHERE A22.COMPANY = @emp AND A22.O_COMPRA = @placa AND ISNULL(A22.ANNUL, '') <> 'S'
    ORDER BY A22.DOCUMENT DESC
END
GO
-- AGENDA headers: one row naming grid columns 1 to 10 with the company's employees (up to
-- ten, by code), "[code] name"; AGENDA takes the employee code from characters 2 and 3. An
-- empty text hides the column.
CREATE PROCEDURE spProcedimiento171
    @emp VARCHAR(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT
        ISNULL((SELECT '[' + E.APTO + '] ' + E.NAME FROM (SELECT APTO, NAME, ROW_NUMBER() OVER (ORDER BY APTO) AS N FROM cr_table2 WHERE COMPANY = @emp AND TIPO = 'V' AND ISNULL(ACTIVO, '1') = '1') E WHERE E.N = 1), '') AS E1,
        ISNULL((SELECT '[' + E.APTO + '] ' + E.NAME FROM (SELECT APTO, NAME, ROW_NUMBER() OVER (ORDER BY APTO) AS N FROM cr_table2 WHERE COMPANY = @emp AND TIPO = 'V' AND ISNULL(ACTIVO, '1') = '1') E WHERE E.N = 2), '') AS E2,
        ISNULL((SELECT '[' + E.APTO + '] ' + E.NAME FROM (SELECT APTO, NAME, ROW_NUMBER() OVER (ORDER BY APTO) AS N FROM cr_table2 WHERE COMPANY = @emp AND TIPO = 'V' AND ISNULL(ACTIVO, '1') = '1') E WHERE E.N = 3), '') AS E3,
        ISNULL((SELECT '[' + E.APTO + '] ' + E.NAME FROM (SELECT APTO, NAME, ROW_NUMBER() OVER (ORDER BY APTO) AS N FROM cr_table2 WHERE COMPANY = @emp AND TIPO = 'V' AND ISNULL(ACTIVO, '1') = '1') E WHERE E.N = 4), '') AS E4,
        ISNULL((SELECT '[' + E.APTO + '] ' + E.NAME FROM (SELECT APTO, NAME, ROW_NUMBER() OVER (ORDER BY APTO) AS N FROM cr_table2 WHERE COMPANY = @emp AND TIPO = 'V' AND ISNULL(ACTIVO, '1') = '1') E WHERE E.N = 5), '') AS E5,
        ISNULL((SELECT '[' + E.APTO + '] ' + E.NAME FROM (SELECT APTO, NAME, ROW_NUMBER() OVER (ORDER BY APTO) AS N FROM cr_table2 WHERE COMPANY = @emp AND TIPO = 'V' AND ISNULL(ACTIVO, '1') = '1') E WHERE E.N = 6), '') AS E6,
        ISNULL((SELECT '[' + E.APTO + '] ' + E.NAME FROM (SELECT APTO, NAME, ROW_NUMBER() OVER (ORDER BY APTO) AS N FROM cr_table2 WHERE COMPANY = @emp AND TIPO = 'V' AND ISNULL(ACTIVO, '1') = '1') E WHERE E.N = 7), '') AS E7,
        ISNULL((SELECT '[' + E.APTO + '] ' + E.NAME FROM (SELECT APTO, NAME, ROW_NUMBER() OVER (ORDER BY APTO) AS N FROM cr_table2 WHERE COMPANY = @emp AND TIPO = 'V' AND ISNULL(ACTIVO, '1') = '1') E WHERE E.N = 8), '') AS E8,
        ISNULL((SELECT '[' + E.APTO + '] ' + E.NAME FROM (SELECT APTO, NAME, ROW_NUMBER() OVER (ORDER BY APTO) AS N FROM cr_table2 WHERE COMPANY = @emp AND TIPO = 'V' AND ISNULL(ACTIVO, '1') = '1') E WHERE E.N = 9), '') AS E9,
        ISNULL((SELECT '[' + E.APTO + '] ' + E.NAME FROM (SELECT APTO, NAME, ROW_NUMBER() OVER (ORDER BY APTO) AS N FROM cr_table2 WHERE COMPANY = @emp AND TIPO = 'V' AND ISNULL(ACTIVO, '1') = '1') E WHERE E.N = 10), '') AS E10
END
GO
-- AGENDA grid of one day (date as yyyy/MM/dd): one row per time slot (cr_table24 by ORDEN;
-- row n is the slot whose appointments have HORA = company + n), column 0 the hour, columns
-- 1 to 10 the appointment of each employee of spProcedimiento171 in that slot (client and
-- service), empty when free.
CREATE PROCEDURE spProcedimiento170
    @emp VARCHAR(10), @fecha VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @e1 VARCHAR(30) = '', @e2 VARCHAR(30) = '', @e3 VARCHAR(30) = '', @e4 VARCHAR(30) = '', @e5 VARCHAR(30) = ''
    DECLARE @e6 VARCHAR(30) = '', @e7 VARCHAR(30) = '', @e8 VARCHAR(30) = '', @e9 VARCHAR(30) = '', @e10 VARCHAR(30) = ''
    DECLARE @n INT = 0, @codigo VARCHAR(30)
    WHILE @n < 10
    BEGIN
        SET @n = @n + 1
        SET @codigo = ''
        SELECT @codigo = E.APTO FROM (SELECT APTO, ROW_NUMBER() OVER (ORDER BY APTO) AS N FROM cr_table2 WHERE COMPANY = @emp AND TIPO = 'V' AND ISNULL(ACTIVO, '1') = '1') E WHERE E.N = @n
        IF @n = 1 SET @e1 = @codigo
        IF @n = 2 SET @e2 = @codigo
        IF @n = 3 SET @e3 = @codigo
        IF @n = 4 SET @e4 = @codigo
        IF @n = 5 SET @e5 = @codigo
        IF @n = 6 SET @e6 = @codigo
        IF @n = 7 SET @e7 = @codigo
        IF @n = 8 SET @e8 = @codigo
        IF @n = 9 SET @e9 = @codigo
        IF @n = 10 SET @e10 = @codigo
    END
    SELECT A24.HORA AS HORA,
        ISNULL((SELECT TOP 1 A2.NAME + ' - ' + A5.DESCR FROM cr_table25 B, cr_table2 A2, cr_table5 A5 WHERE B.COMPANY = @emp AND B.FECHA = @fecha AND B.HORA = A24.DOCUMENT AND B.EMPLEADO = @e1 AND A2.DOCUMENT = B.CLIENTE AND A5.DOCUMENT = B.PTO), '') AS E1,
        ISNULL((SELECT TOP 1 A2.NAME + ' - ' + A5.DESCR FROM cr_table25 B, cr_table2 A2, cr_table5 A5 WHERE B.COMPANY = @emp AND B.FECHA = @fecha AND B.HORA = A24.DOCUMENT AND B.EMPLEADO = @e2 AND A2.DOCUMENT = B.CLIENTE AND A5.DOCUMENT = B.PTO), '') AS E2,
        ISNULL((SELECT TOP 1 A2.NAME + ' - ' + A5.DESCR FROM cr_table25 B, cr_table2 A2, cr_table5 A5 WHERE B.COMPANY = @emp AND B.FECHA = @fecha AND B.HORA = A24.DOCUMENT AND B.EMPLEADO = @e3 AND A2.DOCUMENT = B.CLIENTE AND A5.DOCUMENT = B.PTO), '') AS E3,
        ISNULL((SELECT TOP 1 A2.NAME + ' - ' + A5.DESCR FROM cr_table25 B, cr_table2 A2, cr_table5 A5 WHERE B.COMPANY = @emp AND B.FECHA = @fecha AND B.HORA = A24.DOCUMENT AND B.EMPLEADO = @e4 AND A2.DOCUMENT = B.CLIENTE AND A5.DOCUMENT = B.PTO), '') AS E4,
        ISNULL((SELECT TOP 1 A2.NAME + ' - ' + A5.DESCR FROM cr_table25 B, cr_table2 A2, cr_table5 A5 WHERE B.COMPANY = @emp AND B.FECHA = @fecha AND B.HORA = A24.DOCUMENT AND B.EMPLEADO = @e5 AND A2.DOCUMENT = B.CLIENTE AND A5.DOCUMENT = B.PTO), '') AS E5,
        ISNULL((SELECT TOP 1 A2.NAME + ' - ' + A5.DESCR FROM cr_table25 B, cr_table2 A2, cr_table5 A5 WHERE B.COMPANY = @emp AND B.FECHA = @fecha AND B.HORA = A24.DOCUMENT AND B.EMPLEADO = @e6 AND A2.DOCUMENT = B.CLIENTE AND A5.DOCUMENT = B.PTO), '') AS E6,
        ISNULL((SELECT TOP 1 A2.NAME + ' - ' + A5.DESCR FROM cr_table25 B, cr_table2 A2, cr_table5 A5 WHERE B.COMPANY = @emp AND B.FECHA = @fecha AND B.HORA = A24.DOCUMENT AND B.EMPLEADO = @e7 AND A2.DOCUMENT = B.CLIENTE AND A5.DOCUMENT = B.PTO), '') AS E7,
        ISNULL((SELECT TOP 1 A2.NAME + ' - ' + A5.DESCR FROM cr_table25 B, cr_table2 A2, cr_table5 A5 WHERE B.COMPANY = @emp AND B.FECHA = @fecha AND B.HORA = A24.DOCUMENT AND B.EMPLEADO = @e8 AND A2.DOCUMENT = B.CLIENTE AND A5.DOCUMENT = B.PTO), '') AS E8,
        ISNULL((SELECT TOP 1 A2.NAME + ' - ' + A5.DESCR FROM cr_table25 B, cr_table2 A2, cr_table5 A5 WHERE B.COMPANY = @emp AND B.FECHA = @fecha AND B.HORA = A24.DOCUMENT AND B.EMPLEADO = @e9 AND A2.DOCUMENT = B.CLIENTE AND A5.DOCUMENT = B.PTO), '') AS E9,
        ISNULL((SELECT TOP 1 A2.NAME + ' - ' + A5.DESCR FROM cr_table25 B, cr_table2 A2, cr_table5 A5 WHERE B.COMPANY = @emp AND B.FECHA = @fecha AND B.HORA = A24.DOCUMENT AND B.EMPLEADO = @e10 AND A2.DOCUMENT = B.CLIENTE AND A5.DOCUMENT = B.PTO), '') AS E10
    FROM cr_table24 A24
    WHERE A24.COMPANY = @emp
    ORDER BY A24.ORDEN
END
GO
-- FACTURA, on choosing the customer (APTO): are there advances to apply? One row; 4 and 5
-- negative when there are: 4 minus the pending amount of the advances, 5 minus their count.
-- 0 company, 1 customer, 2 advances received, 3 already crossed.
CREATE PROCEDURE spProcedimiento147
    @emp VARCHAR(10), @cliente VARCHAR(30)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @anticipos FLOAT = 0, @cruzado FLOAT = 0, @pendientes INT = 0
    SELECT @anticipos = ISNULL(SUM(B8.VR_1), 0) FROM cr_table8 A8, cr_table8det B8
    WHERE A8.DOCUMENT = B8.DOCUMENT AND A8.COMPANY = @emp AND A8.NIT_CLIENT = @cliente AND B8.FACTURA = 0 AND ISNULL(A8.ANNUL, '') <> 'S'
    SELECT @cruzado = ISNULL(SUM(C8.VR_1), 0) FROM cr_table8 A8, cr_table8det_cr C8
    WHERE A8.DOCUMENT = C8.DOCUMENT AND A8.COMPANY = @emp AND A8.NIT_CLIENT = @cliente AND ISNULL(A8.ANNUL, '') <> 'S' AND ISNULL(C8.ANNUL, '') <> 'S'
    SELECT @pendientes = COUNT(*) FROM cr_table8 A8, cr_table8det B8
    WHERE A8.DOCUMENT = B8.DOCUMENT AND A8.COMPANY = @emp AND A8.NIT_CLIENT = @cliente AND B8.FACTURA = 0 AND ISNULL(A8.ANNUL, '') <> 'S'
      AND B8.VR_1 - ISNULL((SELECT SUM(C8.VR_1) FROM cr_table8det_cr C8 WHERE C8.DOCUMENT = A8.DOCUMENT AND ISNULL(C8.ANNUL, '') <> 'S'), 0) > 0
    SELECT @emp, @cliente, @anticipos, @cruzado, @cruzado - @anticipos, 0 - @pendientes
END
GO
-- FACTURA: the customer's advances with something pending. Columns: 0 advance (DOCUMENT),
-- 1 its number, 2 date, 3 amount, 4 pending.
CREATE PROCEDURE spProcedimiento146
    @emp VARCHAR(10), @cliente VARCHAR(30)
AS
BEGIN
    SET NOCOUNT ON
    SELECT A8.DOCUMENT, A8.DOC_COMP, CONVERT(VARCHAR(10), A8.[NOW], 120), B8.VR_1,
           B8.VR_1 - ISNULL((SELECT SUM(C8.VR_1) FROM cr_table8det_cr C8 WHERE C8.DOCUMENT = A8.DOCUMENT AND ISNULL(C8.ANNUL, '') <> 'S'), 0)
    FROM cr_table8 A8, cr_table8det B8
    WHERE A8.DOCUMENT = B8.DOCUMENT AND A8.COMPANY = @emp AND A8.NIT_CLIENT = @cliente AND B8.FACTURA = 0 AND ISNULL(A8.ANNUL, '') <> 'S'
      AND B8.VR_1 - ISNULL((SELECT SUM(C8.VR_1) FROM cr_table8det_cr C8 WHERE C8.DOCUMENT = A8.DOCUMENT AND ISNULL(C8.ANNUL, '') <> 'S'), 0) > 0
    ORDER BY A8.DOC_COMP
END
GO
-- NC / NDE TB_1: the lines of the invoice (number, series) still to be returned: the invoiced
-- quantity less what earlier credit notes returned. Columns: 0 invoice, 1 product code, 2
-- description, 3 quantity, 4 price, 5 series, 6 VAT rate of the line.
CREATE PROCEDURE spProcedimiento159
    @emp VARCHAR(10), @factura VARCHAR(20), @tipcons VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT A7.DOC_COMP, SUBSTRING(B7.PTO, 6, 30), ISNULL(A5.DESCR, ''),
           B7.VALOR7 - ISNULL((SELECT SUM(B9.VR_5) FROM cr_table9 A9, cr_table9det B9 WHERE A9.DOCUMENT = B9.DOCUMENT AND A9.COMPANY = A7.COMPANY AND ISNULL(A9.ANNUL, '') <> 'S'
                                AND B9.FACTURA = A7.DOC_COMP AND ISNULL(B9.TIP_CONS, '') = ISNULL(A7.TIP_CONS, '') AND B9.PTO = B7.PTO), 0) AS CANTIDAD,
           B7.VALOR1, ISNULL(A7.TIP_CONS, ''), ISNULL(B7.IVA_PTO, 0)
    FROM cr_table7 A7
    INNER JOIN cr_table7det B7 ON B7.DOCUMENT = A7.DOCUMENT
    LEFT JOIN cr_table5 A5 ON A5.DOCUMENT = B7.PTO
    WHERE A7.COMPANY = @emp AND A7.DOC_COMP = @factura AND ISNULL(A7.TIP_CONS, '') = @tipcons AND ISNULL(A7.ANNUL, '') <> 'S'
      AND B7.VALOR7 - ISNULL((SELECT SUM(B9.VR_5) FROM cr_table9 A9, cr_table9det B9 WHERE A9.DOCUMENT = B9.DOCUMENT AND A9.COMPANY = A7.COMPANY AND ISNULL(A9.ANNUL, '') <> 'S'
                                AND B9.FACTURA = A7.DOC_COMP AND ISNULL(B9.TIP_CONS, '') = ISNULL(A7.TIP_CONS, '') AND B9.PTO = B7.PTO), 0) > 0
    ORDER BY ISNULL(B7.ORDENPTOS, 0)
END
GO
-- PAGOPRESTAMO: the loans of the person (cr_table2 DOCUMENT, or its APTO in EMPLEADO) still
-- owed. Columns: 0 loan number, 1 amount lent, 2 repaid, 3 date, 4 instalments, 5 instalment
-- value, 6 interest.
CREATE PROCEDURE spProcedimiento97
    @emp VARCHAR(10), @persona VARCHAR(40)
AS
BEGIN
    SET NOCOUNT ON
    SELECT A32.DOC_COMP, ISNULL(A32.VALOR, 0),
           ISNULL((SELECT SUM(B33.ABONO) FROM cr_table33 A33, cr_table33det B33 WHERE A33.DOCUMENT = B33.DOCUMENT AND A33.COMPANY = A32.COMPANY AND ISNULL(A33.ANNUL, '') <> 'S'
                   AND B33.PRESTAMO = CAST(A32.DOC_COMP AS VARCHAR(20))), 0),
           CONVERT(VARCHAR(10), A32.FECHA, 120), ISNULL(A32.CUOTAS, 0), ISNULL(A32.VALOR_CUOTA, 0), ISNULL(A32.INTERES, 0)
    FROM cr_table32 A32
    WHERE A32.COMPANY = @emp AND ISNULL(A32.ANNUL, '') <> 'S' AND (A32.EMPLEADO = @persona OR A32.COMPANY + '_' + A32.EMPLEADO = @persona)
    ORDER BY A32.DOC_COMP
END
GO
-- CRUCE_CL: the customer's advances (call_ant_pen appends "AND A2.APTO = @camp1" to the
-- criteria). Columns: 0 number, 1 amount, 2 crossed, 3 pending (rows with 0 are left out),
-- 4 date, 5 the advance's DOCUMENT (the key of its crossings in cr_table8det_cr).
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, FILTER1, FILTER2, TITTLE, DBTITTLE, FILTERDATE, SUBDETALLE, ORDEN)
VALUES ('CR001rLbx_1CRUCE_CL', 'CR001', 'PEDIDO', 'FROM cr_table8 A8, cr_table8det B8, cr_table2 A2',
        'WHERE A8.DOCUMENT = B8.DOCUMENT AND B8.FACTURA = 0 AND ISNULL(A8.ANNUL, '''') <> ''S'' AND A8.COMPANY = ''CR001'' AND A2.COMPANY = A8.COMPANY AND A2.APTO = A8.NIT_CLIENT',
        ' ORDER BY A8.DOC_COMP', '', '', '', '', '', '', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1CRUCE_CL', 'CR001', 1, 'A8.DOC_COMP', 'No anticipo', '176', '', '1')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1CRUCE_CL', 'CR001', 2, 'B8.VR_1', 'Valor anticipo', '176', 'N2', '3')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1CRUCE_CL', 'CR001', 3, 'ISNULL((SELECT SUM(C8.VR_1) FROM cr_table8det_cr C8 WHERE C8.DOCUMENT = A8.DOCUMENT AND ISNULL(C8.ANNUL, '''') <> ''S''), 0)', 'Valor cruzado', '176', 'N2', '3')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1CRUCE_CL', 'CR001', 4, 'B8.VR_1 - ISNULL((SELECT SUM(C8.VR_1) FROM cr_table8det_cr C8 WHERE C8.DOCUMENT = A8.DOCUMENT AND ISNULL(C8.ANNUL, '''') <> ''S''), 0)', 'Pendiente', '176', 'N2', '3')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1CRUCE_CL', 'CR001', 5, 'CONVERT(VARCHAR(10), A8.[NOW], 120)', 'Fecha', '176', '', '1')
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, ALIAS_REPORT, WIDTH_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES ('CR001rLbx_1CRUCE_CL', 'CR001', 6, 'A8.DOCUMENT', 'Consecutivo', '0', '', '1')
GO
-- Screen layouts of PEDIDO in CRUCE_CL (customer, its advances and then its invoices in rLbx_1,
-- the amount in TB_5, the crossings in rLbx_2) and in GESTION (invoice number and note).
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLrLb_3', 'CR001', 'FECHA', 23, 460, 12, 250, 0, 10, 'Arial', '1', 'Black', 'Transp', '', 50, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLLb_3', 'CR001', '', 30, 460, 36, 250, 0, 12, 'Arial', '1', 'Black', 'White', '', 51, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLrLb_14', 'CR001', 'CLIENTE (nombre + Enter)', 23, 12, 70, 500, 0, 10, 'Arial', '1', 'Black', 'Transp', '', 52, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLTB_14', 'CR001', '', 30, 12, 95, 500, 100, 12, 'Arial', '1', 'Black', 'White', '', 1, 'Digite parte del nombre del cliente y pulse Enter', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLrLb_15', 'CR001', 'CÓDIGO', 23, 530, 70, 150, 0, 10, 'Arial', '1', 'Black', 'Transp', '', 53, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLLb_15', 'CR001', '', 30, 530, 95, 150, 0, 12, 'Arial', '1', 'Black', 'White', '', 54, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLrLbx_1', 'CR001', '', 220, 12, 140, 1000, 0, 10, 'Arial', '1', 'Black', 'White', '', 2, 'Enter sobre un anticipo para cruzarlo; luego Enter sobre cada factura', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLrLb_5', 'CR001', 'VALOR A CRUZAR', 23, 12, 370, 200, 0, 10, 'Arial', '1', 'Black', 'Transp', '', 55, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLTB_5', 'CR001', '', 30, 12, 395, 200, 20, 12, 'Arial', '3', 'Black', 'White', '', 3, 'Valor de la factura que se paga con el anticipo', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLrLbx_2', 'CR001', '', 200, 12, 440, 700, 0, 10, 'Arial', '1', 'Black', 'White', '', 4, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLCLV1_1', 'CR001', 'Item', 0, 0, 0, 0, 0, 10, 'Arial', '1', 'Black', 'White', '', 0, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLCLV1_2', 'CR001', 'No anticipo', 0, 0, 0, 176, 0, 10, 'Arial', '1', 'Black', 'White', '', 0, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLCLV1_3', 'CR001', 'Valor anticipo', 0, 0, 0, 176, 0, 10, 'Arial', '3', 'Black', 'White', '', 0, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLCLV1_4', 'CR001', 'Valor cruzado', 0, 0, 0, 176, 0, 10, 'Arial', '3', 'Black', 'White', '', 0, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLCLV1_5', 'CR001', 'Pendiente', 0, 0, 0, 176, 0, 10, 'Arial', '3', 'Black', 'White', '', 0, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLCLV1_6', 'CR001', 'Fecha', 0, 0, 0, 176, 0, 10, 'Arial', '1', 'Black', 'White', '', 0, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLCLV1_7', 'CR001', 'Consecutivo', 0, 0, 0, 0, 0, 10, 'Arial', '1', 'Black', 'White', '', 0, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLCLV2_1', 'CR001', 'Item', 0, 0, 0, 60, 0, 10, 'Arial', '1', 'Black', 'White', '', 0, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLCLV2_2', 'CR001', 'Factura', 0, 0, 0, 150, 0, 10, 'Arial', '1', 'Black', 'White', '', 0, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLCLV2_3', 'CR001', 'Tipo cons.', 0, 0, 0, 120, 0, 10, 'Arial', '1', 'Black', 'White', '', 0, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLCLV2_4', 'CR001', 'Valor', 0, 0, 0, 150, 0, 10, 'Arial', '3', 'Black', 'White', '', 0, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001CRUCE_CLCLV2_5', 'CR001', 'Anticipo', 0, 0, 0, 150, 0, 10, 'Arial', '1', 'Black', 'White', '', 0, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GESTIONrLb_3', 'CR001', 'FECHA', 23, 460, 12, 250, 0, 10, 'Arial', '1', 'Black', 'Transp', '', 50, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GESTIONLb_3', 'CR001', '', 30, 460, 36, 250, 0, 12, 'Arial', '1', 'Black', 'White', '', 51, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GESTIONrLb_1', 'CR001', 'FACTURA No.', 23, 12, 70, 200, 0, 10, 'Arial', '1', 'Black', 'Transp', '', 52, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GESTIONTB_1', 'CR001', '', 30, 12, 95, 200, 20, 12, 'Arial', '1', 'Black', 'White', '', 1, 'Número de la factura gestionada', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GESTIONrLb_10', 'CR001', 'GESTIÓN REALIZADA', 23, 12, 135, 700, 0, 10, 'Arial', '1', 'Black', 'Transp', '', 53, 'N', 'PEDIDO')
INSERT INTO cr_parametro (CONTROL, COMPANY, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP, FORMULARIO) VALUES ('CR001GESTIONTB_10', 'CR001', '', 90, 12, 160, 700, 500, 12, 'Arial', '1', 'Black', 'White', '', 2, 'Llamadas y acuerdos de pago con el cliente', 'PEDIDO')
GO
