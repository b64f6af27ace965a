-- SAT catalog source (Lib\CE_CC.md_), read by pfrEMA_Actualiza steps 1.31, 1.33 and 1.36 to load
-- SAT_Bancos, SAT_Moneda and SAT_MetodoPago. A working set of rows from the SAT catalogs.

CREATE TABLE SAT_Bancos_01 (Clave TEXT(3) CONSTRAINT indiceprim PRIMARY KEY, NomCorto TEXT(50), Nombre TEXT(150));
CREATE TABLE SAT_Moneda_01 (Codigo TEXT(3) CONSTRAINT indiceprim PRIMARY KEY, Moneda TEXT(100));
CREATE TABLE SAT_MetodoPago_01 (Clave TEXT(3) CONSTRAINT indiceprim PRIMARY KEY, Concepto TEXT(50));

INSERT INTO SAT_Bancos_01 VALUES ('002', 'BANAMEX', 'Banco Nacional de México, S.A., Institución de Banca Múltiple, Grupo Financiero Banamex');
INSERT INTO SAT_Bancos_01 VALUES ('006', 'BANCOMEXT', 'Banco Nacional de Comercio Exterior, Sociedad Nacional de Crédito, Institución de Banca de Desarrollo');
INSERT INTO SAT_Bancos_01 VALUES ('009', 'BANOBRAS', 'Banco Nacional de Obras y Servicios Públicos, Sociedad Nacional de Crédito, Institución de Banca de Desarrollo');
INSERT INTO SAT_Bancos_01 VALUES ('012', 'BBVA BANCOMER', 'BBVA Bancomer, S.A., Institución de Banca Múltiple, Grupo Financiero BBVA Bancomer');
INSERT INTO SAT_Bancos_01 VALUES ('014', 'SANTANDER', 'Banco Santander (México), S.A., Institución de Banca Múltiple, Grupo Financiero Santander');
INSERT INTO SAT_Bancos_01 VALUES ('019', 'BANJERCITO', 'Banco Nacional del Ejército, Fuerza Aérea y Armada, Sociedad Nacional de Crédito, Institución de Banca de Desarrollo');
INSERT INTO SAT_Bancos_01 VALUES ('021', 'HSBC', 'HSBC México, S.A., Institución de Banca Múltiple, Grupo Financiero HSBC');
INSERT INTO SAT_Bancos_01 VALUES ('030', 'BAJIO', 'Banco del Bajío, S.A., Institución de Banca Múltiple');
INSERT INTO SAT_Bancos_01 VALUES ('036', 'INBURSA', 'Banco Inbursa, S.A., Institución de Banca Múltiple, Grupo Financiero Inbursa');
INSERT INTO SAT_Bancos_01 VALUES ('042', 'MIFEL', 'Banca Mifel, S.A., Institución de Banca Múltiple, Grupo Financiero Mifel');
INSERT INTO SAT_Bancos_01 VALUES ('044', 'SCOTIABANK', 'Scotiabank Inverlat, S.A.');
INSERT INTO SAT_Bancos_01 VALUES ('058', 'BANREGIO', 'Banco Regional de Monterrey, S.A., Institución de Banca Múltiple, Banregio Grupo Financiero');
INSERT INTO SAT_Bancos_01 VALUES ('059', 'INVEX', 'Banco Invex, S.A., Institución de Banca Múltiple, Invex Grupo Financiero');
INSERT INTO SAT_Bancos_01 VALUES ('062', 'AFIRME', 'Banca Afirme, S.A., Institución de Banca Múltiple');
INSERT INTO SAT_Bancos_01 VALUES ('072', 'BANORTE', 'Banco Mercantil del Norte, S.A., Institución de Banca Múltiple, Grupo Financiero Banorte');
INSERT INTO SAT_Bancos_01 VALUES ('127', 'AZTECA', 'Banco Azteca, S.A. Institución de Banca Múltiple.');
INSERT INTO SAT_Bancos_01 VALUES ('137', 'BANCOPPEL', 'BanCoppel, S.A., Institución de Banca Múltiple');
INSERT INTO SAT_Bancos_01 VALUES ('999', 'N/A', 'No aplica');

INSERT INTO SAT_Moneda_01 VALUES ('MXN', 'Peso Mexicano');
INSERT INTO SAT_Moneda_01 VALUES ('USD', 'Dolar americano');
INSERT INTO SAT_Moneda_01 VALUES ('EUR', 'Euro');
INSERT INTO SAT_Moneda_01 VALUES ('CAD', 'Dolar Canadiense');
INSERT INTO SAT_Moneda_01 VALUES ('GBP', 'Libra Esterlina');
INSERT INTO SAT_Moneda_01 VALUES ('JPY', 'Yen');
INSERT INTO SAT_Moneda_01 VALUES ('CHF', 'Franco Suizo');
INSERT INTO SAT_Moneda_01 VALUES ('XXX', 'Los códigos asignados para las transacciones en que intervenga ninguna moneda');

INSERT INTO SAT_MetodoPago_01 VALUES ('01', 'Efectivo');
INSERT INTO SAT_MetodoPago_01 VALUES ('02', 'Cheque nominativo');
INSERT INTO SAT_MetodoPago_01 VALUES ('03', 'Transferencia electrónica de fondos');
INSERT INTO SAT_MetodoPago_01 VALUES ('04', 'Tarjeta de crédito');
INSERT INTO SAT_MetodoPago_01 VALUES ('05', 'Monedero electrónico');
INSERT INTO SAT_MetodoPago_01 VALUES ('06', 'Dinero electrónico');
INSERT INTO SAT_MetodoPago_01 VALUES ('08', 'Vales de despensa');
INSERT INTO SAT_MetodoPago_01 VALUES ('12', 'Dación en pago');
INSERT INTO SAT_MetodoPago_01 VALUES ('13', 'Pago por subrogación');
INSERT INTO SAT_MetodoPago_01 VALUES ('14', 'Pago por consignación');
INSERT INTO SAT_MetodoPago_01 VALUES ('15', 'Condonación');
INSERT INTO SAT_MetodoPago_01 VALUES ('17', 'Compensación');
INSERT INTO SAT_MetodoPago_01 VALUES ('23', 'Novación');
INSERT INTO SAT_MetodoPago_01 VALUES ('24', 'Confusión');
INSERT INTO SAT_MetodoPago_01 VALUES ('25', 'Remisión de deuda');
INSERT INTO SAT_MetodoPago_01 VALUES ('26', 'Prescripción o caducidad');
INSERT INTO SAT_MetodoPago_01 VALUES ('27', 'A satisfacción del acreedor');
INSERT INTO SAT_MetodoPago_01 VALUES ('28', 'Tarjeta de débito');
INSERT INTO SAT_MetodoPago_01 VALUES ('29', 'Tarjeta de servicios');
INSERT INTO SAT_MetodoPago_01 VALUES ('99', 'Otros');
