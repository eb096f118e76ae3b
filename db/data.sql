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
-- The school uses the canteen's SIGE (EB179 asks it for the day's meal tickets): its server on this machine,
-- the stand-in that stubs/Sige3Cantina/start.sh starts at this address.
INSERT INTO configuracao (fk_escola, permiteimpressoesexcel, permiteimpressoesword, usasumarios, usasige3, sige3webserviceurl)
VALUES (1, TRUE, TRUE, TRUE, TRUE, 'http://127.0.0.1:54330/');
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
-- Every class follows a course (its grade sheet names it): 1A the 1st cycle's.
INSERT INTO curso (pk_curso, nome, fk_nivelensino) VALUES (1, '1.º Ciclo do Ensino Básico', 2);
INSERT INTO turma (pk_turma, anolectivo, designacao, fk_ano, fk_escola, fk_nivelensino, fk_professordirectorturma, fk_curso) VALUES (1, 2026, '1A', 5, 1, 2, 1, 1);
INSERT INTO identaluno (pk_identaluno, nome, numeroprocesso, sexo, nascimento) VALUES
    (1, 'Ana Sofia Martins', 1001, 'F', '2019-03-12'), (2, 'Bruno Miguel Costa', 1002, 'M', '2019-07-25');
INSERT INTO matricula (pk_matricula, fk_aluno, fk_turma, numeroordemturma, datamatricula, fk_situacaodamatricula) VALUES (1, 1, 1, 1, '2026-07-01', 1), (2, 2, 1, 2, '2026-07-01', 1);
SELECT setval(pg_get_serial_sequence('dbo.nomeanoescolar', 'pk_nomeanoescolar'), 5);
SELECT setval(pg_get_serial_sequence('dbo.professor', 'pk_professor'), 1);
SELECT setval(pg_get_serial_sequence('dbo.curso', 'pk_curso'), 1);
SELECT setval(pg_get_serial_sequence('dbo.turma', 'pk_turma'), 1);
SELECT setval(pg_get_serial_sequence('dbo.identaluno', 'pk_identaluno'), 2);
SELECT setval(pg_get_serial_sequence('dbo.matricula', 'pk_matricula'), 2);

