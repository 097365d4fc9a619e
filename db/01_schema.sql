-- The school's databases (Inovar, MISI, ident, ensino básico), which the program reads on SQL Server, as one
-- PostgreSQL database: schema dbo, names unquoted. The vocational database (profissional) has tables of the
-- same names with other columns: they live in schema profissional, which its connection puts first on the
-- search path. Loaded by scripts/services.sh on every start: drops and recreates both schemas.
\set ON_ERROR_STOP on
SET client_min_messages = warning;
DROP SCHEMA IF EXISTS dbo CASCADE;
DROP SCHEMA IF EXISTS profissional CASCADE;
CREATE SCHEMA dbo;
CREATE SCHEMA profissional;
CREATE EXTENSION IF NOT EXISTS unaccent SCHEMA public;
SELECT format('ALTER DATABASE %I SET search_path = dbo, public', current_database()) \gexec
SET search_path = dbo, public;

-- SQL Server's isnull(a, b).
CREATE FUNCTION isnull(anyelement, anyelement) RETURNS anyelement LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)';

-- The school this program runs for (InovarServices.GLOBAL_.EscolaService.Get_DadosEscola).
CREATE TABLE Escola (
    Pk_Escola integer PRIMARY KEY,
    CodigoEscola varchar(10),            -- MISI code of the group (agrupamento)
    CodigoMunicipio varchar(10),
    EndpointCentralMatriculas varchar(200),
    AppKey varchar(100)
);

-- MISI: groups, public and private schools, municipalities, postcodes.
CREATE TABLE Agrupamentos_MISI (
    Pk_AgrupamentoMISI serial PRIMARY KEY,
    Cod_Agrupamento integer NOT NULL,
    Nome_Agrupamento varchar(200),
    Concelho varchar(10)                 -- municipality code as text; NULL or '' for unknown
);
CREATE TABLE Escolas_MISI (
    Pk_EscolaMISI serial PRIMARY KEY,
    Cod_Escola integer NOT NULL,
    Agrup_Id integer,                    -- NULL: not in a group
    Nome varchar(200),
    Freguesia varchar(10),               -- parish code; its first 4 characters are the municipality
    Sede varchar(1)                      -- 'S': the group's seat school
);
CREATE TABLE EscolasPrivado_MISI (
    Codigo varchar(10) PRIMARY KEY,      -- numeric code; its first 4 characters are the municipality
    Designacao varchar(200)
);
CREATE TABLE Concelhos_MISI (
    CodConc varchar(4) PRIMARY KEY,
    IDWinga integer,                     -- the code the central uses
    Concelho varchar(100)
);
CREATE TABLE T_Codigos_Postais (
    Pk_CodigoPostal serial PRIMARY KEY,
    Codigo varchar(4),
    CP3 varchar(3),
    Localidade varchar(100)
);

-- Ident: pupils, guardians, the group's schools, year names.
CREATE TABLE I_IdentAluno (
    Pk_IdentAluno serial PRIMARY KEY,
    NumeroProcesso integer,
    Nome varchar(200),
    Pai varchar(200),
    Mae varchar(200),
    Residencia varchar(200),
    Id_Codigo_Postal integer,
    Nascimento timestamp,
    Id_TipoDocIdent integer,             -- 0 other, 1 BI, 3 passport, 4 residence permit, 5 CC
    OutroDocIdent varchar(30),
    NFiscal varchar(20)
);
CREATE TABLE D_EncarregadoEducacao (
    Pk_EncarregadoEducacao serial PRIMARY KEY,
    Nome varchar(200),
    Residencia varchar(200),
    Fk_CodigoPostal integer
);
CREATE TABLE I_HabilitacoesSecundario (
    Pk_HabilitacaoSecundario serial PRIMARY KEY,
    Fk_Aluno integer,
    CodigoInternoCurso integer,
    Activo boolean NOT NULL DEFAULT true
);
CREATE TABLE I_EscolasAgrupamento (
    Pk_EscolaAgrupamento serial PRIMARY KEY,
    CodigoEscolaMISI varchar(10),
    NomeEscola varchar(200),
    Activa boolean NOT NULL DEFAULT true
);
CREATE TABLE D_NomeAnoEscolar (
    Pk_NomeAnoEscolar integer PRIMARY KEY,
    Designacao varchar(50),
    NomeAbreviadoParaTurma varchar(20)
);

