-- Sample AddressKit database in its plainest form, for the SQLite stand-in of the Access engine
-- (stubs/OleDb.vb): the table TBenutzer, with sessions still logged in (BenLetzterLogout NULL).
CREATE TABLE TBenutzer (BenNr INTEGER PRIMARY KEY, BenName TEXT NOT NULL, BenLetzterLogout DATETIME);
INSERT INTO TBenutzer VALUES (1, 'Anna Berger', NULL);
INSERT INTO TBenutzer VALUES (2, 'Bernd Keller', '2026-11-30 17:45:00');
INSERT INTO TBenutzer VALUES (3, 'Clara Vogt', NULL);
INSERT INTO TBenutzer VALUES (4, 'Dieter Lang', '2026-12-01 08:15:00');
INSERT INTO TBenutzer VALUES (5, 'Eva Schulz', NULL);
