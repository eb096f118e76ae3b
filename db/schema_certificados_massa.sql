-- Tables and columns read by the services of the bulk certificates and diplomas, the questionnaire
-- answer controls and the FCT hours. PostgreSQL 15, plainest form; loaded after schema.sql
-- and the other schema files. Missing columns are added here.

-- 3rd-cycle qualifications of the CEF / professional-oriented courses: the school year of the 9th grade.
ALTER TABLE habilitacoes3ciclocef ADD COLUMN IF NOT EXISTS anolectivo9ano integer;

-- Secondary qualifications: the school year in which the course was concluded.
ALTER TABLE habilitacoessecundario ADD COLUMN IF NOT EXISTS anolectivoconclusao integer;

-- Parishes that no longer exist (kept for old records, not offered for new answers).
ALTER TABLE freguesias_misi ADD COLUMN IF NOT EXISTS extinta boolean DEFAULT false;
