-- Zastępcza baza ERP dla PostgreSQL (stand-in): w miejscu bazy ERP na Microsoft SQL Server.
-- Schemat CDN z kolumnami, które czyta program, dane demonstracyjne oraz w schemacie dbo to,
-- czego T-SQL programu potrzebuje, a co PostgreSQL może zdefiniować (sysobjects, getdate, format,
-- operatory, dateadd, convert, typ datetime). Daty to liczby dni od 1800-12-28.
-- Ładowanie od nowa: psql -d jk_erp -f stubs/erp_zastepcza.sql (usuwa też tabelę i widoki programu).
SET client_min_messages = warning;
CREATE EXTENSION IF NOT EXISTS citext;
DROP SCHEMA IF EXISTS cdn CASCADE;
DROP SCHEMA IF EXISTS dbo CASCADE;
CREATE SCHEMA cdn;
CREATE SCHEMA dbo;

-- T-SQL w dbo ----------------------------------------------------------------------------------
CREATE DOMAIN dbo.datetime AS timestamp;

CREATE VIEW dbo.sysobjects AS
SELECT c.relname::citext AS name, (CASE c.relkind WHEN 'r' THEN 'U' ELSE 'V' END)::varchar(2) AS type
FROM pg_class c JOIN pg_namespace n ON n.oid = c.relnamespace
WHERE c.relkind IN ('r', 'v') AND n.nspname IN ('dbo', 'cdn');

CREATE FUNCTION dbo.getdate() RETURNS timestamp LANGUAGE sql AS 'SELECT localtimestamp(3)';

-- format(liczba, '000000000'): liczba dopełniona zerami do długości wzorca
CREATE FUNCTION dbo.format(liczba integer, wzor text) RETURNS text LANGUAGE sql IMMUTABLE
AS 'SELECT lpad(liczba::text, length(wzor), ''0'')';

-- tekst + tekst oraz porównanie tekstu z liczbą, jak w SQL Server
CREATE FUNCTION dbo.polacz(a text, b text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT a || b';
CREATE OPERATOR dbo.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = dbo.polacz);
CREATE FUNCTION dbo.tekst_ge_liczba(a text, b bigint) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT a::numeric >= b';
CREATE FUNCTION dbo.tekst_le_liczba(a text, b bigint) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT a::numeric <= b';
CREATE OPERATOR dbo.>= (LEFTARG = text, RIGHTARG = bigint, FUNCTION = dbo.tekst_ge_liczba);
CREATE OPERATOR dbo.<= (LEFTARG = text, RIGHTARG = bigint, FUNCTION = dbo.tekst_le_liczba);