-- What the school keeps around 1A for the main window's picks: its subject taught by the class director, her
-- support group with a pupil and a lesson, a class council meeting (convocatória), the class's terms, and a host
-- company with its internship protocol.
INSERT INTO disciplina (pk_disciplina, nome, nomeextenso, nomereduzido) VALUES (1, 'Português', 'Português', 'PORT');
INSERT INTO matrizcurricular (pk_matrizcurricular, fk_disciplina, ordem) VALUES (1, 1, 1);
INSERT INTO ofertacurricular (pk_ofertacurricular, fk_matrizcurricular, fk_turma) VALUES (1, 1, 1);
INSERT INTO ligacaoprofessorturma (fk_professor, fk_turma, fk_disciplina) VALUES (1, 1, 1);
INSERT INTO apoioindividual (pk_apoioindividual, fk_professor, anolectivo, fk_disciplina, grupo) VALUES (1, 1, 2026, 1, 'Grupo A');
INSERT INTO apoioindividualaluno (pk_apoioindividualaluno, fk_apoioindividual, fk_matricula) VALUES (1, 1, 1);
INSERT INTO sumarioapoio (pk_sumarioapoio, fk_professor, fk_disciplina, grupo, data, horainicio, horatermo, numero, sumario)
VALUES (1, 1, 1, 'Grupo A', '2026-10-01', '10:00', '10:50', 1, 'Leitura orientada.');
INSERT INTO equipapedagogicaactas (pk_equipapedagogicaactas, data, hora, fk_presidente, fk_secretario, numeroata, acta)
VALUES (1, '2026-10-20', '14:30', 1, 1, '1', 'Avaliação diagnóstica da turma.');
INSERT INTO equipapedagogicaactasturma (pk_equipapedagogicaactasturma, fk_equipapedagogicaactas, fk_turma) VALUES (1, 1, 1);
-- 1A's terms (the minutes name the term of their date), in the class's extra data.
INSERT INTO dadosextraturma (fk_turma, aplicacao, dados) VALUES (1, 'EB', '{"Avaliacoes":{"Inicio1P":"2026-09-14T00:00:00","Fim1P":"2026-12-18T00:00:00","Inicio2P":"2027-01-04T00:00:00","Fim2P":"2027-03-26T00:00:00","Inicio3P":"2027-04-12T00:00:00","Fim3P":"2027-06-30T00:00:00"}}');
INSERT INTO empresa (pk_empresa, designacaosocial, morada) VALUES (1, 'Oficina do Bairro, Lda.', 'Rua do Comércio, 10');
INSERT INTO protocoloestagio (pk_protocoloestagio, fk_empresa, titulo) VALUES (1, 1, 'Protocolo de estágio');
SELECT setval(pg_get_serial_sequence('dbo.disciplina', 'pk_disciplina'), 1);
SELECT setval(pg_get_serial_sequence('dbo.matrizcurricular', 'pk_matrizcurricular'), 1);
SELECT setval(pg_get_serial_sequence('dbo.ofertacurricular', 'pk_ofertacurricular'), 1);
SELECT setval(pg_get_serial_sequence('dbo.apoioindividual', 'pk_apoioindividual'), 1);
SELECT setval(pg_get_serial_sequence('dbo.apoioindividualaluno', 'pk_apoioindividualaluno'), 1);
SELECT setval(pg_get_serial_sequence('dbo.sumarioapoio', 'pk_sumarioapoio'), 1);
SELECT setval(pg_get_serial_sequence('dbo.equipapedagogicaactas', 'pk_equipapedagogicaactas'), 1);
SELECT setval(pg_get_serial_sequence('dbo.equipapedagogicaactasturma', 'pk_equipapedagogicaactasturma'), 1);
SELECT setval(pg_get_serial_sequence('dbo.empresa', 'pk_empresa'), 1);
SELECT setval(pg_get_serial_sequence('dbo.protocoloestagio', 'pk_protocoloestagio'), 1);

-- More of what the school keeps around 1A for the picks: the shift of its subject (both students in it) with an interim
-- grade proposal, a parents' meeting with its block, a support record for the support group's pupil with its report,
-- the 1st year's textbook, a department's and the pedagogical council's minutes, and the class director's post with a
-- summary of it.
INSERT INTO ofertaturno (pk_ofertaturno, fk_ofertacurricular) VALUES (1, 1);
INSERT INTO linhamatricula (pk_linhamatricula, fk_matricula, fk_ofertaturno) VALUES (1, 1, 1), (2, 2, 1);
INSERT INTO propostaavaliacao (pk_propostaavaliacao, fk_matricula, fk_disciplina, periodo, intercalar, nota) VALUES (1, 1, 1, 1, TRUE, 'Bom');
INSERT INTO reuniaoencarregadoeducacao (pk_reuniaoencarregadoeducacao, aplicacao, fk_turma, data, numeroata, textoata, local)
VALUES (1, 2, 1, '2026-10-21 18:00', 1, 'Eleição do representante dos encarregados de educação.', 'Sala 1');
INSERT INTO reuniaoencarregadoeducacaobloco (pk_reuniaoencarregadoeducacaobloco, fk_reuniaoencarregadoeducacao, fk_turma, fk_disciplina, fk_professor, data, horainicio, horatermo)
VALUES (1, 1, 1, 1, 1, '2026-10-21', '18:00', '18:30');
INSERT INTO fichaapoio (pk_fichaapoio, fk_disciplina, fk_professorapoio, dificuldades, proposta, data) VALUES (1, 1, 1, 'Leitura pouco fluente.', 'Leitura orientada em pequeno grupo.', '2026-09-30');
INSERT INTO relatorioapoio (pk_relatorioapoio, fk_fichaapoio, nomeficheiro, data) VALUES (1, 1, 'Relatório de apoio.pdf', '2026-12-11');
INSERT INTO manualescolar (pk_manualescolar, anolectivo, fk_ano, fk_disciplina, titulo, autores, editora, isbn, preco) VALUES (1, 2026, 5, 1, 'Alfa - Português 1.º Ano', 'Ana Sousa', 'Editora Escolar', '9789720000001', 12.50);
INSERT INTO departamento (pk_departamento, designacao) VALUES (1, 'Departamento do 1.º Ciclo');
INSERT INTO estruturaata (pk_estruturaata, designacao) VALUES (1, 'Conselho Pedagógico');
INSERT INTO ata (pk_ata, tipo, fk_departamento, fk_estruturaata, numero, data, textoata) VALUES
    (1, 1, 1, NULL, 1, '2026-09-09 15:00', 'Aprovadas as planificações do 1.º Ciclo.'), (2, 0, NULL, 1, 1, '2026-09-16 15:00', 'Aprovado o plano anual de atividades.');
