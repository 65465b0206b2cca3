-- Schema of the Access data file that DataHelper opens (the DataFile setting, \SytaZo.mdb beside the
-- program): the tables AnswerFile keeps answer files in. Run each statement on a new, empty database.
-- Info holds an answer file's XML under its ID; InfoData holds one row of the host's own fields for
-- the same ID, which the host adds as columns (ALTER TABLE InfoData ADD COLUMN ...) before it saves.
CREATE TABLE Info (ID TEXT(36) NOT NULL PRIMARY KEY, Info MEMO);
CREATE TABLE InfoData (ID TEXT(36) NOT NULL PRIMARY KEY);
