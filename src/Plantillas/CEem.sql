-- Year file template (CEem.md_): the full layout at DatosGenerales.Actualiza 1.82, in the Jet
-- SQL the program itself writes. Base tables first, then the tables pfrEMA_Actualiza creates.

CREATE TABLE DatosGenerales (IdDatos LONG CONSTRAINT indiceprim PRIMARY KEY, Version DOUBLE, Actualiza DOUBLE, GUID_EMS TEXT(40), EnEvento TEXT(10), UltimaActualizacion DATE, FechaResplado DATE);

CREATE TABLE Empresa (IdEmpresa LONG CONSTRAINT indiceprim PRIMARY KEY, NombreEmp TEXT(200), RFC TEXT(15), EjercicioAct INTEGER, Actualizado DATE,
  TipoPeriodo INTEGER, Periodo INTEGER, Per_Inicio DATE, Per_Fin DATE, CantCuentas LONG, CantPolizas LONG,
  TimbradoContabilidad LOGICAL, ManejoOpenSSL LOGICAL, TimbradoClieCerSaltoLinea LOGICAL, CC_Config LOGICAL, CC_TipoCar TEXT(2), CC_ManejoBloq TEXT(2),
  CC_Formato TEXT(100), CC_CarBloq TEXT(100), CC_CarTot INTEGER, CC_Bloq INTEGER,
  Dom_Calle TEXT(100), Dom_NumExt TEXT(20), Dom_NumInt TEXT(20), Dom_Colonia TEXT(100), Dom_Municipio TEXT(100), Ciudad TEXT(100), Estado TEXT(100),
  CodPost TEXT(10), Telefono TEXT(50), Correo TEXT(100), RegimenFiscal TEXT(100),
  CIEC TEXT(50), Cierre_Ejercicio LOGICAL, IdCta_CP_IVA_AP LONG, IdCta_CP_IVA_AC LONG, IdCta_CP_IVA_TR LONG, IdCta_CP_IVA_TP LONG,
  IdCta_CP_Ventas LONG, IdCta_CP_Costos LONG, IdCta_Banco LONG, ValidarEducacion TEXT(128), ValidarMateria TEXT(16));

CREATE TABLE Catalogo_Cuentas (IdCta COUNTER CONSTRAINT indiceprim PRIMARY KEY, TipoCuenta TEXT(6), NumCta TEXT(100), NomCta TEXT(200), IdSubCtaDe LONG,
  SubCtaDe TEXT(100), Nivel LONG, Acredora LOGICAL, CC_ManejoReportes TEXT(2), CodAgrup TEXT(10), Detalle LOGICAL, MayorDe LOGICAL, Afectable LOGICAL,
  CtaEspecial TEXT(6), MovEj INTEGER, F_Alta DATE, F_Baja DATE, F_Elim DATE, F_Mod DATE, Exportar LOGICAL, Exportado LOGICAL, RFC TEXT(30),
  Naturaleza_Manejo INTEGER, IdCtaAsoc LONG, BancoClave TEXT(3), DatosAdd1 TEXT(50), IdTipoProv TEXT(2), IdTipoOp TEXT(4), IdFiscal TEXT(50),
  Pais_IVA TEXT(2), GastoCombustible LOGICAL, IVA_Porc DOUBLE, IVA_Retencion DOUBLE, IVA_NoDeducible DOUBLE, NivelTipoCuenta INTEGER,
  NivelSistema INTEGER, ISR_Integra INTEGER, IdTemp1 LONG, IdTemp2 LONG, IdTemp3 LONG, FactorAplicacion DOUBLE, CoPropiedad LOGICAL,
  EsCombustible LOGICAL, VerCodAgrup INTEGER);

CREATE TABLE Catalogo_SAT (IdCtaSAT COUNTER CONSTRAINT indiceprim PRIMARY KEY, Version DOUBLE, Nivel INTEGER, CodAgrup TEXT(10), TipoCuenta TEXT(200),
  NombreCuenta TEXT(200), CodAgrupAnt TEXT(10));

