-- Tables of pubs that DataSetConcurrency reads, for SQLite: sqlite3 pubs.db < pubs.sql
DROP TABLE IF EXISTS simple;
CREATE TABLE simple (simpleid int PRIMARY KEY, name varchar(20), age int);
INSERT INTO simple VALUES (1, 'Ann', 31), (2, 'Bill', 42), (3, 'Cleo', 27);

-- ts acts as SQL Server's timestamp: a new value on every insert (its default) and update (the trigger).
DROP TABLE IF EXISTS simple_with_ts;
CREATE TABLE simple_with_ts (simpleid int PRIMARY KEY, name varchar(20), age int, ts blob DEFAULT (randomblob(8)));
CREATE TRIGGER simple_with_ts_update AFTER UPDATE ON simple_with_ts
BEGIN
    UPDATE simple_with_ts SET ts = randomblob(8) WHERE simpleid = NEW.simpleid;
END;
INSERT INTO simple_with_ts (simpleid, name, age) VALUES (1, 'Dora', 35), (2, 'Ed', 58);
