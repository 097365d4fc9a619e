-- What the services of lib/InovarServices read beyond 01_schema.sql.
\set ON_ERROR_STOP on
SET search_path = dbo, public;

-- The guardian's tax number (MatriculaService.DaDadosEncarregadoEducacao).
ALTER TABLE D_EncarregadoEducacao ADD COLUMN IF NOT EXISTS Nif varchar(20);

-- Subjects chosen at enrolment, by option: 'LEI', 'LEII', 'LEIII' (foreign languages) and 'EMR'
-- (moral and religious education).
CREATE TABLE IF NOT EXISTS M_DisciplinaMatricula (
    Pk_DisciplinaMatricula serial PRIMARY KEY,
    Fk_Matricula integer NOT NULL,       -- M_Matricula
    Fk_Disciplina integer NOT NULL,      -- C_Disciplina
    Opcao varchar(10) NOT NULL
);

-- The guardian's addresses as written in the enrolment questionnaire (free text, e.g. "4700-123 Braga").
CREATE TABLE IF NOT EXISTS M_MatriculaDadosEncEdu (
    Pk_MatriculaDadosEncEdu serial PRIMARY KEY,
    Fk_Aluno integer NOT NULL,           -- I_IdentAluno
    AnoLectivo integer NOT NULL,
    Morada varchar(200),
    CodPostal varchar(100),
    MoradaTrabalho varchar(200),
    CodPostalTrabalho varchar(100)
);
