-- The start (src/Start): the questionnaires that the builder of the host's main menu keeps, by name, each as
-- the XML of its sections and questions.
CREATE TABLE IF NOT EXISTS questionario (nome varchar(300) PRIMARY KEY, conteudo text NOT NULL);