CREATE TABLE Catalogo_CtaEspeciales (IdCtaEspecial TEXT(6) CONSTRAINT indiceprim PRIMARY KEY, NomCtaEspecial TEXT(100));

CREATE TABLE TipoCuentas (IdTipoCta LONG CONSTRAINT indiceprim PRIMARY KEY, TipoCta TEXT(6), TipoCuenta TEXT(50), Naturaleza_Manejo INTEGER);

CREATE TABLE Poliza (IdPoliza COUNTER CONSTRAINT indiceprim PRIMARY KEY, TipoPoliza TEXT(4), ClasePoliza TEXT(3), TipoSAT TEXT(3), NumPoliza LONG,
  Periodo INTEGER, Mes INTEGER, Ejercicio INTEGER, FechaPoliza DATE, FechaRegistro DATE, Concepto TEXT(255), IdUsuarioAlta LONG, IdUsuarioUMod LONG,
  FechaUMod DATE, Moneda TEXT(3), TipoCambio DOUBLE, Exportar LOGICAL, NumUnIdenPol TEXT(50), IdPol_RefIE LONG);

CREATE TABLE Poliza_Movimiento (IdMovPoliza COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdPoliza LONG, IdCta LONG, Concepto TEXT(255), Debe DOUBLE,
  Haber DOUBLE, Moneda TEXT(3), TipCamb DOUBLE, MovVerif LOGICAL, IdMovCFDI LONG, IdMovComplFA LONG, IdMovComplPA LONG);

CREATE TABLE Balanza (IdBalanza COUNTER CONSTRAINT indiceprim PRIMARY KEY, Ejercicio INTEGER, Mes INTEGER, Periodo DATE, PeriodoTxt TEXT(50));

CREATE TABLE Balanza_Movimientos (IdMovBalanza COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdBalanza LONG, IdCta LONG, SaldoIni DOUBLE, Debe DOUBLE,
  Haber DOUBLE, SaldoFin DOUBLE, Exportar LOGICAL);

CREATE TABLE EM_Config (EM_Config TEXT(10) CONSTRAINT indiceprim PRIMARY KEY, EM_CValor TEXT(5));

-- Created by pfrEMA_Actualiza (steps 1.05 to 1.82)
CREATE TABLE Poliza_CFDI (IdMovCFDI COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdPoliza LONG, IdMovPoliza LONG, IdXML LONG, IdClie LONG, IdProv LONG,
  Tipo_CFDI TEXT(50), UUID_CFDI TEXT(50), RFC TEXT(15), MontoTotal DOUBLE, Moneda TEXT(15), TipCamb DOUBLE, Emisor TEXT(200), RFC_Receptor TEXT(15),
  Receptor TEXT(200), FechaCertificacion DATE, Trasladados TEXT(200), Retenciones TEXT(200));

CREATE TABLE Catalogo_SATv100 (IdCtaSAT COUNTER CONSTRAINT indiceprim PRIMARY KEY, CodAgrup TEXT(10), TipoCuenta TEXT(30), TipoCuenta2 TEXT(30), NombreCuenta TEXT(100));

CREATE TABLE Catalogo_SATv120 (IdCtaSAT COUNTER CONSTRAINT indiceprim PRIMARY KEY, Version DOUBLE, Nivel INTEGER, CodAgrup TEXT(10), TipoCuenta TEXT(200),
  NombreCuenta TEXT(200), CodAgrupAnt TEXT(10));

CREATE TABLE EM_CSD (IdCSD COUNTER CONSTRAINT indiceprim PRIMARY KEY, EM_RFC TEXT(15), CSD_Serie TEXT(20), CSD_Tipo TEXT(20), CSD_Inicio DATE, CSD_Fin DATE,
  CSD_UsoLlave TEXT(200), CSD_UsoExtLlave TEXT(200), CSD_CP_Corr TEXT(100), CSD_CP_Llave TEXT(50), CSD_CP_RFC TEXT(60), CSD_Cer MEMO, CSD_Key MEMO,
  CSD_Clave TEXT(50), CSD_Act LOGICAL);

CREATE TABLE Poliza_Tipos (TipoPoliza TEXT(4) CONSTRAINT indiceprim PRIMARY KEY, Tipo TEXT(15));

