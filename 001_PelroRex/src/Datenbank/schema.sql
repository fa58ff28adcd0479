-- The tables and columns of the manager's order and address database that the mailer's SQL names
-- (MySQL/MariaDB, lower_case_table_names=1). Loading it again empties the tables.
DROP TABLE IF EXISTS auftrag, adressen, positionen, artikel, warengruppe, dokument, mandant, ansprechpartner;

CREATE TABLE mandant (
  mandant INT NOT NULL PRIMARY KEY
);

CREATE TABLE adressen (
  adresse INT NOT NULL PRIMARY KEY,
  nummer VARCHAR(20),
  `E-Mail` VARCHAR(255),
  mandant INT
);

CREATE TABLE ansprechpartner (
  Adresse INT NOT NULL
);

CREATE TABLE auftrag (
  auftrag INT NOT NULL PRIMARY KEY,
  Adresse1 INT,
  mandant INT
);

CREATE TABLE warengruppe (
  Warengruppe INT NOT NULL PRIMARY KEY
);

CREATE TABLE artikel (
  artikel INT NOT NULL PRIMARY KEY,
  Warengruppe INT
);

CREATE TABLE positionen (
  auftrag INT NOT NULL,
  artikel INT
);

CREATE TABLE dokument (
  auftrag INT NOT NULL
);
