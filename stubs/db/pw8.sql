-- Stand-in for the point-of-sale program's SQL Server database (PW8_EMP000_HOS<Ejercicio>), for
-- MariaDB: the tables and columns that the program's SQL reads and writes, and a small sample.
-- Till 0001 has an open cash-up (shift 1); tables 1 and 2 are open with lines.

CREATE TABLE `Parametros Generales` (
  `ID` VARCHAR(6) NOT NULL,
  `Número Caja` VARCHAR(4) NOT NULL,
  `Valor` VARCHAR(255) NULL,
  PRIMARY KEY (`ID`, `Número Caja`)
);

CREATE TABLE `Parametros Filtro Familias` (
  `Número Caja` VARCHAR(4) NOT NULL,
  `Condicionante` VARCHAR(2) NOT NULL DEFAULT '=',
  `Código Familia` VARCHAR(3) NOT NULL,
  PRIMARY KEY (`Número Caja`, `Código Familia`)
);

CREATE TABLE `Arqueos` (
  `Número Serie Arqueo` VARCHAR(10) NOT NULL,
  `Abierto` TINYINT(1) NOT NULL DEFAULT 0,
  `Número Caja` VARCHAR(4) NOT NULL DEFAULT '',
  `Turno Actual` INT NOT NULL DEFAULT 0,
  PRIMARY KEY (`Número Serie Arqueo`)
);

CREATE TABLE `HOS Turnos` (
  `Turno` INT NOT NULL,
  `Tarifa Salon 0` VARCHAR(3) NULL,
  `Tarifa Salon 1` VARCHAR(3) NULL,
  `Tarifa Salon 2` VARCHAR(3) NULL,
  `Tarifa Salon 3` VARCHAR(3) NULL,
  `Tarifa Salon 4` VARCHAR(3) NULL,
  `Tarifa Salon 5` VARCHAR(3) NULL,
  `Tarifa Salon 6` VARCHAR(3) NULL,
  `Tarifa Salon 7` VARCHAR(3) NULL,
  `Tarifa Salon 8` VARCHAR(3) NULL,
  `Tarifa Salon 9` VARCHAR(3) NULL,
  PRIMARY KEY (`Turno`)
);

