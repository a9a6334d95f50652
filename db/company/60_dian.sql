-- Electronic documents with the tax authority (DIAN); the issuer is the company's NIT
-- (cr_table1.NIT). Here: the columns that keep each document's CUFE
-- (CUDE, CUNE) and its state ('1' to send, '4' accepted), the supplier invoices received for the
-- RADIAN events and those events, and the procedures of DIALOGO1, EVENTOS and REENVIO_RADIAN.

ALTER TABLE cr_table7 ADD CUFE VARCHAR(200), ESTADO_CUFE VARCHAR(10)
GO
ALTER TABLE cr_table9 ADD CUFE VARCHAR(200)
GO
ALTER TABLE cr_table34 ADD CUFE VARCHAR(200), ESTADO_CUFE VARCHAR(10)
GO
ALTER TABLE cr_table17 ADD CUNE VARCHAR(200)
GO

-- Supplier electronic invoices loaded from their AttachedDocument (EVENTOS, Button11).
CREATE TABLE cr_radian_fact (
    DOCUMENT INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    COMPANY VARCHAR(10),
    NIT_PROVEEDOR VARCHAR(20),
    PROVEEDOR VARCHAR(150),
    PREFIJO VARCHAR(20),
    NUMERO VARCHAR(20),
    FECHA DATETIME,
    VALOR FLOAT,
    CUFE VARCHAR(200),
    FORMA_PAGO VARCHAR(2),
    [NOW] DATETIME DEFAULT GETDATE(),
    USUARIO VARCHAR(100),
    PLATAFORMA_VERSION VARCHAR(20)
)
GO

-- RADIAN events sent on those invoices (ACR numbering): EVENTO 030 acknowledgement, 032 receipt
-- of the goods, 033 express acceptance, 031 claim; ESTADO '1' to send, '4' accepted.
CREATE TABLE cr_radian_evento (
    DOCUMENT INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    COMPANY VARCHAR(10),
    FACTURA INT,
    PREFIJO VARCHAR(20),
    CONSEC INT,
    EVENTO VARCHAR(3),
    DESCRIPCION VARCHAR(100),
    [NOW] DATETIME DEFAULT GETDATE(),
    CUDE VARCHAR(200),
    ESTADO VARCHAR(10),
    RESPUESTA VARCHAR(500),
    USUARIO VARCHAR(100),
    PLATAFORMA_VERSION VARCHAR(20)
)
GO

