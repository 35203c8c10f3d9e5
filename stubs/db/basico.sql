-- Schema and seed of the "basico" database (enrolments of basic and secondary education), read through BdItem
-- Basico (aliases ENSINOBASICO, BDEnsinoBasico, ADesenvolvimento, Servidor2, AreaAluno) and InovarDal.DALENSINOBASICO.
-- Declared types follow Mono.Data.Sqlite's mapping: INT -> Int32, BIT -> Boolean, DATETIME -> DateTime, NVARCHAR -> String.
-- Curricular-year codes (FK_Nivel, FK_Ano): 1-4 pre-school, 5-13 the 1st to 9th year, 14-16 the 10th to 12th year.

CREATE TABLE M_Turma (
  PK_Turma INT PRIMARY KEY NOT NULL,
  FK_Escola INT,                              -- ident.D_EscolasAgrupamento
  AnoLectivo INT,
  FK_Ano INT,                                 -- ident.D_NomeAnoEscolar
  Designacao NVARCHAR(50) );

CREATE TABLE M_Matricula (
  PK_Matricula INT PRIMARY KEY NOT NULL,
  FK_Aluno INT,                               -- ident.I_IdentAluno
  FK_Turma INT,
  FK_Nivel INT,
  CEI BIT,
  ReduzTurma INT,                             -- 0/1
  FK_EncarregadoEducacao INT,                 -- ident.D_EncarregadoEducacao
  TransitaExtenso NVARCHAR(50),
  FK_SituacaoDaMatricula INT,                 -- 1 active, 2 annulled, 3 transferred
  EscalaoAbonoFamilia INT,
  EscalaoAse NVARCHAR(5),
  DataMatricula DATETIME );

CREATE TABLE M_OfertaCurricular (
  PK_OfertaCurricular INT PRIMARY KEY NOT NULL,
  FK_Turma INT,
  FK_MatrizCurricular INT );

CREATE TABLE C_MatrizCurricular (
  PK_MatrizCurricular INT PRIMARY KEY NOT NULL,
  FK_Curso INT );

CREATE TABLE C_Curso (
  PK_Curso INT PRIMARY KEY NOT NULL,
  Codigo_Interno INT,
  NomeCurso NVARCHAR(200) );

CREATE TABLE M_AvaliacaoMatriculaTurma (
  PK_AvaliacaoMatriculaTurma INT PRIMARY KEY NOT NULL,
  FK_Matricula INT,
  FK_Turma INT,
  FK_AvaliacaoMatricula INT );               -- c_TipoAvaliacaoSecundario

CREATE TABLE c_TipoAvaliacaoSecundario (
  PK_TipoAvaliacaoSecundario INT PRIMARY KEY NOT NULL,
  Descricao NVARCHAR(50) );

CREATE TABLE M_RenovacaoMatricula10ano (
  PK_RenovacaoMatricula10ano INT PRIMARY KEY NOT NULL,
  FK_Matricula INT,
  Id_Curso INT );                             -- C_Curso

CREATE TABLE C_Disciplina (
  PK_Disciplina INT PRIMARY KEY NOT NULL,
  NomeExtenso NVARCHAR(200) );

INSERT INTO C_Curso (PK_Curso, Codigo_Interno, NomeCurso) VALUES
  (1, 480, 'Ensino Pré-Escolar'),
  (2, 521, '1.º Ciclo do Ensino Básico'),
  (3, 276, '2.º Ciclo do Ensino Básico'),
  (4, 277, '3.º Ciclo do Ensino Básico'),
  (5, 278, 'Ensino Secundário, Ciências e Tecnologias'),
  (6, 280, 'Ensino Secundário, Línguas e Humanidades'),
  (7, 5222, 'Técnico de Apoio à Infância');

INSERT INTO C_MatrizCurricular (PK_MatrizCurricular, FK_Curso) VALUES
  (1, 1), (2, 2), (3, 3), (4, 4), (5, 5), (6, 6), (7, 7);

-- Classes of 2020 (the year in progress, the session's) and 2021 (the central's year). FK_Escola: 1 EB/ES Teste, 2 EB n.º 1 Teste, 3 JI Teste.
INSERT INTO M_Turma (PK_Turma, FK_Escola, AnoLectivo, FK_Ano, Designacao) VALUES
  (101, 3, 2020, 4, 'A'),
  (102, 2, 2020, 8, 'A'),
  (103, 1, 2020, 9, 'A'),
  (104, 1, 2020, 13, 'A'),
  (105, 1, 2020, 14, 'CT1'),
  (106, 1, 2020, 16, 'CT1'),
  (107, 2, 2020, 5, 'A'),
  (108, 1, 2020, 14, 'TAI1'),
  (201, 1, 2021, 15, 'LH1'),
  (202, 1, 2021, 14, 'CT1');