INSERT INTO ataordemtrabalhos (fk_ata, ordem, texto) VALUES (1, 1, 'Planificações do ano letivo.'), (2, 1, 'Plano anual de atividades.');
INSERT INTO actividadenaolectiva (pk_actividadenaolectiva, descricao) VALUES (1, 'Director de Turma');
INSERT INTO sumarioactividadenaolectiva (pk_sumarioactividadenaolectiva, fk_professor, fk_turma, fk_actividadenaolectiva, data, horainicio, horatermo, numero, sumario)
VALUES (1, 1, 1, 1, '2026-10-07', '14:00', '15:00', 1, 'Reunião com os encarregados de educação.');
SELECT setval(pg_get_serial_sequence('dbo.ofertaturno', 'pk_ofertaturno'), 1);
SELECT setval(pg_get_serial_sequence('dbo.linhamatricula', 'pk_linhamatricula'), 2);
SELECT setval(pg_get_serial_sequence('dbo.propostaavaliacao', 'pk_propostaavaliacao'), 1);
SELECT setval(pg_get_serial_sequence('dbo.reuniaoencarregadoeducacao', 'pk_reuniaoencarregadoeducacao'), 1);
SELECT setval(pg_get_serial_sequence('dbo.reuniaoencarregadoeducacaobloco', 'pk_reuniaoencarregadoeducacaobloco'), 1);
SELECT setval(pg_get_serial_sequence('dbo.fichaapoio', 'pk_fichaapoio'), 1);
SELECT setval(pg_get_serial_sequence('dbo.relatorioapoio', 'pk_relatorioapoio'), 1);
SELECT setval(pg_get_serial_sequence('dbo.manualescolar', 'pk_manualescolar'), 1);
SELECT setval(pg_get_serial_sequence('dbo.departamento', 'pk_departamento'), 1);
SELECT setval(pg_get_serial_sequence('dbo.estruturaata', 'pk_estruturaata'), 1);
SELECT setval(pg_get_serial_sequence('dbo.ata', 'pk_ata'), 2);
SELECT setval(pg_get_serial_sequence('dbo.actividadenaolectiva', 'pk_actividadenaolectiva'), 1);
SELECT setval(pg_get_serial_sequence('dbo.sumarioactividadenaolectiva', 'pk_sumarioactividadenaolectiva'), 1);

