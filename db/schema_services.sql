-- Tables read and written by the services of lib/InovarServices (namespaces InovarServices.* and
-- InovarProfissionalDAL.DAL services). PostgreSQL 15, plainest form. To be merged into schema.sql.

CREATE TABLE IF NOT EXISTS subsistema (codigo varchar(50) PRIMARY KEY, ativo boolean NOT NULL DEFAULT false);
CREATE TABLE IF NOT EXISTS dadosextraturma (fk_turma integer NOT NULL, aplicacao varchar(20) NOT NULL, dados text, PRIMARY KEY (fk_turma, aplicacao));
CREATE TABLE IF NOT EXISTS modelopersistido (chave varchar(200) PRIMARY KEY, modelo text);
CREATE TABLE IF NOT EXISTS acessomenusmigracao (pk_migracao serial PRIMARY KEY, menuantigo varchar(200), submenuantigo varchar(200), menunovo varchar(200), submenunovo varchar(200), aplicada boolean NOT NULL DEFAULT false);
CREATE TABLE IF NOT EXISTS codigopostal (pk_codigopostal serial PRIMARY KEY, cp4 varchar(4), cp3 varchar(3), localidade varchar(200));
CREATE TABLE IF NOT EXISTS nivelensino (pk_nivelensino integer PRIMARY KEY, descricao varchar(200), ordem integer);
CREATE TABLE IF NOT EXISTS nivelensinoano (fk_ano integer NOT NULL, fk_nivelensino integer NOT NULL, PRIMARY KEY (fk_ano, fk_nivelensino));
CREATE TABLE IF NOT EXISTS ano (pk_ano integer PRIMARY KEY, nome varchar(100));
CREATE TABLE IF NOT EXISTS tempolectivoturma (pk_tempolectivoturma serial PRIMARY KEY, fk_turma integer NOT NULL, tempo varchar(50), horainicio varchar(5), horatermo varchar(5), activo boolean NOT NULL DEFAULT true);
CREATE TABLE IF NOT EXISTS tempolectivo (pk_tempolectivo serial PRIMARY KEY, fk_escola integer NOT NULL, tempo varchar(50), horainicio varchar(5), horatermo varchar(5));
CREATE TABLE IF NOT EXISTS calendariomomento (pk_calendariomomento serial PRIMARY KEY, designacao varchar(200), ordem integer);
CREATE TABLE IF NOT EXISTS bloqueiopropostasturma (fk_turma integer NOT NULL, periodo integer NOT NULL, databloqueio timestamp, PRIMARY KEY (fk_turma, periodo));
CREATE TABLE IF NOT EXISTS ligacaoprofessorturma (fk_professor integer NOT NULL, fk_turma integer NOT NULL, fk_disciplina integer NOT NULL DEFAULT 0, PRIMARY KEY (fk_professor, fk_turma, fk_disciplina));
CREATE TABLE IF NOT EXISTS turmasemdatas (anolectivo integer NOT NULL, fk_turma integer NOT NULL, utilizador varchar(200), ip varchar(100), data timestamp, PRIMARY KEY (anolectivo, fk_turma));
CREATE TABLE IF NOT EXISTS actividadenaolectiva (pk_actividadenaolectiva serial PRIMARY KEY, descricao varchar(200));
CREATE TABLE IF NOT EXISTS professoractividadenaolectiva (fk_professor integer NOT NULL, fk_actividadenaolectiva integer NOT NULL, anolectivo integer NOT NULL, PRIMARY KEY (fk_professor, fk_actividadenaolectiva, anolectivo));
CREATE TABLE IF NOT EXISTS logotiposrelatorios (fk_escola integer PRIMARY KEY, logotipo_escola bytea, logotipoescola_posicao varchar(1), logotipoescolanaimpressao boolean NOT NULL DEFAULT false,
    logotipo_me bytea, logotipo_me_posicao varchar(1), logotipoministerionaimpressao boolean NOT NULL DEFAULT false,
    logotipo_fundosocialeuropeu bytea, logotipo_fundosocialeuropeu_posicao varchar(1), logotipofundosocialeuropeunaimpressao boolean NOT NULL DEFAULT false);
