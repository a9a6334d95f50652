-- Buying and stock: the procedures of PEDIDO's purchase modes (O_COMPRA,
-- COMPRA, ND, AJUSTE, TRASLADO, CRUCE_PV, ASIGNNOV) and of CODIGOS, their screen layouts and
-- print layouts.

-- spProcedimiento53: a new supplier purchase (PEDIDO COMPRA; CODIGOS' opening purchase of a
-- product). Header in cr_table16 (TIPO 'C', the company's next DOC_COMP), one cr_table16det row
-- per packed line of @campfinal: "1~code¬qty¬price¬value3¬2~code¬...¬3~¤¤count". Returns the new
-- DOC_COMP (CODIGOS reads it as the return value) and selects nothing.
CREATE PROCEDURE spProcedimiento53
    @emp VARCHAR(10), @factura VARCHAR(50), @cero VARCHAR(10), @prov VARCHAR(30), @bank VARCHAR(30),
    @forma VARCHAR(20), @observ VARCHAR(500), @valtotal FLOAT, @cufe VARCHAR(200), @iva FLOAT,
    @usu VARCHAR(100), @campfinal VARCHAR(MAX), @rte_fte FLOAT, @rte_iva FLOAT, @fecha VARCHAR(20),
    @bodega VARCHAR(30), @version VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @doc_comp INT, @id INT, @pos INT, @fin INT, @linea VARCHAR(500)
    DECLARE @p1 INT, @p2 INT, @p3 INT, @p4 INT
    SELECT @doc_comp = ISNULL(MAX(DOC_COMP), 0) + 1 FROM cr_table16 WHERE COMPANY = @emp AND TIPO = 'C'
    INSERT INTO cr_table16 (DOC_COMP, COMPANY, FACTURA, VALOR1, PROVEEDOR, VALOR2, BANK, FORMA_PAGO, OBSERV,
        VAL_1, VAL_2, VAL_3, VAL_TOTAL, FECHA_M, CUFE, TIPO, USUARIO, ESTADO, PLATAFORMA_VERSION)
    VALUES (@doc_comp, @emp, @factura, @valtotal, @prov, @valtotal * @iva / 100, @bank, @forma, @observ,
        @iva, @rte_fte, @rte_iva,
        @valtotal * (1 + @iva / 100) - @valtotal * @rte_fte / 100 - @valtotal * (@iva / 100) * (@rte_iva / 100),
        @fecha, @cufe, 'C', @usu, @bodega, @version)
    SET @id = SCOPE_IDENTITY()
    SET @pos = CHARINDEX('~', @campfinal) + 1
    SET @fin = CHARINDEX('~', @campfinal, @pos)
    WHILE @fin > 0
    BEGIN
        SET @linea = SUBSTRING(@campfinal, @pos, @fin - @pos)
        SET @p1 = CHARINDEX('¬', @linea)
        SET @p2 = CHARINDEX('¬', @linea, @p1 + 1)
        SET @p3 = CHARINDEX('¬', @linea, @p2 + 1)
        SET @p4 = CHARINDEX('¬', @linea, @p3 + 1)
        INSERT INTO cr_table16det (DOCUMENT, COMPANY, PTO, CANT, PRECIO, VALOR3, DOC_COMP)
        VALUES (@id, @emp, LEFT(@linea, @p1 - 1),
            CAST(SUBSTRING(@linea, @p1 + 1, @p2 - @p1 - 1) AS FLOAT),
            CAST(SUBSTRING(@linea, @p2 + 1, @p3 - @p2 - 1) AS FLOAT),
            CAST(SUBSTRING(@linea, @p3 + 1, @p4 - @p3 - 1) AS FLOAT), @doc_comp)
        SET @pos = @fin + 1
        SET @fin = CHARINDEX('~', @campfinal, @pos)
    END
    RETURN @doc_comp
END
GO
-- spProcedimiento123_TEMP: the header of an edited purchase (PEDIDO COMPRA on a loaded number;
-- the caller then rewrites its lines). Answers 'S', or the reason it was not saved.
CREATE PROCEDURE spProcedimiento123_TEMP
    @doc VARCHAR(20), @emp VARCHAR(10), @pagtotal FLOAT, @iva FLOAT, @factura VARCHAR(50),
    @usu VARCHAR(100), @forma VARCHAR(20), @observ VARCHAR(500), @bank VARCHAR(30), @rte_fte FLOAT,
    @rte_iva FLOAT, @prov VARCHAR(30), @fecha VARCHAR(20), @tipo VARCHAR(1), @origen VARCHAR(20),
    @cufe VARCHAR(200), @bodega VARCHAR(30), @version VARCHAR(20)
AS
BEGIN
    SET NOCOUNT ON
    IF NOT EXISTS (SELECT 1 FROM cr_table16 WHERE COMPANY = @emp AND DOC_COMP = @doc AND TIPO = @tipo)
    BEGIN
        SELECT 'no existe la ' + @origen + ' ' + @doc
        RETURN
    END
    IF EXISTS (SELECT 1 FROM cr_table16 WHERE COMPANY = @emp AND DOC_COMP = @doc AND TIPO = @tipo AND ANNUL = 'S')
    BEGIN
        SELECT 'la ' + @origen + ' ' + @doc + ' está anulada'
        RETURN
    END
    UPDATE cr_table16 SET FACTURA = @factura, PROVEEDOR = @prov, BANK = @bank, FORMA_PAGO = @forma,
        OBSERV = @observ, VAL_1 = @iva, VAL_2 = @rte_fte, VAL_3 = @rte_iva, VAL_TOTAL = @pagtotal,
        FECHA_M = @fecha, CUFE = @cufe, ESTADO = @bodega, [USER MODIFIC] = @usu, [NOW MODIFI] = GETDATE(),
        P_VERS_MODIF = @version
    WHERE COMPANY = @emp AND DOC_COMP = @doc AND TIPO = @tipo
    SELECT 'S'
END
GO
-- The labels of company CR024 (BARCODE) print the name before the first "_" of the product's
-- description under its QR code; a product named that way.
INSERT INTO cr_table5 (DOCUMENT, DESCR, COMPANY, OBSERV, VALOR1, VALOR2, GRUPO1, GRUPO2, GRUPO3, VALOR3, UND_MED, ACTIVO, REFERENCIA, IVA, [USER], TIP_IMPUESTO, BRANDNAME, MODELNAME, VALOR4, DESCUENTO) VALUES ('CR024104', 'CAMISA_AZUL TALLA M', 'CR024', '', 35000, 32000, 'ROPA', '', '', 15000, 'UND', '1', '7700000000104', 19, 'etiquetas@calvato.co', '01', '', '', 0, 0)
GO
-- Screen layouts of the purchase modes (company CR001; 99_copias.sql copies them): a caption
-- (rLb_n) over each field, the lines entered below them, the list and its columns (CLVn_), the
-- totals on the right.

-- COMPRA
INSERT INTO cr_parametro (CONTROL, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, ALIGNMENT, BackColor, INDEX_C, FORMULARIO) VALUES
('CR001COMPRArLb_3', 'Fecha', 22, 460, 5, 150, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRALb_3', '', 26, 460, 28, 150, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRArLb_11', 'Número', 22, 620, 5, 150, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRALb_11', '', 26, 620, 28, 150, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRArLb_14', 'Proveedor', 22, 10, 60, 400, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRATB_14', '', 26, 10, 84, 400, 100, '1', 'White', 1, 'COMPRA'),
('CR001COMPRArLb_12', 'Código del proveedor', 22, 420, 60, 150, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRALb_12', '', 26, 420, 84, 150, 100, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRArLb_1', 'Factura del proveedor', 22, 580, 60, 140, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRATB_1', '', 26, 580, 84, 140, 20, '1', 'White', 2, 'COMPRA'),
('CR001COMPRArLb_4', 'Fecha de pago', 22, 730, 60, 130, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRATB_4', '', 26, 730, 84, 130, 10, '1', 'White', 3, 'COMPRA'),
('CR001COMPRArLb_31', 'Plazo (días)', 22, 870, 60, 90, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRACB_31', '', 26, 870, 84, 90, 4, '1', 'White', 4, 'COMPRA'),
('CR001COMPRArLb_30', 'Caja o banco', 22, 970, 60, 170, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRACB_30', '', 26, 970, 84, 170, 14, '1', 'White', 5, 'COMPRA'),
('CR001COMPRArLb_10', 'Observaciones', 22, 10, 120, 560, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRATB_10', '', 26, 10, 144, 560, 500, '1', 'White', 6, 'COMPRA'),
('CR001COMPRArLb_7', '% IVA', 22, 580, 120, 90, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRATB_7', '', 26, 580, 144, 90, 6, '3', 'White', 7, 'COMPRA'),
('CR001COMPRArLb_36', '% Retefuente', 22, 680, 120, 110, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRATB_36', '', 26, 680, 144, 110, 6, '3', 'White', 8, 'COMPRA'),
('CR001COMPRArLb_16', 'Producto', 22, 10, 180, 560, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRATB_16', '', 26, 10, 204, 560, 100, '1', 'White', 9, 'COMPRA'),
('CR001COMPRArLb_8', 'Cantidad', 22, 580, 180, 120, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRATB_8', '', 26, 580, 204, 120, 12, '3', 'White', 10, 'COMPRA'),
('CR001COMPRArLb_9', 'Costo unitario', 22, 710, 180, 150, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRATB_9', '', 26, 710, 204, 150, 15, '3', 'White', 11, 'COMPRA'),
('CR001COMPRArLbx_2', '', 330, 10, 245, 1000, 0, '1', 'White', 30, 'COMPRA'),
('CR001COMPRACLV2_1', 'Item', 0, 0, 0, 50, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRACLV2_2', 'Código', 0, 0, 0, 120, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRACLV2_3', 'Descripción', 0, 0, 0, 420, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRACLV2_4', 'Cantidad', 0, 0, 0, 110, 0, '3', 'Transp', 0, 'COMPRA'),
('CR001COMPRACLV2_5', 'Costo unitario', 0, 0, 0, 140, 0, '3', 'Transp', 0, 'COMPRA'),
('CR001COMPRACLV2_6', 'Total', 0, 0, 0, 140, 0, '3', 'Transp', 0, 'COMPRA'),
('CR001COMPRArLb_13', 'Subtotal', 22, 1030, 245, 200, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRALb_13', '', 26, 1030, 269, 200, 100, '3', 'Transp', 0, 'COMPRA'),
('CR001COMPRArLb_18', 'IVA', 22, 1030, 305, 200, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRALb_18', '', 26, 1030, 329, 200, 100, '3', 'Transp', 0, 'COMPRA'),
('CR001COMPRArLb_33', 'Retefuente', 22, 1030, 365, 200, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRALb_33', '', 26, 1030, 389, 200, 100, '3', 'Transp', 0, 'COMPRA'),
('CR001COMPRArLb_15', 'Total a pagar', 22, 1030, 425, 200, 0, '1', 'Transp', 0, 'COMPRA'),
('CR001COMPRALb_15', '', 26, 1030, 449, 200, 100, '3', 'Transp', 0, 'COMPRA')
GO
-- O_COMPRA
INSERT INTO cr_parametro (CONTROL, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, ALIGNMENT, BackColor, INDEX_C, FORMULARIO) VALUES
('CR001O_COMPRArLb_3', 'Fecha', 22, 460, 5, 150, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRALb_3', '', 26, 460, 28, 150, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRArLb_11', 'Número', 22, 620, 5, 150, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRALb_11', '', 26, 620, 28, 150, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRArLb_14', 'Proveedor', 22, 10, 60, 400, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRATB_14', '', 26, 10, 84, 400, 100, '1', 'White', 1, 'O_COMPRA'),
('CR001O_COMPRArLb_12', 'Código del proveedor', 22, 420, 60, 150, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRALb_12', '', 26, 420, 84, 150, 100, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRArLb_4', 'Fecha de entrega', 22, 580, 60, 130, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRATB_4', '', 26, 580, 84, 130, 10, '1', 'White', 2, 'O_COMPRA'),
('CR001O_COMPRArLb_31', 'Plazo (días)', 22, 720, 60, 90, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRACB_31', '', 26, 720, 84, 90, 4, '1', 'White', 3, 'O_COMPRA'),
('CR001O_COMPRArLb_10', 'Observaciones', 22, 10, 120, 560, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRATB_10', '', 26, 10, 144, 560, 500, '1', 'White', 4, 'O_COMPRA'),
('CR001O_COMPRArLb_16', 'Producto', 22, 10, 180, 560, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRATB_16', '', 26, 10, 204, 560, 100, '1', 'White', 5, 'O_COMPRA'),
('CR001O_COMPRArLb_8', 'Cantidad', 22, 580, 180, 120, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRATB_8', '', 26, 580, 204, 120, 12, '3', 'White', 6, 'O_COMPRA'),
('CR001O_COMPRArLbx_2', '', 330, 10, 245, 1000, 0, '1', 'White', 30, 'O_COMPRA'),
('CR001O_COMPRACLV2_1', 'Item', 0, 0, 0, 50, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRACLV2_2', 'Código', 0, 0, 0, 100, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRACLV2_3', 'Descripción', 0, 0, 0, 330, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRACLV2_4', 'Cantidad', 0, 0, 0, 90, 0, '3', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRACLV2_5', 'Último costo', 0, 0, 0, 110, 0, '3', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRACLV2_6', 'Total', 0, 0, 0, 120, 0, '3', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRACLV2_7', 'Último proveedor', 0, 0, 0, 180, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRACLV2_8', 'Existencia', 0, 0, 0, 90, 0, '3', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRArLb_15', 'Total', 22, 1030, 245, 200, 0, '1', 'Transp', 0, 'O_COMPRA'),
('CR001O_COMPRALb_15', '', 26, 1030, 269, 200, 100, '3', 'Transp', 0, 'O_COMPRA')
GO
-- ND
INSERT INTO cr_parametro (CONTROL, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, ALIGNMENT, BackColor, INDEX_C, FORMULARIO) VALUES
('CR001NDrLb_3', 'Fecha', 22, 460, 5, 150, 0, '1', 'Transp', 0, 'ND'),
('CR001NDLb_3', '', 26, 460, 28, 150, 0, '1', 'Transp', 0, 'ND'),
('CR001NDrLb_11', 'Número', 22, 620, 5, 150, 0, '1', 'Transp', 0, 'ND'),
('CR001NDLb_11', '', 26, 620, 28, 150, 0, '1', 'Transp', 0, 'ND'),
('CR001NDrLb_1', 'Compra No.', 22, 10, 60, 140, 0, '1', 'Transp', 0, 'ND'),
('CR001NDTB_1', '', 26, 10, 84, 140, 10, '1', 'White', 1, 'ND'),
('CR001NDrLb_14', 'Proveedor', 22, 160, 60, 400, 0, '1', 'Transp', 0, 'ND'),
('CR001NDTB_14', '', 26, 160, 84, 400, 100, '1', 'White', 0, 'ND'),
('CR001NDrLb_12', 'Código del proveedor', 22, 570, 60, 150, 0, '1', 'Transp', 0, 'ND'),
('CR001NDLb_12', '', 26, 570, 84, 150, 100, '1', 'Transp', 0, 'ND'),
('CR001NDrLb_10', 'Observaciones', 22, 10, 120, 560, 0, '1', 'Transp', 0, 'ND'),
('CR001NDTB_10', '', 26, 10, 144, 560, 500, '1', 'White', 2, 'ND'),
('CR001NDrLb_7', '% IVA', 22, 580, 120, 90, 0, '1', 'Transp', 0, 'ND'),
('CR001NDTB_7', '', 26, 580, 144, 90, 6, '3', 'White', 3, 'ND'),
('CR001NDrLb_36', '% Retefuente', 22, 680, 120, 110, 0, '1', 'Transp', 0, 'ND'),
('CR001NDTB_36', '', 26, 680, 144, 110, 6, '3', 'White', 4, 'ND'),
('CR001NDrLb_16', 'Producto', 22, 10, 180, 560, 0, '1', 'Transp', 0, 'ND'),
('CR001NDTB_16', '', 26, 10, 204, 560, 100, '1', 'White', 5, 'ND'),
('CR001NDrLb_8', 'Cantidad', 22, 580, 180, 120, 0, '1', 'Transp', 0, 'ND'),
('CR001NDTB_8', '', 26, 580, 204, 120, 12, '3', 'White', 6, 'ND'),
('CR001NDrLb_9', 'Costo unitario', 22, 710, 180, 150, 0, '1', 'Transp', 0, 'ND'),
('CR001NDTB_9', '', 26, 710, 204, 150, 15, '3', 'White', 7, 'ND'),
('CR001NDrLbx_2', '', 330, 10, 245, 1000, 0, '1', 'White', 30, 'ND'),
('CR001NDCLV2_1', 'Item', 0, 0, 0, 50, 0, '1', 'Transp', 0, 'ND'),
('CR001NDCLV2_2', 'Compra', 0, 0, 0, 90, 0, '1', 'Transp', 0, 'ND'),
('CR001NDCLV2_3', 'Código', 0, 0, 0, 100, 0, '1', 'Transp', 0, 'ND'),
('CR001NDCLV2_4', 'Descripción', 0, 0, 0, 380, 0, '1', 'Transp', 0, 'ND'),
('CR001NDCLV2_5', 'Cantidad', 0, 0, 0, 110, 0, '3', 'Transp', 0, 'ND'),
('CR001NDCLV2_6', 'Costo unitario', 0, 0, 0, 140, 0, '3', 'Transp', 0, 'ND'),
('CR001NDrLb_13', 'Subtotal', 22, 1030, 245, 200, 0, '1', 'Transp', 0, 'ND'),
('CR001NDLb_13', '', 26, 1030, 269, 200, 100, '3', 'Transp', 0, 'ND'),
('CR001NDrLb_18', 'IVA', 22, 1030, 305, 200, 0, '1', 'Transp', 0, 'ND'),
('CR001NDLb_18', '', 26, 1030, 329, 200, 100, '3', 'Transp', 0, 'ND'),
('CR001NDrLb_33', 'Retefuente', 22, 1030, 365, 200, 0, '1', 'Transp', 0, 'ND'),
('CR001NDLb_33', '', 26, 1030, 389, 200, 100, '3', 'Transp', 0, 'ND'),
('CR001NDrLb_15', 'Total', 22, 1030, 425, 200, 0, '1', 'Transp', 0, 'ND'),
('CR001NDLb_15', '', 26, 1030, 449, 200, 100, '3', 'Transp', 0, 'ND')
GO
-- AJUSTE
INSERT INTO cr_parametro (CONTROL, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, ALIGNMENT, BackColor, INDEX_C, FORMULARIO) VALUES
('CR001AJUSTErLb_3', 'Fecha', 22, 460, 5, 150, 0, '1', 'Transp', 0, 'AJUSTE'),
('CR001AJUSTELb_3', '', 26, 460, 28, 150, 0, '1', 'Transp', 0, 'AJUSTE'),
('CR001AJUSTErLb_11', 'Número', 22, 620, 5, 150, 0, '1', 'Transp', 0, 'AJUSTE'),
('CR001AJUSTELb_11', '', 26, 620, 28, 150, 0, '1', 'Transp', 0, 'AJUSTE'),
('CR001AJUSTErLb_10', 'Observaciones', 22, 10, 60, 560, 0, '1', 'Transp', 0, 'AJUSTE'),
('CR001AJUSTETB_10', '', 26, 10, 84, 560, 500, '1', 'White', 1, 'AJUSTE'),
('CR001AJUSTErLb_16', 'Producto', 22, 10, 180, 560, 0, '1', 'Transp', 0, 'AJUSTE'),
('CR001AJUSTETB_16', '', 26, 10, 204, 560, 100, '1', 'White', 2, 'AJUSTE'),
('CR001AJUSTErLb_9', 'Cantidad (+ entra / - sale)', 22, 580, 180, 180, 0, '1', 'Transp', 0, 'AJUSTE'),
('CR001AJUSTETB_9', '', 26, 580, 204, 180, 12, '3', 'White', 3, 'AJUSTE'),
('CR001AJUSTErLbx_2', '', 330, 10, 245, 1000, 0, '1', 'White', 30, 'AJUSTE'),
('CR001AJUSTECLV2_1', 'Item', 0, 0, 0, 50, 0, '1', 'Transp', 0, 'AJUSTE'),
('CR001AJUSTECLV2_2', 'Código', 0, 0, 0, 120, 0, '1', 'Transp', 0, 'AJUSTE'),
('CR001AJUSTECLV2_3', 'Descripción', 0, 0, 0, 420, 0, '1', 'Transp', 0, 'AJUSTE'),
('CR001AJUSTECLV2_4', 'Compra', 0, 0, 0, 100, 0, '3', 'Transp', 0, 'AJUSTE'),
('CR001AJUSTECLV2_5', 'Cantidad', 0, 0, 0, 120, 0, '3', 'Transp', 0, 'AJUSTE')
GO
-- TRASLADO
INSERT INTO cr_parametro (CONTROL, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, ALIGNMENT, BackColor, INDEX_C, FORMULARIO) VALUES
('CR001TRASLADOrLb_3', 'Fecha', 22, 460, 5, 150, 0, '1', 'Transp', 0, 'TRASLADO'),
('CR001TRASLADOLb_3', '', 26, 460, 28, 150, 0, '1', 'Transp', 0, 'TRASLADO'),
('CR001TRASLADOrLb_11', 'Número', 22, 620, 5, 150, 0, '1', 'Transp', 0, 'TRASLADO'),
('CR001TRASLADOLb_11', '', 26, 620, 28, 150, 0, '1', 'Transp', 0, 'TRASLADO'),
('CR001TRASLADOrLb_4', 'Fecha', 22, 10, 60, 130, 0, '1', 'Transp', 0, 'TRASLADO'),
('CR001TRASLADOTB_4', '', 26, 10, 84, 130, 10, '1', 'White', 1, 'TRASLADO'),
('CR001TRASLADOrLb_10', 'Observaciones', 22, 10, 120, 560, 0, '1', 'Transp', 0, 'TRASLADO'),
('CR001TRASLADOTB_10', '', 26, 10, 144, 560, 500, '1', 'White', 4, 'TRASLADO'),
('CR001TRASLADOrLb_16', 'Producto', 22, 10, 180, 560, 0, '1', 'Transp', 0, 'TRASLADO'),
('CR001TRASLADOTB_16', '', 26, 10, 204, 560, 100, '1', 'White', 5, 'TRASLADO'),
('CR001TRASLADOrLb_9', 'Cantidad', 22, 580, 180, 150, 0, '1', 'Transp', 0, 'TRASLADO'),
('CR001TRASLADOTB_9', '', 26, 580, 204, 150, 12, '3', 'White', 6, 'TRASLADO'),
('CR001TRASLADOrLbx_2', '', 330, 10, 245, 1000, 0, '1', 'White', 30, 'TRASLADO'),
('CR001TRASLADOCLV2_1', 'Item', 0, 0, 0, 50, 0, '1', 'Transp', 0, 'TRASLADO'),
('CR001TRASLADOCLV2_2', 'Código', 0, 0, 0, 120, 0, '1', 'Transp', 0, 'TRASLADO'),
('CR001TRASLADOCLV2_3', 'Descripción', 0, 0, 0, 420, 0, '1', 'Transp', 0, 'TRASLADO'),
('CR001TRASLADOCLV2_4', 'Cantidad', 0, 0, 0, 120, 0, '3', 'Transp', 0, 'TRASLADO')
GO
-- CRUCE_PV
INSERT INTO cr_parametro (CONTROL, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, ALIGNMENT, BackColor, INDEX_C, FORMULARIO) VALUES
('CR001CRUCE_PVrLb_3', 'Fecha', 22, 460, 5, 150, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVLb_3', '', 26, 460, 28, 150, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVrLb_14', 'Proveedor', 22, 10, 60, 400, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVTB_14', '', 26, 10, 84, 400, 100, '1', 'White', 1, 'CRUCE_PV'),
('CR001CRUCE_PVrLb_15', 'Código del proveedor', 22, 420, 60, 150, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVLb_15', '', 26, 420, 84, 150, 100, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVrLbx_1', '', 200, 10, 125, 1000, 0, '1', 'White', 30, 'CRUCE_PV'),
('CR001CRUCE_PVCLV1_1', 'Item', 0, 0, 0, 0, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVCLV1_2', 'No. anticipo', 0, 0, 0, 120, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVCLV1_3', 'Valor anticipo', 0, 0, 0, 150, 0, '3', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVCLV1_4', 'Valor cruzado', 0, 0, 0, 150, 0, '3', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVCLV1_5', 'Pendiente', 0, 0, 0, 150, 0, '3', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVCLV1_6', 'Fecha', 0, 0, 0, 150, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVCLV1_7', 'Consecutivo', 0, 0, 0, 0, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVrLb_5', 'Valor a cruzar', 22, 10, 335, 150, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVTB_5', '', 26, 10, 359, 150, 15, '3', 'White', 2, 'CRUCE_PV'),
('CR001CRUCE_PVrLbx_2', '', 200, 10, 400, 1000, 0, '1', 'White', 30, 'CRUCE_PV'),
('CR001CRUCE_PVCLV2_1', 'Item', 0, 0, 0, 50, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVCLV2_2', 'Compra', 0, 0, 0, 100, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVCLV2_3', 'Factura', 0, 0, 0, 150, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVCLV2_4', 'Valor', 0, 0, 0, 150, 0, '3', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVCLV2_5', 'Anticipo', 0, 0, 0, 100, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVCLV2_6', 'Tipo', 0, 0, 0, 60, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVrLb_13', 'Total cruzado', 22, 1030, 400, 200, 0, '1', 'Transp', 0, 'CRUCE_PV'),
('CR001CRUCE_PVLb_13', '', 26, 1030, 424, 200, 100, '3', 'Transp', 0, 'CRUCE_PV')
GO
-- ASIGNNOV
INSERT INTO cr_parametro (CONTROL, NOMBRE, [HEIGHT], [LEFT], [TOP], [WIDTH], CARACT, ALIGNMENT, BackColor, INDEX_C, FORMULARIO) VALUES
('CR001ASIGNNOVrLb_3', 'Fecha', 22, 460, 5, 150, 0, '1', 'Transp', 0, 'ASIGNNOV'),
('CR001ASIGNNOVLb_3', '', 26, 460, 28, 150, 0, '1', 'Transp', 0, 'ASIGNNOV'),
('CR001ASIGNNOVrLb_11', 'Número', 22, 620, 5, 150, 0, '1', 'Transp', 0, 'ASIGNNOV'),
('CR001ASIGNNOVLb_11', '', 26, 620, 28, 150, 0, '1', 'Transp', 0, 'ASIGNNOV'),
('CR001ASIGNNOVrLb_14', 'Producto compuesto', 22, 10, 60, 400, 0, '1', 'Transp', 0, 'ASIGNNOV'),
('CR001ASIGNNOVTB_14', '', 26, 10, 84, 400, 100, '1', 'White', 1, 'ASIGNNOV'),
('CR001ASIGNNOVrLb_12', 'Código', 22, 420, 60, 150, 0, '1', 'Transp', 0, 'ASIGNNOV'),
('CR001ASIGNNOVLb_12', '', 26, 420, 84, 150, 100, '1', 'Transp', 0, 'ASIGNNOV'),
('CR001ASIGNNOVrLb_16', 'Componente', 22, 10, 180, 560, 0, '1', 'Transp', 0, 'ASIGNNOV'),
('CR001ASIGNNOVTB_16', '', 26, 10, 204, 560, 100, '1', 'White', 2, 'ASIGNNOV'),
('CR001ASIGNNOVrLb_9', 'Cantidad', 22, 580, 180, 150, 0, '1', 'Transp', 0, 'ASIGNNOV'),
('CR001ASIGNNOVTB_9', '', 26, 580, 204, 150, 12, '3', 'White', 3, 'ASIGNNOV'),
('CR001ASIGNNOVrLbx_2', '', 330, 10, 245, 1000, 0, '1', 'White', 30, 'ASIGNNOV'),
('CR001ASIGNNOVCLV2_1', 'Item', 0, 0, 0, 50, 0, '1', 'Transp', 0, 'ASIGNNOV'),
('CR001ASIGNNOVCLV2_2', 'Código', 0, 0, 0, 120, 0, '1', 'Transp', 0, 'ASIGNNOV'),
('CR001ASIGNNOVCLV2_3', 'Descripción', 0, 0, 0, 420, 0, '1', 'Transp', 0, 'ASIGNNOV'),
('CR001ASIGNNOVCLV2_4', 'Cantidad', 0, 0, 0, 120, 0, '3', 'Transp', 0, 'ASIGNNOV')
GO
UPDATE cr_parametro SET COMPANY = 'CR001', TAMLETRA = 10, TIPFONT = 'Microsoft Sans Serif', TEXTCOLOR = 'Black', TIPDATO = 'T', TEXTOHELP = 'N'
WHERE COMPANY IS NULL AND FORMULARIO IN ('COMPRA', 'O_COMPRA', 'ND', 'AJUSTE', 'TRASLADO', 'CRUCE_PV', 'ASIGNNOV')
GO
-- Print layouts (PEDIDO.imp, PrintDocument1): the header (<form>IMP), lines (<form>IMPDET) and
-- totals (<form>IMPFIN) queries in cr_parametrorep/cr_parametrorepdet; each field is value,
-- position ("left top width height font size box"), format, alignment, within an A4 page.

INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, TITTLE, SUBDETALLE, ORDEN) VALUES ('CR001COMPRAIMP', 'CR001', 'IMP', 'from cr_table16 A7 LEFT JOIN cr_table12 A12 ON A12.DOCUMENT = A7.COMPANY + A7.PROVEEDOR', 'where A7.TIPO = ''C'' AND A7.COMPANY = ''CR001''', '', 'COMPRAIMP', '1', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001COMPRAIMP', 'CR001', 1, '''COMPRA A PROVEEDOR'', ''050 0020 500 020 NEG 14 SSNN'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMP', 'CR001', 2, '''Compra No. '' + CAST(A7.DOC_COMP AS VARCHAR(20)), ''050 0060 250 020 NEG 11 SSNN'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMP', 'CR001', 3, '''Fecha: '' + CONVERT(VARCHAR(10), A7.[NOW], 120), ''330 0060 220 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMP', 'CR001', 4, '''Proveedor: '' + ISNULL(A12.NAME, '''') + '' ('' + ISNULL(A7.PROVEEDOR, '''') + '')'', ''050 0085 500 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMP', 'CR001', 5, '''Bodega: '' + ISNULL(A7.ESTADO, ''''), ''050 0110 250 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMP', 'CR001', 6, '''Factura: '' + ISNULL(A7.FACTURA, ''''), ''330 0110 220 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMP', 'CR001', 7, '''Observaciones: '' + ISNULL(A7.OBSERV, ''''), ''050 0135 500 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMP', 'CR001', 8, '''Código'', ''050 0165 060 020 NEG 09 SSNN'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMP', 'CR001', 9, '''Descripción'', ''110 0165 200 020 NEG 09 SSNN'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMP', 'CR001', 10, '''Cantidad'', ''310 0165 070 020 NEG 09 SSNN'', '''', ''xlRight''', '', ''),
('CR001COMPRAIMP', 'CR001', 11, '''Costo'', ''380 0165 080 020 NEG 09 SSNN'', '''', ''xlRight''', '', ''),
('CR001COMPRAIMP', 'CR001', 12, '''Total'', ''460 0165 090 020 NEG 09 SSNN'', '''', ''xlRight''', '', '')
GO
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, TITTLE, SUBDETALLE, ORDEN) VALUES ('CR001COMPRAIMPDET', 'CR001', 'IMP', 'from cr_table16 A7, cr_table16det B16, cr_table5 A5', 'where A7.DOCUMENT = B16.DOCUMENT AND A7.TIPO = ''C'' AND A7.COMPANY = ''CR001'' AND A5.DOCUMENT = A7.COMPANY + B16.PTO', ' ORDER BY B16.PTO', 'COMPRAIMPDET', '1', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001COMPRAIMPDET', 'CR001', 1, 'B16.PTO, ''050 190 060 020 NOR 09 SS'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMPDET', 'CR001', 2, 'A5.DESCR, ''110 190 200 020 NOR 09 SS'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMPDET', 'CR001', 3, 'B16.CANT, ''310 190 070 020 NOR 09 SS'', ''#,##0.00'', ''xlRight''', '', ''),
('CR001COMPRAIMPDET', 'CR001', 4, 'B16.PRECIO, ''380 190 080 020 NOR 09 SS'', ''#,##0.00'', ''xlRight''', '', ''),
('CR001COMPRAIMPDET', 'CR001', 5, 'B16.CANT * B16.PRECIO, ''460 190 090 020 NOR 09 SS'', ''#,##0.00'', ''xlRight''', '', '')
GO
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, TITTLE, SUBDETALLE, ORDEN) VALUES ('CR001COMPRAIMPFIN', 'CR001', 'IMP', 'from cr_table16 A7', 'where A7.TIPO = ''C'' AND A7.COMPANY = ''CR001''', '', 'COMPRAIMPFIN', '1', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001COMPRAIMPFIN', 'CR001', 1, '''Subtotal'', ''330 0030 120 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMPFIN', 'CR001', 2, 'A7.VALOR1, ''430 0030 120 020 NOR 10 SSNN'', ''#,##0.00'', ''xlRight''', '', ''),
('CR001COMPRAIMPFIN', 'CR001', 3, '''IVA'', ''330 0055 120 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMPFIN', 'CR001', 4, 'A7.VALOR2, ''430 0055 120 020 NOR 10 SSNN'', ''#,##0.00'', ''xlRight''', '', ''),
('CR001COMPRAIMPFIN', 'CR001', 5, '''Total a pagar'', ''330 0080 120 020 NEG 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001COMPRAIMPFIN', 'CR001', 6, 'A7.VAL_TOTAL, ''430 0080 120 020 NEG 10 SSNN'', ''#,##0.00'', ''xlRight''', '', '')
GO
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, TITTLE, SUBDETALLE, ORDEN) VALUES ('CR001O_COMPRAIMP', 'CR001', 'IMP', 'from cr_table29 A7 LEFT JOIN cr_table12 A12 ON A12.DOCUMENT = A7.COMPANY + A7.PROVEEDOR', 'where A7.COMPANY = ''CR001''', '', 'O_COMPRAIMP', '1', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001O_COMPRAIMP', 'CR001', 1, '''ORDEN DE COMPRA'', ''050 0020 500 020 NEG 14 SSNN'', '''', ''xlLeft''', '', ''),
('CR001O_COMPRAIMP', 'CR001', 2, '''Orden No. '' + CAST(A7.DOC_COMP AS VARCHAR(20)), ''050 0060 250 020 NEG 11 SSNN'', '''', ''xlLeft''', '', ''),
('CR001O_COMPRAIMP', 'CR001', 3, '''Fecha: '' + CONVERT(VARCHAR(10), A7.[NOW], 120), ''330 0060 220 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001O_COMPRAIMP', 'CR001', 4, '''Proveedor: '' + ISNULL(A12.NAME, '''') + '' ('' + ISNULL(A7.PROVEEDOR, '''') + '')'', ''050 0085 500 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001O_COMPRAIMP', 'CR001', 5, '''Plazo (días): '' + ISNULL(A7.FORMA_PAGO, ''''), ''050 0110 250 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001O_COMPRAIMP', 'CR001', 6, '''Observaciones: '' + ISNULL(A7.OBSERV, ''''), ''050 0135 500 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001O_COMPRAIMP', 'CR001', 7, '''Código'', ''050 0165 060 020 NEG 09 SSNN'', '''', ''xlLeft''', '', ''),
('CR001O_COMPRAIMP', 'CR001', 8, '''Descripción'', ''110 0165 200 020 NEG 09 SSNN'', '''', ''xlLeft''', '', ''),
('CR001O_COMPRAIMP', 'CR001', 9, '''Cantidad'', ''310 0165 070 020 NEG 09 SSNN'', '''', ''xlRight''', '', ''),
('CR001O_COMPRAIMP', 'CR001', 10, '''Costo'', ''380 0165 080 020 NEG 09 SSNN'', '''', ''xlRight''', '', ''),
('CR001O_COMPRAIMP', 'CR001', 11, '''Total'', ''460 0165 090 020 NEG 09 SSNN'', '''', ''xlRight''', '', '')
GO
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, TITTLE, SUBDETALLE, ORDEN) VALUES ('CR001O_COMPRAIMPDET', 'CR001', 'IMP', 'from cr_table29 A7, cr_table29det B29', 'where A7.DOCUMENT = B29.DOCUMENT AND A7.COMPANY = ''CR001''', ' ORDER BY B29.PTO', 'O_COMPRAIMPDET', '1', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001O_COMPRAIMPDET', 'CR001', 1, 'B29.PTO, ''050 190 060 020 NOR 09 SS'', '''', ''xlLeft''', '', ''),
('CR001O_COMPRAIMPDET', 'CR001', 2, 'B29.DESCR, ''110 190 200 020 NOR 09 SS'', '''', ''xlLeft''', '', ''),
('CR001O_COMPRAIMPDET', 'CR001', 3, 'B29.CANT, ''310 190 070 020 NOR 09 SS'', ''#,##0.00'', ''xlRight''', '', ''),
('CR001O_COMPRAIMPDET', 'CR001', 4, 'B29.PRECIO, ''380 190 080 020 NOR 09 SS'', ''#,##0.00'', ''xlRight''', '', ''),
('CR001O_COMPRAIMPDET', 'CR001', 5, 'B29.CANT * B29.PRECIO, ''460 190 090 020 NOR 09 SS'', ''#,##0.00'', ''xlRight''', '', '')
GO
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, TITTLE, SUBDETALLE, ORDEN) VALUES ('CR001O_COMPRAIMPFIN', 'CR001', 'IMP', 'from cr_table29 A7', 'where A7.COMPANY = ''CR001''', '', 'O_COMPRAIMPFIN', '1', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001O_COMPRAIMPFIN', 'CR001', 1, '''Total'', ''330 0030 120 020 NEG 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001O_COMPRAIMPFIN', 'CR001', 2, 'A7.VAL_TOTAL, ''430 0030 120 020 NEG 10 SSNN'', ''#,##0.00'', ''xlRight''', '', '')
GO
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, TITTLE, SUBDETALLE, ORDEN) VALUES ('CR001NDIMP', 'CR001', 'IMP', 'from cr_table17 A7 LEFT JOIN cr_table12 A12 ON A12.DOCUMENT = A7.COMPANY + A7.PROVEEDOR', 'where A7.COMPANY = ''CR001''', '', 'NDIMP', '1', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001NDIMP', 'CR001', 1, '''NOTA DÉBITO A PROVEEDOR'', ''050 0020 500 020 NEG 14 SSNN'', '''', ''xlLeft''', '', ''),
('CR001NDIMP', 'CR001', 2, '''Nota débito No. '' + CAST(A7.DOC_COMP AS VARCHAR(20)), ''050 0060 250 020 NEG 11 SSNN'', '''', ''xlLeft''', '', ''),
('CR001NDIMP', 'CR001', 3, '''Fecha: '' + CONVERT(VARCHAR(10), A7.[NOW], 120), ''330 0060 220 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001NDIMP', 'CR001', 4, '''Proveedor: '' + ISNULL(A12.NAME, '''') + '' ('' + ISNULL(A7.PROVEEDOR, '''') + '')'', ''050 0085 500 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001NDIMP', 'CR001', 5, '''Observaciones: '' + ISNULL(A7.OBSERV, ''''), ''050 0135 500 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001NDIMP', 'CR001', 6, '''Compra'', ''050 0165 060 020 NEG 09 SSNN'', '''', ''xlLeft''', '', ''),
('CR001NDIMP', 'CR001', 7, '''Descripción'', ''110 0165 200 020 NEG 09 SSNN'', '''', ''xlLeft''', '', ''),
('CR001NDIMP', 'CR001', 8, '''Cantidad'', ''310 0165 070 020 NEG 09 SSNN'', '''', ''xlRight''', '', ''),
('CR001NDIMP', 'CR001', 9, '''Costo'', ''380 0165 080 020 NEG 09 SSNN'', '''', ''xlRight''', '', ''),
('CR001NDIMP', 'CR001', 10, '''Total'', ''460 0165 090 020 NEG 09 SSNN'', '''', ''xlRight''', '', '')
GO
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, TITTLE, SUBDETALLE, ORDEN) VALUES ('CR001NDIMPDET', 'CR001', 'IMP', 'from cr_table17 A7, cr_table17det B17, cr_table5 A5', 'where A7.DOCUMENT = B17.DOCUMENT AND A7.COMPANY = ''CR001'' AND A5.DOCUMENT = B17.PTO', ' ORDER BY B17.PTO', 'NDIMPDET', '1', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001NDIMPDET', 'CR001', 1, 'B17.COMPRA, ''050 190 060 020 NOR 09 SS'', '''', ''xlLeft''', '', ''),
('CR001NDIMPDET', 'CR001', 2, 'A5.DESCR, ''110 190 200 020 NOR 09 SS'', '''', ''xlLeft''', '', ''),
('CR001NDIMPDET', 'CR001', 3, 'B17.CANT, ''310 190 070 020 NOR 09 SS'', ''#,##0.00'', ''xlRight''', '', ''),
('CR001NDIMPDET', 'CR001', 4, 'B17.PRECIO, ''380 190 080 020 NOR 09 SS'', ''#,##0.00'', ''xlRight''', '', ''),
('CR001NDIMPDET', 'CR001', 5, 'B17.CANT * B17.PRECIO, ''460 190 090 020 NOR 09 SS'', ''#,##0.00'', ''xlRight''', '', '')
GO
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, TITTLE, SUBDETALLE, ORDEN) VALUES ('CR001NDIMPFIN', 'CR001', 'IMP', 'from cr_table17 A7', 'where A7.COMPANY = ''CR001''', '', 'NDIMPFIN', '1', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001NDIMPFIN', 'CR001', 1, '''Total'', ''330 0030 120 020 NEG 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001NDIMPFIN', 'CR001', 2, 'A7.TOTAL_ND, ''430 0030 120 020 NEG 10 SSNN'', ''#,##0.00'', ''xlRight''', '', '')
GO
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, TITTLE, SUBDETALLE, ORDEN) VALUES ('CR001TRASLADOIMP', 'CR001', 'IMP', 'from cr_table20 A7', 'where A7.COMPANY = ''CR001''', '', 'TRASLADOIMP', '1', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001TRASLADOIMP', 'CR001', 1, '''TRASLADO ENTRE BODEGAS'', ''050 0020 500 020 NEG 14 SSNN'', '''', ''xlLeft''', '', ''),
('CR001TRASLADOIMP', 'CR001', 2, '''Traslado No. '' + CAST(A7.DOC_COMP AS VARCHAR(20)), ''050 0060 250 020 NEG 11 SSNN'', '''', ''xlLeft''', '', ''),
('CR001TRASLADOIMP', 'CR001', 3, '''Fecha: '' + CONVERT(VARCHAR(10), A7.FECHAING, 120), ''330 0060 220 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001TRASLADOIMP', 'CR001', 4, '''De la bodega '' + ISNULL(A7.BODSAL, '''') + '' a la bodega '' + ISNULL(A7.BODENT, ''''), ''050 0085 500 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001TRASLADOIMP', 'CR001', 5, '''Observaciones: '' + ISNULL(A7.OBSERV, ''''), ''050 0135 500 020 NOR 10 SSNN'', '''', ''xlLeft''', '', ''),
('CR001TRASLADOIMP', 'CR001', 6, '''Código'', ''050 0165 060 020 NEG 09 SSNN'', '''', ''xlLeft''', '', ''),
('CR001TRASLADOIMP', 'CR001', 7, '''Descripción'', ''110 0165 200 020 NEG 09 SSNN'', '''', ''xlLeft''', '', ''),
('CR001TRASLADOIMP', 'CR001', 8, '''Cantidad'', ''310 0165 070 020 NEG 09 SSNN'', '''', ''xlRight''', '', '')
GO
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, TITTLE, SUBDETALLE, ORDEN) VALUES ('CR001TRASLADOIMPDET', 'CR001', 'IMP', 'from cr_table20 A7, cr_table5 A5', 'where A5.DOCUMENT = A7.COMPANY + A7.PTO AND A7.COMPANY = ''CR001''', ' ORDER BY A7.PTO', 'TRASLADOIMPDET', '1', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001TRASLADOIMPDET', 'CR001', 1, 'A7.PTO, ''050 190 060 020 NOR 09 SS'', '''', ''xlLeft''', '', ''),
('CR001TRASLADOIMPDET', 'CR001', 2, 'A5.DESCR, ''110 190 200 020 NOR 09 SS'', '''', ''xlLeft''', '', ''),
('CR001TRASLADOIMPDET', 'CR001', 3, 'A7.CANT, ''310 190 070 020 NOR 09 SS'', ''#,##0.00'', ''xlRight''', '', '')
GO
-- CRUCE_PV's first list (call_ant_pen_pv): the supplier's advances with what is still to apply:
-- advance number, value, applied, pending, date, advance DOCUMENT. The caller adds the supplier.
INSERT INTO cr_parametrorep (NAME, COMPANY, CLASS, TABLESREPORT, CRITERIAREPORT, ORDERBYREPORT, TITTLE, SUBDETALLE, ORDEN) VALUES ('CR001rLbx_1CRUCE_PV', 'CR001', 'LISTA', 'from cr_table19 A19, cr_table19det B19, cr_table12 A12', 'where A19.DOCUMENT = B19.DOCUMENT AND B19.COMPANY = A19.COMPANY AND B19.COMPRA = 0 AND A19.COMPANY = ''CR001'' AND (A19.ANNUL IS NULL OR A19.ANNUL <> ''S'') AND A12.DOCUMENT = A19.COMPANY + A19.TIP_COMP', ' ORDER BY A19.DOC_COMP', 'rLbx_1CRUCE_PV', '1', 0)
INSERT INTO cr_parametrorepdet (NAME, COMPANY, ORDER_REPORT, FIELD_REPORT, FORMAT_REPORT, ALIGNMENT_REPORT) VALUES
('CR001rLbx_1CRUCE_PV', 'CR001', 1, 'A19.DOC_COMP', '', ''),
('CR001rLbx_1CRUCE_PV', 'CR001', 2, 'B19.VR_1', '', ''),
('CR001rLbx_1CRUCE_PV', 'CR001', 3, 'ISNULL((SELECT SUM(C19.VR_1) FROM cr_table19det_cr C19 WHERE C19.DOCUMENT = A19.DOCUMENT AND C19.COMPANY = A19.COMPANY AND (C19.ANNUL IS NULL OR C19.ANNUL <> ''S'')), 0)', '', ''),
('CR001rLbx_1CRUCE_PV', 'CR001', 4, 'B19.VR_1 - ISNULL((SELECT SUM(C19.VR_1) FROM cr_table19det_cr C19 WHERE C19.DOCUMENT = A19.DOCUMENT AND C19.COMPANY = A19.COMPANY AND (C19.ANNUL IS NULL OR C19.ANNUL <> ''S'')), 0)', '', ''),
('CR001rLbx_1CRUCE_PV', 'CR001', 5, 'CONVERT(VARCHAR(10), A19.FECHAPAGO, 120)', '', ''),
('CR001rLbx_1CRUCE_PV', 'CR001', 6, 'A19.DOCUMENT', '', '')
GO
