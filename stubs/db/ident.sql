-- Schema and seed of the school's "ident" database (identification data of the group), the SQL Server database
-- that BdItem Ident (aliases BDIdent, MCI, Agrupamento, Servidor9) and the InovarDal.DALIDENT classes read.
-- Declared types follow Mono.Data.Sqlite's mapping: INT -> Int32, BIT -> Boolean, DATETIME -> DateTime, NVARCHAR -> String.

CREATE TABLE I_IdentAluno (
  PK_IdentAluno INT PRIMARY KEY NOT NULL,
  NumeroProcesso INT,
  Nome NVARCHAR(200),
  Residencia NVARCHAR(200),
  Id_Codigo_Postal INT,                       -- misi.T_Codigos_Postais
  Nascimento DATETIME,
  Id_TipoDocIdent INT,                        -- 1 BI, 2 student number, 3 passport, 4 residence permit, 5 citizen card
  OutroDocIdent NVARCHAR(50) COLLATE NOCASE,  -- document number
  NFiscal INT,
  Pai NVARCHAR(200),
  Mae NVARCHAR(200) );

CREATE TABLE D_EscolasAgrupamento (
  PK_EscolaAgrupamento INT PRIMARY KEY NOT NULL,
  CodigoEscolaMISI NVARCHAR(10),              -- misi.Escolas_MISI.Cod_Escola, as text
  NomeEscola NVARCHAR(200),
  Activa BIT );

CREATE TABLE D_EncarregadoEducacao (
  PK_EncarregadoEducacao INT PRIMARY KEY NOT NULL,
  Nome NVARCHAR(200),
  NIF NVARCHAR(9),
  Residencia NVARCHAR(200),
  FK_CodigoPostal INT );                      -- misi.T_Codigos_Postais

CREATE TABLE D_NomeAnoEscolar (               -- ids are the curricular-year codes of M_Matricula.FK_Nivel / M_Turma.FK_Ano
  PK_NomeAnoEscolar INT PRIMARY KEY NOT NULL,
  Designacao NVARCHAR(100),
  NomeAbreviadoParaTurma NVARCHAR(20) );

-- The own group 172376: its three schools.
INSERT INTO D_EscolasAgrupamento (PK_EscolaAgrupamento, CodigoEscolaMISI, NomeEscola, Activa) VALUES
  (1, '343901', 'Escola Básica e Secundária Teste', 1),
  (2, '343902', 'Escola Básica n.º 1 Teste', 1),
  (3, '343903', 'Jardim de Infância Teste', 1);

-- 1 = pre-school (2-4 its age groups), 5-13 = 1st-9th year, 14-16 = 10th-12th year. A school year's Designacao is its
-- bare number: the sibling search shows it as "<n>º <class>" and the line editor's year boxes (ckb1..ckb12) match it.
INSERT INTO D_NomeAnoEscolar (PK_NomeAnoEscolar, Designacao, NomeAbreviadoParaTurma) VALUES
  (1, 'Educação Pré-Escolar', 'PE'),
  (2, 'Pré-Escolar 3 anos', 'PE3'),
  (3, 'Pré-Escolar 4 anos', 'PE4'),
  (4, 'Pré-Escolar 5 anos', 'PE5'),
  (5, '1', '1.º'),
  (6, '2', '2.º'),
  (7, '3', '3.º'),
  (8, '4', '4.º'),
  (9, '5', '5.º'),
  (10, '6', '6.º'),
  (11, '7', '7.º'),
  (12, '8', '8.º'),
  (13, '9', '9.º'),
  (14, '10', '10.º'),
  (15, '11', '11.º'),
  (16, '12', '12.º');

INSERT INTO D_EncarregadoEducacao (PK_EncarregadoEducacao, Nome, NIF, Residencia, FK_CodigoPostal) VALUES
  (1, 'Maria da Conceição Gonçalves', '210000001', 'Rua das Flores, 10', 1),
  (2, 'Carlos Sousa Martins', '210000002', 'Avenida Central, 25', 2),
  (3, 'Fernanda Antunes', '210000003', 'Travessa do Moinho, 3', 1),
  (4, 'José Ferreira Lopes', '210000004', 'Rua Nova, 7', 3),
  (5, 'Teresa Simões', '210000005', 'Largo da Igreja, 1', 2),
  (6, 'Paulo Ribeiro Costa', '210000006', 'Rua do Sol, 12', 1),
  (7, 'Luísa Magalhães', '210000007', 'Rua da Escola, 44', 2),
  (8, 'António Vieira', '210000008', 'Rua do Vale, 9', 3),
  (9, 'Rosa Nunes', '210000009', 'Rua Direita, 15', 1),
  (10, 'Vítor Fonseca', '210000010', 'Praceta das Oliveiras, 2', 2),
  (11, 'Graça Moura', '210000011', 'Rua do Castelo, 5', 1),
  (12, 'Helena Correia', '210000012', 'Rua do Rio, 30', 3),
  (13, 'Manuel Teixeira', '210000013', 'Rua da Fonte, 8', 2),
  (14, 'Sónia Lemos', '210000014', 'Rua do Pinhal, 21', 3);