CREATE TABLE IF NOT EXISTS botaoimpressaomenu (fk_menu integer NOT NULL, nomebotao varchar(200) NOT NULL, visivel boolean NOT NULL DEFAULT true, PRIMARY KEY (fk_menu, nomebotao));
CREATE TABLE IF NOT EXISTS botaoimpressao (nomecompleto varchar(300) PRIMARY KEY, certificacao varchar(300));
CREATE TABLE IF NOT EXISTS situacaodamatricula (pk_situacaodamatricula integer PRIMARY KEY, descricao varchar(200));
CREATE TABLE IF NOT EXISTS retificacaoaverbamentos (fk_turma integer NOT NULL, periodo integer NOT NULL, bloqueada boolean NOT NULL DEFAULT false, PRIMARY KEY (fk_turma, periodo));
CREATE TABLE IF NOT EXISTS configuracaoescola (fk_escola integer PRIMARY KEY, utilizadorespodemeditaremail boolean NOT NULL DEFAULT false, dtpodejustificarfaltastodosperiodos boolean NOT NULL DEFAULT false, calculacontagempelashoras boolean NOT NULL DEFAULT false);
CREATE TABLE IF NOT EXISTS escolaprivada (codigoescola varchar(50) PRIMARY KEY);
CREATE TABLE IF NOT EXISTS escolaagrupamento (pk_escolaagrupamento serial PRIMARY KEY, fk_escola integer NOT NULL, nome varchar(300), codigo varchar(50), activa boolean NOT NULL DEFAULT true);
CREATE TABLE IF NOT EXISTS googlesignin (ativo boolean NOT NULL DEFAULT false, clientid varchar(300));
CREATE TABLE IF NOT EXISTS politica (pk_politica serial PRIMARY KEY, titulo varchar(300), texto text, versao integer NOT NULL DEFAULT 1, obrigatoria boolean NOT NULL DEFAULT false, activa boolean NOT NULL DEFAULT true);
CREATE TABLE IF NOT EXISTS relatorionaoimprimir (fk_escola integer NOT NULL, nomebarra varchar(200) NOT NULL, nomerelatorio varchar(200) NOT NULL, PRIMARY KEY (fk_escola, nomebarra, nomerelatorio));
CREATE TABLE IF NOT EXISTS anocurricular (pk_anocurricular integer PRIMARY KEY, descricao varchar(100), ordem integer);

-- Tables that the DAL records also use (turma, matricula, professor, anolectivo, disciplina, curso,
-- escola, escolasmisi, escolasprivadomisi, perfildaaplicacao): created here only if schema.sql lacks
-- them; the columns the services read are added if missing.
CREATE TABLE IF NOT EXISTS turma (pk_turma serial PRIMARY KEY);
ALTER TABLE turma ADD COLUMN IF NOT EXISTS fk_ano integer, ADD COLUMN IF NOT EXISTS anolectivo integer,
    ADD COLUMN IF NOT EXISTS fk_escola integer, ADD COLUMN IF NOT EXISTS fk_nivelensino integer, ADD COLUMN IF NOT EXISTS fk_curso integer,
    ADD COLUMN IF NOT EXISTS fk_directorcurso integer, ADD COLUMN IF NOT EXISTS fk_secretario integer,
    ADD COLUMN IF NOT EXISTS financiadapoph boolean DEFAULT false;
CREATE TABLE IF NOT EXISTS matricula (pk_matricula serial PRIMARY KEY);
ALTER TABLE matricula ADD COLUMN IF NOT EXISTS fk_aluno integer, ADD COLUMN IF NOT EXISTS fk_turma integer, ADD COLUMN IF NOT EXISTS fk_situacaodamatricula integer,
    ADD COLUMN IF NOT EXISTS pief boolean DEFAULT false;
CREATE TABLE IF NOT EXISTS professor (pk_professor serial PRIMARY KEY);
ALTER TABLE professor ADD COLUMN IF NOT EXISTS nome varchar(300), ADD COLUMN IF NOT EXISTS nomereduzido varchar(100),
    ADD COLUMN IF NOT EXISTS fk_escola integer, ADD COLUMN IF NOT EXISTS activo boolean DEFAULT true;
CREATE TABLE IF NOT EXISTS anolectivo (pk_anolectivo serial PRIMARY KEY);
ALTER TABLE anolectivo ADD COLUMN IF NOT EXISTS fk_escola integer, ADD COLUMN IF NOT EXISTS ano integer, ADD COLUMN IF NOT EXISTS anolectivox varchar(20),
    ADD COLUMN IF NOT EXISTS periodoactivo integer, ADD COLUMN IF NOT EXISTS activo boolean DEFAULT false, ADD COLUMN IF NOT EXISTS minutostempolectivo integer,
    ADD COLUMN IF NOT EXISTS utilizador varchar(300), ADD COLUMN IF NOT EXISTS ip varchar(100), ADD COLUMN IF NOT EXISTS datamodificacao timestamp;