CREATE TABLE Catalogo_SubCuentas (IdCta LONG CONSTRAINT indiceprim PRIMARY KEY, IdSubCuenta1 LONG, IdSubCuenta2 LONG, IdSubCuenta3 LONG, IdSubCuenta4 LONG, IdSubCuenta5 LONG);

CREATE TABLE Catalogo_Saldo (IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdCta LONG, SubCtaDe TEXT(50), Afectable LOGICAL, Periodo INTEGER,
  Saldo_Inicial DOUBLE, Debe DOUBLE, Haber DOUBLE, Saldo_Final DOUBLE, UltimaAct DATE, Naturaleza_Manejo LONG, SaldoInicial DOUBLE, SaldoFinal DOUBLE);

CREATE TABLE Poliza_Complemento_Pago (IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdPoliza LONG, TipoCompl TEXT(2), MetodoPago TEXT(2), NumDoc TEXT(36),
  RFC TEXT(30), Benef TEXT(250), Fecha DATE, MontoTotal DOUBLE, Moneda TEXT(3), TipCamb DOUBLE, BanEmisNal TEXT(3), BanEmisExt TEXT(150), CtaOri TEXT(50),
  BancoDestNal TEXT(3), BancoDestExt TEXT(150), CtaDest TEXT(50));

CREATE TABLE Poliza_Complemento_Fact (IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdPoliza LONG, TipoCompl TEXT(2), Serie TEXT(10), NumDoc TEXT(36),
  RFC TEXT(30), Benef TEXT(250), Fecha DATE, MontoTotal DOUBLE, Moneda TEXT(3), TipCamb DOUBLE);

CREATE TABLE SAT_Bancos (Clave TEXT(3) CONSTRAINT indiceprim PRIMARY KEY, NomCorto TEXT(50), Nombre TEXT(150));
CREATE TABLE SAT_Moneda (Codigo TEXT(3) CONSTRAINT indiceprim PRIMARY KEY, Moneda TEXT(100));
CREATE TABLE SAT_MetodoPago (Clave TEXT(3) CONSTRAINT indiceprim PRIMARY KEY, Concepto TEXT(50));
CREATE TABLE SAT_IVA_PV_Tipos (IdTipoProv TEXT(2) CONSTRAINT indiceprim PRIMARY KEY, Nombre TEXT(50), Clave TEXT(2));
CREATE TABLE SAT_IVA_TiposOp (IdTipoOp TEXT(4) CONSTRAINT indiceprim PRIMARY KEY, Operacion TEXT(60), Clave TEXT(2));
CREATE TABLE SAT_IVA_PV_TipoOp (IdMov INTEGER CONSTRAINT indiceprim PRIMARY KEY, IdTipoProv TEXT(2), IdTipoOp TEXT(4));
CREATE TABLE SAT_IVA_Paises (Clave TEXT(2) CONSTRAINT indiceprim PRIMARY KEY, Nombre TEXT(120), Descripcion TEXT(120));

CREATE TABLE SAT_Operaciones_Terceros (IdMovOpT COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdPoliza LONG, IdMovPoliza LONG, IdCta LONG, Fecha DATE, Mes INTEGER,
  ImporteSIVA DOUBLE, IVA_16_Importe DOUBLE, IVA_8_Importe DOUBLE, IVA_0_Importe DOUBLE, IVA_Exento_Importe DOUBLE, IVA_NoDeducible DOUBLE,
  IVA16_NoDeducible DOUBLE, IVA8_NoDeducible DOUBLE, IVA_Porc_NoDeducible DOUBLE, IVA_Retenido DOUBLE, Importacion LOGICAL, EsCombustible LOGICAL,
  OpTerceros LOGICAL, ModManual LOGICAL, Verificado LOGICAL, IVA_Total DOUBLE);

