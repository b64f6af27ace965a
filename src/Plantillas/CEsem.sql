-- Company file template (CEsem.md_): layout at DatosGenerales.Actualiza 1.1. Empresa has the same
-- columns as the year file's (rows are copied column by column both ways); Catalogo_Cuentas and
-- Poliza keep the year-file layout (only counted here).

CREATE TABLE DatosGenerales (IdDatos LONG CONSTRAINT indiceprim PRIMARY KEY, Version DOUBLE, Actualiza DOUBLE, GUID_EMS TEXT(40), EnEvento TEXT(10), UltimaActualizacion DATE, FechaResplado DATE);

CREATE TABLE Empresa (IdEmpresa LONG CONSTRAINT indiceprim PRIMARY KEY, NombreEmp TEXT(200), RFC TEXT(15), EjercicioAct INTEGER, Actualizado DATE,
  TipoPeriodo INTEGER, Periodo INTEGER, Per_Inicio DATE, Per_Fin DATE, CantCuentas LONG, CantPolizas LONG,
  TimbradoContabilidad LOGICAL, ManejoOpenSSL LOGICAL, TimbradoClieCerSaltoLinea LOGICAL, CC_Config LOGICAL, CC_TipoCar TEXT(2), CC_ManejoBloq TEXT(2),
  CC_Formato TEXT(100), CC_CarBloq TEXT(100), CC_CarTot INTEGER, CC_Bloq INTEGER,
  Dom_Calle TEXT(100), Dom_NumExt TEXT(20), Dom_NumInt TEXT(20), Dom_Colonia TEXT(100), Dom_Municipio TEXT(100), Ciudad TEXT(100), Estado TEXT(100),
  CodPost TEXT(10), Telefono TEXT(50), Correo TEXT(100), RegimenFiscal TEXT(100),
  CIEC TEXT(50), Cierre_Ejercicio LOGICAL, IdCta_CP_IVA_AP LONG, IdCta_CP_IVA_AC LONG, IdCta_CP_IVA_TR LONG, IdCta_CP_IVA_TP LONG,
  IdCta_CP_Ventas LONG, IdCta_CP_Costos LONG, IdCta_Banco LONG, ValidarEducacion TEXT(128), ValidarMateria TEXT(16));

CREATE TABLE EM_Ejercicios (IdEjercicio LONG CONSTRAINT indiceprim PRIMARY KEY, Ubicacion TEXT(255), Archivo TEXT(255), ArchCFDI TEXT(100), FechaAlta DATE,
  EjercicioSelect TEXT(50), CantCuentas LONG, CantPolizas LONG, Estado TEXT(50), ManejoEsp TEXT(50));

CREATE TABLE Catalogo_Cuentas (IdCta COUNTER CONSTRAINT indiceprim PRIMARY KEY, TipoCuenta TEXT(6), NumCta TEXT(100), NomCta TEXT(200), IdSubCtaDe LONG,
  SubCtaDe TEXT(100), Nivel LONG, Acredora LOGICAL, CC_ManejoReportes TEXT(2), CodAgrup TEXT(10), Detalle LOGICAL, MayorDe LOGICAL, Afectable LOGICAL,
  CtaEspecial TEXT(6), MovEj INTEGER, F_Alta DATE, F_Baja DATE, F_Elim DATE, F_Mod DATE, Exportar LOGICAL, Exportado LOGICAL, RFC TEXT(30),
  Naturaleza_Manejo INTEGER, IdCtaAsoc LONG, BancoClave TEXT(3), DatosAdd1 TEXT(50), IdTipoProv TEXT(2), IdTipoOp TEXT(4), IdFiscal TEXT(50),
  Pais_IVA TEXT(2), GastoCombustible LOGICAL, IVA_Porc DOUBLE, IVA_Retencion DOUBLE, IVA_NoDeducible DOUBLE, NivelTipoCuenta INTEGER,
  NivelSistema INTEGER, ISR_Integra INTEGER, IdTemp1 LONG, IdTemp2 LONG, IdTemp3 LONG, FactorAplicacion DOUBLE, CoPropiedad LOGICAL,
  EsCombustible LOGICAL, VerCodAgrup INTEGER);

CREATE TABLE Poliza (IdPoliza COUNTER CONSTRAINT indiceprim PRIMARY KEY, TipoPoliza TEXT(4), ClasePoliza TEXT(3), TipoSAT TEXT(3), NumPoliza LONG,
  Periodo INTEGER, Mes INTEGER, Ejercicio INTEGER, FechaPoliza DATE, FechaRegistro DATE, Concepto TEXT(255), IdUsuarioAlta LONG, IdUsuarioUMod LONG,
  FechaUMod DATE, Moneda TEXT(3), TipoCambio DOUBLE, Exportar LOGICAL, NumUnIdenPol TEXT(50), IdPol_RefIE LONG);

-- Seed rows
INSERT INTO DatosGenerales (IdDatos, Version, Actualiza, GUID_EMS, EnEvento) VALUES (1, 1, 1.1, '', 'N');
INSERT INTO Empresa (IdEmpresa, NombreEmp, RFC, EjercicioAct, TipoPeriodo, Periodo, CantCuentas, CantPolizas, TimbradoContabilidad, ManejoOpenSSL,
  TimbradoClieCerSaltoLinea, CC_Config, CC_TipoCar, CC_ManejoBloq, CC_Formato, CC_CarBloq, CC_CarTot, CC_Bloq, Dom_Calle, Dom_NumExt, Dom_NumInt,
  Dom_Colonia, Dom_Municipio, Ciudad, Estado, CodPost, Telefono, Correo, RegimenFiscal, CIEC, Cierre_Ejercicio, ValidarEducacion, ValidarMateria,
  IdCta_CP_IVA_AP, IdCta_CP_IVA_AC, IdCta_CP_IVA_TR, IdCta_CP_IVA_TP, IdCta_CP_Ventas, IdCta_CP_Costos, IdCta_Banco)
  VALUES (1, '', '', 0, 0, 0, 0, 0, False, False, False, False, 'XX', 'XX', '', '', 0, 0, '', '', '', '', '', '', '', '', '', '', '', '', False, '', '', 0, 0, 0, 0, 0, 0, 0);
