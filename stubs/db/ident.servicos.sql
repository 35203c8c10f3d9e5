-- Stand-in data for the maker's InovarServices library, ident database: tables only those services read.
-- D_Escola: the school's configuration row (EscolaService.Get_DadosEscola, DaListaEscolaAgrupamento).
CREATE TABLE D_Escola (
  PK_Escola INT PRIMARY KEY NOT NULL,
  CodigoEscola NVARCHAR(10),               -- the school group's (agrupamento's) ministry code
  CodigoMunicipio NVARCHAR(10),
  EndpointCentralMatriculas NVARCHAR(200),
  AppKey NVARCHAR(100) );
INSERT INTO D_Escola (PK_Escola, CodigoEscola, CodigoMunicipio, EndpointCentralMatriculas, AppKey)
  VALUES (1, '172376', '1110', 'http://127.0.0.1:8765', 'chave-172376');

-- D_TipoDocIdent: identity-document types (UtilService.DaTipoIdentificacao); ids as I_IdentAluno.Id_TipoDocIdent.
CREATE TABLE D_TipoDocIdent (
  PK_TipoDocIdent INT PRIMARY KEY NOT NULL,
  Descricao NVARCHAR(50) );
INSERT INTO D_TipoDocIdent (PK_TipoDocIdent, Descricao) VALUES
  (0, 'Outro'),
  (1, 'Bilhete de Identidade'),
  (2, 'Cédula Pessoal'),
  (3, 'Passaporte'),
  (4, 'Autorização de Residência'),
  (5, 'Cartão de Cidadão');