-- The professional class TPI1 of the active professional year: the 1st curricular year of a course offer, with
-- two students, a subject of the course with one module, the students' module grade (one failed and taken again
-- in the active recovery season), its terms, its class and course council minutes, a final project (PAP) with its
-- jury and a supervision, and a work placement (FCT) in a company with its protocol and a tutor's summary.
INSERT INTO anocurricular (pk_anocurricular, descricao, ordem) VALUES (14, '10.º Ano', 1), (15, '11.º Ano', 2), (16, '12.º Ano', 3);
INSERT INTO profissional.curso (pk_curso, designacao, codigo) VALUES (1, 'Técnico de Informática - Sistemas', '481039');
INSERT INTO profissional.ofertacurso (pk_ofertacurso, fk_curso, fk_escola, anoinicio, anofim) VALUES (1, 1, 1, 2026, 2029);
INSERT INTO profissional.turma (pk_turma, anolectivo, designacao, fk_ano, anocurricular, fk_curso, numeroofertacurso, fk_escola, fk_professordirectorturma)
VALUES (2, 2026, 'TPI1', 14, 1, 1, 1, 1, 1);
INSERT INTO identaluno (pk_identaluno, nome, numeroprocesso, sexo, nascimento) VALUES
    (3, 'Carla Sofia Pereira', 1003, 'F', '2010-05-18'), (4, 'Diogo Miguel Santos', 1004, 'M', '2010-11-02');
INSERT INTO profissional.matricula (pk_matricula, fk_aluno, fk_turma, numeroordemturma, datamatricula) VALUES (3, 3, 2, 1, '2026-07-01'), (4, 4, 2, 2, '2026-07-01');
INSERT INTO profissional.componenteformacao (pk_componenteformacao, descricao, ordem) VALUES (1, 'Técnica', 3);
INSERT INTO profissional.disciplina (pk_disciplina, nomeextenso, sigla) VALUES (1, 'Programação e Sistemas de Informação', 'PSI');
INSERT INTO profissional.matrizcurricular (pk_matrizcurricular, fk_curso, fk_disciplina, fk_componenteformacao, ordem, cargahoraria) VALUES (1, 1, 1, 1, 1, 100);
INSERT INTO profissional.distribuicaocurricular (pk_distribuicaocurricular, ano, fk_matrizcurricular, cargahoraria) VALUES (1, 1, 1, 100);
INSERT INTO profissional.ofertacurricular (pk_ofertacurricular, fk_distribuicaocurricular, fk_turma) VALUES (1, 1, 2);
INSERT INTO profissional.ofertaturno (pk_ofertaturno, fk_ofertacurricular, designacao) VALUES (1, 1, 'Turno 1');
INSERT INTO profissional.professorofertaturno (pk_professorofertaturno, fk_professor, fk_ofertaturno) VALUES (1, 1, 1);
INSERT INTO profissional.modulocurricular (pk_modulocurricular, codigo, designacao, numero, cargahoraria, fk_distribuicaocurricular) VALUES (1, 'M1', 'Algoritmia', 1, 30, 1);
INSERT INTO profissional.distribuicaomodulo (pk_distribuicaomodulo, fk_modulocurricular, fk_ofertacurricular, ordem) VALUES (1, 1, 1, 1);
INSERT INTO profissional.linhamatricula (pk_linhamatricula, fk_matricula, fk_ofertaturno) VALUES (1, 3, 1), (2, 4, 1);
INSERT INTO profissional.linhamatriculamodulo (pk_linhamatriculamodulo, fk_linhamatricula, fk_distribuicaomodulo, nota, datanota) VALUES
    (1, 1, 1, '14', '2026-11-20'), (2, 2, 1, '7', '2026-11-20');