-- Ensino básico / secundário: classes, enrolments, courses, evaluations.
CREATE TABLE M_Turma (
    Pk_Turma serial PRIMARY KEY,
    Fk_Escola integer,                   -- I_EscolasAgrupamento
    AnoLectivo integer,                  -- first calendar year of the school year
    Fk_Ano integer,                      -- D_NomeAnoEscolar
    Designacao varchar(50)
);
CREATE TABLE M_Matricula (
    Pk_Matricula serial PRIMARY KEY,
    Fk_Aluno integer,                    -- I_IdentAluno
    Fk_Turma integer,
    Fk_Nivel integer,                    -- curricular year code 1..16
    Fk_SituacaoDaMatricula integer,
    Fk_EncarregadoEducacao integer,
    Cei boolean NOT NULL DEFAULT false,
    ReduzTurma integer NOT NULL DEFAULT 0,
    TransitaExtenso varchar(50),
    EscalaoAbonoFamilia integer,
    EscalaoAse varchar(10),
    DataMatricula timestamp
);
CREATE TABLE C_Curso (
    Pk_Curso serial PRIMARY KEY,
    Codigo_Interno integer
);
CREATE TABLE C_MatrizCurricular (
    Pk_MatrizCurricular serial PRIMARY KEY,
    Fk_Curso integer
);
CREATE TABLE M_OfertaCurricular (
    Pk_OfertaCurricular serial PRIMARY KEY,
    Fk_Turma integer,
    Fk_MatrizCurricular integer
);
CREATE TABLE c_TipoAvaliacaoSecundario (
    Pk_TipoAvaliacaoSecundario integer PRIMARY KEY,
    Descricao varchar(50)
);
CREATE TABLE M_AvaliacaoMatriculaTurma (
    Pk_AvaliacaoMatriculaTurma serial PRIMARY KEY,
    Fk_Turma integer,
    Fk_Matricula integer,
    Fk_AvaliacaoMatricula integer        -- c_TipoAvaliacaoSecundario
);
CREATE TABLE M_RenovacaoMatricula10ano (
    Pk_RenovacaoMatricula10ano serial PRIMARY KEY,
    Fk_Matricula integer,
    Id_Curso integer
);
CREATE TABLE C_Disciplina (
    Pk_Disciplina serial PRIMARY KEY,
    NomeExtenso varchar(100)
);

-- Profissional: enrolments reach their class through offer, shift and enrolment line.
SET search_path = profissional;
CREATE TABLE M_Turma (
    Pk_Turma serial PRIMARY KEY,
    AnoLectivo integer,
    Fk_Ano integer,
    Designacao varchar(50)
);
CREATE TABLE M_OfertaCurricular (
    Pk_OfertaCurricular serial PRIMARY KEY,
    Fk_Turma integer
);
CREATE TABLE M_OfertaTurno (
    Pk_OfertaTurno serial PRIMARY KEY,
    Fk_OfertaCurricular integer
);
CREATE TABLE M_LinhaMatricula (
    Pk_LinhaMatricula serial PRIMARY KEY,
    Fk_OfertaTurno integer,
    Fk_Matricula integer
);
CREATE TABLE M_Matricula (
    Pk_Matricula serial PRIMARY KEY,
    Fk_Aluno integer,                    -- dbo.I_IdentAluno
    EncarregadoEducacao integer,         -- dbo.D_EncarregadoEducacao
    Fk_SituacaoMatricula integer
);
