-- Master data: the procedures of CLIENTE's modes and of SubMenu_5's imports, the
-- sync-flag procedures, and the screen layouts of CLIENTE's modes and of DETALLES_CL.

-- Sync flags. SINC_W of each user row (TIPO A or V) holds 7 characters, one per group that the
-- start downloads to the local server when it is "1" (sinc_server): 1 barcodes, 2 customers,
-- 3 products, 4 banks, 5 accounts, 6 numbering series, 7 print layouts.
-- spProcedimiento21_N (company, group, user, platform 'W'): group '0' clears the flags of that
-- user (inicio sinc_poner0); any other group raises its flag for every user of the company.
-- It returns no result set: callers run it first in batches whose next result they read.
CREATE PROCEDURE spProcedimiento21_N @company VARCHAR(10), @grupo VARCHAR(2), @usuario VARCHAR(100), @plataforma VARCHAR(2)
AS
BEGIN
    SET NOCOUNT ON
    IF @grupo = '0'
        UPDATE cr_table2 SET SINC_W = '0000000' WHERE COMPANY = @company AND MAIL = @usuario AND (TIPO = 'A' OR TIPO = 'V')
    ELSE IF @grupo IN ('1', '2', '3', '4', '5', '6', '7')
    BEGIN
        DECLARE @pos INT = CAST(@grupo AS INT)
        UPDATE cr_table2 SET SINC_W = SUBSTRING(ISNULL(SINC_W, '') + '0000000', 1, @pos - 1) + '1' + SUBSTRING(ISNULL(SINC_W, '') + '0000000', @pos + 1, 7 - @pos)
        WHERE COMPANY = @company AND (TIPO = 'A' OR TIPO = 'V')
    END
END
GO

-- spProcedimiento21 (company, group, ''): raises a group's flag, as spProcedimiento21_N does.
CREATE PROCEDURE spProcedimiento21 @company VARCHAR(10), @grupo VARCHAR(2), @otro VARCHAR(100)
AS
BEGIN
    SET NOCOUNT ON
    EXEC spProcedimiento21_N @company, @grupo, @otro, 'W'
END
GO

-- Deletes a customer ('Cl', COMPANY_APTO), product ('Pr', COMPANY + code) or account ('Cu',
-- COMPANY + number) that no document uses, and answers 'S'; otherwise it answers 'N' and deletes
-- nothing. Users (TIPO A or V) are never deleted here.
CREATE PROCEDURE spProcedimiento11 @tipo VARCHAR(10), @documento VARCHAR(60)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @puede VARCHAR(1) = 'N'
    IF @tipo = 'Cl' AND EXISTS (SELECT 1 FROM cr_table2 WHERE DOCUMENT = @documento AND TIPO <> 'A' AND TIPO <> 'V')
        AND NOT EXISTS (SELECT 1 FROM cr_table2 C, cr_table7 F WHERE C.DOCUMENT = @documento AND F.COMPANY = C.COMPANY AND F.CLIENTE = C.APTO)
        AND NOT EXISTS (SELECT 1 FROM cr_table2 C, cr_table22 P WHERE C.DOCUMENT = @documento AND P.COMPANY = C.COMPANY AND P.CLIENTE = C.APTO)
        AND NOT EXISTS (SELECT 1 FROM cr_table2 C, cr_table8 R WHERE C.DOCUMENT = @documento AND R.COMPANY = C.COMPANY AND R.NIT_CLIENT = C.APTO)
    BEGIN
        DELETE FROM cr_table2lc WHERE DOCUMENT = @documento
        DELETE FROM cr_table2pd WHERE DOCUMENT = @documento
        DELETE FROM cr_table5det2 WHERE CODE_CLIENTE = @documento
        DELETE FROM cr_table2 WHERE DOCUMENT = @documento
        SET @puede = 'S'
    END
    IF @tipo = 'Pr' AND EXISTS (SELECT 1 FROM cr_table5 WHERE DOCUMENT = @documento)
        AND NOT EXISTS (SELECT 1 FROM cr_table7det WHERE PTO = @documento)
        AND NOT EXISTS (SELECT 1 FROM cr_table22det WHERE PTO = @documento)
        AND NOT EXISTS (SELECT 1 FROM cr_table16det WHERE COMPANY + PTO = @documento)
    BEGIN
        DELETE FROM cr_table5det2 WHERE DOCUMENT = @documento
        DELETE FROM cr_table5 WHERE DOCUMENT = @documento
        SET @puede = 'S'
    END
    IF @tipo = 'Cu' AND EXISTS (SELECT 1 FROM cr_table11 WHERE DOCUMENT = @documento)
        AND NOT EXISTS (SELECT 1 FROM cr_table13 WHERE CUENTA = @documento)
        AND NOT EXISTS (SELECT 1 FROM cr_table14 WHERE CUENTA = @documento)
    BEGIN
        DELETE FROM cr_table11 WHERE DOCUMENT = @documento
        SET @puede = 'S'
    END
    SELECT @puede
END
GO

