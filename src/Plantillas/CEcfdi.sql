-- CFDI file template (CEcfdi.md_): layout at DatosGenerales.Actualiza 1.17, with the tables
-- pfrCFDI_Actualiza creates (steps 1.01 to 1.17).

CREATE TABLE DatosGenerales (IdDatos LONG CONSTRAINT indiceprim PRIMARY KEY, Version DOUBLE, Actualiza DOUBLE, GUID_EMS TEXT(40), EnEvento TEXT(10), UltimaActualizacion DATE, FechaResplado DATE);

CREATE TABLE CFDIs (IdXML COUNTER CONSTRAINT indiceprim PRIMARY KEY, Tipo_CFDI TEXT(50), UUID_CFDI TEXT(50), RFC_Emisor TEXT(15), RFC_Receptor TEXT(15),
  FechaCertificacion DATE, MontoTotal DOUBLE, Moneda TEXT(15), TipCamb DOUBLE, XML MEMO, Emisor TEXT(200), Receptor TEXT(200), Trasladados TEXT(200),
  Retenciones TEXT(200), Cancelado LOGICAL, Estado INTEGER, Serie TEXT(15), NumFact TEXT(25), MetodoPago TEXT(15), UltimaActualizacion DATE, Duplicado LOGICAL);

CREATE TABLE EM_Config (EM_Config TEXT(10) CONSTRAINT indiceprim PRIMARY KEY, EM_CValor TEXT(5));

CREATE TABLE CFDIs_Estados (IdTipo INTEGER CONSTRAINT indiceprim PRIMARY KEY, Operacion TEXT(60));

CREATE TABLE CFDIs_Pago (IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdXML LONG, MontoPago DOUBLE, Moneda TEXT(15), TipCamb DOUBLE, Trasladados TEXT(200),
  Retenciones TEXT(200));

CREATE TABLE CFDIs_Pagos (IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdXML_Pago LONG, IdXML_Origen LONG, UUID_Pago TEXT(50), MontoPago DOUBLE,
  Moneda TEXT(15), TipCamb DOUBLE, Trasladados TEXT(200), Retenciones TEXT(200));

CREATE TABLE CFDIs_SolicitudDescarga (idSolicitud TEXT(40) CONSTRAINT indiceprim PRIMARY KEY, rfcSolicitante TEXT(13), solicitaEmitidos LOGICAL,
  ejercicio TEXT(4), mes TEXT(2), fechaSolicitud DATE, fechaInicio DATE, fechaFinal DATE, nuevaVerificacion DATE, idPaquete TEXT(40), fechaVerificacion DATE,
  archivoDescarga TEXT(250), descargado LOGICAL, descompactado LOGICAL, VSD_Mensaje TEXT(50), VSD_EstadoSolicitud TEXT(5), VSD_CodEstatus TEXT(5),
  VSD_CodigoEstadoSolicitud TEXT(5), VSD_NumeroCFDIs TEXT(5));

CREATE TABLE EM_CSD (IdCSD COUNTER CONSTRAINT indiceprim PRIMARY KEY, EM_RFC TEXT(15), CSD_Serie TEXT(20), CSD_Tipo TEXT(20), CSD_Inicio DATE, CSD_Fin DATE,
  CSD_UsoLlave TEXT(200), CSD_UsoExtLlave TEXT(200), CSD_CP_Corr TEXT(100), CSD_CP_Llave TEXT(50), CSD_CP_RFC TEXT(60), CSD_Cer MEMO, CSD_Key MEMO,
  CSD_Clave TEXT(50), CSD_Act LOGICAL);

-- Seed rows
INSERT INTO DatosGenerales (IdDatos, Version, Actualiza, GUID_EMS, EnEvento) VALUES (1, 1, 1.17, '', 'N');
INSERT INTO CFDIs_Estados VALUES (0, 'Sin movimientos');
INSERT INTO CFDIs_Estados VALUES (1, 'Cargado en Póliza de Diario');
INSERT INTO CFDIs_Estados VALUES (2, 'Cargado en Póliza de Egresos');
INSERT INTO CFDIs_Estados VALUES (3, 'Cargado en Póliza de Ingresos');
INSERT INTO CFDIs_Estados VALUES (12, 'Cargado en Póliza de Diario y Egresos');
INSERT INTO CFDIs_Estados VALUES (13, 'Cargado en Póliza de Diario e Ingresos');
INSERT INTO CFDIs_Estados VALUES (14, 'Cargado en Póliza de Egresos e Ingresos');
INSERT INTO CFDIs_Estados VALUES (15, 'Cargado en Póliza de Diario, Egresos e Ingresos');
INSERT INTO EM_Config VALUES ('CFDIs_Edos', 'v1.00');
