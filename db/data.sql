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

-- The school's classes of the active year, as a user's school has them: the 1st-cycle class 1A with
-- its class director and two students.
INSERT INTO nomeanoescolar (pk_nomeanoescolar, designacao, fk_nivelensino, nomeabreviadoparaturma, nomeextensoparaturma) VALUES (5, '1.º Ano', 2, '1.º', '1.º Ano');
INSERT INTO professor (pk_professor, nome, nomereduzido, numerodeprocesso) VALUES (1, 'Maria Fernanda Lopes', 'Maria Lopes', 501);
-- Every class follows a course (its grade sheet names it): 1A the 1st cycle's.
INSERT INTO curso (pk_curso, nome, fk_nivelensino) VALUES (1, '1.º Ciclo do Ensino Básico', 2);
INSERT INTO turma (pk_turma, anolectivo, designacao, fk_ano, fk_escola, fk_nivelensino, fk_professordirectorturma, fk_curso) VALUES (1, 2026, '1A', 5, 1, 2, 1, 1);
INSERT INTO identaluno (pk_identaluno, nome, numeroprocesso, sexo, nascimento) VALUES
    (1, 'Ana Sofia Martins', 1001, 'F', '2019-03-12'), (2, 'Bruno Miguel Costa', 1002, 'M', '2019-07-25');
INSERT INTO matricula (pk_matricula, fk_aluno, fk_turma, numeroordemturma, datamatricula) VALUES (1, 1, 1, 1, '2026-07-01'), (2, 2, 1, 2, '2026-07-01');
SELECT setval(pg_get_serial_sequence('dbo.nomeanoescolar', 'pk_nomeanoescolar'), 5);
SELECT setval(pg_get_serial_sequence('dbo.professor', 'pk_professor'), 1);
SELECT setval(pg_get_serial_sequence('dbo.curso', 'pk_curso'), 1);
SELECT setval(pg_get_serial_sequence('dbo.turma', 'pk_turma'), 1);
SELECT setval(pg_get_serial_sequence('dbo.identaluno', 'pk_identaluno'), 2);
SELECT setval(pg_get_serial_sequence('dbo.matricula', 'pk_matricula'), 2);

-- The statistics' data warehouse: the periods of the active school year (as the year's dates above),
-- and the grade bands of the basic scale (levels 1 to 5) and of the secondary scale (0 to 20).
INSERT INTO dw_periodo (ano_letivo, tipo_organizacao, periodo, data_inicio, data_fim) VALUES
    (2026, 0, 1, '2026-09-14', '2026-12-18'), (2026, 0, 2, '2027-01-04', '2027-03-26'), (2026, 0, 3, '2027-04-12', '2027-06-30');
INSERT INTO dw_correspondencia_notas (escala, id, ordem, minimo, maximo, descricao) VALUES
    ('BASICO', 1, 1, 1, 1, 'Nível 1'), ('BASICO', 2, 2, 2, 2, 'Nível 2'), ('BASICO', 3, 3, 3, 3, 'Nível 3'), ('BASICO', 4, 4, 4, 4, 'Nível 4'), ('BASICO', 5, 5, 5, 5, 'Nível 5'),
    ('SECUNDARIO', 6, 1, 0, 4, '0 - 4'), ('SECUNDARIO', 7, 2, 5, 9, '5 - 9'), ('SECUNDARIO', 8, 3, 10, 13, '10 - 13'), ('SECUNDARIO', 9, 4, 14, 16, '14 - 16'), ('SECUNDARIO', 10, 5, 17, 20, '17 - 20');
