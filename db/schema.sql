-- Esquema de la base de datos de MDIFra (MySQL / MariaDB, InnoDB).
-- Sin claves ajenas: Inicializar Ficheros vacia las tablas con TRUNCATE.
-- La Empresa de ejemplo la crea AbrirBaseDatos al conectar. Aqui van las filas que el programa da
-- por hechas y nunca crea (RIva 1-3, EstRec 1) y sus filas internas (Iva Exento, FP Contado, ...),
-- con Bloq = 1 como las que las fichas no dejan modificar ni eliminar; AbrirBaseDatos las encuentra
-- por su nombre.

CREATE TABLE Empresa (
  Emp_Id INT AUTO_INCREMENT PRIMARY KEY,
  Cuenta VARCHAR(62), Nombre VARCHAR(30), Apellido1 VARCHAR(15), Apellido2 VARCHAR(15),
  Direccion VARCHAR(50), CodPostal VARCHAR(5), Poblacion VARCHAR(30), Provincia VARCHAR(30),
  NIF VARCHAR(10), Telefono1 VARCHAR(12), Telefono2 VARCHAR(12), WWW VARCHAR(50), Email VARCHAR(50),
  Banco VARCHAR(20), BIC VARCHAR(11), IBAN VARCHAR(34), EmpAsJuridica TINYINT(1), Ret DOUBLE,
  YearConta INT, CtaBanco_Id INT NULL, Iva_Id INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE CtaBanco (
  CtaBanco_Id INT AUTO_INCREMENT PRIMARY KEY,
  Banco VARCHAR(20), BIC VARCHAR(11), IBAN VARCHAR(34), SufijoRecibos VARCHAR(3)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Iva (
  Iva_Id INT AUTO_INCREMENT PRIMARY KEY,
  Nombre VARCHAR(30), Iva DOUBLE, Rec DOUBLE, Bloq TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE RIva (
  RIva_Id INT AUTO_INCREMENT PRIMARY KEY,
  Nombre VARCHAR(30)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE FP (
  FP_Id INT AUTO_INCREMENT PRIMARY KEY,
  Nombre VARCHAR(30), Plazos INT, PDias INT, MDias INT, DM VARCHAR(4), Bloq TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE CoIngresos (
  CoIng_Id INT AUTO_INCREMENT PRIMARY KEY,
  Nombre VARCHAR(30), Bloq TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE CoGastos (
  CoGas_Id INT AUTO_INCREMENT PRIMARY KEY,
  Nombre VARCHAR(30), Bloq TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Familias (
  Fam_Id INT AUTO_INCREMENT PRIMARY KEY,
  Nombre VARCHAR(30), Nemo VARCHAR(10) NULL, Bloq TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Productos (
  Prod_Id INT AUTO_INCREMENT PRIMARY KEY,
  Codigo VARCHAR(9), Nombre VARCHAR(50), Unidades DOUBLE, Precio DOUBLE, Dto INT,
  Iva_Id INT, Fam_Id INT, Bloq TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Clientes (
  Cl_Id INT AUTO_INCREMENT PRIMARY KEY,
  Codigo VARCHAR(9) NOT NULL UNIQUE, Cuenta VARCHAR(62), Nombre VARCHAR(30), Apellido1 VARCHAR(15),
  Apellido2 VARCHAR(15), Direccion VARCHAR(50), CodPostal VARCHAR(5), Poblacion VARCHAR(30),
  Provincia VARCHAR(30), NIF VARCHAR(10), Telefono1 VARCHAR(12), Telefono2 VARCHAR(12),
  WWW VARCHAR(50), Email VARCHAR(50), Banco VARCHAR(15), BIC VARCHAR(11), IBAN VARCHAR(34),
  MandatoRef VARCHAR(35), MandatoFecha DATE, FP_Id INT, RIva_Id INT, CoIng_Id INT, dtCom INT,
  ImpAlbValor TINYINT(1), NCopAlb INT, NCopFra INT, CliAsJuridica TINYINT(1),
  ObservInt VARCHAR(255), ObservAlb VARCHAR(255), ObservFra VARCHAR(255)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Proveedores (
  Pr_Id INT AUTO_INCREMENT PRIMARY KEY,
  Codigo VARCHAR(9), Cuenta VARCHAR(62), Nombre VARCHAR(30), Apellido1 VARCHAR(15),
  Apellido2 VARCHAR(15), Direccion VARCHAR(50), CodPostal VARCHAR(5), Poblacion VARCHAR(30),
  Provincia VARCHAR(30), NIF VARCHAR(10), Telefono1 VARCHAR(12), Telefono2 VARCHAR(12),
  WWW VARCHAR(50), Email VARCHAR(50), Banco VARCHAR(15), BIC VARCHAR(11), IBAN VARCHAR(34),
  FP_Id INT, RIva_Id INT, CoGas_Id INT, dtCom INT, ImpAlbValor TINYINT(1), NCopAlb INT,
  NCopFra INT, PrAsJuridica TINYINT(1), ObservInt VARCHAR(255), ObservAlb VARCHAR(255),
  ObservFra VARCHAR(255)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Albaranes (
  Alb_Id INT AUTO_INCREMENT PRIMARY KEY,
  Numero INT, Fecha DATE, Cl_Id INT, Base DOUBLE, IVA INT, CuotaIVA DOUBLE, Importe DOUBLE,
  ObservAlb VARCHAR(255), ObservAlbImpr VARCHAR(255), ObservFra VARCHAR(255),
  Sel TINYINT(1), Impr TINYINT(1), FP_Id INT, RIva_Id INT, FraNum INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Facturas (
  Fra_Id INT AUTO_INCREMENT PRIMARY KEY,
  Numero INT UNIQUE, Fecha DATE, Cl_Id INT, Base DOUBLE, IVA INT, CuotaIVA DOUBLE NULL,
  Ret DOUBLE NULL, ImpRet DOUBLE NULL, Importe DOUBLE NULL,
  ObservFra VARCHAR(255), ObservFraImpr VARCHAR(255), Sel TINYINT(1), Impr TINYINT(1),
  Conta TINYINT(1), FP_Id INT, RIva_Id INT
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Detalles (
  Det_Id INT AUTO_INCREMENT PRIMARY KEY,
  LineaAlb INT, LineaFra INT, Fam_Id INT, Prod_Id INT, Concepto VARCHAR(50), Unidades DOUBLE,
  Precio DOUBLE, Dto INT, Importe DOUBLE, Iva_Id INT, Fra_Id INT NULL, Alb_Id INT NULL,
  Doc VARCHAR(1)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE CFra (
  CFra_Id INT AUTO_INCREMENT PRIMARY KEY,
  Nombre VARCHAR(50), Doc VARCHAR(1)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE CDFra (
  CDFra_Id INT AUTO_INCREMENT PRIMARY KEY,
  CFra_Id INT, Linea INT, Fam_Id INT, Prod_Id INT, Concepto VARCHAR(50), Unidades DOUBLE,
  Precio DOUBLE, Dto INT, Importe DOUBLE, Iva_Id INT, Doc VARCHAR(1), Pos VARCHAR(10)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE EstRec (
  ER_Id INT AUTO_INCREMENT PRIMARY KEY,
  Nombre VARCHAR(30)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Recibos (
  Rec_Id INT AUTO_INCREMENT PRIMARY KEY,
  Numero VARCHAR(25), Cl_Id INT, Fra_Id INT, LibIng_Id INT, Importe DOUBLE, Lugar VARCHAR(30),
  Fecha DATE, Vto DATE, NPlazo INT, TPlazo INT, Sel TINYINT(1), Impr TINYINT(1), ER_Id INT,
  Rem_Id INT NULL, Obs VARCHAR(255)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Remesas (
  Rem_Id INT AUTO_INCREMENT PRIMARY KEY,
  Numero VARCHAR(25), NumRec INT, Importe DOUBLE, CtaBanco_Id INT, FechaCreacion DATETIME,
  FechaVto DATE, MsgId VARCHAR(35), Servicio VARCHAR(10), ServLocal VARCHAR(10),
  Financiada TINYINT(1), ER_Id INT
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE LibIngresos (
  LibIng_Id INT AUTO_INCREMENT PRIMARY KEY,
  Fecha DATE, Numero VARCHAR(25), Cl_Id INT, Concepto VARCHAR(50), Base DOUBLE, IVA INT,
  CuotaIVA DOUBLE, Ret DOUBLE, ImpRet DOUBLE, Importe DOUBLE, CoIng_Id INT, Sel TINYINT(1)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE LIIva (
  LIIva_Id INT AUTO_INCREMENT PRIMARY KEY,
  LibIng_Id INT, Iva_Id INT, Base DOUBLE, CuotaIva DOUBLE, Recargo DOUBLE
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE LibGastos (
  LibGas_Id INT AUTO_INCREMENT PRIMARY KEY,
  Fecha DATE, Numero VARCHAR(25), Pr_Id INT, Concepto VARCHAR(50), Base DOUBLE, IVA INT,
  CuotaIVA DOUBLE, Ret DOUBLE, ImpRet DOUBLE, Importe DOUBLE, CoGas_Id INT, Sel TINYINT(1)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE LGIva (
  LGIva_Id INT AUTO_INCREMENT PRIMARY KEY,
  LibGas_Id INT, Iva_Id INT, Base DOUBLE, CuotaIva DOUBLE, Recargo DOUBLE
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE Inmov (
  Inmov_Id INT AUTO_INCREMENT PRIMARY KEY,
  Codigo VARCHAR(9), Nombre VARCHAR(50), Pr_Id INT, ProvNFactura VARCHAR(25),
  ProvFechaFactura DATE, FechaInicioAmort DATE, CientoAmort INT, ValorInicial DOUBLE,
  ValorAmort DOUBLE, ValorPdte DOUBLE, FechaBaja DATE, Sel TINYINT(1), ObservInmov VARCHAR(255)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE LAmort (
  LAmort_Id INT AUTO_INCREMENT PRIMARY KEY,
  Inmov_Id INT, Fecha DATE, CientoAmort INT, Importe DOUBLE
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

INSERT INTO RIva (RIva_Id, Nombre) VALUES (1, 'Normal'), (2, 'Recargo de Equivalencia'), (3, 'Exento');
INSERT INTO EstRec (ER_Id, Nombre) VALUES (1, 'Pendiente');
INSERT INTO Iva (Iva_Id, Nombre, Iva, Rec, Bloq) VALUES (1, 'Exento', 0, 0, 1);
INSERT INTO FP (FP_Id, Nombre, Plazos, PDias, MDias, DM, Bloq) VALUES (1, 'Contado', 1, 0, 0, 'D', 1);
INSERT INTO CoIngresos (CoIng_Id, Nombre, Bloq) VALUES (1, 'Venta de Mercaderias', 1);
INSERT INTO CoGastos (CoGas_Id, Nombre, Bloq) VALUES (1, 'Compras de Mercaderias', 1);
INSERT INTO Familias (Fam_Id, Nombre, Bloq) VALUES (1, 'TEXT', 1);
INSERT INTO Productos (Prod_Id, Codigo, Nombre, Unidades, Precio, Dto, Iva_Id, Fam_Id, Bloq) VALUES (1, 'TXT000000', 'TEXTO', 0, 0, 0, 1, 1, 1);
