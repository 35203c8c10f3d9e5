-- Stand-in data for the maker's InovarServices library, basico database: tables only those services read.
-- M_DisciplinaMatricula: the subjects an enrolment takes (MatriculaService.VerificarMatriculaTemMoral,
-- GetLinguasEstrangeiras); LinguaEstrangeira names the foreign-language slot ('LEI', 'LEII') or is NULL.
CREATE TABLE M_DisciplinaMatricula (
  PK_DisciplinaMatricula INT PRIMARY KEY NOT NULL,
  FK_Matricula INT,                           -- M_Matricula
  FK_Disciplina INT,                          -- C_Disciplina
  LinguaEstrangeira NVARCHAR(5) );

-- C_Disciplina: 1 Educação Moral e Religiosa, 2 Inglês, 3 Francês, 4 Espanhol, 5 Alemão.
INSERT INTO M_DisciplinaMatricula (PK_DisciplinaMatricula, FK_Matricula, FK_Disciplina, LinguaEstrangeira) VALUES
  (1, 3, 2, 'LEI'),
  (2, 4, 2, 'LEI'),
  (3, 5, 2, 'LEI'),
  (4, 6, 2, 'LEI'), (5, 6, 1, NULL),
  (6, 7, 2, 'LEI'), (7, 7, 3, 'LEII'), (8, 7, 1, NULL),
  (9, 8, 2, 'LEI'), (10, 8, 4, 'LEII'),
  (11, 9, 2, 'LEI'), (12, 9, 3, 'LEII'), (13, 9, 1, NULL),
  (14, 10, 2, 'LEI'), (15, 10, 4, 'LEII'),
  (16, 15, 2, 'LEI'), (17, 15, 3, 'LEII'), (18, 15, 1, NULL),
  (19, 16, 2, 'LEI'), (20, 16, 4, 'LEII');

-- M_MatriculaDadosEncEdu: the guardian's home and work addresses as typed in the enrolment questionnaire of a school
-- year (MatriculasDadosExtra_Service.GetRegistoDadosEE); postal codes are free text.
CREATE TABLE M_MatriculaDadosEncEdu (
  PK_MatriculaDadosEncEdu INT PRIMARY KEY NOT NULL,
  IdAluno INT,                                -- ident.I_IdentAluno
  AnoLetivo INT,
  Morada NVARCHAR(200),
  CodPostal NVARCHAR(100),
  MoradaTrabalho NVARCHAR(200),
  CodPostalTrabalho NVARCHAR(100) );

INSERT INTO M_MatriculaDadosEncEdu (PK_MatriculaDadosEncEdu, IdAluno, AnoLetivo, Morada, CodPostal, MoradaTrabalho, CodPostalTrabalho) VALUES
  (1, 1, 2020, 'Avenida Central, 25', '4700-123 Vila Teste', 'Rua do Comércio, 2', '4700-001 Localidade Teste'),
  (2, 3, 2020, 'Rua das Flores, 10', '4700-001 Localidade Teste', NULL, NULL),
  (3, 7, 2020, NULL, NULL, 'Zona Industrial, Lote 4', '4710 Aldeia do Vale'),
  (4, 8, 2021, 'Rua do Sol, 12', '4700-001 Localidade Teste', 'Hospital Central, Piso 2', '4710-250 Aldeia do Vale'),
  (5, 9, 2021, 'Rua da Escola, 44', '4700-123 Vila Teste', NULL, NULL);
