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