INSERT INTO profissional.epocarecuperacao (pk_epocarecuperacao, fk_escola, anolectivo, designacao, activa, datainicio, datafim)
VALUES (1, 1, 2026, 'Época de recuperação de janeiro', TRUE, '2027-01-11', '2027-01-22');
INSERT INTO profissional.provarecuperacao (pk_provarecuperacao, fk_epocarecuperacao, fk_linhamatriculamodulo, fk_professor, nota, data) VALUES (1, 1, 2, 1, '12', '2027-01-15');
INSERT INTO profissional.equipapedagogicaacta (pk_equipapedagogicaacta, acta, data, fk_presidente, fk_secretario, hora, numero)
VALUES (1, 'Apreciação do aproveitamento dos módulos.', '2026-12-16', 1, 1, '15:00', 1);
INSERT INTO profissional.equipapedagogicaactasturma (pk_equipapedagogicaactasturma, fk_equipapedagogicaactas, fk_turma) VALUES (1, 1, 2);
INSERT INTO dadosextraturma (fk_turma, aplicacao, dados) VALUES (2, 'PROFISSIONAL', '{"Avaliacoes":{"Inicio1P":"2026-09-14T00:00:00","Fim1P":"2026-12-18T00:00:00","Inicio2P":"2027-01-04T00:00:00","Fim2P":"2027-03-26T00:00:00","Inicio3P":"2027-04-12T00:00:00","Fim3P":"2027-06-30T00:00:00","Intercalar1P":"2026-11-27T00:00:00"}}');
INSERT INTO profissional.actasdireccaocurso (pk_actasdireccaocurso, pk_actadireccaocurso, acta, data, fk_curso, fk_presidente, fk_secretario, hora, numero)
VALUES (1, 1, 'Planeamento da formação em contexto de trabalho.', '2026-12-17', 1, 1, 1, '16:00', 1);
INSERT INTO profissional.matriculaalunopap (pk_matriculaalunopap, fk_aluno, fk_turma, projecto, nota, datanota, acta) VALUES (1, 3, 2, 'Rede informática da escola', '16', '2027-06-28', 'Ata n.º 1 do júri da PAP');
INSERT INTO profissional.juripap (pk_juripap, fk_matriculaalunopap, nomejuri, nota) VALUES (1, 1, 'Maria Fernanda Lopes', '16');
INSERT INTO profissional.sumariopap (pk_sumariopap, fk_matriculaalunopap, fk_professor, data, horas, sumario) VALUES (1, 1, 1, '2027-02-10', 2, 'Definição dos objetivos do projeto.');
INSERT INTO profissional.empresa (pk_empresa, nome, designacaosocial, morada, fk_escola) VALUES (1, 'Informática Central', 'Informática Central, Lda.', 'Avenida da República, 25', 1);
INSERT INTO profissional.protocoloempresa (pk_protocoloempresa, fk_empresa, contrato, datainicio, datafim) VALUES (1, 1, 'Protocolo de formação em contexto de trabalho', '2026-09-14', '2029-07-31');
INSERT INTO profissional.protocoloempresaclausula (pk_protocoloempresaclausula, fk_protocoloempresa, ordem, clausula, titulo) VALUES (1, 1, 1, 'Cláusula 1.ª', 'Objeto');
INSERT INTO profissional.matriculaalunofct (pk_matriculaalunofct, fk_aluno, fk_turma) VALUES (1, 4, 2);
INSERT INTO profissional.alunofctestagio (pk_alunofctestagio, fk_matriculaalunofct, fk_empresa, datainicio, datafim) VALUES (1, 1, 1, '2027-05-03', '2027-06-25');
INSERT INTO profissional.sumariofct (pk_sumariofct, fk_matriculaalunofct, fk_professor, data, horas, sumario) VALUES (1, 1, 1, '2027-05-10', 1, 'Acompanhamento do estágio na empresa.');
SELECT setval(pg_get_serial_sequence('profissional.curso', 'pk_curso'), 1);
SELECT setval(pg_get_serial_sequence('profissional.ofertacurso', 'pk_ofertacurso'), 1);
SELECT setval(pg_get_serial_sequence('profissional.turma', 'pk_turma'), 2);
SELECT setval(pg_get_serial_sequence('dbo.identaluno', 'pk_identaluno'), 4);
SELECT setval(pg_get_serial_sequence('profissional.matricula', 'pk_matricula'), 4);
SELECT setval(pg_get_serial_sequence('profissional.componenteformacao', 'pk_componenteformacao'), 1);
SELECT setval(pg_get_serial_sequence('profissional.disciplina', 'pk_disciplina'), 1);
SELECT setval(pg_get_serial_sequence('profissional.matrizcurricular', 'pk_matrizcurricular'), 1);
SELECT setval(pg_get_serial_sequence('profissional.distribuicaocurricular', 'pk_distribuicaocurricular'), 1);
SELECT setval(pg_get_serial_sequence('profissional.ofertacurricular', 'pk_ofertacurricular'), 1);
SELECT setval(pg_get_serial_sequence('profissional.ofertaturno', 'pk_ofertaturno'), 1);
SELECT setval(pg_get_serial_sequence('profissional.professorofertaturno', 'pk_professorofertaturno'), 1);
SELECT setval(pg_get_serial_sequence('profissional.modulocurricular', 'pk_modulocurricular'), 1);
SELECT setval(pg_get_serial_sequence('profissional.distribuicaomodulo', 'pk_distribuicaomodulo'), 1);
SELECT setval(pg_get_serial_sequence('profissional.linhamatricula', 'pk_linhamatricula'), 2);
SELECT setval(pg_get_serial_sequence('profissional.linhamatriculamodulo', 'pk_linhamatriculamodulo'), 2);
SELECT setval(pg_get_serial_sequence('profissional.epocarecuperacao', 'pk_epocarecuperacao'), 1);
SELECT setval(pg_get_serial_sequence('profissional.provarecuperacao', 'pk_provarecuperacao'), 1);
SELECT setval(pg_get_serial_sequence('profissional.equipapedagogicaacta', 'pk_equipapedagogicaacta'), 1);
SELECT setval(pg_get_serial_sequence('profissional.equipapedagogicaactasturma', 'pk_equipapedagogicaactasturma'), 1);
SELECT setval(pg_get_serial_sequence('profissional.actasdireccaocurso', 'pk_actasdireccaocurso'), 1);
SELECT setval(pg_get_serial_sequence('profissional.matriculaalunopap', 'pk_matriculaalunopap'), 1);
SELECT setval(pg_get_serial_sequence('profissional.empresa', 'pk_empresa'), 1);
SELECT setval(pg_get_serial_sequence('profissional.protocoloempresa', 'pk_protocoloempresa'), 1);
SELECT setval(pg_get_serial_sequence('profissional.protocoloempresaclausula', 'pk_protocoloempresaclausula'), 1);
SELECT setval(pg_get_serial_sequence('profissional.matriculaalunofct', 'pk_matriculaalunofct'), 1);
SELECT setval(pg_get_serial_sequence('profissional.alunofctestagio', 'pk_alunofctestagio'), 1);
SELECT setval(pg_get_serial_sequence('profissional.juripap', 'pk_juripap'), 1);
SELECT setval(pg_get_serial_sequence('profissional.sumariopap', 'pk_sumariopap'), 1);
SELECT setval(pg_get_serial_sequence('profissional.sumariofct', 'pk_sumariofct'), 1);