-- Saves a customer of CLIENTE USUARIOS: 'N' inserts (a blank code takes the company's highest
-- numeric APTO plus one) and returns the code, 'M' updates the row unless it is a user's. Either
-- raises the customers' sync flag (group 2), which savClient does not run itself.
CREATE PROCEDURE spProcedimiento76W @documento VARCHAR(30), @mail VARCHAR(100), @passw VARCHAR(100), @name VARCHAR(150),
    @accion VARCHAR(1), @company VARCHAR(10), @phone1 VARCHAR(30), @phone2 VARCHAR(30), @tipo VARCHAR(2),
    @cuota VARCHAR(30), @adress VARCHAR(200), @adress2 VARCHAR(200), @park VARCHAR(30), @plataforma VARCHAR(20),
    @fecha_nac VARCHAR(20), @code_city VARCHAR(20), @dcto VARCHAR(30), @days VARCHAR(10), @naturaleza VARCHAR(10),
    @activo VARCHAR(1), @municipio VARCHAR(100), @tip_trib VARCHAR(2), @string1 VARCHAR(100), @string2 VARCHAR(100),
    @string3 VARCHAR(100), @string4 VARCHAR(100), @usuario VARCHAR(100), @barrio VARCHAR(100), @pais VARCHAR(100),
    @banco VARCHAR(30), @mat_mercant VARCHAR(200), @rte_fte VARCHAR(20), @rte_iva VARCHAR(20), @rte_ica VARCHAR(20),
    @env_mail VARCHAR(10)
AS
BEGIN
    SET NOCOUNT ON
    EXEC spProcedimiento21_N @company, '2', @usuario, 'W'
    DECLARE @apto VARCHAR(20) = SUBSTRING(@documento, LEN(@company) + 2, 20)
    IF @accion = 'N'
    BEGIN
        IF @apto = ''
            SELECT @apto = CAST(ISNULL(MAX(CAST(APTO AS INT)), 0) + 1 AS VARCHAR(20)) FROM cr_table2 WHERE COMPANY = @company AND ISNUMERIC(APTO) = 1
        INSERT INTO cr_table2 (DOCUMENT, MAIL, PASSW, NAME, APTO, COMPANY, PHONE1, PHONE2, TIPO, CUOTA, ADRESS, LASTTIME, PARK,
            ENV_MAIL, IMPRM, RUTA, FECHA_NAC, ADRESS2, CODE_CITY, DCTO_CCIAL, DAYS_PAYMENT, ACTIVO, TIP_TRIB, MUNICIPIO,
            STRING1, STRING2, STRING3, STRING4, PAIS, BARRIO, MAT_MERCANT, SINC_I, SINC_W)
        VALUES (@company + '_' + @apto, @mail, @passw, @name, @apto, @company, @phone1, @phone2, @tipo, @cuota, @adress, GETDATE(), @park,
            @env_mail, 'N', @rte_fte, @fecha_nac, @adress2, @code_city, @dcto, @days, @activo, @tip_trib, @municipio,
            @string1, @string2, @string3, @string4, @pais, @barrio, @mat_mercant, @rte_iva, @rte_ica)
        SELECT @apto
    END
    ELSE
        UPDATE cr_table2 SET MAIL = @mail, PASSW = @passw, NAME = @name, PHONE1 = @phone1, PHONE2 = @phone2, TIPO = @tipo,
            CUOTA = @cuota, ADRESS = @adress, PARK = @park, ENV_MAIL = @env_mail, RUTA = @rte_fte, FECHA_NAC = @fecha_nac,
            ADRESS2 = @adress2, CODE_CITY = @code_city, DCTO_CCIAL = @dcto, DAYS_PAYMENT = @days, ACTIVO = @activo,
            TIP_TRIB = @tip_trib, MUNICIPIO = @municipio, STRING1 = @string1, STRING2 = @string2, STRING3 = @string3,
            STRING4 = @string4, PAIS = @pais, BARRIO = @barrio, MAT_MERCANT = @mat_mercant, SINC_I = @rte_iva, SINC_W = @rte_ica
        WHERE DOCUMENT = @documento AND TIPO <> 'A' AND TIPO <> 'V'
END
GO