-- Pupils. The Gonçalves siblings (2, 3, 7, 14) share parents and guardian; 14 is in the vocational database.
INSERT INTO I_IdentAluno (PK_IdentAluno, NumeroProcesso, Nome, Residencia, Id_Codigo_Postal, Nascimento, Id_TipoDocIdent, OutroDocIdent, NFiscal, Pai, Mae) VALUES
  (1, 1001, 'Beatriz Sousa Martins', 'Avenida Central, 25', 2, '2015-03-10 00:00:00', 5, '31000001 0 ZZ1', 271000001, 'Carlos Sousa Martins', 'Joana Sousa'),
  (2, 1002, 'Tomás Conceição Gonçalves', 'Rua das Flores, 10', 1, '2016-06-01 00:00:00', 5, '31000002 1 ZZ2', 271000002, 'Joaquim Gonçalves', 'Maria da Conceição Gonçalves'),
  (3, 1003, 'Inês Conceição Gonçalves', 'Rua das Flores, 10', 1, '2011-02-14 00:00:00', 5, '31000003 2 ZZ3', 271000003, 'Joaquim Gonçalves', 'Maria da Conceição Gonçalves'),
  (4, 1004, 'Rui Pedro Antunes', 'Travessa do Moinho, 3', 1, '2011-09-30 00:00:00', 1, '12345678', 271000004, 'Rui Antunes', 'Fernanda Antunes'),
  (5, 1005, 'Diogo Ferreira Lopes', 'Rua Nova, 7', 3, '2009-11-05 00:00:00', 5, '31000005 4 ZZ5', 271000005, 'José Ferreira Lopes', 'Ana Ferreira'),
  (6, 1006, 'Marta Simões Araújo', 'Largo da Igreja, 1', 2, '2010-04-22 00:00:00', 5, '31000006 5 ZZ6', 271000006, 'Nuno Araújo', 'Teresa Simões'),
  (7, 1007, 'João Conceição Gonçalves', 'Rua das Flores, 10', 1, '2006-01-19 00:00:00', 5, '31000007 6 ZZ7', 271000007, 'Joaquim Gonçalves', 'Maria da Conceição Gonçalves'),
  (8, 1008, 'Sofia Ribeiro Costa', 'Rua do Sol, 12', 1, '2006-07-08 00:00:00', 5, '31000008 7 ZZ8', 271000008, 'Paulo Ribeiro Costa', 'Clara Ribeiro'),
  (9, 1009, 'André Magalhães Pinto', 'Rua da Escola, 44', 2, '2005-05-17 00:00:00', 5, '31000009 8 ZZ9', 271000009, 'Jorge Pinto', 'Luísa Magalhães'),
  (10, 1010, 'Catarina Luís Vieira', 'Rua do Vale, 9', 3, '2005-10-02 00:00:00', 5, '31000010 9 ZY1', 271000010, 'António Vieira', 'Isabel Luís'),
  (11, 1011, 'Pedro Álvares Nunes', 'Rua Direita, 15', 1, '2003-12-12 00:00:00', 5, '31000011 0 ZY2', 271000011, 'Fernando Álvares', 'Rosa Nunes'),
  (12, 1012, 'Leonor Matos Fonseca', 'Praceta das Oliveiras, 2', 2, '2013-08-25 00:00:00', 5, '31000012 1 ZY3', 271000012, 'Vítor Fonseca', 'Sara Matos'),
  (13, 1013, 'Henrique Batista Moura', 'Rua do Castelo, 5', 1, '2011-03-03 00:00:00', 5, '31000013 2 ZY4', 271000013, 'Rui Batista', 'Graça Moura'),
  (14, 1014, 'Miguel Conceição Gonçalves', 'Rua das Flores, 10', 1, '2004-09-09 00:00:00', 5, '31000014 3 ZY5', 271000014, 'Joaquim Gonçalves', 'Maria da Conceição Gonçalves'),
  (15, 1015, 'Ana Rita Correia', 'Rua do Rio, 30', 3, '2005-02-28 00:00:00', 3, 'P1234567', 271000015, 'Mário Correia', 'Helena Correia'),
  (16, 1016, 'Rafael Gaspar Teixeira', 'Rua da Fonte, 8', 2, '2005-06-30 00:00:00', 5, '31000016 5 ZY7', 271000016, 'Manuel Teixeira', 'Lúcia Gaspar'),
  (17, 1017, 'Gonçalo Lemos Barros', 'Rua do Pinhal, 21', 3, '2014-01-15 00:00:00', 5, '31000017 6 ZY8', 271000017, 'Artur Barros', 'Sónia Lemos');
