-- Tables and columns read by the professional-course report services (reports P051 to P135).
-- PostgreSQL 15, plainest form; the professional tables live in schema "profissional" (see schema_profissional_p001_p050.sql).

-- Teachers given each shift of a subject offer of a class
CREATE TABLE IF NOT EXISTS profissional.professorofertaturno (pk_professorofertaturno serial PRIMARY KEY, fk_professor integer, fk_ofertaturno integer,
    activo boolean NOT NULL DEFAULT true);
ALTER TABLE profissional.matricula ADD COLUMN IF NOT EXISTS escolatransferencia varchar(300), ADD COLUMN IF NOT EXISTS datamatricula timestamp;
ALTER TABLE profissional.alunofctestagio ADD COLUMN IF NOT EXISTS fk_professororientador integer, ADD COLUMN IF NOT EXISTS monitor varchar(300),
    ADD COLUMN IF NOT EXISTS horas numeric(10,2);
ALTER TABLE profissional.provarecuperacao ADD COLUMN IF NOT EXISTS faltou boolean NOT NULL DEFAULT false;
-- The exams of a make-up season: day, hour, room and teacher of each subject's module
CREATE TABLE IF NOT EXISTS profissional.calendarioepocarecuperacao (pk_calendarioepocarecuperacao serial PRIMARY KEY, fk_epocarecuperacao integer, fk_disciplina integer,
    fk_modulo integer, dataprova timestamp, horaprova varchar(10), salaprova varchar(100), fk_professor integer);
-- Daily attendance of a work placement (FCT), summaries of the placement tutors and of the final projects' supervisors
CREATE TABLE IF NOT EXISTS profissional.assiduidadefct (pk_assiduidadefct serial PRIMARY KEY, fk_alunofctestagio integer, data timestamp, horaentrada varchar(5),
    horasaida varchar(5), horas numeric(6,2), faltou boolean NOT NULL DEFAULT false, observacoes text);
CREATE TABLE IF NOT EXISTS profissional.sumariofct (pk_sumariofct serial PRIMARY KEY, fk_matriculaalunofct integer, fk_professor integer, data timestamp, horas numeric(6,2), sumario text);
CREATE TABLE IF NOT EXISTS profissional.sumariopap (pk_sumariopap serial PRIMARY KEY, fk_matriculaalunopap integer, fk_professor integer, data timestamp, horas numeric(6,2), sumario text);
-- Companies, their protocols and clauses; the school's FCT/PAP regulations; the school's report settings
ALTER TABLE profissional.empresa ADD COLUMN IF NOT EXISTS fk_escola integer, ADD COLUMN IF NOT EXISTS nif varchar(20), ADD COLUMN IF NOT EXISTS cp4 varchar(4),
    ADD COLUMN IF NOT EXISTS cp3 varchar(3), ADD COLUMN IF NOT EXISTS localidade varchar(200), ADD COLUMN IF NOT EXISTS telefone varchar(50), ADD COLUMN IF NOT EXISTS email varchar(200),
    ADD COLUMN IF NOT EXISTS cae varchar(20), ADD COLUMN IF NOT EXISTS actividadeprincipal varchar(300), ADD COLUMN IF NOT EXISTS naturezajuridica varchar(200),
    ADD COLUMN IF NOT EXISTS representante varchar(300), ADD COLUMN IF NOT EXISTS cargorepresentante varchar(200), ADD COLUMN IF NOT EXISTS observacoes text;
CREATE TABLE IF NOT EXISTS profissional.protocoloempresa (pk_protocoloempresa serial PRIMARY KEY, fk_empresa integer, contrato varchar(300), datainicio timestamp, datafim timestamp);
CREATE TABLE IF NOT EXISTS profissional.protocoloempresaclausula (pk_protocoloempresaclausula serial PRIMARY KEY, fk_protocoloempresa integer, ordem integer, clausula varchar(100),
    titulo varchar(300));
CREATE TABLE IF NOT EXISTS profissional.regulamentoescola (pk_regulamentoescola serial PRIMARY KEY, fk_escola integer, tipo varchar(10), ordem integer, clausula varchar(100),
    titulo varchar(300), descricao text);
CREATE TABLE IF NOT EXISTS profissional.configuracaorelatorio (pk_configuracaorelatorio serial PRIMARY KEY, fk_escola integer NOT NULL, nomerelatorio varchar(100) NOT NULL,
    nomebarraimpressao varchar(200) NOT NULL, mostrar boolean NOT NULL DEFAULT true, certificacao varchar(300), ipalteracao varchar(100), dataalteracao timestamp,
    UNIQUE (fk_escola, nomerelatorio, nomebarraimpressao));