-- DATEADD(day, n, data) i CONVERT(datetime, tekst, 120); dostawca ujmuje day i datetime w apostrofy
CREATE FUNCTION dbo.dateadd(czesc text, ile integer, data timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE
AS 'SELECT data + make_interval(days => ile)';
CREATE FUNCTION dbo.convert(typ text, wartosc text, styl integer) RETURNS timestamp LANGUAGE sql IMMUTABLE
AS 'SELECT wartosc::timestamp';

-- ERP w CDN ------------------------------------------------------------------------------------
CREATE TABLE cdn.kntkarty (
    knt_gidnumer integer PRIMARY KEY,
    knt_akronim varchar(40), knt_nip varchar(20),
    knt_nazwa1 varchar(50), knt_nazwa2 varchar(50), knt_nazwa3 varchar(50),
    knt_ulica varchar(50), knt_kodp varchar(10), knt_miasto varchar(40), knt_kraj varchar(2));

CREATE TABLE cdn.tranag (
    trn_gidtyp integer, trn_gidnumer integer PRIMARY KEY, trn_gidfirma integer, trn_spityp integer,
    trn_trntyp integer, trn_trnnumer integer, trn_trnrok integer, trn_trnseria varchar(5), trn_trnmiesiac integer,
    trn_kntnumer integer REFERENCES cdn.kntkarty, trn_vattyp integer, trn_doktypjpk varchar(10),
    trn_data2 integer, trn_data3 integer, trn_termin integer, trn_waluta varchar(3), trn_vatrejestr varchar(10),
    trn_vatkorekta varchar(3), trn_nrkorekty varchar(40), trn_formanazwa varchar(40), trn_kursl numeric(10, 4),
    trn_exponorm integer, trn_vatrok integer, trn_vatmiesiac integer, trn_vatdzien integer);

CREATE TABLE cdn.travat (
    trv_gidtyp integer, trv_gidnumer integer REFERENCES cdn.tranag, trv_stawkapod varchar(5), trv_flagavat integer,
    trv_odliczeniavat integer, trv_rodzajzakupu integer, trv_netto numeric(15, 2), trv_vat numeric(15, 2));

CREATE TABLE cdn.traelem (
    tre_gidnumer integer REFERENCES cdn.tranag, tre_pozycja integer, tre_konto varchar(20),
    tre_netto numeric(15, 2), tre_vat numeric(15, 2));

CREATE TABLE cdn.trajpk (
    trj_trntyp integer, trj_trnfirma integer, trj_trnnumer integer, trj_trnlp integer, trj_wartosc varchar(20));

-- Numer dokumentu: FS (2033, sprzedaż) albo FZ (1521, zakup), numer/miesiąc/rok[/seria]
CREATE FUNCTION cdn.numerdokumentu(gidtyp integer, spityp integer, trntyp integer, numer integer, rok integer, seria varchar, miesiac integer)
RETURNS varchar LANGUAGE sql IMMUTABLE AS $$
SELECT CASE gidtyp WHEN 2033 THEN 'FS' WHEN 1521 THEN 'FZ' ELSE gidtyp::text END
       || '-' || numer || '/' || lpad(miesiac::text, 2, '0') || '/' || right(rok::text, 2)
       || CASE WHEN coalesce(seria, '') <> '' THEN '/' || seria ELSE '' END
$$;

INSERT INTO cdn.kntkarty VALUES
 (1, 'ALFA', '5261040828', 'Alfa', 'Sp. z o.o.', '', 'Polna 1', '00-001', 'Warszawa', 'PL'),
 (2, 'BETA', '725-180-11-26', 'Beta', 'S.A.', '', 'Długa 2', '90-001', 'Łódź', 'PL'),
 (3, 'GAMMA', '1234567890', 'Gamma', '', '', 'Krótka 3', '30-001', 'Kraków', 'PL'),
 (4, 'DELTA', 'DE123456789', 'Delta GmbH', '', '', 'Hauptstraße 4', '10115', 'Berlin', 'DE'),
 (5, 'OMEGA', '', 'Jan Omega', '', '', 'Leśna 5', '80-001', 'Gdańsk', ''),
 (6, 'SIGMA', '9512345675', 'Sigma', 'Sp. j.', '', 'Ogrodowa 6', '60-001', 'Poznań', 'PL');

-- styczeń 2024: 101 ALFA, 102 BETA (dwie pozycje), 201 GAMMA (zły NIP), 203 ALFA (zakup, EUR)
-- luty 2024: 103 DELTA (DE, EUR, NP, dostawa wewnątrzwspólnotowa, JPK WDT i GTU_05), 202 SIGMA (zakup, ZW, w TraJPK MPP), 104 OMEGA (bez NIP-u)
INSERT INTO cdn.tranag VALUES
 (2033, 101, 1, 2033, 2033, 101, 2024, '', 1, 1, 2, '', 81462, 81462, 81476, 'PLN', 'SPRZ', 'Nie', '', 'przelew', 1, 1, 2024, 1, 10),
 (2033, 102, 1, 2033, 2033, 102, 2024, '', 1, 2, 2, '', 81467, 81467, 81481, 'PLN', 'SPRZ', 'Nie', '', 'gotówka', 1, 1, 2024, 1, 15),
 (1521, 201, 1, 1521, 1521, 201, 2024, '', 1, 3, 1, '', 81472, 81470, 81486, 'PLN', 'ZAK', 'Nie', '', 'przelew', 1, 1, 2024, 1, 20),
 (2033, 103, 1, 2033, 2033, 103, 2024, 'A', 2, 4, 2, 'WDT', 81491, 81491, 81505, 'EUR', 'SPRZ', 'Nie', '', 'przelew', 4.3210, 10, 2024, 2, 8),
 (1521, 202, 1, 1521, 1521, 202, 2024, '', 2, 6, 1, '', 81488, 81486, 81502, 'PLN', 'ZAK', 'Nie', '', 'przelew', 1, 1, 2024, 2, 5),
 (2033, 104, 1, 2033, 2033, 104, 2024, '', 2, 5, 2, 'FP', 81493, 81493, 81493, 'PLN', 'SPRZ', 'Tak', 'FS-100/01/24', 'gotówka', 1, 1, 2024, 2, 10),
 (1521, 203, 1, 1521, 1521, 203, 2024, '', 1, 1, 1, '', 81475, 81474, 81489, 'EUR', 'ZAK', 'Nie', '', 'przelew', 4.3500, 1, 2024, 1, 23);

INSERT INTO cdn.travat VALUES
 (2033, 101, '23', 0, 1, 1, 1000.00, 230.00),
 (2033, 102, '8', 0, 1, 1, 500.00, 40.00),
 (1521, 201, '23', 0, 1, 1, 200.00, 46.00),
 (2033, 103, 'NP', 0, 1, 1, 300.00, 0.00),
 (1521, 202, 'ZW', 1, 3, 5, 150.00, 0.00),
 (2033, 104, '23', 2, 1, 1, 100.00, 23.00),
 (1521, 203, '23', 0, 2, 4, 400.00, 92.00);

INSERT INTO cdn.traelem VALUES
 (101, 1, '700-01', 1000.00, 230.00),
 (102, 1, '701-01', 300.00, 24.00),
 (102, 2, '702-01', 200.00, 16.00),
 (201, 1, '700-02', 200.00, 46.00),
 (103, 1, '700-03', 300.00, 0.00),
 (202, 1, '400-01', 150.00, 0.00),
 (104, 1, '700-01', 100.00, 23.00),
 (203, 1, '701-02', 400.00, 92.00);

INSERT INTO cdn.trajpk VALUES
 (2033, 1, 101, 1, 'GTU_01'),
 (2033, 1, 103, 1, 'GTU_05'),
 (1521, 1, 202, 1, 'MPP');
