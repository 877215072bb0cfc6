-- The authors table of pubs that ChangingUpdate reads, for SQLite: sqlite3 pubs.db < pubs.sql
DROP TABLE IF EXISTS authors;
CREATE TABLE authors (
    au_id varchar(11) PRIMARY KEY,
    au_lname varchar(40) NOT NULL,
    au_fname varchar(20) NOT NULL,
    phone char(12) NOT NULL DEFAULT 'UNKNOWN',
    address varchar(40),
    city varchar(20),
    state char(2),
    zip char(5),
    contract bit NOT NULL
);
INSERT INTO authors VALUES
    ('111-22-3333', 'Marsh', 'Ada', '408 555-0101', '12 Elm St.', 'Oakland', 'CA', '94609', 1),
    ('222-33-4444', 'Quill', 'Ben', '415 555-0102', '7 Pine Ave.', 'Berkeley', 'CA', '94705', 0),
    ('333-44-5555', 'Rowe', 'Cara', '801 555-0103', NULL, 'Salt Lake City', 'UT', '84152', 1);
