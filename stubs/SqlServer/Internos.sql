-- Sample catalog Internos for the SQL Server stand-in (SQLite SQL): subregimes, cases, and the
-- stored procedures as rows of procedimientos (nombre, parametros, cuerpo).
CREATE TABLE sta (id TEXT PRIMARY KEY, CSTAIMPEXP TEXT);
INSERT INTO sta VALUES ('IC04', 'I'), ('EC01', 'E');
CREATE TABLE carpetas (interno TEXT PRIMARY KEY, clienteNombre TEXT, identificador_externo TEXT, vendedorcomprador TEXT);
INSERT INTO carpetas VALUES
    ('1001', 'Textil Andina S.A.', 'OC-4471', 'Shanghai Weaving Co.'),
    ('1002', 'Metalurgica del Sur', 'EXP-220', 'Comercial Lima SRL'),
    ('1003', 'Textil Andina S.A.', NULL, NULL);
CREATE TABLE procedimientos (nombre TEXT PRIMARY KEY, parametros TEXT, cuerpo TEXT);
INSERT INTO procedimientos VALUES
    ('sp_getcaratula_basico', '@interno',
     'SELECT interno, clienteNombre, identificador_externo, vendedorcomprador FROM carpetas WHERE interno = @interno'),
    ('sp_contar_carpetas', '@cliente, @cantidad OUTPUT',
     'SELECT COUNT(*) AS cantidad FROM carpetas WHERE @cliente IS NULL OR clienteNombre = @cliente'),
    ('sp_cliente_carpeta', '@interno, @cliente OUTPUT',
     'SELECT clienteNombre AS cliente FROM carpetas WHERE interno = @interno');