-- Inserts a new product of CLIENTE NOVEDAD under the company's highest numeric code plus one and
-- returns its DOCUMENT and code (column 1).
CREATE PROCEDURE spProcedimiento16_N2 @company VARCHAR(10), @descr VARCHAR(200), @observ VARCHAR(500), @valor1 VARCHAR(30),
    @valor2 VARCHAR(30), @grupo1 VARCHAR(50), @grupo2 VARCHAR(50), @grupo3 VARCHAR(50), @activo VARCHAR(1),
    @iva VARCHAR(30), @referencia VARCHAR(50), @plataforma VARCHAR(20), @valor3 VARCHAR(30), @usuario VARCHAR(100),
    @tip_impuesto VARCHAR(2), @brandname VARCHAR(50), @modelname VARCHAR(50), @valor4 VARCHAR(30), @descuento VARCHAR(30)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @codigo VARCHAR(20)
    SELECT @codigo = CAST(ISNULL(MAX(CAST(SUBSTRING(DOCUMENT, LEN(@company) + 1, 20) AS INT)), 0) + 1 AS VARCHAR(20))
    FROM cr_table5 WHERE COMPANY = @company AND ISNUMERIC(SUBSTRING(DOCUMENT, LEN(@company) + 1, 20)) = 1
    INSERT INTO cr_table5 (DOCUMENT, DESCR, COMPANY, OBSERV, VALOR1, VALOR2, GRUPO1, GRUPO2, GRUPO3, VALOR3, UND_MED, ACTIVO,
        REFERENCIA, IVA, [NOW], [USER], PLATAFORMA_VERSION, TIP_IMPUESTO, BRANDNAME, MODELNAME, VALOR4, DESCUENTO)
    VALUES (@company + @codigo, @descr, @company, @observ, @valor1, @valor2, @grupo1, @grupo2, @grupo3, @valor3, 'UND', @activo,
        @referencia, @iva, GETDATE(), @usuario, @plataforma, @tip_impuesto, @brandname, @modelname, @valor4, @descuento)
    SELECT @company + @codigo, @codigo
END
GO

-- One product of SubMenu_5's product import: fields 0 code, 1 reference, 2 description, 3-5
-- groups, 6 unit, 7 price, 8 VAT percent, 9 cost (the import passes them in this order, with
-- '1' for active). A code already there is updated.
CREATE PROCEDURE spProcedimiento106 @company VARCHAR(10), @codigo VARCHAR(20), @und_med VARCHAR(20), @activo VARCHAR(1),
    @descr VARCHAR(200), @referencia VARCHAR(50), @grupo1 VARCHAR(50), @grupo2 VARCHAR(50), @grupo3 VARCHAR(50),
    @valor1 VARCHAR(30), @iva VARCHAR(30), @valor3 VARCHAR(30)
AS
BEGIN
    SET NOCOUNT ON
    IF @iva = '' SET @iva = '0'
    IF EXISTS (SELECT 1 FROM cr_table5 WHERE DOCUMENT = @company + @codigo)
        UPDATE cr_table5 SET DESCR = @descr, REFERENCIA = @referencia, GRUPO1 = @grupo1, GRUPO2 = @grupo2, GRUPO3 = @grupo3,
            UND_MED = @und_med, ACTIVO = @activo, VALOR1 = @valor1, VALOR2 = @valor1, IVA = @iva, VALOR3 = @valor3,
            [NOW MODIFI] = GETDATE()
        WHERE DOCUMENT = @company + @codigo
    ELSE
        INSERT INTO cr_table5 (DOCUMENT, DESCR, COMPANY, OBSERV, VALOR1, VALOR2, GRUPO1, GRUPO2, GRUPO3, VALOR3, UND_MED, ACTIVO,
            REFERENCIA, IVA, [NOW], TIP_IMPUESTO, BRANDNAME, MODELNAME, VALOR4, DESCUENTO)
        VALUES (@company + @codigo, @descr, @company, '', @valor1, @valor1, @grupo1, @grupo2, @grupo3, @valor3, @und_med, @activo,
            @referencia, @iva, GETDATE(), CASE WHEN @iva = '0' THEN '00' ELSE '01' END, '', '', 0, 0)
END
GO

-- Screen layouts (cr_parametro, one row per control: CONTROL, COMPANY, NOMBRE, HEIGHT, LEFT, TOP,
-- WIDTH, CARACT, TAMLETRA, TIPFONT, ALIGNMENT, TEXTCOLOR, BackColor, TIPDATO, INDEX_C, TEXTOHELP,
-- FORMULARIO) of CLIENTE's modes USUARIOS, NOVEDAD, BANCO, CONSECUTIVO and PRESUP, and of
-- DETALLES_CL's CONTACTOS and SIT_ENVIO. PROVEEDOR, CUENTA and PARAMETRO lay themselves out in code.
-- DLCB_<combo>_n rows are the items of a combo, CLV2_n rows the columns of the list rLbx_2.