CREATE TABLE SAT_Operaciones_Terceros_Acum (IdMovOpTA COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdCta LONG, Mes INTEGER, ImporteSIVA DOUBLE, IVA_16_Importe DOUBLE,
  IVA_8_Importe DOUBLE, IVA_0_Importe DOUBLE, IVA_Exento_Importe DOUBLE, IVA_NoDeducible DOUBLE, IVA_Retenido DOUBLE, IVA_16_Importacion DOUBLE,
  IVA_Exento_Importacion DOUBLE, IVA16_NoDeducible DOUBLE, IVA8_NoDeducible DOUBLE, IVA_NoDeducible_Importacion DOUBLE, EsCombustible LOGICAL,
  Individual LOGICAL, Verificado LOGICAL);

CREATE TABLE Inversiones (IdMovInv COUNTER CONSTRAINT indiceprim PRIMARY KEY, Concepto TEXT(100), fCompra DATE, vCompra DOUBLE, DepreciacionAnual DOUBLE,
  Enajenada LOGICAL, fEnajenada DATE, DeduccionInmediata LOGICAL, porcDeduccionInmediata DOUBLE, IdCtaAct LONG, IdCtaGas LONG, Activo LOGICAL);

CREATE TABLE ISR_Tipo_Determina (IdTipoDetermina INTEGER CONSTRAINT indiceprim PRIMARY KEY, Tipo_Determina TEXT(50));

CREATE TABLE ISR_Determina_Declara (IdDeclara COUNTER CONSTRAINT indiceprim PRIMARY KEY, Ejercicio INTEGER, Mes INTEGER, c_RegimenFiscal TEXT(3), TipoDec INTEGER,
  DeducibilidadFiscal INTEGER, CoefUtil DOUBLE, UtilidadFiscalAnterior DOUBLE, EjerciciosEnRegimen INTEGER, ISR DOUBLE, Provisional_ISR DOUBLE,
  AcumuladoProv_ISR DOUBLE, Diferimiento_ISR DOUBLE, DatosModUs_ISR DOUBLE, IVA_PendA DOUBLE, IVA_PendT DOUBLE, ISR_VerifID DOUBLE, ISR_VerifAct DOUBLE,
  ISR_VerifAcum DOUBLE, ISR_VerifIntegra DOUBLE, ManejoDedducionCiega INTEGER);

CREATE TABLE ISR_Determina_Movimientos (IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdDeclara LONG, IdCta LONG, TipoCuenta TEXT(3), ISR_Integra INTEGER,
  Acumulado DOUBLE, Importe DOUBLE);

CREATE TABLE Catalogo_Saldo_Mes (IdMes COUNTER CONSTRAINT indiceprim PRIMARY KEY, Ejercicio INTEGER, Mes INTEGER, UltimaAct DATE, TDebePoliza DOUBLE,
  THaberPoliza DOUBLE, TDebeSaldos DOUBLE, THaberSaldos DOUBLE, TMovPoliza DOUBLE, TMovSaldos DOUBLE, CMovPoliza INTEGER, CMovSaldos INTEGER);

-- Seed rows
INSERT INTO DatosGenerales (IdDatos, Version, Actualiza, GUID_EMS, EnEvento) VALUES (1, 1, 1.82, '', 'N');

INSERT INTO Empresa (IdEmpresa, NombreEmp, RFC, EjercicioAct, TipoPeriodo, Periodo, CantCuentas, CantPolizas, TimbradoContabilidad, ManejoOpenSSL,
  TimbradoClieCerSaltoLinea, CC_Config, CC_TipoCar, CC_ManejoBloq, CC_Formato, CC_CarBloq, CC_CarTot, CC_Bloq, Dom_Calle, Dom_NumExt, Dom_NumInt,
  Dom_Colonia, Dom_Municipio, Ciudad, Estado, CodPost, Telefono, Correo, RegimenFiscal, CIEC, Cierre_Ejercicio, ValidarEducacion, ValidarMateria,
  IdCta_CP_IVA_AP, IdCta_CP_IVA_AC, IdCta_CP_IVA_TR, IdCta_CP_IVA_TP, IdCta_CP_Ventas, IdCta_CP_Costos, IdCta_Banco)
  VALUES (1, '', '', 0, 0, 0, 0, 0, False, False, False, False, 'XX', 'XX', '', '', 0, 0, '', '', '', '', '', '', '', '', '', '', '', '', False, '', '', 0, 0, 0, 0, 0, 0, 0);