INSERT INTO M_OfertaCurricular (PK_OfertaCurricular, FK_Turma, FK_MatrizCurricular) VALUES
  (1, 101, 1), (2, 102, 2), (3, 103, 3), (4, 104, 4), (5, 105, 5), (6, 106, 5), (7, 107, 2), (8, 108, 7),
  (9, 201, 6), (10, 202, 5);

INSERT INTO M_Matricula (PK_Matricula, FK_Aluno, FK_Turma, FK_Nivel, CEI, ReduzTurma, FK_EncarregadoEducacao, TransitaExtenso, FK_SituacaoDaMatricula, EscalaoAbonoFamilia, EscalaoAse, DataMatricula) VALUES
  (1, 1, 101, 4, 0, 0, 2, 'Transita', 1, 1, 'A', '2020-07-01 00:00:00'),
  (2, 2, 101, 3, 0, 0, 1, 'Transita', 1, 2, 'B', '2020-07-02 00:00:00'),
  (3, 3, 102, 8, 0, 0, 1, 'Transita', 1, 2, 'B', '2020-07-02 00:00:00'),
  (4, 4, 102, 8, 0, 1, 3, 'Transita', 1, 0, '', '2020-07-03 00:00:00'),
  (5, 5, 103, 9, 0, 0, 4, 'Não Transita', 1, 3, '', '2020-07-03 00:00:00'),
  (6, 6, 103, 9, 0, 0, 5, 'Transita', 1, 0, '', '2020-07-04 00:00:00'),
  (7, 7, 104, 13, 0, 0, 1, 'Aprovado', 1, 2, 'B', '2020-07-02 00:00:00'),
  (8, 8, 104, 13, 1, 1, 6, 'Aprovado', 1, 1, 'A', '2020-07-06 00:00:00'),
  (9, 9, 105, 14, 0, 0, 7, 'Transita', 1, 0, '', '2020-07-07 00:00:00'),
  (10, 10, 105, 14, 0, 0, 8, 'Não Transita', 1, 0, '', '2020-07-07 00:00:00'),
  (11, 11, 106, 16, 0, 0, 9, 'Concluiu', 1, 0, '', '2020-07-08 00:00:00'),
  (12, 12, 107, 5, 0, 0, 10, 'Transita', 1, 1, 'A', '2020-07-08 00:00:00'),
  (13, 13, 102, 8, 0, 0, 11, 'Transita', 3, 0, '', '2020-07-09 00:00:00'),
  (14, 16, 108, 14, 0, 0, 13, 'Transita', 1, 0, '', '2020-07-09 00:00:00'),
  (17, 17, 107, 5, 0, 0, 14, 'Retido', 1, 0, '', '2020-07-10 00:00:00'),
  (15, 9, 201, 15, 0, 0, 7, NULL, 1, 0, '', '2021-07-10 00:00:00'),
  (16, 8, 202, 14, 1, 1, 6, NULL, 1, 1, 'A', '2021-07-12 00:00:00');

INSERT INTO c_TipoAvaliacaoSecundario (PK_TipoAvaliacaoSecundario, Descricao) VALUES
  (1, 'Aprovado'), (2, 'Não Aprovado'), (3, 'Progride'), (4, 'Não Progride');

-- Assessments of the 2020 secondary enrolments (1 and 3 are a pass).
INSERT INTO M_AvaliacaoMatriculaTurma (PK_AvaliacaoMatriculaTurma, FK_Matricula, FK_Turma, FK_AvaliacaoMatricula) VALUES
  (1, 9, 105, 1), (2, 10, 105, 2), (3, 11, 106, 1), (4, 14, 108, 3);

-- Enrolment 9 (10th year, Ciências e Tecnologias) renewed into Línguas e Humanidades.
INSERT INTO M_RenovacaoMatricula10ano (PK_RenovacaoMatricula10ano, FK_Matricula, Id_Curso) VALUES
  (1, 9, 6);

INSERT INTO C_Disciplina (PK_Disciplina, NomeExtenso) VALUES
  (1, 'Educação Moral e Religiosa'),
  (2, 'Inglês'),
  (3, 'Francês'),
  (4, 'Espanhol'),
  (5, 'Alemão'),
  (6, 'Geometria Descritiva A'),
  (7, 'Biologia e Geologia'),
  (8, 'Física e Química A'),
  (9, 'História A'),
  (10, 'Geografia A'),
  (11, 'Economia A'),
  (12, 'Matemática Aplicada às Ciências Sociais');
