-- Schema and seed of the "misi" database (the ministry's school register: municipalities, school groups, public and
-- private schools, postal codes), read through BdItem Misi (alias Servidor10) and the InovarDal.DALMISI classes.
-- Declared types follow Mono.Data.Sqlite's mapping: INT -> Int32, BIT -> Boolean, DATETIME -> DateTime, NVARCHAR -> String.

CREATE TABLE Concelhos_MISI (
  PK_ConcelhoMISI INT PRIMARY KEY NOT NULL,
  CodConc NVARCHAR(4),                        -- municipality code, 4 characters
  Concelho NVARCHAR(100),                     -- municipality name
  IDWinga INT );                              -- municipality code as a number

CREATE TABLE Agrupamentos_MISI (
  PK_AgrupamentoMISI INT PRIMARY KEY NOT NULL,
  Cod_Agrupamento INT,
  Nome_Agrupamento NVARCHAR(200),
  Concelho NVARCHAR(10) );                    -- municipality code

CREATE TABLE Escolas_MISI (
  PK_EscolaMISI INT PRIMARY KEY NOT NULL,
  Cod_Escola INT,
  Nome NVARCHAR(200),
  Agrup_ID INT NULL,                          -- Agrupamentos_MISI.Cod_Agrupamento; NULL for a school outside any group
  Freguesia NVARCHAR(10),                     -- parish code; its first 4 characters are the municipality code
  Sede NVARCHAR(1) COLLATE NOCASE );          -- 'S' for the group's head school

CREATE TABLE EscolasPrivado_MISI (
  PK_EscolaPrivadoMISI INT PRIMARY KEY NOT NULL,
  Codigo NVARCHAR(10),                        -- 8 digits starting with the municipality code
  Designacao NVARCHAR(200) );

CREATE TABLE T_Codigos_Postais (
  PK_CodigoPostal INT PRIMARY KEY NOT NULL,
  Codigo NVARCHAR(4),
  CP3 NVARCHAR(3),
  Localidade NVARCHAR(100) );

INSERT INTO Concelhos_MISI (PK_ConcelhoMISI, CodConc, Concelho, IDWinga) VALUES
  (1, '1110', 'Municipio Teste', 1110),
  (2, '1106', 'Municipio Vizinho', 1106);

INSERT INTO Agrupamentos_MISI (PK_AgrupamentoMISI, Cod_Agrupamento, Nome_Agrupamento, Concelho) VALUES
  (1, 172376, 'Agrupamento de Escolas Teste', '1110'),
  (2, 172431, 'Agrupamento de Escolas do Vale', '1110'),
  (3, 999001, 'Agrupamento de Escolas Vizinho', '1106');

INSERT INTO Escolas_MISI (PK_EscolaMISI, Cod_Escola, Nome, Agrup_ID, Freguesia, Sede) VALUES
  (1, 343901, 'Escola Básica e Secundária Teste', 172376, '111001', 'S'),
  (2, 343902, 'Escola Básica n.º 1 Teste', 172376, '111002', 'N'),
  (3, 343903, 'Jardim de Infância Teste', 172376, '111002', 'N'),
  (4, 344001, 'Escola Secundária do Vale', 172431, '111003', 'S'),
  (5, 344002, 'Escola Básica do Vale', 172431, '111003', 'N'),
  (6, 344003, 'Jardim de Infância do Vale', 172431, '111004', 'N'),
  (7, 345001, 'Escola Artística Teste', NULL, '111001', 'S'),
  (8, 999101, 'Escola Básica e Secundária Vizinha', 999001, '110601', 'S'),
  (9, 999102, 'Escola Básica Vizinha n.º 2', 999001, '110602', 'N'),
  (10, 999201, 'Escola Profissional Vizinha', NULL, '110601', 'S');

INSERT INTO EscolasPrivado_MISI (PK_EscolaPrivadoMISI, Codigo, Designacao) VALUES
  (1, '11100001', 'Colégio Teste'),
  (2, '11060001', 'Colégio Vizinho');

INSERT INTO T_Codigos_Postais (PK_CodigoPostal, Codigo, CP3, Localidade) VALUES
  (1, '4700', '001', 'Localidade Teste'),
  (2, '4700', '123', 'Vila Teste'),
  (3, '4710', '250', 'Aldeia do Vale');