CREATE TABLE `Familias` (
  `Código Familia` VARCHAR(3) NOT NULL,
  `Nombre` VARCHAR(40) NOT NULL DEFAULT '',
  `Factor Comisión` FLOAT NOT NULL DEFAULT 0,
  `Permitir Precio CERO` TINYINT(1) NOT NULL DEFAULT 0,
  `Ubicacion` INT NOT NULL DEFAULT 0,
  `Path Imagen` VARCHAR(255) NOT NULL DEFAULT '',
  `Texto Tecla` VARCHAR(20) NOT NULL DEFAULT '',
  `Ocultar en Venta` TINYINT(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (`Código Familia`)
);

CREATE TABLE `Articulos` (
  `Código Artículo` VARCHAR(10) NOT NULL,
  `Descripción Breve` VARCHAR(40) NOT NULL DEFAULT '',
  `Descripción` VARCHAR(100) NOT NULL DEFAULT '',
  `Marca` VARCHAR(40) NOT NULL DEFAULT '',
  `Proporciones` TINYINT(1) NOT NULL DEFAULT 0,
  `Combinado` TINYINT(1) NOT NULL DEFAULT 0,
  `Escandallos` TINYINT(1) NOT NULL DEFAULT 0,
  `Grupo Combinables` VARCHAR(10) NOT NULL DEFAULT '',
  `Pedir siempre Concepto` TINYINT(1) NOT NULL DEFAULT 0,
  `Código Grupo Concepto` VARCHAR(3) NOT NULL DEFAULT '',
  `Código Orden Plato` VARCHAR(3) NOT NULL DEFAULT '',
  `cp Centro Extra 1` VARCHAR(3) NOT NULL DEFAULT '',
  `cp Centro Extra 2` VARCHAR(3) NOT NULL DEFAULT '',
  `cp Centro Extra 3` VARCHAR(3) NOT NULL DEFAULT '',
  `cp Centro Extra 4` VARCHAR(3) NOT NULL DEFAULT '',
  `cp Centro Extra 5` VARCHAR(3) NOT NULL DEFAULT '',
  `Código Familia` VARCHAR(3) NOT NULL DEFAULT '',
  `Código Centro Preparación` VARCHAR(3) NOT NULL DEFAULT '',
  `IVA Venta` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Menu` TINYINT(1) NOT NULL DEFAULT 0,
  `FastFood` TINYINT(1) NOT NULL DEFAULT 0,
  `FF_NumeroElementos` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `FF_LimitarElementos` TINYINT(1) NOT NULL DEFAULT 0,
  `Ubicacion` INT NOT NULL DEFAULT 0,
  `Path Imagen` VARCHAR(255) NOT NULL DEFAULT '',
  `Texto Tecla` VARCHAR(20) NOT NULL DEFAULT '',
  `Artículo Venta` TINYINT(1) NOT NULL DEFAULT 1,
  `Anulado` TINYINT(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (`Código Artículo`)
);

CREATE TABLE `Articulos (Proporciones)` (
  `Código Artículo` VARCHAR(10) NOT NULL,
  `Proporción 1` VARCHAR(40) NOT NULL DEFAULT '',
  `Proporción 2` VARCHAR(40) NOT NULL DEFAULT '',
  `Proporción 3` VARCHAR(40) NOT NULL DEFAULT '',
  PRIMARY KEY (`Código Artículo`)
);

CREATE TABLE `Articulos (Precios de Venta)` (
  `Código Artículo` VARCHAR(10) NOT NULL,
  `Código Tarifa` VARCHAR(3) NOT NULL,
  `PVP` DECIMAL(19,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (`Código Artículo`, `Código Tarifa`)
);

CREATE TABLE `Articulos (Escandallos)` (
  `Código Artículo` VARCHAR(10) NOT NULL,
  `Materia Prima` VARCHAR(10) NOT NULL,
  `Unidades` DECIMAL(18,3) NOT NULL DEFAULT 0,
  PRIMARY KEY (`Código Artículo`, `Materia Prima`)
);

CREATE TABLE `HOS Menus` (
  `Código Artículo` VARCHAR(10) NOT NULL,
  `Descripción` VARCHAR(100) NOT NULL DEFAULT '',
  `Platos` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Concepto Plato 1` VARCHAR(40) NOT NULL DEFAULT '',
  `Concepto Plato 2` VARCHAR(40) NOT NULL DEFAULT '',
  `Concepto Plato 3` VARCHAR(40) NOT NULL DEFAULT '',
  `Concepto Plato 4` VARCHAR(40) NOT NULL DEFAULT '',
  `Concepto Plato 5` VARCHAR(40) NOT NULL DEFAULT '',
  `Concepto Plato 6` VARCHAR(40) NOT NULL DEFAULT '',
  `Concepto Plato 7` VARCHAR(40) NOT NULL DEFAULT '',
  `Concepto Plato 8` VARCHAR(40) NOT NULL DEFAULT '',
  `Concepto Plato 9` VARCHAR(40) NOT NULL DEFAULT '',
  PRIMARY KEY (`Código Artículo`)
);

CREATE TABLE `HOS Menus Desgloses` (
  `Código Menu` VARCHAR(10) NOT NULL,
  `Plato` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Orden` INT NOT NULL,
  `Código Artículo` VARCHAR(10) NOT NULL DEFAULT '',
  PRIMARY KEY (`Código Menu`, `Orden`)
);

CREATE TABLE `HOS Fast Food` (
  `Código FF` VARCHAR(10) NOT NULL,
  `Tipo` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Orden` INT NOT NULL,
  `Código Artículo` VARCHAR(10) NOT NULL DEFAULT '',
  `Factor Unidad` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `Suplemento Base` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Suplemento Extra` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Unidades Stock` DECIMAL(18,3) NOT NULL DEFAULT 0,
  PRIMARY KEY (`Código FF`, `Tipo`, `Orden`)
);

CREATE TABLE `HOS Platos automaticos` (
  `Código` VARCHAR(10) NOT NULL,
  `Código Artículo` VARCHAR(10) NOT NULL DEFAULT '',
  `Tipo Asignación` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Unidades` SMALLINT NOT NULL DEFAULT 0,
  PRIMARY KEY (`Código`)
);

CREATE TABLE `Empleados` (
  `Código Empleado` VARCHAR(10) NOT NULL,
  `Nombre` VARCHAR(60) NOT NULL DEFAULT '',
  `Nombre Coloquial` VARCHAR(20) NOT NULL DEFAULT '',
  `Comisión` FLOAT NOT NULL DEFAULT 0,
  PRIMARY KEY (`Código Empleado`)
);

CREATE TABLE `Combinables Articulos` (
  `Código` VARCHAR(10) NOT NULL,
  `Código Artículo` VARCHAR(10) NOT NULL,
  `Suma a PVP` DECIMAL(19,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (`Código`, `Código Artículo`)
);

CREATE TABLE `CP Orden Platos` (
  `Código` VARCHAR(3) NOT NULL,
  `Descripción` VARCHAR(40) NOT NULL DEFAULT '',
  PRIMARY KEY (`Código`)
);

CREATE TABLE `CP Conceptos` (
  `Código` VARCHAR(3) NOT NULL,
  `Concepto` VARCHAR(40) NOT NULL DEFAULT '',
  PRIMARY KEY (`Código`)
);

CREATE TABLE `Tarifas` (
  `Código Tarifa` VARCHAR(3) NOT NULL,
  `Descripción` VARCHAR(40) NOT NULL DEFAULT '',
  `Factor Comisión` FLOAT NOT NULL DEFAULT 0,
  `Impuestos Incluidos` TINYINT(1) NOT NULL DEFAULT 1,
  PRIMARY KEY (`Código Tarifa`)
);

CREATE TABLE `Impuestos` (
  `Código Impuesto` TINYINT UNSIGNED NOT NULL,
  `Descripción` VARCHAR(40) NOT NULL DEFAULT '',
  `Porcentaje impuesto` FLOAT NOT NULL DEFAULT 0,
  `Recargo Equivalencia` FLOAT NOT NULL DEFAULT 0,
  PRIMARY KEY (`Código Impuesto`)
);

CREATE TABLE `Formas de Pago` (
  `Código Forma Pago` VARCHAR(2) NOT NULL,
  `Descripción` VARCHAR(40) NOT NULL DEFAULT '',
  `Código Grupo de Pago` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Comisión` FLOAT NOT NULL DEFAULT 0,
  PRIMARY KEY (`Código Forma Pago`)
);

CREATE TABLE `HOS Mesas` (
  `Número Mesa` VARCHAR(10) NOT NULL,
  `Código Empleado` VARCHAR(10) NOT NULL DEFAULT '',
  `Comensales` SMALLINT NOT NULL DEFAULT 0,
  `Estado` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Número Documento PreAsignado` VARCHAR(20) NOT NULL DEFAULT '',
  PRIMARY KEY (`Número Mesa`)
);

CREATE TABLE `Tickets - Lineas` (
  `Tipo Venta` VARCHAR(1) NOT NULL DEFAULT 'F',
  `Número Caja` VARCHAR(4) NOT NULL DEFAULT '',
  `Número Documento` VARCHAR(20) NOT NULL DEFAULT '',
  `Número Serie Arqueo` VARCHAR(10) NOT NULL DEFAULT '',
  `Número Mesa` VARCHAR(10) NOT NULL DEFAULT '',
  `Salon` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Comensales` SMALLINT NOT NULL DEFAULT 0,
  `Fecha` DATETIME NULL,
  `Código Vendedor` VARCHAR(10) NOT NULL DEFAULT '',
  `Código Almacen` VARCHAR(3) NOT NULL DEFAULT '',
  `Código Tarifa` VARCHAR(3) NOT NULL DEFAULT '',
  `Código Artículo` VARCHAR(10) NOT NULL DEFAULT '',
  `Descripción` VARCHAR(100) NOT NULL DEFAULT '',
  `Descripción Breve` VARCHAR(40) NOT NULL DEFAULT '',
  `Código Familia` VARCHAR(3) NOT NULL DEFAULT '',
  `Código Artículo Combinable` VARCHAR(10) NOT NULL DEFAULT '',
  `Número Línea` INT NOT NULL DEFAULT 0,
  `Unidades Venta` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `Unidades Stock` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `Precio Venta Neto` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Importe TOTAL` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Importe Oferta` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Importe descuento Línea` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Comisión` FLOAT NOT NULL DEFAULT 0,
  `Importe Comisión` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `IVA Venta` TINYINT UNSIGNED NOT NULL DEFAULT 1,
  `Porcentaje impuesto` FLOAT NOT NULL DEFAULT 0,
  `Recargo Equivalencia` FLOAT NOT NULL DEFAULT 0,
  `Impuestos Incluidos` TINYINT(1) NOT NULL DEFAULT 1,
  `Escandallos` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `TyC` TINYINT(1) NOT NULL DEFAULT 0,
  `cTalla` SMALLINT NOT NULL DEFAULT 0,
  `cColor` SMALLINT NOT NULL DEFAULT 0,
  `Aparcado Mesa` TINYINT(1) NOT NULL DEFAULT 0,
  `LineaOculta` TINYINT(1) NOT NULL DEFAULT 0,
  `ID tmp` INT NOT NULL AUTO_INCREMENT,
  PRIMARY KEY (`ID tmp`)
);

CREATE TABLE `Tickets - Cabecera` (
  `Tipo Venta` VARCHAR(1) NOT NULL,
  `Número Caja` VARCHAR(4) NOT NULL,
  `Número Documento` VARCHAR(20) NOT NULL,
  `Número Serie Arqueo` VARCHAR(10) NOT NULL DEFAULT '',
  `Turno` INT NOT NULL DEFAULT 0,
  `Fecha` DATETIME NULL,
  `Hora Comienzo` DATETIME NULL,
  `Hora Finalización` DATETIME NULL,
  `Código Vendedor` VARCHAR(10) NOT NULL DEFAULT '',
  `Código Cliente` VARCHAR(10) NOT NULL DEFAULT '',
  `Código Almacen` VARCHAR(3) NOT NULL DEFAULT '',
  `Código Tarifa` VARCHAR(3) NOT NULL DEFAULT '',
  `Documento Impreso` TINYINT(1) NOT NULL DEFAULT 0,
  `Impuestos Incluidos` TINYINT(1) NOT NULL DEFAULT 0,
  `Base Imponible 1` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Base Imponible 2` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Base Imponible 3` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Base Imponible 4` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Base Imponible 5` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Base Imponible 6` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Importe Impuesto 1` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Importe Impuesto 2` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Importe Impuesto 3` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Importe Impuesto 4` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Importe Impuesto 5` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Importe Impuesto 6` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Porcentaje impuesto 1` FLOAT NOT NULL DEFAULT 0,
  `Porcentaje impuesto 2` FLOAT NOT NULL DEFAULT 0,
  `Porcentaje impuesto 3` FLOAT NOT NULL DEFAULT 0,
  `Porcentaje impuesto 4` FLOAT NOT NULL DEFAULT 0,
  `Porcentaje impuesto 5` FLOAT NOT NULL DEFAULT 0,
  `Porcentaje impuesto 6` FLOAT NOT NULL DEFAULT 0,
  `Porcentaje recargo 1` FLOAT NOT NULL DEFAULT 0,
  `Porcentaje recargo 2` FLOAT NOT NULL DEFAULT 0,
  `Porcentaje recargo 3` FLOAT NOT NULL DEFAULT 0,
  `Porcentaje recargo 4` FLOAT NOT NULL DEFAULT 0,
  `Porcentaje recargo 5` FLOAT NOT NULL DEFAULT 0,
  `Porcentaje recargo 6` FLOAT NOT NULL DEFAULT 0,
  `Cliente con recargo` TINYINT(1) NOT NULL DEFAULT 0,
  `Cliente Exento` TINYINT(1) NOT NULL DEFAULT 0,
  `Terminado` TINYINT(1) NOT NULL DEFAULT 0,
  `Importe Bruto` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Total Descuento Lineas` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Importe Neto` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Número de Lineas` INT NOT NULL DEFAULT 0,
  `Número de Artículos` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `Suma Ofertas` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Importe TOTAL` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Linea Cortesia` TINYINT(1) NOT NULL DEFAULT 0,
  `Descripción Cortesia` VARCHAR(60) NOT NULL DEFAULT '',
  `Cliente de Varios` TINYINT(1) NOT NULL DEFAULT 0,
  `Nombre` VARCHAR(60) NOT NULL DEFAULT '',
  `Dirección` VARCHAR(60) NOT NULL DEFAULT '',
  `Población` VARCHAR(40) NOT NULL DEFAULT '',
  `Código Postal` VARCHAR(10) NOT NULL DEFAULT '',
  `Provincia` VARCHAR(40) NOT NULL DEFAULT '',
  `Num Ident Fiscal` VARCHAR(20) NOT NULL DEFAULT '',
  `Cliente Teléfono` VARCHAR(20) NOT NULL DEFAULT '',
  `Cliente Recargo Equivalencia` TINYINT(1) NOT NULL DEFAULT 0,
  `Cliente Código Tarifa` VARCHAR(3) NOT NULL DEFAULT '',
  `Cliente Descuento` FLOAT NOT NULL DEFAULT 0,
  `Consumo Personal` TINYINT(1) NOT NULL DEFAULT 0,
  `Invitación` TINYINT(1) NOT NULL DEFAULT 0,
  `Propina` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Número Mesa` VARCHAR(10) NOT NULL DEFAULT '',
  `Salon` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Comensales` SMALLINT NOT NULL DEFAULT 0,
  `Invitación al total` TINYINT(1) NOT NULL DEFAULT 0,
  `Descuento Ticket` FLOAT NOT NULL DEFAULT 0,
  `Importe descuento Ticket` DECIMAL(19,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (`Tipo Venta`, `Número Caja`, `Número Documento`)
);

CREATE TABLE `Tickets - Pie` (
  `Tipo Venta` VARCHAR(1) NOT NULL,
  `Número Caja` VARCHAR(4) NOT NULL,
  `Número Documento` VARCHAR(20) NOT NULL,
  `Número Serie Arqueo` VARCHAR(10) NOT NULL DEFAULT '',
  `Turno` INT NOT NULL DEFAULT 0,
  `Fecha` DATETIME NULL,
  `Código Vendedor` VARCHAR(10) NOT NULL DEFAULT '',
  `Código Cliente` VARCHAR(10) NOT NULL DEFAULT '',
  `Código Almacen` VARCHAR(3) NOT NULL DEFAULT '',
  `Número Justificante` VARCHAR(10) NOT NULL DEFAULT '',
  `Código Forma de Pago` VARCHAR(2) NOT NULL DEFAULT '',
  `Código Grupo de Pago` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Descripción Pago` VARCHAR(40) NOT NULL DEFAULT '',
  `Entregado` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Cambio` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Devolución Vales` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Abono` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `Propina` DECIMAL(19,4) NOT NULL DEFAULT 0,
  `VisaCheck` VARCHAR(40) NOT NULL DEFAULT '',
  `ID Pie` INT NOT NULL AUTO_INCREMENT,
  PRIMARY KEY (`ID Pie`)
);

CREATE TABLE `Ticket - Ingresos` (
  `Número Caja` VARCHAR(4) NOT NULL,
  `Número Justificante` VARCHAR(10) NOT NULL,
  PRIMARY KEY (`Número Caja`, `Número Justificante`)
);

CREATE TABLE `STOCK` (
  `Código Almacen` VARCHAR(3) NOT NULL,
  `Código Artículo` VARCHAR(10) NOT NULL,
  `Existencias` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `TyC` TINYINT(1) NOT NULL DEFAULT 0,
  `uTC1` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC2` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC3` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC4` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC5` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC6` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC7` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC8` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC9` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC10` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC11` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC12` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC13` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC14` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC15` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC16` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC17` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC18` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC19` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC20` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC21` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC22` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC23` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC24` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC25` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC26` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC27` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC28` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC29` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC30` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC31` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC32` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC33` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC34` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC35` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC36` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC37` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC38` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC39` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC40` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC41` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC42` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC43` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC44` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC45` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC46` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC47` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC48` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC49` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC50` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC51` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC52` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC53` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC54` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC55` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC56` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC57` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC58` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC59` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC60` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC61` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC62` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC63` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC64` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC65` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC66` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC67` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC68` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC69` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC70` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC71` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC72` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC73` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC74` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC75` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC76` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC77` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC78` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC79` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC80` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC81` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC82` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC83` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC84` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC85` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC86` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC87` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC88` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC89` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC90` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC91` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC92` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC93` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC94` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC95` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC96` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC97` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC98` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC99` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC100` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC101` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC102` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC103` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC104` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC105` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC106` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC107` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC108` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC109` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC110` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC111` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC112` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC113` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC114` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC115` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC116` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC117` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC118` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC119` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC120` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC121` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC122` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC123` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC124` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC125` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC126` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC127` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC128` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC129` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC130` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC131` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC132` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC133` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC134` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC135` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC136` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC137` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC138` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC139` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC140` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC141` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC142` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC143` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC144` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC145` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC146` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC147` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC148` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC149` DECIMAL(18,3) NOT NULL DEFAULT 0,
  `uTC150` DECIMAL(18,3) NOT NULL DEFAULT 0,
  PRIMARY KEY (`Código Almacen`, `Código Artículo`)
);

CREATE TABLE `Raldavo` (
  `ID` INT NOT NULL AUTO_INCREMENT,
  `Mando` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Accion` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Documento` VARCHAR(20) NOT NULL DEFAULT '',
  `Fecha` VARCHAR(10) NOT NULL DEFAULT '',
  `Hora Peticion` VARCHAR(8) NOT NULL DEFAULT '',
  `Hora Terminado` VARCHAR(8) NOT NULL DEFAULT '',
  `Observaciones` VARCHAR(255) NOT NULL DEFAULT '',
  `Terminado` TINYINT(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (`ID`)
);

-- Sample -------------------------------------------------------------------------------------

INSERT INTO `Parametros Generales` VALUES
  ('040010','0001','0001'), ('040020','0001','001'), ('010060','0001','2'), ('040045','0001','1'),
  ('040030','0001','01'), ('040092','0001','0'), ('040510','0001','0'), ('040523','0001','0'),
  ('040235','0001','0'), ('040803','0001','1');

INSERT INTO `Parametros Filtro Familias` VALUES ('0001','<>','004');

INSERT INTO `Arqueos` VALUES ('0001000004',0,'0001',2), ('0001000005',1,'0001',1);

INSERT INTO `HOS Turnos` VALUES (1,'01','01','02','01','01','01','01','01','01','01'),
  (2,'02','02','02','02','02','02','02','02','02','02');

INSERT INTO `Familias` VALUES
  ('001','Bebidas',0,0,1,'','BEBIDAS',0), ('002','Entrantes',0,0,2,'','ENTRANT.',0),
  ('003','Carnes',0,1,12,'','CARNES',0), ('004','Postres',0,0,3,'','POSTRES',0),
  ('009','Internos',0,0,9,'','INTERNOS',1);

INSERT INTO `Articulos` (`Código Artículo`,`Descripción Breve`,`Descripción`,`Escandallos`,`Código Familia`,
  `Código Centro Preparación`,`IVA Venta`,`Menu`,`FastFood`,`FF_NumeroElementos`,`Proporciones`,`Ubicacion`,`Texto Tecla`,`Anulado`) VALUES
  ('0001','Agua','Agua mineral 50 cl',0,'001','1',2,0,0,0,0,1,'AGUA',0),
  ('0002','Cerveza','Cerveza de barril',0,'001','1',3,0,0,0,0,2,'CAÑA',0),
  ('0003','Ensalada','Ensalada de la casa',0,'002','2',2,0,0,0,0,1,'ENSALADA',0),
  ('0004','Entrecot','Entrecot a la brasa',0,'003','2',2,0,0,0,1,1,'ENTRECOT',0),
  ('0005','Menú','Menú del día',0,'002','2',2,1,0,0,0,3,'MENU',0),
  ('0006','Hamburguesa','Menú hamburguesa',1,'003','2',2,0,1,2,0,2,'BURGER',0),
  ('0007','Vino','Vino de la casa',0,'001','1',3,0,0,0,0,3,'VINO',1);

INSERT INTO `Articulos (Proporciones)` VALUES ('0004','Poco hecho','Al punto','Muy hecho');

INSERT INTO `Articulos (Precios de Venta)` VALUES ('0001','01',1.5), ('0001','02',1.8), ('0002','01',2.2),
  ('0002','02',2.5), ('0003','01',7), ('0004','01',18.5), ('0005','01',12), ('0006','01',9.5);

INSERT INTO `Articulos (Escandallos)` VALUES ('0006','0004',0.25), ('0006','0002',1);

INSERT INTO `HOS Menus` (`Código Artículo`,`Descripción`,`Platos`,`Concepto Plato 1`,`Concepto Plato 2`)
  VALUES ('0005','Menú del día',2,'Primero','Segundo');

INSERT INTO `HOS Menus Desgloses` VALUES ('0005',1,1,'0003'), ('0005',2,2,'0004');

INSERT INTO `HOS Fast Food` VALUES ('0006',1,1,'0004',1,0,0,1), ('0006',2,2,'0002',1,0,0.5,1);

INSERT INTO `HOS Platos automaticos` VALUES ('1','0001',1,1);

INSERT INTO `Empleados` VALUES ('01','Juan Pérez','Juan',5), ('02','Ana García','Ana',0);

INSERT INTO `Combinables Articulos` VALUES ('C1','0002',0.5), ('C1','0007',0);

INSERT INTO `CP Orden Platos` VALUES ('1','Primeros'), ('2','Segundos');

INSERT INTO `CP Conceptos` VALUES ('01','Sin sal'), ('02','Poco hecho');

INSERT INTO `Tarifas` VALUES ('01','Salón',0,1), ('02','Terraza',0,1);

INSERT INTO `Impuestos` VALUES (1,'Exento',0,0), (2,'IVA reducido',10,1.4), (3,'IVA general',21,5.2);

INSERT INTO `Formas de Pago` VALUES ('01','Efectivo',1,0), ('02','Tarjeta',2,1.5), ('03','Vale',3,0);

INSERT INTO `HOS Mesas` VALUES ('1','01',2,1,''), ('2','02',4,1,''), ('3','',0,0,''), ('4','',0,0,''),
  ('5','',0,0,''), ('6','',0,0,'');

INSERT INTO `Tickets - Lineas` (`Número Caja`,`Número Documento`,`Número Serie Arqueo`,`Número Mesa`,`Comensales`,
  `Fecha`,`Código Vendedor`,`Código Almacen`,`Código Tarifa`,`Código Artículo`,`Descripción`,`Descripción Breve`,
  `Código Familia`,`Número Línea`,`Unidades Venta`,`Unidades Stock`,`Precio Venta Neto`,`Importe TOTAL`,`IVA Venta`,
  `Porcentaje impuesto`,`Aparcado Mesa`) VALUES
  ('0001','MESA__1','0001000005','1',2,NOW(),'01','001','01','0001','Agua mineral 50 cl','Agua','001',1,2,2,1.5,3,2,10,1),
  ('0001','MESA__1','0001000005','1',2,NOW(),'01','001','01','0004','Entrecot a la brasa','Entrecot','003',2,1,1,18.5,18.5,2,10,1),
  ('0001','MESA__2','0001000005','2',4,NOW(),'02','001','01','0002','Cerveza de barril','Cerveza','001',1,4,4,2.2,8.8,3,21,1);

INSERT INTO `Tickets - Cabecera` (`Tipo Venta`,`Número Caja`,`Número Documento`,`Número Serie Arqueo`,`Turno`,`Fecha`,`Importe TOTAL`,`Terminado`)
  VALUES ('F','0001','100000007','0001000005',1,NOW(),5.5,1);

INSERT INTO `Tickets - Pie` (`Tipo Venta`,`Número Caja`,`Número Documento`,`Número Justificante`,`Código Forma de Pago`,`Código Grupo de Pago`,`Entregado`)
  VALUES ('F','0001','100000007','0001000041','01',1,5.5);

INSERT INTO `Ticket - Ingresos` VALUES ('0001','0001000039');

INSERT INTO `STOCK` (`Código Almacen`,`Código Artículo`,`Existencias`) VALUES ('001','0001',100), ('001','0004',20);
