-- A small borehole g-function database for the tests: the tables and columns the borehole importer reads.
CREATE TABLE Borehole (BoreholeID INTEGER PRIMARY KEY, NumberBoreholes INTEGER, Arrangement TEXT, DistanceOverDepth REAL);
CREATE TABLE GFunction (Borehole_BoreholeID INTEGER, LogTime REAL, GValue REAL);
INSERT INTO Borehole VALUES (1, 1, 'Single', 0), (2, 4, 'Square 2x2', 0.1);
INSERT INTO GFunction VALUES (2, -4.0, 3.5), (2, -2.0, 7.25), (2, 0.0, 10.5), (1, -4.0, 3.0);