-- Timetables of the professional classes: the shift of each lesson and its validity
ALTER TABLE profissional.horario ADD COLUMN IF NOT EXISTS fk_ofertaturno integer, ADD COLUMN IF NOT EXISTS datainicio timestamp, ADD COLUMN IF NOT EXISTS datafim timestamp;
-- Lesson periods of a school year, and of a class that has its own
CREATE TABLE IF NOT EXISTS profissional.anolectivotempolectivo (pk_anolectivotempolectivo serial PRIMARY KEY, fk_anolectivo integer, tempo varchar(20), horainicio varchar(5), horatermo varchar(5));
ALTER TABLE profissional.anolectivotempolectivoturma ADD COLUMN IF NOT EXISTS fk_turma integer, ADD COLUMN IF NOT EXISTS horainicio varchar(5), ADD COLUMN IF NOT EXISTS horatermo varchar(5);
-- Annotations (averbamentos) of a professional enrolment
CREATE TABLE IF NOT EXISTS profissional.averbamento (pk_averbamento serial PRIMARY KEY, fk_matricula integer, sigla varchar(20), texto text, data timestamp);
-- Justified absence types; the class director's hours for the guardians
ALTER TABLE profissional.tipofalta ADD COLUMN IF NOT EXISTS justificada boolean NOT NULL DEFAULT false;
ALTER TABLE profissional.turma ADD COLUMN IF NOT EXISTS horarioatendimento varchar(200);
-- The agenda of the course-direction meetings (minutes)
CREATE TABLE IF NOT EXISTS profissional.actasdireccaocursoordemtrabalhos (pk_actasdireccaocursoordemtrabalhos serial PRIMARY KEY, fk_acta integer, numero integer, descricao text);
-- Modules a teacher of a class marked as not taught
CREATE TABLE IF NOT EXISTS profissional.modulonaolecionado (pk_modulonaolecionado serial PRIMARY KEY, fk_professor integer, fk_turma integer, fk_ofertaturno integer, fk_modulocurricular integer);
-- The synthesis of a professional student per term or evaluation moment: per subject the teacher's observations, strategies and
-- difficulties (fk_disciplina NULL: the class director's observations); qualitative parameters; global assessment by domain
CREATE TABLE IF NOT EXISTS profissional.sinteseprofissional (pk_sinteseprofissional serial PRIMARY KEY, fk_matricula integer, fk_disciplina integer, periodo integer, fk_momento integer,
    observacoes text, estrategias text, dificuldades text);
CREATE TABLE IF NOT EXISTS profissional.avaliacaoqualitativaprofissional (pk_avaliacaoqualitativaprofissional serial PRIMARY KEY, fk_matricula integer, periodo integer, fk_momento integer,
    ordem integer, parametro varchar(300), valor varchar(100));
CREATE TABLE IF NOT EXISTS profissional.avaliacaoglobalprofissional (pk_avaliacaoglobalprofissional serial PRIMARY KEY, fk_matricula integer, periodo integer, ordem integer,
    dominio varchar(300), nota varchar(20), descricao text);
-- The agenda of the pedagogical team meetings
CREATE TABLE IF NOT EXISTS profissional.equipapedagogicaactaordemtrabalhos (pk_equipapedagogicaactaordemtrabalhos serial PRIMARY KEY, fk_equipapedagogicaacta integer, numero integer, descricao text);
-- Disciplinary processes of the professional students: occurrence, participant, measure applied
CREATE TABLE IF NOT EXISTS profissional.processodisciplinar (pk_processodisciplinar serial PRIMARY KEY, fk_turma integer, fk_aluno integer, fk_professor integer, dataocorrencia timestamp,
    descricao text, medida varchar(300), datamedida timestamp, estado varchar(100));
-- The planned dates of a module of a subject offer
ALTER TABLE profissional.distribuicaomodulo ADD COLUMN IF NOT EXISTS datainicio timestamp, ADD COLUMN IF NOT EXISTS datafim timestamp;
-- The ministry code of a school, read by the professional school's loading (EscolaService.DaCodigoEscolaMISI)
ALTER TABLE profissional.escolasmisi ADD COLUMN IF NOT EXISTS codigo varchar(50);