-- An invoice for DIALOGO1 (print and PDF): 3 DOCUMENT, 5 company NIT, 6 user of the service,
-- 8 number, 9 date, 10 time, 12 customer's identification, 22 base, 23 VAT, 25 total,
-- 33 service password, 38 folder of the XML, 40 tax authority's URL, 43 CUFE, 44 state.
CREATE PROCEDURE spProcedimiento128_WEB_21 @emp VARCHAR(10), @camp2 VARCHAR(20), @camp1 VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT A7.COMPANY, A1.NAME, A7.TIP_CONS, A7.DOCUMENT, A7.TIP_CONS, ISNULL(A1.NIT, ''), A7.COMPANY, A7.CLIENTE,
        A7.DOC_COMP, A7.[NOW], CONVERT(VARCHAR(8), A7.[NOW], 108), ISNULL(A2.NAME, ''), ISNULL(A2.PASSW, ''), ISNULL(A2.ADRESS, ''),
        ISNULL(A2.MAIL, ''), ISNULL(A7.FORMA_PAGO, ''), ISNULL(A7.FECHA_FRA, A7.[NOW]), ISNULL(A7.OBSERV, ''),
        ISNULL(A30.RESOLUCION, ''), ISNULL(A30.[DESDE#], 0), ISNULL(A30.[HASTA#], 0), ISNULL(A30.VIGENCIA, A7.[NOW]),
        ISNULL(A7.TOTAL_FACT, 0) - ISNULL(V.IVA, 0), ISNULL(V.IVA, 0), 0, ISNULL(A7.TOTAL_FACT, 0),
        ISNULL(A30.T_AMB, '2'), '', '', '', '', '', '', '', '', '', '', '',
        'C:/CalvaTo/' + A7.COMPANY + '/Fac_elect/', '', '', '', '', ISNULL(A7.CUFE, ''), ISNULL(A7.ESTADO_CUFE, '1')
    FROM cr_table7 A7
    LEFT JOIN cr_table1 A1 ON A1.COMPANY = A7.COMPANY
    LEFT JOIN cr_table2 A2 ON A2.COMPANY = A7.COMPANY AND A2.APTO = A7.CLIENTE
    LEFT JOIN cr_table30 A30 ON A30.COMPANY = A7.COMPANY AND A30.TIP_CONS = A7.TIP_CONS
    LEFT JOIN (SELECT DOCUMENT, COMPANY, SUM(VALOR1 * VALOR7 * ISNULL(IVA_PTO, 0) / 100) AS IVA FROM cr_table7det GROUP BY DOCUMENT, COMPANY) V
        ON V.DOCUMENT = A7.DOCUMENT AND V.COMPANY = A7.COMPANY
    WHERE A7.COMPANY = @emp AND ISNULL(A7.TIP_CONS, '') = @camp2 AND A7.DOC_COMP = @camp1
END
GO

-- The invoice has been accepted: its CUFE and state.
CREATE PROCEDURE spProcedimiento130 @emp VARCHAR(10), @camp2 VARCHAR(20), @camp1 VARCHAR(20), @cufe VARCHAR(200), @estado VARCHAR(10)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE cr_table7 SET CUFE = @cufe, ESTADO_CUFE = @estado WHERE COMPANY = @emp AND ISNULL(TIP_CONS, '') = @camp2 AND DOC_COMP = @camp1
    SELECT @estado
END
GO

-- A credit note (spProcedimiento133_WEB_21) or debit note (spProcedimiento168_21) for DIALOGO1:
-- 0 company NIT, 1 user of the service, 3 number, 4 date, 5 time, 8 customer's identification,
-- 18 base, 19 VAT, 21 total, 29 service password, 34 folder of the XML, 36 tax authority's URL,
-- 39 CUDE, 40 state, 48 environment (T_AMB of the series @camp2).
CREATE PROCEDURE spProcedimiento133_WEB_21 @emp VARCHAR(10), @camp2 VARCHAR(20), @camp1 VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(A1.NIT, ''), A9.COMPANY, 'C:/CalvaTo/' + A9.COMPANY + '/Fac_elect/', A9.DOC_COMP, CONVERT(VARCHAR(10), A9.[NOW], 112),
        CONVERT(VARCHAR(8), A9.[NOW], 108), A9.CLIENTE, ISNULL(A2.NAME, ''), ISNULL(A2.PASSW, ''), ISNULL(A2.ADRESS, ''), ISNULL(A2.MAIL, ''),
        ISNULL(A9.RESPONSECODE, ''), ISNULL(A9.OBSERV, ''), ISNULL(A9.FORMA_PAGO, ''), '', '', '', '',
        ISNULL(A9.TOTAL_NC, 0) - ISNULL(A9.TOTAL_NC, 0) * ISNULL(A9.IVA, 0) / (100 + ISNULL(A9.IVA, 0)),
        ISNULL(A9.TOTAL_NC, 0) * ISNULL(A9.IVA, 0) / (100 + ISNULL(A9.IVA, 0)), 0, ISNULL(A9.TOTAL_NC, 0),
        '', '', '', '', '', '', '', '', '', '', '', '', 'C:/CalvaTo/' + A9.COMPANY + '/Fac_elect/', '', '', '', '',
        ISNULL(A9.CUFE, ''), ISNULL(A9.ESTADO_CUFE, '1'), '', '', '', '', '', '', '',
        ISNULL((SELECT T_AMB FROM cr_table30 WHERE COMPANY = @emp AND TIP_CONS = @camp2), '2')
    FROM cr_table9 A9
    LEFT JOIN cr_table1 A1 ON A1.COMPANY = A9.COMPANY
    LEFT JOIN cr_table2 A2 ON A2.COMPANY = A9.COMPANY AND A2.APTO = A9.CLIENTE
    WHERE A9.COMPANY = @emp AND A9.DOC_COMP = @camp1
END
GO

CREATE PROCEDURE spProcedimiento168_21 @emp VARCHAR(10), @camp2 VARCHAR(20), @camp1 VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(A1.NIT, ''), A34.COMPANY, 'C:/CalvaTo/' + A34.COMPANY + '/Fac_elect/', A34.DOC_COMP, CONVERT(VARCHAR(10), A34.[NOW], 112),
        CONVERT(VARCHAR(8), A34.[NOW], 108), A34.CLIENTE, ISNULL(A2.NAME, ''), ISNULL(A2.PASSW, ''), ISNULL(A2.ADRESS, ''), ISNULL(A2.MAIL, ''),
        ISNULL(A34.RESPONSECODE, ''), ISNULL(A34.OBSERV, ''), ISNULL(A34.FORMA_PAGO, ''), '', '', '', '',
        ISNULL(A34.TOTAL_ND, 0) - ISNULL(A34.TOTAL_ND, 0) * ISNULL(A34.IVA, 0) / (100 + ISNULL(A34.IVA, 0)),
        ISNULL(A34.TOTAL_ND, 0) * ISNULL(A34.IVA, 0) / (100 + ISNULL(A34.IVA, 0)), 0, ISNULL(A34.TOTAL_ND, 0),
        '', '', '', '', '', '', '', '', '', '', '', '', 'C:/CalvaTo/' + A34.COMPANY + '/Fac_elect/', '', '', '', '',
        ISNULL(A34.CUFE, ''), ISNULL(A34.ESTADO_CUFE, '1'), '', '', '', '', '', '', '',
        ISNULL((SELECT T_AMB FROM cr_table30 WHERE COMPANY = @emp AND TIP_CONS = @camp2), '2')
    FROM cr_table34 A34
    LEFT JOIN cr_table1 A1 ON A1.COMPANY = A34.COMPANY
    LEFT JOIN cr_table2 A2 ON A2.COMPANY = A34.COMPANY AND A2.APTO = A34.CLIENTE
    WHERE A34.COMPANY = @emp AND A34.DOC_COMP = @camp1
END
GO

-- The credit note (spProcedimiento135) or debit note (spProcedimiento155) has been accepted.
CREATE PROCEDURE spProcedimiento135 @emp VARCHAR(10), @camp2 VARCHAR(20), @camp1 VARCHAR(20), @cufe VARCHAR(200), @estado VARCHAR(10)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE cr_table9 SET CUFE = @cufe, ESTADO_CUFE = @estado WHERE COMPANY = @emp AND DOC_COMP = @camp1
    SELECT @estado
END
GO

CREATE PROCEDURE spProcedimiento155 @emp VARCHAR(10), @camp2 VARCHAR(20), @camp1 VARCHAR(20), @cufe VARCHAR(200), @estado VARCHAR(10)
AS
BEGIN
    SET NOCOUNT ON
    UPDATE cr_table34 SET CUFE = @cufe, ESTADO_CUFE = @estado WHERE COMPANY = @emp AND DOC_COMP = @camp1
    SELECT @estado
END
GO

-- A payroll or support document (cr_table16, spProcedimiento182) or a payroll adjustment
-- (cr_table17, spProcedimiento191) for DIALOGO1: 2 folder of the XML, 3 CUNE, 4 environment,
-- 5 state, 8 company NIT, 9 employee's or supplier's identification.
CREATE PROCEDURE spProcedimiento182 @emp VARCHAR(10), @camp2 VARCHAR(20), @camp1 VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT A16.DOC_COMP, A16.TIP_CONS, 'C:/CalvaTo/' + A16.COMPANY + CASE WHEN A16.TIPO = 'E' THEN '/Nom_elect/' ELSE '/Fac_elect/' END,
        ISNULL(A16.CUFE, ''), ISNULL(A30.T_AMB, '2'), ISNULL(A16.ESTADO_CUFE, '1'), ISNULL(A16.VAL_TOTAL, 0), A16.COMPANY,
        ISNULL(A1.NIT, ''), ISNULL(A16.PROVEEDOR, '')
    FROM cr_table16 A16
    LEFT JOIN cr_table1 A1 ON A1.COMPANY = A16.COMPANY
    LEFT JOIN cr_table30 A30 ON A30.COMPANY = A16.COMPANY AND A30.TIP_CONS = A16.TIP_CONS
    WHERE A16.COMPANY = @emp AND ISNULL(A16.TIP_CONS, '') = @camp2 AND A16.DOC_COMP = @camp1 AND ISNULL(A16.ANNUL, '') <> 'S'
END
GO

CREATE PROCEDURE spProcedimiento191 @emp VARCHAR(10), @camp2 VARCHAR(20), @camp1 VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT A17.DOC_COMP, A17.TIP_CONS, 'C:/CalvaTo/' + A17.COMPANY + '/Nom_elect/', ISNULL(A17.CUNE, ''), ISNULL(A30.T_AMB, '2'),
        ISNULL(A17.ESTADO_CUNE, '1'), ISNULL(A17.TOTAL_ND, 0), A17.COMPANY, ISNULL(A1.NIT, ''), ISNULL(A17.PROVEEDOR, '')
    FROM cr_table17 A17
    LEFT JOIN cr_table1 A1 ON A1.COMPANY = A17.COMPANY
    LEFT JOIN cr_table30 A30 ON A30.COMPANY = A17.COMPANY AND A30.TIP_CONS = A17.TIP_CONS
    WHERE A17.COMPANY = @emp AND ISNULL(A17.TIP_CONS, '') = @camp2 AND A17.DOC_COMP = @camp1 AND ISNULL(A17.ANNUL, '') <> 'S'
END
GO

-- The received supplier invoices (EVENTOS): 0 supplier, 1 prefix, 2 number, 3 date, 4 value,
-- 5 last event accepted ('_' none), 6 supplier's NIT, 7 to 11 the state of the events 030, 032, the
-- last reply, 033 and 031, 12 CUFE, 13 the invoice's key.
CREATE PROCEDURE spProcedimiento199 @camp1 VARCHAR(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT F.PROVEEDOR, F.PREFIJO, F.NUMERO, CONVERT(VARCHAR(10), F.FECHA, 120), F.VALOR,
        ISNULL((SELECT TOP 1 E.EVENTO FROM cr_radian_evento E WHERE E.COMPANY = F.COMPANY AND E.FACTURA = F.DOCUMENT AND E.ESTADO = '4' ORDER BY E.DOCUMENT DESC), '_'),
        F.NIT_PROVEEDOR,
        ISNULL((SELECT TOP 1 CASE WHEN E.ESTADO = '4' THEN 'ACEPTADO ' ELSE 'PENDIENTE ' END + CONVERT(VARCHAR(10), E.[NOW], 120) FROM cr_radian_evento E WHERE E.COMPANY = F.COMPANY AND E.FACTURA = F.DOCUMENT AND E.EVENTO = '030' ORDER BY E.DOCUMENT DESC), ''),
        ISNULL((SELECT TOP 1 CASE WHEN E.ESTADO = '4' THEN 'ACEPTADO ' ELSE 'PENDIENTE ' END + CONVERT(VARCHAR(10), E.[NOW], 120) FROM cr_radian_evento E WHERE E.COMPANY = F.COMPANY AND E.FACTURA = F.DOCUMENT AND E.EVENTO = '032' ORDER BY E.DOCUMENT DESC), ''),
        ISNULL((SELECT TOP 1 E.RESPUESTA FROM cr_radian_evento E WHERE E.COMPANY = F.COMPANY AND E.FACTURA = F.DOCUMENT ORDER BY E.DOCUMENT DESC), ''),
        ISNULL((SELECT TOP 1 CASE WHEN E.ESTADO = '4' THEN 'ACEPTADO ' ELSE 'PENDIENTE ' END + CONVERT(VARCHAR(10), E.[NOW], 120) FROM cr_radian_evento E WHERE E.COMPANY = F.COMPANY AND E.FACTURA = F.DOCUMENT AND E.EVENTO = '033' ORDER BY E.DOCUMENT DESC), ''),
        ISNULL((SELECT TOP 1 CASE WHEN E.ESTADO = '4' THEN 'ACEPTADO ' ELSE 'PENDIENTE ' END + CONVERT(VARCHAR(10), E.[NOW], 120) FROM cr_radian_evento E WHERE E.COMPANY = F.COMPANY AND E.FACTURA = F.DOCUMENT AND E.EVENTO = '031' ORDER BY E.DOCUMENT DESC), ''),
        F.CUFE, F.DOCUMENT
    FROM cr_radian_fact F
    WHERE F.COMPANY = @camp1
    ORDER BY F.DOCUMENT DESC
END
GO

-- Checks before a RADIAN event: 0 the company's NIT, 1 and 2 warnings ('N' none).
CREATE PROCEDURE spProcedimiento200 @camp1 VARCHAR(10)
AS
BEGIN
    SET NOCOUNT ON
    SELECT ISNULL(NIT, ''),
        CASE WHEN ISNULL(NIT, '') = '' THEN 'La empresa no tiene NIT registrado: la DIAN rechazará el evento' ELSE 'N' END,
        CASE WHEN NOT EXISTS (SELECT 1 FROM cr_table30 WHERE COMPANY = @camp1 AND HAB_CysaRio = 'S') THEN 'La empresa no tiene habilitada la facturación electrónica' ELSE 'N' END
    FROM cr_table1 WHERE COMPANY = @camp1
END
GO

-- A new RADIAN event @camp4 (@camp5 its name) on received invoice @camp1, numbered in the
-- company's ACR series; answers its number and prefix.
CREATE PROCEDURE spProcedimiento201 @camp1 VARCHAR(20), @camp2 VARCHAR(10), @camp4 VARCHAR(3), @camp5 VARCHAR(100), @camp6 VARCHAR(20), @camp7 VARCHAR(100)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @consec INT
    SELECT @consec = ISNULL(MAX(CONSEC), 0) + 1 FROM cr_radian_evento WHERE COMPANY = @camp2 AND PREFIJO = 'ACR'
    INSERT INTO cr_radian_evento (COMPANY, FACTURA, PREFIJO, CONSEC, EVENTO, DESCRIPCION, ESTADO, USUARIO, PLATAFORMA_VERSION)
    VALUES (@camp2, CAST(@camp1 AS INT), 'ACR', @consec, @camp4, @camp5, '1', @camp7, @camp6)
    SELECT @consec, 'ACR'
END
GO

-- The events sent on one received invoice (REENVIO_RADIAN): 0 prefix, 1 number, 2 date, 3 CUDE,
-- 4 state ('4' accepted), 5 event, 6 its code, 7 the tax authority's reply, 8 user.
CREATE PROCEDURE spProcedimiento207 @camp1 VARCHAR(10), @camp2 VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    SELECT E.PREFIJO, E.CONSEC, CONVERT(VARCHAR(19), E.[NOW], 120), ISNULL(E.CUDE, ''), ISNULL(E.ESTADO, '1'), ISNULL(E.DESCRIPCION, ''),
        E.EVENTO, ISNULL(E.RESPUESTA, ''), ISNULL(E.USUARIO, '')
    FROM cr_radian_evento E
    WHERE E.COMPANY = @camp1 AND E.FACTURA = @camp2
    ORDER BY E.DOCUMENT
END
GO