-- The vocational class 7V of the active year, of a vocational course: its student, the course's subject with a module
-- graded, and the student's internship in the host company with a summary.
INSERT INTO nomeanoescolar (pk_nomeanoescolar, designacao, fk_nivelensino, nomeabreviadoparaturma, nomeextensoparaturma) VALUES (11, '7.º Ano', 8, '7.º', '7.º Ano');
INSERT INTO curso (pk_curso, nome) VALUES (2, 'Vocacional de Informática');
INSERT INTO turma (pk_turma, anolectivo, designacao, fk_ano, fk_escola, fk_nivelensino, fk_professordirectorturma, fk_curso) VALUES (3, 2026, '7V', 11, 1, 8, 1, 2);
INSERT INTO identaluno (pk_identaluno, nome, numeroprocesso, sexo, nascimento) VALUES (5, 'Eduardo Filipe Ramos', 1005, 'M', '2013-02-14');
INSERT INTO matricula (pk_matricula, fk_aluno, fk_turma, numeroordemturma, datamatricula, fk_situacaodamatricula) VALUES (3, 5, 3, 1, '2026-07-01', 1);
INSERT INTO disciplina (pk_disciplina, nome, nomeextenso, nomereduzido) VALUES (2, 'Informática', 'Aplicações Informáticas', 'AI');
INSERT INTO matrizcurricular (pk_matrizcurricular, fk_disciplina, ordem, fk_curso) VALUES (2, 2, 1, 2);
INSERT INTO modulomatrizcurricular (pk_modulomatrizcurricular, fk_curso, fk_matrizcurricular, ano, numero, designacao) VALUES (1, 2, 2, 11, 1, 'Folha de cálculo');
INSERT INTO avaliacaomodulovocacional (pk_avaliacaomodulovocacional, fk_modulomatrizcurricular, fk_matricula, data, nota) VALUES (1, 1, 3, '2026-12-11', '15');
INSERT INTO matriculaalunocefect (pk_matriculaalunocefect, fk_aluno, fk_matricula, fk_empresa, datainicio) VALUES (1, 5, 3, 1, '2027-05-03');
INSERT INTO sumarioalunocefect (pk_sumarioalunocefect, fk_matriculaalunocefect, data, horas, sumario) VALUES (1, 1, '2027-05-10', 6, 'Instalação de postos de trabalho.');
SELECT setval(pg_get_serial_sequence('dbo.nomeanoescolar', 'pk_nomeanoescolar'), 11);
SELECT setval(pg_get_serial_sequence('dbo.curso', 'pk_curso'), 2);
SELECT setval(pg_get_serial_sequence('dbo.turma', 'pk_turma'), 3);
SELECT setval(pg_get_serial_sequence('dbo.identaluno', 'pk_identaluno'), 5);
SELECT setval(pg_get_serial_sequence('dbo.matricula', 'pk_matricula'), 3);
SELECT setval(pg_get_serial_sequence('dbo.disciplina', 'pk_disciplina'), 2);
SELECT setval(pg_get_serial_sequence('dbo.matrizcurricular', 'pk_matrizcurricular'), 2);
SELECT setval(pg_get_serial_sequence('dbo.modulomatrizcurricular', 'pk_modulomatrizcurricular'), 1);
SELECT setval(pg_get_serial_sequence('dbo.avaliacaomodulovocacional', 'pk_avaliacaomodulovocacional'), 1);
SELECT setval(pg_get_serial_sequence('dbo.matriculaalunocefect', 'pk_matriculaalunocefect'), 1);
SELECT setval(pg_get_serial_sequence('dbo.sumarioalunocefect', 'pk_sumarioalunocefect'), 1);