-- USUARIOS
INSERT INTO cr_parametro VALUES
('CR001USUARIOSrLb_3', 'CR001', 'FECHA', 19, 1000, 3, 188, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSLb_3', 'CR001', '', 26, 1000, 22, 188, 0, 10, 'Arial', '2', 'Black', 'White', '', 99, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_1', 'CR001', 'CÓDIGO', 19, 0, 60, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_1', 'CR001', '', 26, 0, 79, 150, 20, 10, 'Arial', '2', 'Black', 'White', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_14', 'CR001', 'NOMBRE O RAZÓN SOCIAL (ENTER BUSCA)', 19, 150, 60, 330, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_14', 'CR001', '', 26, 150, 79, 330, 150, 10, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_2', 'CR001', 'NIT / CÉDULA', 19, 480, 60, 130, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_2', 'CR001', '', 26, 480, 79, 130, 20, 10, 'Arial', '2', 'Black', 'White', '', 2, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_32', 'CR001', 'TIPO', 19, 610, 60, 80, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSCB_32', 'CR001', '', 26, 610, 79, 80, 2, 10, 'Arial', '1', 'Black', 'White', '', 3, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_42', 'CR001', 'TIPO DE DOCUMENTO', 19, 0, 110, 230, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSCB_42', 'CR001', '', 26, 0, 129, 230, 0, 10, 'Arial', '1', 'Black', 'White', '', 4, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_30', 'CR001', 'RESP. FISCAL', 19, 230, 110, 230, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSCB_30', 'CR001', '', 26, 230, 129, 230, 0, 10, 'Arial', '1', 'Black', 'White', '', 5, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_5', 'CR001', 'CORREO ELECTRÓNICO', 19, 460, 110, 230, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_5', 'CR001', '', 26, 460, 129, 230, 100, 10, 'Arial', '1', 'Black', 'White', '', 6, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_7', 'CR001', 'TELÉFONO 1', 19, 0, 160, 140, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_7', 'CR001', '', 26, 0, 179, 140, 30, 10, 'Arial', '1', 'Black', 'White', '', 7, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_8', 'CR001', 'TELÉFONO 2', 19, 140, 160, 140, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_8', 'CR001', '', 26, 140, 179, 140, 30, 10, 'Arial', '1', 'Black', 'White', '', 8, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_4', 'CR001', 'CUPO DE CRÉDITO', 19, 280, 160, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_4', 'CR001', '', 26, 280, 179, 150, 15, 10, 'Arial', '3', 'Black', 'White', '', 9, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_19', 'CR001', 'DÍAS DE PLAZO', 19, 430, 160, 120, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_19', 'CR001', '', 26, 430, 179, 120, 4, 10, 'Arial', '3', 'Black', 'White', '', 10, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_18', 'CR001', '% DESCUENTO', 19, 550, 160, 140, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_18', 'CR001', '', 26, 550, 179, 140, 6, 10, 'Arial', '3', 'Black', 'White', '', 11, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_10', 'CR001', 'DIRECCIÓN', 19, 0, 210, 300, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_10', 'CR001', '', 26, 0, 229, 300, 200, 10, 'Arial', '1', 'Black', 'White', '', 12, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_17', 'CR001', 'CIUDAD (ENTER BUSCA)', 19, 300, 210, 200, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_17', 'CR001', '', 26, 300, 229, 200, 100, 10, 'Arial', '1', 'Black', 'White', '', 13, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_34', 'CR001', 'DEPARTAMENTO', 19, 500, 210, 190, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_34', 'CR001', '', 26, 500, 229, 190, 100, 10, 'Arial', '1', 'Black', 'White', '', 14, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_16', 'CR001', 'DIRECCIÓN DE ENTREGA', 19, 0, 260, 300, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_16', 'CR001', '', 26, 0, 279, 300, 200, 10, 'Arial', '1', 'Black', 'White', '', 15, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_36', 'CR001', 'BARRIO', 19, 300, 260, 200, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_36', 'CR001', '', 26, 300, 279, 200, 100, 10, 'Arial', '1', 'Black', 'White', '', 16, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_12', 'CR001', 'FECHA DE NACIMIENTO', 19, 500, 260, 190, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_12', 'CR001', '', 26, 500, 279, 190, 10, 10, 'Arial', '2', 'Black', 'White', '', 17, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_33', 'CR001', 'ACTIVO', 19, 0, 310, 120, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSCB_33', 'CR001', '', 26, 0, 329, 120, 2, 10, 'Arial', '1', 'Black', 'White', '', 18, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_35', 'CR001', 'MATRÍCULA MERCANTIL', 19, 120, 310, 200, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_35', 'CR001', '', 26, 120, 329, 200, 100, 10, 'Arial', '1', 'Black', 'White', '', 19, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_38', 'CR001', 'PRIMER NOMBRE', 19, 0, 360, 175, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_38', 'CR001', '', 26, 0, 379, 175, 100, 10, 'Arial', '1', 'Black', 'White', '', 20, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_39', 'CR001', 'SEGUNDO NOMBRE', 19, 175, 360, 175, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_39', 'CR001', '', 26, 175, 379, 175, 100, 10, 'Arial', '1', 'Black', 'White', '', 21, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_40', 'CR001', 'PRIMER APELLIDO', 19, 350, 360, 175, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_40', 'CR001', '', 26, 350, 379, 175, 100, 10, 'Arial', '1', 'Black', 'White', '', 22, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_41', 'CR001', 'SEGUNDO APELLIDO', 19, 525, 360, 165, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_41', 'CR001', '', 26, 525, 379, 165, 100, 10, 'Arial', '1', 'Black', 'White', '', 23, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_43', 'CR001', '% RETEFUENTE', 19, 700, 60, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_43', 'CR001', '', 26, 700, 79, 150, 6, 10, 'Arial', '3', 'Black', 'White', '', 24, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_44', 'CR001', '% RETEIVA', 19, 700, 105, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_44', 'CR001', '', 26, 700, 124, 150, 6, 10, 'Arial', '3', 'Black', 'White', '', 25, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_45', 'CR001', '% RETEICA', 19, 700, 150, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSTB_45', 'CR001', '', 26, 700, 169, 150, 6, 10, 'Arial', '3', 'Black', 'White', '', 26, 'N', 'CLIENTE'),
('CR001USUARIOSrLb_47', 'CR001', 'PAÍS', 19, 700, 285, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSCB_47', 'CR001', '', 26, 700, 304, 150, 0, 10, 'Arial', '1', 'Black', 'White', '', 27, 'N', 'CLIENTE'),
('CR001USUARIOSDLCB_32_1', 'CR001', 'D', 0, 0, 0, 0, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSDLCB_32_2', 'CR001', 'X', 0, 0, 0, 0, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSDLCB_33_1', 'CR001', 'NO', 0, 0, 0, 0, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001USUARIOSDLCB_33_2', 'CR001', 'SI', 0, 0, 0, 0, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE')
GO

-- NOVEDAD
INSERT INTO cr_parametro VALUES
('CR001NOVEDADrLb_3', 'CR001', 'FECHA', 19, 1000, 3, 188, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADLb_3', 'CR001', '', 26, 1000, 22, 188, 0, 10, 'Arial', '2', 'Black', 'White', '', 99, 'N', 'CLIENTE'),
('CR001NOVEDADrLb_1', 'CR001', 'CÓDIGO', 19, 0, 60, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADTB_1', 'CR001', '', 26, 0, 79, 150, 20, 10, 'Arial', '2', 'Black', 'White', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADrLb_14', 'CR001', 'DESCRIPCIÓN (ENTER BUSCA)', 19, 150, 60, 380, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADTB_14', 'CR001', '', 26, 150, 79, 380, 200, 10, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'CLIENTE'),
('CR001NOVEDADrLb_8', 'CR001', 'REFERENCIA', 19, 530, 60, 220, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADTB_8', 'CR001', '', 26, 530, 79, 220, 50, 10, 'Arial', '1', 'Black', 'White', '', 2, 'N', 'CLIENTE'),
('CR001NOVEDADrLb_4', 'CR001', 'PRECIO 1', 19, 0, 110, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADTB_4', 'CR001', '', 26, 0, 129, 150, 15, 10, 'Arial', '3', 'Black', 'White', '', 3, 'N', 'CLIENTE'),
('CR001NOVEDADrLb_9', 'CR001', 'PRECIO 2', 19, 150, 110, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADTB_9', 'CR001', '', 26, 150, 129, 150, 15, 10, 'Arial', '3', 'Black', 'White', '', 4, 'N', 'CLIENTE'),
('CR001NOVEDADrLb_15', 'CR001', 'COSTO', 19, 600, 110, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADTB_15', 'CR001', '', 26, 600, 129, 150, 15, 10, 'Arial', '3', 'Black', 'White', '', 7, 'N', 'CLIENTE'),
('CR001NOVEDADrLb_30', 'CR001', 'GRUPO', 19, 0, 160, 200, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADCB_30', 'CR001', '', 26, 0, 179, 200, 50, 10, 'Arial', '1', 'Black', 'White', '', 8, 'N', 'CLIENTE'),
('CR001NOVEDADrLb_31', 'CR001', 'SUBGRUPO', 19, 200, 160, 200, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADCB_31', 'CR001', '', 26, 200, 179, 200, 50, 10, 'Arial', '1', 'Black', 'White', '', 9, 'N', 'CLIENTE'),
('CR001NOVEDADrLb_7', 'CR001', 'LÍNEA', 19, 400, 160, 200, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADTB_7', 'CR001', '', 26, 400, 179, 200, 50, 10, 'Arial', '1', 'Black', 'White', '', 10, 'N', 'CLIENTE'),
('CR001NOVEDADrLb_32', 'CR001', 'ACTIVO', 19, 600, 160, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADCB_32', 'CR001', '', 26, 600, 179, 150, 2, 10, 'Arial', '1', 'Black', 'White', '', 11, 'N', 'CLIENTE'),
('CR001NOVEDADrLb_10', 'CR001', 'OBSERVACIONES', 19, 0, 210, 450, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADTB_10', 'CR001', '', 26, 0, 229, 450, 500, 10, 'Arial', '1', 'Black', 'White', '', 12, 'N', 'CLIENTE'),
('CR001NOVEDADrLb_25', 'CR001', '% IVA', 19, 450, 210, 100, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADTB_25', 'CR001', '', 26, 450, 229, 100, 6, 10, 'Arial', '3', 'Black', 'White', '', 13, 'N', 'CLIENTE'),
('CR001NOVEDADTB_50', 'CR001', '', 26, 300, 129, 150, 15, 10, 'Arial', '3', 'Black', 'White', '', 5, 'N', 'CLIENTE'),
('CR001NOVEDADTB_51', 'CR001', '', 26, 450, 129, 150, 15, 10, 'Arial', '3', 'Black', 'White', '', 6, 'N', 'CLIENTE'),
('CR001NOVEDADTB_48', 'CR001', '', 26, 550, 269, 200, 10, 10, 'Arial', '1', 'Black', 'White', '', 14, 'N', 'CLIENTE'),
('CR001NOVEDADTB_49', 'CR001', '', 26, 550, 314, 200, 10, 10, 'Arial', '3', 'Black', 'White', '', 15, 'N', 'CLIENTE'),
('CR001NOVEDADDLCB_30_1', 'CR001', 'SERVICIOS', 0, 0, 0, 0, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADDLCB_30_2', 'CR001', 'GENERAL', 0, 0, 0, 0, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADDLCB_32_1', 'CR001', 'NO', 0, 0, 0, 0, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001NOVEDADDLCB_32_2', 'CR001', 'SI', 0, 0, 0, 0, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE')
GO

-- BANCO
INSERT INTO cr_parametro VALUES
('CR001BANCOrLb_3', 'CR001', 'FECHA', 19, 1000, 3, 188, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001BANCOLb_3', 'CR001', '', 26, 1000, 22, 188, 0, 10, 'Arial', '2', 'Black', 'White', '', 99, 'N', 'CLIENTE'),
('CR001BANCOrLb_1', 'CR001', 'CÓDIGO', 19, 0, 60, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001BANCOTB_1', 'CR001', '', 26, 0, 79, 150, 20, 10, 'Arial', '2', 'Black', 'White', '', 0, 'N', 'CLIENTE'),
('CR001BANCOrLb_14', 'CR001', 'NOMBRE DEL BANCO O CAJA (ENTER BUSCA)', 19, 150, 60, 400, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001BANCOTB_14', 'CR001', '', 26, 150, 79, 400, 200, 10, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'CLIENTE'),
('CR001BANCOrLb_30', 'CR001', 'ACTIVO', 19, 550, 60, 140, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001BANCOCB_30', 'CR001', '', 26, 550, 79, 140, 2, 10, 'Arial', '1', 'Black', 'White', '', 2, 'N', 'CLIENTE'),
('CR001BANCOrLb_10', 'CR001', 'OBSERVACIONES', 19, 0, 110, 690, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001BANCOTB_10', 'CR001', '', 26, 0, 129, 690, 500, 10, 'Arial', '1', 'Black', 'White', '', 3, 'N', 'CLIENTE'),
('CR001BANCODLCB_30_1', 'CR001', 'NO', 0, 0, 0, 0, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001BANCODLCB_30_2', 'CR001', 'SI', 0, 0, 0, 0, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE')
GO

-- CONSECUTIVO
INSERT INTO cr_parametro VALUES
('CR001CONSECUTIVOrLb_3', 'CR001', 'FECHA', 19, 1000, 3, 188, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOLb_3', 'CR001', '', 26, 1000, 22, 188, 0, 10, 'Arial', '2', 'Black', 'White', '', 99, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_5', 'CR001', 'TIPO', 19, 0, 60, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOTB_5', 'CR001', '', 26, 0, 79, 150, 20, 10, 'Arial', '2', 'Black', 'White', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_1', 'CR001', 'DESDE', 19, 150, 60, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOTB_1', 'CR001', '', 26, 150, 79, 150, 15, 10, 'Arial', '3', 'Black', 'White', '', 1, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_2', 'CR001', 'HASTA', 19, 300, 60, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOTB_2', 'CR001', '', 26, 300, 79, 150, 15, 10, 'Arial', '3', 'Black', 'White', '', 2, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_30', 'CR001', 'PREDETERMINADA (S/N)', 19, 450, 60, 200, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCB_30', 'CR001', '', 26, 450, 79, 200, 1, 10, 'Arial', '1', 'Black', 'White', '', 3, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_7', 'CR001', '% IVA', 19, 0, 110, 100, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOTB_7', 'CR001', '', 26, 0, 129, 100, 6, 10, 'Arial', '3', 'Black', 'White', '', 4, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_6', 'CR001', 'COPIAS', 19, 100, 110, 100, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOTB_6', 'CR001', '', 26, 100, 129, 100, 2, 10, 'Arial', '3', 'Black', 'White', '', 5, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_8', 'CR001', 'VIGENCIA (AAAA-MM-DD)', 19, 200, 110, 200, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOTB_8', 'CR001', '', 26, 200, 129, 200, 10, 10, 'Arial', '2', 'Black', 'White', '', 6, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_9', 'CR001', 'RESOLUCIÓN', 19, 0, 160, 300, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOTB_9', 'CR001', '', 26, 0, 179, 300, 50, 10, 'Arial', '1', 'Black', 'White', '', 8, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_24', 'CR001', 'TÍTULO', 19, 300, 160, 300, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOTB_24', 'CR001', '', 26, 300, 179, 300, 100, 10, 'Arial', '1', 'Black', 'White', '', 9, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_23', 'CR001', 'REFERENCIA', 19, 600, 160, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOTB_23', 'CR001', '', 26, 600, 179, 150, 20, 10, 'Arial', '1', 'Black', 'White', '', 10, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_10', 'CR001', 'TEXTO 1', 19, 0, 210, 750, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOTB_10', 'CR001', '', 26, 0, 229, 750, 500, 10, 'Arial', '1', 'Black', 'White', '', 11, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_11', 'CR001', 'TEXTO 2', 19, 0, 260, 750, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOTB_11', 'CR001', '', 26, 0, 279, 750, 500, 10, 'Arial', '1', 'Black', 'White', '', 12, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLb_20', 'CR001', 'TEXTO 3', 19, 0, 310, 750, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOTB_20', 'CR001', '', 26, 0, 329, 750, 500, 10, 'Arial', '1', 'Black', 'White', '', 13, 'N', 'CLIENTE'),
('CR001CONSECUTIVOrLbx_2', 'CR001', '', 115, 0, 362, 1350, 0, 9, 'Arial', '1', 'Black', 'White', '', 14, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_01', 'CR001', '#', 0, 0, 0, 30, 0, 0, '', '2', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_02', 'CR001', 'TIPO', 0, 0, 0, 60, 0, 0, '', '2', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_03', 'CR001', 'DESDE', 0, 0, 0, 80, 0, 0, '', '3', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_04', 'CR001', 'HASTA', 0, 0, 0, 80, 0, 0, '', '3', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_05', 'CR001', 'RESOLUCIÓN', 0, 0, 0, 140, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_06', 'CR001', 'COPIAS', 0, 0, 0, 60, 0, 0, '', '2', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_07', 'CR001', '% IVA', 0, 0, 0, 60, 0, 0, '', '3', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_08', 'CR001', 'PRED.', 0, 0, 0, 50, 0, 0, '', '2', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_09', 'CR001', 'VIGENCIA', 0, 0, 0, 90, 0, 0, '', '2', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_10', 'CR001', 'TEXTO 1', 0, 0, 0, 150, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_11', 'CR001', 'TEXTO 2', 0, 0, 0, 120, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_12', 'CR001', 'TEXTO 3', 0, 0, 0, 120, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVOCLV2_13', 'CR001', 'TÍTULO', 0, 0, 0, 120, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVODLCB_30_1', 'CR001', 'S', 0, 0, 0, 0, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE'),
('CR001CONSECUTIVODLCB_30_2', 'CR001', 'N', 0, 0, 0, 0, 0, 0, '', '1', '', '', '', 0, 'N', 'CLIENTE')
GO

-- PRESUP
INSERT INTO cr_parametro VALUES
('CR001PRESUPrLb_3', 'CR001', 'FECHA', 19, 1000, 3, 188, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001PRESUPLb_3', 'CR001', '', 26, 1000, 22, 188, 0, 10, 'Arial', '2', 'Black', 'White', '', 99, 'N', 'CLIENTE'),
('CR001PRESUPrLb_14', 'CR001', 'CUENTA (ENTER BUSCA)', 19, 0, 60, 400, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001PRESUPTB_14', 'CR001', '', 26, 0, 79, 400, 200, 10, 'Arial', '1', 'Black', 'White', '', 0, 'N', 'CLIENTE'),
('CR001PRESUPrLb_21', 'CR001', 'CÓDIGO', 19, 400, 60, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001PRESUPLb_21', 'CR001', '', 26, 400, 79, 150, 0, 10, 'Arial', '2', 'Black', 'White', '', 98, 'N', 'CLIENTE'),
('CR001PRESUPrLb_2', 'CR001', 'PERIODO (AAAA_MES)', 19, 550, 60, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001PRESUPTB_2', 'CR001', '', 26, 550, 79, 150, 10, 10, 'Arial', '2', 'Black', 'White', '', 1, 'N', 'CLIENTE'),
('CR001PRESUPrLb_4', 'CR001', 'VALOR', 19, 0, 110, 200, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001PRESUPTB_4', 'CR001', '', 26, 0, 129, 200, 15, 10, 'Arial', '3', 'Black', 'White', '', 2, 'N', 'CLIENTE'),
('CR001PRESUPrChB_1', 'CR001', 'LOS DOCE MESES DEL AÑO', 26, 200, 129, 300, 0, 10, 'Arial', '1', 'Black', 'Transp', '', 3, 'N', 'CLIENTE'),
('CR001PRESUPrLb_10', 'CR001', 'OBSERVACIONES', 19, 0, 160, 700, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'CLIENTE'),
('CR001PRESUPTB_10', 'CR001', '', 26, 0, 179, 700, 500, 10, 'Arial', '1', 'Black', 'White', '', 4, 'N', 'CLIENTE')
GO

-- CONTACTOS
INSERT INTO cr_parametro VALUES
('CR001CONTACTOSrLb_1', 'CR001', 'NOMBRE', 19, 0, 50, 250, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSTB_1', 'CR001', '', 26, 0, 69, 250, 150, 10, 'Arial', '1', 'Black', 'White', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSrLb_2', 'CR001', 'CARGO', 19, 250, 50, 250, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSTB_2', 'CR001', '', 26, 250, 69, 250, 100, 10, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'DETALLES_CL'),
('CR001CONTACTOSrLb_3', 'CR001', 'CORREO', 19, 500, 50, 250, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSTB_3', 'CR001', '', 26, 500, 69, 250, 100, 10, 'Arial', '1', 'Black', 'White', '', 2, 'N', 'DETALLES_CL'),
('CR001CONTACTOSrLb_4', 'CR001', 'TELÉFONO 1', 19, 0, 100, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSTB_4', 'CR001', '', 26, 0, 119, 150, 30, 10, 'Arial', '1', 'Black', 'White', '', 3, 'N', 'DETALLES_CL'),
('CR001CONTACTOSrLb_5', 'CR001', 'TELÉFONO 2', 19, 150, 100, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSTB_5', 'CR001', '', 26, 150, 119, 150, 30, 10, 'Arial', '1', 'Black', 'White', '', 4, 'N', 'DETALLES_CL'),
('CR001CONTACTOSrLb_6', 'CR001', 'OBSERVACIONES (AL SALIR AGREGA)', 19, 300, 100, 450, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSTB_6', 'CR001', '', 26, 300, 119, 450, 500, 10, 'Arial', '1', 'Black', 'White', '', 5, 'N', 'DETALLES_CL'),
('CR001CONTACTOSrLbx_2', 'CR001', '', 300, 0, 160, 750, 0, 9, 'Arial', '1', 'Black', 'White', '', 6, 'N', 'DETALLES_CL'),
('CR001CONTACTOSCLV2_01', 'CR001', '#', 0, 0, 0, 30, 0, 0, '', '2', '', '', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSCLV2_02', 'CR001', 'NOMBRE', 0, 0, 0, 150, 0, 0, '', '1', '', '', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSCLV2_03', 'CR001', 'CARGO', 0, 0, 0, 110, 0, 0, '', '1', '', '', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSCLV2_04', 'CR001', 'CORREO', 0, 0, 0, 150, 0, 0, '', '1', '', '', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSCLV2_05', 'CR001', 'TEL. 1', 0, 0, 0, 90, 0, 0, '', '1', '', '', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSCLV2_06', 'CR001', 'TEL. 2', 0, 0, 0, 90, 0, 0, '', '1', '', '', '', 0, 'N', 'DETALLES_CL'),
('CR001CONTACTOSCLV2_07', 'CR001', 'OBSERVACIONES', 0, 0, 0, 125, 0, 0, '', '1', '', '', '', 0, 'N', 'DETALLES_CL')
GO

-- SIT_ENVIO
INSERT INTO cr_parametro VALUES
('CR001SIT_ENVIOrLb_1', 'CR001', 'DIRECCIÓN', 19, 0, 50, 400, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOTB_1', 'CR001', '', 26, 0, 69, 400, 200, 10, 'Arial', '1', 'Black', 'White', '', 0, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOrLb_7', 'CR001', 'CIUDAD (ENTER BUSCA)', 19, 400, 50, 350, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOTB_7', 'CR001', '', 26, 400, 69, 350, 100, 10, 'Arial', '1', 'Black', 'White', '', 1, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOrLb_3', 'CR001', 'TELÉFONO 1', 19, 0, 100, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOTB_3', 'CR001', '', 26, 0, 119, 150, 30, 10, 'Arial', '1', 'Black', 'White', '', 2, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOrLb_4', 'CR001', 'TELÉFONO 2', 19, 150, 100, 150, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOTB_4', 'CR001', '', 26, 150, 119, 150, 30, 10, 'Arial', '1', 'Black', 'White', '', 3, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOrLb_6', 'CR001', 'OBSERVACIONES (AL SALIR AGREGA)', 19, 300, 100, 450, 0, 10, 'Arial', '2', 'Black', 'Transp', '', 0, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOTB_6', 'CR001', '', 26, 300, 119, 450, 500, 10, 'Arial', '1', 'Black', 'White', '', 4, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOrLbx_2', 'CR001', '', 300, 0, 160, 750, 0, 9, 'Arial', '1', 'Black', 'White', '', 5, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOCLV2_01', 'CR001', '#', 0, 0, 0, 30, 0, 0, '', '2', '', '', '', 0, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOCLV2_02', 'CR001', 'DIRECCIÓN', 0, 0, 0, 190, 0, 0, '', '1', '', '', '', 0, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOCLV2_03', 'CR001', 'COD.', 0, 0, 0, 60, 0, 0, '', '2', '', '', '', 0, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOCLV2_04', 'CR001', 'CIUDAD', 0, 0, 0, 120, 0, 0, '', '1', '', '', '', 0, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOCLV2_05', 'CR001', 'TEL. 1', 0, 0, 0, 90, 0, 0, '', '1', '', '', '', 0, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOCLV2_06', 'CR001', 'TEL. 2', 0, 0, 0, 90, 0, 0, '', '1', '', '', '', 0, 'N', 'DETALLES_CL'),
('CR001SIT_ENVIOCLV2_07', 'CR001', 'OBSERVACIONES', 0, 0, 0, 165, 0, 0, '', '1', '', '', '', 0, 'N', 'DETALLES_CL')
GO

