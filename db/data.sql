-- Rows that the program needs to start: the user that src/App.config's "Utilizador" names, the
-- application INOVARALUNOS and its administrator profile.
SET search_path = dbo, public;

INSERT INTO utilizador (pk_utilizador, username, email, activo) VALUES (1, 'admin', 'admin@localhost', TRUE);
INSERT INTO nomesutilizadores (fk_utilizador, nome) VALUES (1, 'Administrador');
INSERT INTO aplicacao (pk_aplicacao, nome) VALUES (1, 'INOVARALUNOS');
INSERT INTO perfildaaplicacao (pk_perfildaaplicacao, nome, fk_aplicacao) VALUES (1, 'Administrador', 1);
INSERT INTO utilizadornoperfil (fk_utilizador, fk_perfildaaplicacao) VALUES (1, 1);
SELECT setval(pg_get_serial_sequence('dbo.utilizador', 'pk_utilizador'), 1);
SELECT setval(pg_get_serial_sequence('dbo.aplicacao', 'pk_aplicacao'), 1);
SELECT setval(pg_get_serial_sequence('dbo.perfildaaplicacao', 'pk_perfildaaplicacao'), 1);

-- The school (ID 1, the one the program serves), its settings rows and its active school year.
INSERT INTO escola (pk_escola, nomeescola, nome, nomeimpressao, codigoescola, nif, morada, localidadeimpressao, nomeorgaogestao, tipoorgaogestao, nomeservicosadm, tiposervicoadministrativo, usasemestres)
VALUES (1, 'Escola Básica', 'Escola Básica', 'Escola Básica', '000000', '500000000', 'Rua da Escola', 'Lisboa', 'Diretor', 'Diretor', 'Chefe dos Serviços', 'Chefe dos Serviços Administrativos', FALSE);
INSERT INTO configuracao (fk_escola, permiteimpressoesexcel, permiteimpressoesword, usasumarios) VALUES (1, TRUE, TRUE, TRUE);
INSERT INTO anolectivo (pk_anolectivo, fk_escola, ano, anolectivo, activo, periodoactivo, disponivelparaconsulta,
    p1datainicio, p1datafim, p2datainicio, p2datafim, p3datainicio, p3datafim)
VALUES (1, 1, 2026, '2026/2027', TRUE, 1, TRUE, '2026-09-14', '2026-12-18', '2027-01-04', '2027-03-26', '2027-04-12', '2027-06-30');
INSERT INTO profissional.escola (pk_escola, nomeimpressao, morada, nif, localidadeimpressao) VALUES (1, 'Escola Básica', 'Rua da Escola', '500000000', 'Lisboa');
INSERT INTO profissional.configuracao (fk_escola) VALUES (1);
-- The school runs professional courses: the module loads their settings.
INSERT INTO subsistema (codigo, ativo) VALUES ('PROFISSIONAL', TRUE);
INSERT INTO profissional.anolectivo (pk_anolectivo, ano, anolectivo, activo, periodoactivo, disponivelparaconsulta,
    p1datainicio, p1datafim, p2datainicio, p2datafim, p3datainicio, p3datafim)
VALUES (1, 2026, '2026/2027', TRUE, 1, TRUE, '2026-09-14', '2026-12-18', '2027-01-04', '2027-03-26', '2027-04-12', '2027-06-30');
SELECT setval(pg_get_serial_sequence('dbo.escola', 'pk_escola'), 1);
SELECT setval(pg_get_serial_sequence('dbo.anolectivo', 'pk_anolectivo'), 1);
-- The school's report logos, as a school of the host had them loaded: a blank 20x20 placeholder (PNG)
-- for the school's logo (at the centre; on the right in the professional reports) and the footer's.
INSERT INTO logotiposrelatorios (fk_escola, logotipo_escola, logotipoescola_posicao, logotipoescolanaimpressao, logotipo_fundosocialeuropeu, logotipofundosocialeuropeunaimpressao)
SELECT 1, logo, 'C', TRUE, logo, TRUE FROM (SELECT decode('89504e470d0a1a0a0000000d494844520000001400000014080200000002eb8a5a0000001d4944415438cb63fcffff3f03b980896c9da39a47358f6a1ed54c15cd009ca00325729ea66f0000000049454e44ae426082', 'hex') AS logo) AS placeholder;
INSERT INTO logotiposrelatoriosprofissional (fk_escola, logotipo_escola, logotipoescola_direita, logotipo_fse)
SELECT fk_escola, logotipo_escola, TRUE, logotipo_fundosocialeuropeu FROM logotiposrelatorios WHERE fk_escola = 1;

-- The school's classes of the active year, as a user's school has them: the 1st-cycle class 1A with
-- its class director and two students, enrolled (situation 1, active).
INSERT INTO nomeanoescolar (pk_nomeanoescolar, designacao, fk_nivelensino, nomeabreviadoparaturma, nomeextensoparaturma) VALUES (5, '1.º Ano', 2, '1.º', '1.º Ano');
INSERT INTO professor (pk_professor, nome, nomereduzido, numerodeprocesso) VALUES (1, 'Maria Fernanda Lopes', 'Maria Lopes', 501);
INSERT INTO turma (pk_turma, anolectivo, designacao, fk_ano, fk_escola, fk_nivelensino, fk_professordirectorturma) VALUES (1, 2026, '1A', 5, 1, 2, 1);
INSERT INTO identaluno (pk_identaluno, nome, numeroprocesso, sexo, nascimento) VALUES
    (1, 'Ana Sofia Martins', 1001, 'F', '2019-03-12'), (2, 'Bruno Miguel Costa', 1002, 'M', '2019-07-25');
INSERT INTO matricula (pk_matricula, fk_aluno, fk_turma, numeroordemturma, datamatricula, fk_situacaodamatricula) VALUES (1, 1, 1, 1, '2026-07-01', 1), (2, 2, 1, 2, '2026-07-01', 1);
SELECT setval(pg_get_serial_sequence('dbo.nomeanoescolar', 'pk_nomeanoescolar'), 5);
SELECT setval(pg_get_serial_sequence('dbo.professor', 'pk_professor'), 1);
SELECT setval(pg_get_serial_sequence('dbo.turma', 'pk_turma'), 1);
SELECT setval(pg_get_serial_sequence('dbo.identaluno', 'pk_identaluno'), 2);
SELECT setval(pg_get_serial_sequence('dbo.matricula', 'pk_matricula'), 2);