CREATE TABLE IF NOT EXISTS disciplina (pk_disciplina serial PRIMARY KEY);
ALTER TABLE disciplina ADD COLUMN IF NOT EXISTS nome varchar(300);
CREATE TABLE IF NOT EXISTS curso (pk_curso serial PRIMARY KEY);
ALTER TABLE curso ADD COLUMN IF NOT EXISTS nome varchar(300);
CREATE TABLE IF NOT EXISTS escola (pk_escola serial PRIMARY KEY);
ALTER TABLE escola ADD COLUMN IF NOT EXISTS nome varchar(300);
CREATE TABLE IF NOT EXISTS escolasmisi (pk_escolasmisi serial PRIMARY KEY);
ALTER TABLE escolasmisi ADD COLUMN IF NOT EXISTS codigo varchar(50);
CREATE TABLE IF NOT EXISTS escolasprivadomisi (pk_escolasprivadomisi serial PRIMARY KEY);
ALTER TABLE escolasprivadomisi ADD COLUMN IF NOT EXISTS codigo varchar(50);
CREATE TABLE IF NOT EXISTS perfildaaplicacao (pk_perfildaaplicacao serial PRIMARY KEY);
ALTER TABLE perfildaaplicacao ADD COLUMN IF NOT EXISTS nome varchar(200), ADD COLUMN IF NOT EXISTS fk_aplicacao integer;

-- RGPD_Helper: students, guardians and teachers named in the logs.
ALTER TABLE professor ADD COLUMN IF NOT EXISTS numerocontribuinte varchar(20), ADD COLUMN IF NOT EXISTS numid varchar(50), ADD COLUMN IF NOT EXISTS numerodeprocesso integer;
CREATE TABLE IF NOT EXISTS identaluno (pk_identaluno serial PRIMARY KEY);
ALTER TABLE identaluno ADD COLUMN IF NOT EXISTS nome varchar(300), ADD COLUMN IF NOT EXISTS nfiscal integer, ADD COLUMN IF NOT EXISTS numeroprocesso integer,
    ADD COLUMN IF NOT EXISTS email varchar(200), ADD COLUMN IF NOT EXISTS telemovel varchar(50), ADD COLUMN IF NOT EXISTS residencia varchar(300),
    ADD COLUMN IF NOT EXISTS pai varchar(300), ADD COLUMN IF NOT EXISTS mae varchar(300), ADD COLUMN IF NOT EXISTS nfiscalpai integer, ADD COLUMN IF NOT EXISTS nfiscalmae integer,
    ADD COLUMN IF NOT EXISTS email_pai varchar(200), ADD COLUMN IF NOT EXISTS email_mae varchar(200), ADD COLUMN IF NOT EXISTS telemovel_pai varchar(50),
    ADD COLUMN IF NOT EXISTS telemovel_mae varchar(50), ADD COLUMN IF NOT EXISTS moradapai varchar(300), ADD COLUMN IF NOT EXISTS moradamae varchar(300);
CREATE TABLE IF NOT EXISTS encarregadoeducacao (pk_encarregadoeducacao serial PRIMARY KEY);
ALTER TABLE encarregadoeducacao ADD COLUMN IF NOT EXISTS nome varchar(300), ADD COLUMN IF NOT EXISTS nif varchar(20), ADD COLUMN IF NOT EXISTS email varchar(200),
    ADD COLUMN IF NOT EXISTS telefone varchar(50), ADD COLUMN IF NOT EXISTS telemovel varchar(50), ADD COLUMN IF NOT EXISTS residencia varchar(300);
ALTER TABLE dadosextraturma ADD COLUMN IF NOT EXISTS utilizador varchar(200), ADD COLUMN IF NOT EXISTS ip varchar(100), ADD COLUMN IF NOT EXISTS datamodificacao timestamp;

-- Members called by the core files (ServicosNucleo.vb).
ALTER TABLE ano ADD COLUMN IF NOT EXISTS cursolivre boolean NOT NULL DEFAULT false;
ALTER TABLE matricula ADD COLUMN IF NOT EXISTS datasituacao timestamp, ADD COLUMN IF NOT EXISTS numero integer;
CREATE TABLE IF NOT EXISTS logimpressao (pk_logimpressao serial PRIMARY KEY, chave varchar(100), valor text, objeto text, observacoes text, utilizador varchar(200), ip varchar(100), data timestamp);
CREATE TABLE IF NOT EXISTS qrenovacao (pk_qrenovacao serial PRIMARY KEY, titulo varchar(300), fk_nivelensino integer, anolectivo integer);
CREATE TABLE IF NOT EXISTS logotiposrelatoriosprofissional (fk_escola integer PRIMARY KEY, logotipo_escola bytea, logotipoescola_direita boolean NOT NULL DEFAULT false,
    logotipo_me bytea, logotipo_mt bytea, logotipo_fse bytea);
ALTER TABLE anolectivo ADD COLUMN IF NOT EXISTS anolectivo varchar(20);
CREATE TABLE IF NOT EXISTS disciplina (pk_disciplina serial PRIMARY KEY);
ALTER TABLE disciplina ADD COLUMN IF NOT EXISTS nomeextenso varchar(300), ADD COLUMN IF NOT EXISTS aec boolean NOT NULL DEFAULT false;

