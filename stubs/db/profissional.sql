-- Schema and seed of the "profissional" database (vocational courses), read through BdItem Profissional. Its
-- M_Turma / M_Matricula / M_OfertaCurricular differ from basico's: pupils reach their class through
-- M_LinhaMatricula -> M_OfertaTurno -> M_OfertaCurricular. Pupils and guardians live in ident.
-- Declared types follow Mono.Data.Sqlite's mapping: INT -> Int32, BIT -> Boolean, DATETIME -> DateTime, NVARCHAR -> String.

CREATE TABLE M_Turma (
  PK_Turma INT PRIMARY KEY NOT NULL,
  FK_EscolaAgrupamento INT,                   -- ident.D_EscolasAgrupamento
  AnoLectivo INT,
  FK_Ano INT,                                 -- ident.D_NomeAnoEscolar
  Designacao NVARCHAR(50) );

CREATE TABLE M_OfertaCurricular (
  PK_OfertaCurricular INT PRIMARY KEY NOT NULL,
  FK_Turma INT );

CREATE TABLE M_OfertaTurno (
  PK_OfertaTurno INT PRIMARY KEY NOT NULL,
  FK_OfertaCurricular INT );

CREATE TABLE M_LinhaMatricula (
  PK_LinhaMatricula INT PRIMARY KEY NOT NULL,
  FK_OfertaTurno INT,
  FK_Matricula INT );

CREATE TABLE M_Matricula (
  PK_Matricula INT PRIMARY KEY NOT NULL,
  FK_Aluno INT,                               -- ident.I_IdentAluno
  EncarregadoEducacao INT,                    -- ident.D_EncarregadoEducacao
  FK_SituacaoMatricula INT );                 -- 1 active

INSERT INTO M_Turma (PK_Turma, FK_EscolaAgrupamento, AnoLectivo, FK_Ano, Designacao) VALUES
  (301, 1, 2020, 15, 'TGEI2'),
  (302, 1, 2020, 14, 'TAI1');

INSERT INTO M_OfertaCurricular (PK_OfertaCurricular, FK_Turma) VALUES (1, 301), (2, 302);
INSERT INTO M_OfertaTurno (PK_OfertaTurno, FK_OfertaCurricular) VALUES (1, 1), (2, 2);
INSERT INTO M_Matricula (PK_Matricula, FK_Aluno, EncarregadoEducacao, FK_SituacaoMatricula) VALUES
  (1, 14, 1, 1),
  (2, 15, 12, 1);
INSERT INTO M_LinhaMatricula (PK_LinhaMatricula, FK_OfertaTurno, FK_Matricula) VALUES (1, 1, 1), (2, 2, 2);
