-- Tables and columns read by the services of lib/InovarServices/G2 (regular-school reports EB100
-- to EB234). PostgreSQL 15, plainest form. Reuses schema.sql / schema_services.sql tables.

ALTER TABLE ofertacurricular ADD COLUMN IF NOT EXISTS mostranaimpressao boolean DEFAULT true;
ALTER TABLE matrizcurricular ADD COLUMN IF NOT EXISTS cargahorariasemanal numeric(6,2) DEFAULT 0;
ALTER TABLE disciplina ADD COLUMN IF NOT EXISTS fk_tipodisciplina integer;
ALTER TABLE curso ADD COLUMN IF NOT EXISTS fk_nivelensino integer;
ALTER TABLE nivelensino ADD COLUMN IF NOT EXISTS abreviatura varchar(50);
ALTER TABLE ofertaturno ADD COLUMN IF NOT EXISTS designacao varchar(100);
ALTER TABLE matricula ADD COLUMN IF NOT EXISTS datainiciocontrato timestamp;
ALTER TABLE escola ADD COLUMN IF NOT EXISTS usasemestres boolean, ADD COLUMN IF NOT EXISTS anoinicialsemestres integer;