-- Members called by the core files (ServicosCore.vb, EnsinoBasico/ServicosCoreEB.vb, Semestres/MomentosAvaliacao.vb).
ALTER TABLE situacaodamatricula ADD COLUMN IF NOT EXISTS abreviatura varchar(20);
ALTER TABLE anolectivo ADD COLUMN IF NOT EXISTS p1datainicio timestamp, ADD COLUMN IF NOT EXISTS p1datafim timestamp, ADD COLUMN IF NOT EXISTS p2datainicio timestamp,
    ADD COLUMN IF NOT EXISTS p2datafim timestamp, ADD COLUMN IF NOT EXISTS p3datainicio timestamp, ADD COLUMN IF NOT EXISTS p3datafim timestamp;
ALTER TABLE horario ADD COLUMN IF NOT EXISTS numeroturno integer, ADD COLUMN IF NOT EXISTS fk_grupoopcaodisciplinar integer;
ALTER TABLE disciplina ADD COLUMN IF NOT EXISTS nomereduzido varchar;
-- Bookings of the rooms.
CREATE TABLE IF NOT EXISTS reservasala (pk_reservasala integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY, fk_sala integer NOT NULL, datainicio timestamp NOT NULL, datatermo timestamp,
    descricao varchar(300), utilizador varchar(200));
-- The evaluation moment (organizacaoperiodo) that the minutes of a meeting belong to; aplicacao: 1 regular, 2 professional.
CREATE TABLE IF NOT EXISTS atamomento (fk_ata integer NOT NULL, tipo integer NOT NULL, aplicacao integer NOT NULL DEFAULT 1, fk_organizacaoperiodo integer NOT NULL,
    PRIMARY KEY (fk_ata, tipo, aplicacao));
-- Tax numbers of the schools that run in a business context.
CREATE TABLE IF NOT EXISTS escolacontextoempresarial (nif varchar(20) PRIMARY KEY, nome varchar(300));
-- Groups of subjects named by the users (statistics prints).
CREATE TABLE IF NOT EXISTS grupodisciplinas (nome varchar(200) PRIMARY KEY);
CREATE TABLE IF NOT EXISTS grupodisciplinasdisciplina (nomegrupo varchar(200) NOT NULL, disciplina varchar(300) NOT NULL, ordem integer, PRIMARY KEY (nomegrupo, disciplina));
-- Classes of the PROFIJ courses.
CREATE TABLE IF NOT EXISTS turmaprofij (pk_turmaprofij integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY, designacao varchar(200), anolectivo integer, tipo integer NOT NULL DEFAULT 1);
-- Evaluation parameters: their kind and interim grades.
ALTER TABLE parametrocurriculodisciplina ADD COLUMN IF NOT EXISTS tipo integer NOT NULL DEFAULT 0;
ALTER TABLE avaliacaoparametro ADD COLUMN IF NOT EXISTS intercalar boolean NOT NULL DEFAULT false;
-- Modules of the vocational courses: their code, and the students' evaluations in them.
ALTER TABLE modulomatrizcurricular ADD COLUMN IF NOT EXISTS cod varchar(50);
CREATE TABLE IF NOT EXISTS avaliacaomodulovocacional (pk_avaliacaomodulovocacional integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY, fk_modulomatrizcurricular integer NOT NULL,
    fk_matricula integer NOT NULL, data timestamp, nota varchar(20));
-- Addresses from which summaries may be written (an address, a prefix ending in ".", or a range a.b.c.d/n), per school or class.
CREATE TABLE IF NOT EXISTS ipautorizadosumario (pk_ipautorizadosumario integer GENERATED BY DEFAULT AS IDENTITY PRIMARY KEY, fk_escola integer, fk_turma integer, ip varchar(100) NOT NULL);
-- Who changed the report buttons' visibility and certified names.
ALTER TABLE botaoimpressaomenu ADD COLUMN IF NOT EXISTS utilizador varchar(200), ADD COLUMN IF NOT EXISTS ip varchar(100), ADD COLUMN IF NOT EXISTS datamodificacao timestamp;
ALTER TABLE botaoimpressao ADD COLUMN IF NOT EXISTS utilizador varchar(200), ADD COLUMN IF NOT EXISTS ip varchar(100), ADD COLUMN IF NOT EXISTS datamodificacao timestamp;
ALTER TABLE configuracao ADD COLUMN IF NOT EXISTS fk_escola integer;

-- The switches that set one school apart (InovarServices.ConfigInovarAlunosManager).
CREATE TABLE IF NOT EXISTS configinovaralunos (nif varchar(20) NOT NULL, chave varchar(100) NOT NULL, anoinicial integer, PRIMARY KEY (nif, chave));
ALTER TABLE avaliacaomodulovocacional ADD COLUMN IF NOT EXISTS fk_situacao integer DEFAULT 1;