INSERT INTO TipoCuentas VALUES (1, 'Act', 'Activo', 1);
INSERT INTO TipoCuentas VALUES (2, 'Pas', 'Pasivo', -1);
INSERT INTO TipoCuentas VALUES (3, 'Cap', 'Capital', -1);
INSERT INTO TipoCuentas VALUES (4, 'Ing', 'Ingresos', -1);
INSERT INTO TipoCuentas VALUES (5, 'Cos', 'Costos', 1);
INSERT INTO TipoCuentas VALUES (6, 'Gas', 'Gastos', 1);
INSERT INTO TipoCuentas VALUES (7, 'Ord', 'Cuentas de Orden', 1);

INSERT INTO Catalogo_CtaEspeciales VALUES ('-', 'Sin cuenta especial');
INSERT INTO Catalogo_CtaEspeciales VALUES ('BAN', 'Cuenta de Mayor de Bancos');
INSERT INTO Catalogo_CtaEspeciales VALUES ('CAJ', 'Cuenta de Mayor de Caja');
INSERT INTO Catalogo_CtaEspeciales VALUES ('ING', 'Cuenta de Mayor de Ingresos');
INSERT INTO Catalogo_CtaEspeciales VALUES ('IEPS', 'IEPS Trasladado');
INSERT INTO Catalogo_CtaEspeciales VALUES ('SSA_Re', 'ISR Sueldos, Salarios');
INSERT INTO Catalogo_CtaEspeciales VALUES ('CL.A', 'Cuenta Afectable de Clientes');
INSERT INTO Catalogo_CtaEspeciales VALUES ('PV.A', 'Cuenta Afectable de Proveedores');
INSERT INTO Catalogo_CtaEspeciales VALUES ('CST.A', 'Cuenta Afectable de Proveedores');
INSERT INTO Catalogo_CtaEspeciales VALUES ('GST.A', 'Cuenta Afectable de Proveedores');
INSERT INTO Catalogo_CtaEspeciales VALUES ('BAN.A', 'Cuenta Afectable de Bancos');
INSERT INTO Catalogo_CtaEspeciales VALUES ('BANE.A', 'Cuenta Afectable de Bancos Extranjeros');
INSERT INTO Catalogo_CtaEspeciales VALUES ('CAJ.A', 'Cuenta Afectable de Caja');
INSERT INTO Catalogo_CtaEspeciales VALUES ('ING.A', 'Cuenta Afectable de Ingresos');

INSERT INTO Poliza_Tipos VALUES ('ING', 'Ingreso');
INSERT INTO Poliza_Tipos VALUES ('EGR', 'Egreso');
INSERT INTO Poliza_Tipos VALUES ('DIA', 'Diario');
INSERT INTO Poliza_Tipos VALUES ('ORD', 'Orden');
INSERT INTO Poliza_Tipos VALUES ('EST', 'Estadística');
INSERT INTO Poliza_Tipos VALUES ('INI', 'Saldo Inicial');

INSERT INTO ISR_Tipo_Determina VALUES (0, 'No aplica');
INSERT INTO ISR_Tipo_Determina VALUES (10, 'Aplicación a Ingresos');
INSERT INTO ISR_Tipo_Determina VALUES (11, 'Devolución de Ingresos');
INSERT INTO ISR_Tipo_Determina VALUES (12, 'Ingresos no Acumulables');
INSERT INTO ISR_Tipo_Determina VALUES (20, 'Aplicación a Gastos');
INSERT INTO ISR_Tipo_Determina VALUES (21, 'Devolución de Gastos');
INSERT INTO ISR_Tipo_Determina VALUES (22, 'Gastos no Deducibles');
INSERT INTO ISR_Tipo_Determina VALUES (30, 'Aplicación a Costos');
INSERT INTO ISR_Tipo_Determina VALUES (31, 'Devolución de Costos');
INSERT INTO ISR_Tipo_Determina VALUES (32, 'Costos no Deducibles');