-- The statistics' data warehouse: the periods of the active school year (as the year's dates above),
-- and the grade bands of the basic scale (levels 1 to 5), of the secondary scale (0 to 20) and of the professional scale (0 to 20).
INSERT INTO dw_periodo (ano_letivo, tipo_organizacao, periodo, data_inicio, data_fim) VALUES
    (2026, 0, 1, '2026-09-14', '2026-12-18'), (2026, 0, 2, '2027-01-04', '2027-03-26'), (2026, 0, 3, '2027-04-12', '2027-06-30');
INSERT INTO dw_correspondencia_notas (escala, id, ordem, minimo, maximo, descricao) VALUES
    ('BASICO', 1, 1, 1, 1, 'Nível 1'), ('BASICO', 2, 2, 2, 2, 'Nível 2'), ('BASICO', 3, 3, 3, 3, 'Nível 3'), ('BASICO', 4, 4, 4, 4, 'Nível 4'), ('BASICO', 5, 5, 5, 5, 'Nível 5'),
    ('SECUNDARIO', 6, 1, 0, 4, '0 - 4'), ('SECUNDARIO', 7, 2, 5, 9, '5 - 9'), ('SECUNDARIO', 8, 3, 10, 13, '10 - 13'), ('SECUNDARIO', 9, 4, 14, 16, '14 - 16'), ('SECUNDARIO', 10, 5, 17, 20, '17 - 20'),
    ('PROFISSIONAL', 11, 1, 0, 4, '0 - 4'), ('PROFISSIONAL', 12, 2, 5, 9, '5 - 9'), ('PROFISSIONAL', 13, 3, 10, 13, '10 - 13'), ('PROFISSIONAL', 14, 4, 14, 16, '14 - 16'), ('PROFISSIONAL', 15, 5, 17, 20, '17 - 20');
