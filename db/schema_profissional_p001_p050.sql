-- Tables read by the professional-course report services (reports P001 to P050).
-- PostgreSQL 15, plainest form. The professional courses' database is the schema "profissional"
-- (the settings' connection "Profissional" searches profissional, then dbo); students' identity,
-- teachers, parishes and other shared tables stay in dbo.
-- Model: a course offer (ofertacurso) has up to three classes (turma.numeroofertacurso), one per
-- curricular year; a class offers subjects (ofertacurricular -> distribuicaocurricular ->
-- matrizcurricular -> disciplina) split in modules (distribuicaomodulo -> modulocurricular); an
-- enrolment (matricula) has one line per subject offer (linhamatricula) and per module
-- (linhamatriculamodulo); lessons (professorsumario) carry the absences (linhamatriculafalta,
-- tempotipofalta).

CREATE SCHEMA IF NOT EXISTS profissional;

CREATE TABLE IF NOT EXISTS profissional.turma (pk_turma serial PRIMARY KEY);
ALTER TABLE profissional.turma ADD COLUMN IF NOT EXISTS anolectivo integer, ADD COLUMN IF NOT EXISTS designacao varchar(100),
    ADD COLUMN IF NOT EXISTS fk_ano integer, ADD COLUMN IF NOT EXISTS fk_professordirectorcurso integer, ADD COLUMN IF NOT EXISTS fk_professordirectorturma integer,
    ADD COLUMN IF NOT EXISTS numeroofertacurso integer, ADD COLUMN IF NOT EXISTS fk_curso integer, ADD COLUMN IF NOT EXISTS fk_escola integer,
    ADD COLUMN IF NOT EXISTS fk_delegado integer, ADD COLUMN IF NOT EXISTS fk_subdelegado integer, ADD COLUMN IF NOT EXISTS datainicio date, ADD COLUMN IF NOT EXISTS datafim date;
CREATE TABLE IF NOT EXISTS profissional.ofertacurso (pk_ofertacurso serial PRIMARY KEY, fk_curso integer, fk_escola integer, anoinicio integer, anofim integer);
CREATE TABLE IF NOT EXISTS profissional.curso (pk_curso serial PRIMARY KEY);
ALTER TABLE profissional.curso ADD COLUMN IF NOT EXISTS designacao varchar(300), ADD COLUMN IF NOT EXISTS codigo varchar(50), ADD COLUMN IF NOT EXISTS portaria varchar(300),
    ADD COLUMN IF NOT EXISTS fk_areaformacao integer, ADD COLUMN IF NOT EXISTS anoportaria235 integer;
CREATE TABLE IF NOT EXISTS profissional.areaformacao (pk_areaformacao serial PRIMARY KEY, codigo varchar(20), descricao varchar(300));
CREATE TABLE IF NOT EXISTS anocurricular (pk_anocurricular integer PRIMARY KEY, descricao varchar(100), ordem integer);
CREATE TABLE IF NOT EXISTS profissional.disciplina (pk_disciplina serial PRIMARY KEY);
ALTER TABLE profissional.disciplina ADD COLUMN IF NOT EXISTS nomeextenso varchar(300), ADD COLUMN IF NOT EXISTS sigla varchar(50),
    ADD COLUMN IF NOT EXISTS codigointerno varchar(50), ADD COLUMN IF NOT EXISTS contaparamedia boolean NOT NULL DEFAULT true;
CREATE TABLE IF NOT EXISTS profissional.componenteformacao (pk_componenteformacao serial PRIMARY KEY, descricao varchar(200), ordem integer);
CREATE TABLE IF NOT EXISTS profissional.matrizcurricular (pk_matrizcurricular serial PRIMARY KEY);
ALTER TABLE profissional.matrizcurricular ADD COLUMN IF NOT EXISTS fk_curso integer, ADD COLUMN IF NOT EXISTS fk_disciplina integer,
    ADD COLUMN IF NOT EXISTS fk_componenteformacao integer, ADD COLUMN IF NOT EXISTS fk_grupoopcaodisciplinar integer, ADD COLUMN IF NOT EXISTS ordem integer,
    ADD COLUMN IF NOT EXISTS cargahoraria numeric(10,2);
CREATE TABLE IF NOT EXISTS profissional.distribuicaocurricular (pk_distribuicaocurricular serial PRIMARY KEY);
ALTER TABLE profissional.distribuicaocurricular ADD COLUMN IF NOT EXISTS ano integer, ADD COLUMN IF NOT EXISTS fk_matrizcurricular integer,
    ADD COLUMN IF NOT EXISTS cargahoraria numeric(10,2);
CREATE TABLE IF NOT EXISTS profissional.ofertacurricular (pk_ofertacurricular serial PRIMARY KEY);
ALTER TABLE profissional.ofertacurricular ADD COLUMN IF NOT EXISTS fk_distribuicaocurricular integer, ADD COLUMN IF NOT EXISTS fk_turma integer;
CREATE TABLE IF NOT EXISTS profissional.ofertaturno (pk_ofertaturno serial PRIMARY KEY);
ALTER TABLE profissional.ofertaturno ADD COLUMN IF NOT EXISTS fk_ofertacurricular integer, ADD COLUMN IF NOT EXISTS designacao varchar(100);
CREATE TABLE IF NOT EXISTS profissional.modulocurricular (pk_modulocurricular serial PRIMARY KEY);
ALTER TABLE profissional.modulocurricular ADD COLUMN IF NOT EXISTS codigo varchar(50), ADD COLUMN IF NOT EXISTS designacao varchar(300),
    ADD COLUMN IF NOT EXISTS numero integer, ADD COLUMN IF NOT EXISTS cargahoraria numeric(10,2), ADD COLUMN IF NOT EXISTS ufcd boolean NOT NULL DEFAULT false;
CREATE TABLE IF NOT EXISTS profissional.distribuicaomodulo (pk_distribuicaomodulo serial PRIMARY KEY);
ALTER TABLE profissional.distribuicaomodulo ADD COLUMN IF NOT EXISTS fk_modulocurricular integer, ADD COLUMN IF NOT EXISTS fk_ofertacurricular integer,
    ADD COLUMN IF NOT EXISTS ordem integer;
CREATE TABLE IF NOT EXISTS profissional.situacaomatricula (pk_situacaomatricula serial PRIMARY KEY);
ALTER TABLE profissional.situacaomatricula ADD COLUMN IF NOT EXISTS abreviatura varchar(20), ADD COLUMN IF NOT EXISTS descricao varchar(200),
    ADD COLUMN IF NOT EXISTS activa boolean NOT NULL DEFAULT true;
CREATE TABLE IF NOT EXISTS profissional.matricula (pk_matricula serial PRIMARY KEY);
ALTER TABLE profissional.matricula ADD COLUMN IF NOT EXISTS fk_aluno integer, ADD COLUMN IF NOT EXISTS fk_turma integer, ADD COLUMN IF NOT EXISTS numeroordemturma integer,
    ADD COLUMN IF NOT EXISTS encarregadoeducacao varchar(300), ADD COLUMN IF NOT EXISTS fk_encarregadoeducacao integer, ADD COLUMN IF NOT EXISTS datainiciocontrato timestamp,
    ADD COLUMN IF NOT EXISTS escalaoase integer, ADD COLUMN IF NOT EXISTS alunocomnee boolean DEFAULT false, ADD COLUMN IF NOT EXISTS temcomputador boolean DEFAULT false,
    ADD COLUMN IF NOT EXISTS teminternet boolean DEFAULT false, ADD COLUMN IF NOT EXISTS fk_situacaomatricula integer, ADD COLUMN IF NOT EXISTS datasituacao timestamp,
    ADD COLUMN IF NOT EXISTS observacoes text, ADD COLUMN IF NOT EXISTS agrupamatricula integer;
CREATE TABLE IF NOT EXISTS profissional.linhamatricula (pk_linhamatricula serial PRIMARY KEY);
ALTER TABLE profissional.linhamatricula ADD COLUMN IF NOT EXISTS fk_matricula integer, ADD COLUMN IF NOT EXISTS fk_ofertaturno integer,
    ADD COLUMN IF NOT EXISTS fk_situacaomatricula integer, ADD COLUMN IF NOT EXISTS datasituacao timestamp;
CREATE TABLE IF NOT EXISTS profissional.linhamatriculamodulo (pk_linhamatriculamodulo serial PRIMARY KEY);
ALTER TABLE profissional.linhamatriculamodulo ADD COLUMN IF NOT EXISTS fk_linhamatricula integer, ADD COLUMN IF NOT EXISTS fk_distribuicaomodulo integer,
    ADD COLUMN IF NOT EXISTS fk_situacaomodulo integer, ADD COLUMN IF NOT EXISTS datasituacaomodulo timestamp, ADD COLUMN IF NOT EXISTS nota varchar(20),
    ADD COLUMN IF NOT EXISTS datanota timestamp, ADD COLUMN IF NOT EXISTS equivalencia boolean NOT NULL DEFAULT false;
CREATE TABLE IF NOT EXISTS profissional.linhamatriculamodulohistorico (pk_linhamatriculamodulohistorico serial PRIMARY KEY, fk_linhamatriculamodulo integer,
    nota varchar(20), notaobs varchar(500), datanota timestamp, datacriacaoregisto timestamp);
CREATE TABLE IF NOT EXISTS profissional.professorsumario (pk_professorsumario serial PRIMARY KEY);
ALTER TABLE profissional.professorsumario ADD COLUMN IF NOT EXISTS datasumario timestamp, ADD COLUMN IF NOT EXISTS fk_distribuicaomodulo integer,
    ADD COLUMN IF NOT EXISTS fk_ofertaturno integer, ADD COLUMN IF NOT EXISTS fk_tempolectivo integer, ADD COLUMN IF NOT EXISTS fk_turma integer,
    ADD COLUMN IF NOT EXISTS horainicio varchar(5), ADD COLUMN IF NOT EXISTS horafim varchar(5), ADD COLUMN IF NOT EXISTS fk_professor integer,
    ADD COLUMN IF NOT EXISTS sumario text, ADD COLUMN IF NOT EXISTS numerolicao integer, ADD COLUMN IF NOT EXISTS numerotempos integer NOT NULL DEFAULT 1,
    ADD COLUMN IF NOT EXISTS tiposumario varchar(20);
CREATE TABLE IF NOT EXISTS profissional.tipofalta (pk_tipofalta serial PRIMARY KEY, descricao varchar(100), abreviatura varchar(10));
CREATE TABLE IF NOT EXISTS profissional.linhamatriculafalta (pk_linhamatriculafalta serial PRIMARY KEY);
ALTER TABLE profissional.linhamatriculafalta ADD COLUMN IF NOT EXISTS datafalta timestamp, ADD COLUMN IF NOT EXISTS fk_linhamatricula integer;
CREATE TABLE IF NOT EXISTS profissional.tempotipofalta (pk_tempotipofalta serial PRIMARY KEY);
ALTER TABLE profissional.tempotipofalta ADD COLUMN IF NOT EXISTS fk_linhamatriculafalta integer, ADD COLUMN IF NOT EXISTS fk_professorsumario integer,
    ADD COLUMN IF NOT EXISTS fk_tipofalta integer, ADD COLUMN IF NOT EXISTS horainicio varchar(5), ADD COLUMN IF NOT EXISTS horatermo varchar(5),
    ADD COLUMN IF NOT EXISTS tempo varchar(20), ADD COLUMN IF NOT EXISTS recuperada boolean NOT NULL DEFAULT false;
CREATE TABLE IF NOT EXISTS profissional.comportamento (pk_comportamento serial PRIMARY KEY, fk_matricula integer, fk_professor integer, fk_turma integer,
    data timestamp, descricao text);
CREATE TABLE IF NOT EXISTS profissional.habilitacao (pk_habilitacao serial PRIMARY KEY);
ALTER TABLE profissional.habilitacao ADD COLUMN IF NOT EXISTS fk_matricula integer, ADD COLUMN IF NOT EXISTS mediacurso numeric(6,2),
    ADD COLUMN IF NOT EXISTS mediacurso_declei139 numeric(6,2), ADD COLUMN IF NOT EXISTS pap numeric(6,2), ADD COLUMN IF NOT EXISTS fct numeric(6,2),
    ADD COLUMN IF NOT EXISTS termolivro varchar(50), ADD COLUMN IF NOT EXISTS termofolha varchar(50), ADD COLUMN IF NOT EXISTS linkcertificado varchar(500),
    ADD COLUMN IF NOT EXISTS linkdiploma varchar(500), ADD COLUMN IF NOT EXISTS declei139 boolean NOT NULL DEFAULT false;
CREATE TABLE IF NOT EXISTS profissional.matriculaalunopap (pk_matriculaalunopap serial PRIMARY KEY);
ALTER TABLE profissional.matriculaalunopap ADD COLUMN IF NOT EXISTS fk_aluno integer, ADD COLUMN IF NOT EXISTS fk_turma integer, ADD COLUMN IF NOT EXISTS projecto varchar(500),
    ADD COLUMN IF NOT EXISTS nota varchar(20), ADD COLUMN IF NOT EXISTS datanota timestamp, ADD COLUMN IF NOT EXISTS acta varchar(300);
CREATE TABLE IF NOT EXISTS profissional.juripap (pk_juripap serial PRIMARY KEY, fk_matriculaalunopap integer, nomejuri varchar(300), nota varchar(20));
CREATE TABLE IF NOT EXISTS profissional.empresa (pk_empresa serial PRIMARY KEY, nome varchar(300), morada varchar(300));
CREATE TABLE IF NOT EXISTS profissional.matriculaalunofct (pk_matriculaalunofct serial PRIMARY KEY, fk_aluno integer, fk_turma integer, nota varchar(20), dataclassificacao timestamp);
CREATE TABLE IF NOT EXISTS profissional.alunofctestagio (pk_alunofctestagio serial PRIMARY KEY, fk_matriculaalunofct integer, fk_empresa integer, datainicio timestamp, datafim timestamp);
CREATE TABLE IF NOT EXISTS profissional.fctdia (fk_turma integer NOT NULL, data date NOT NULL, PRIMARY KEY (fk_turma, data));
CREATE TABLE IF NOT EXISTS profissional.epocarecuperacao (pk_epocarecuperacao serial PRIMARY KEY, fk_escola integer, anolectivo integer, designacao varchar(200),
    activa boolean NOT NULL DEFAULT false, datainicio timestamp, datafim timestamp);
CREATE TABLE IF NOT EXISTS profissional.provarecuperacao (pk_provarecuperacao serial PRIMARY KEY, fk_epocarecuperacao integer, fk_linhamatriculamodulo integer,
    fk_professor integer, nota varchar(20), data timestamp);
CREATE TABLE IF NOT EXISTS profissional.configuracaotextos (fk_escola integer NOT NULL, chave varchar(100) NOT NULL, texto text, PRIMARY KEY (fk_escola, chave));
CREATE TABLE IF NOT EXISTS profissional.encarregadoeducacao (pk_encarregadoeducacao serial PRIMARY KEY);
ALTER TABLE profissional.encarregadoeducacao ADD COLUMN IF NOT EXISTS nome varchar(300), ADD COLUMN IF NOT EXISTS morada varchar(300), ADD COLUMN IF NOT EXISTS codigopostal varchar(20),
    ADD COLUMN IF NOT EXISTS localidade varchar(200), ADD COLUMN IF NOT EXISTS telefone varchar(50), ADD COLUMN IF NOT EXISTS email varchar(200), ADD COLUMN IF NOT EXISTS parentesco varchar(100);
CREATE TABLE IF NOT EXISTS profissional.anolectivo (pk_anolectivo serial PRIMARY KEY);
ALTER TABLE profissional.anolectivo ADD COLUMN IF NOT EXISTS ano integer, ADD COLUMN IF NOT EXISTS anolectivo varchar(20), ADD COLUMN IF NOT EXISTS activo boolean DEFAULT false,
    ADD COLUMN IF NOT EXISTS minutostempolectivo integer, ADD COLUMN IF NOT EXISTS valorminimoassiduidadeparanotas integer;

-- Shared tables (dbo) that these services read.
CREATE TABLE IF NOT EXISTS identaluno (pk_identaluno serial PRIMARY KEY);
ALTER TABLE identaluno ADD COLUMN IF NOT EXISTS nome varchar(300), ADD COLUMN IF NOT EXISTS numeroprocesso integer, ADD COLUMN IF NOT EXISTS nascimento timestamp,
    ADD COLUMN IF NOT EXISTS sexo varchar(1), ADD COLUMN IF NOT EXISTS residencia varchar(300), ADD COLUMN IF NOT EXISTS id_codigo_postal integer,
    ADD COLUMN IF NOT EXISTS id_naturalidade integer, ADD COLUMN IF NOT EXISTS id_nacionalidade integer, ADD COLUMN IF NOT EXISTS id_tipodocident integer,
    ADD COLUMN IF NOT EXISTS outrodocident varchar(50), ADD COLUMN IF NOT EXISTS telemovel varchar(50), ADD COLUMN IF NOT EXISTS email varchar(200),
    ADD COLUMN IF NOT EXISTS pai varchar(300), ADD COLUMN IF NOT EXISTS mae varchar(300);
CREATE TABLE IF NOT EXISTS professor (pk_professor serial PRIMARY KEY);
ALTER TABLE professor ADD COLUMN IF NOT EXISTS nome varchar(300), ADD COLUMN IF NOT EXISTS nomereduzido varchar(100), ADD COLUMN IF NOT EXISTS externo boolean DEFAULT false;
CREATE TABLE IF NOT EXISTS freguesias_misi (pk_freguesias_misi serial PRIMARY KEY);
ALTER TABLE freguesias_misi ADD COLUMN IF NOT EXISTS freguesia varchar(200), ADD COLUMN IF NOT EXISTS codigo varchar(10);
CREATE TABLE IF NOT EXISTS concelhos_misi (pk_concelhos_misi serial PRIMARY KEY);
ALTER TABLE concelhos_misi ADD COLUMN IF NOT EXISTS concelho varchar(200), ADD COLUMN IF NOT EXISTS codigo varchar(10);
CREATE TABLE IF NOT EXISTS z_tipoidentificacao (pk_z_tipoidentificacao serial PRIMARY KEY);
ALTER TABLE z_tipoidentificacao ADD COLUMN IF NOT EXISTS abreviatura varchar(20), ADD COLUMN IF NOT EXISTS designacao varchar(200);
-- The types of identity document that the reports name by key (1 BI, 2 cedula, 3 passport).
INSERT INTO z_tipoidentificacao (pk_z_tipoidentificacao, abreviatura, designacao) VALUES (1, 'BI', 'Bilhete de Identidade'), (2, 'CP', 'Cédula Pessoal'), (3, 'PASS', 'Passaporte') ON CONFLICT DO NOTHING;
CREATE TABLE IF NOT EXISTS codigopostal (pk_codigopostal serial PRIMARY KEY, cp4 varchar(4), cp3 varchar(3), localidade varchar(200));
CREATE TABLE IF NOT EXISTS nacionalidade (pk_nacionalidade serial PRIMARY KEY, descricao varchar(200), pais varchar(200));
CREATE TABLE IF NOT EXISTS botaoimpressao (nomecompleto varchar(300) PRIMARY KEY, certificacao varchar(300));
CREATE TABLE IF NOT EXISTS profissional.documentoacta (pk_documentoacta serial PRIMARY KEY, fk_acta integer, descricao varchar(300), ficheiro bytea);
ALTER TABLE identaluno ADD COLUMN IF NOT EXISTS id_naturalidadepais integer;
CREATE TABLE IF NOT EXISTS sumarioactividadenaolectiva (pk_sumarioactividadenaolectiva serial PRIMARY KEY, fk_professor integer, fk_turma integer,
    fk_actividadenaolectiva integer, data timestamp, horainicio varchar(5), horatermo varchar(5));
-- Learning and citizenship records printed on the certificates (GetDTAprendizagem, GetDTCidadania).
CREATE TABLE IF NOT EXISTS registoaprendizagem (pk_registoaprendizagem serial PRIMARY KEY, fk_aluno integer NOT NULL, anolectivo integer, fk_nivelensino integer,
    area varchar(200), descricao varchar(1000), profissional boolean DEFAULT false, validado boolean DEFAULT true);
CREATE TABLE IF NOT EXISTS registocidadania (pk_registocidadania serial PRIMARY KEY, fk_aluno integer NOT NULL, anolectivo integer, fk_nivelensino integer,
    dominio varchar(200), descricao varchar(1000), profissional boolean DEFAULT false, validado boolean DEFAULT true);
-- When the class director receives the guardians (weekday 1 = Sunday ... 7 = Saturday).
ALTER TABLE profissional.turma ADD COLUMN IF NOT EXISTS diaatendimento integer, ADD COLUMN IF NOT EXISTS horaatendimento varchar(20);
ALTER TABLE professor ADD COLUMN IF NOT EXISTS nif varchar(20);
-- District of birth of the professional students (first two digits of the parish code).
CREATE TABLE IF NOT EXISTS distritos_misi (pk_distritos_misi serial PRIMARY KEY, distrito varchar(200));
ALTER TABLE distritos_misi ADD COLUMN IF NOT EXISTS codigo varchar(10);
-- Absences of the professional students in the sessions of non-teaching activities (tipo: FD, FI, FJ, FM).
CREATE TABLE IF NOT EXISTS alunofaltaactividadenaolectiva (pk_alunofaltaactividadenaolectiva serial PRIMARY KEY, fk_sumarioactividadenaolectiva integer,
    fk_matricula integer, fk_aluno integer, tipo varchar(5));
-- The company record of the FCT training contract (P023): registered name, legal representative and postal code
ALTER TABLE profissional.empresa ADD COLUMN IF NOT EXISTS designacaosocial varchar(300), ADD COLUMN IF NOT EXISTS representanteempresa varchar(300),
    ADD COLUMN IF NOT EXISTS cargorepresentante varchar(200), ADD COLUMN IF NOT EXISTS fk_codigopostal integer;
