-- brinolin's tables, and its stored procedures as PostgreSQL functions, named as the code calls
-- them and with the parameter names it sends. A procedure that only writes returns the number of
-- rows it changed as a single value named after itself.

CREATE TABLE article (
    id bigserial PRIMARY KEY,
    title text NOT NULL,
    content text NOT NULL,
    adddate timestamp NOT NULL DEFAULT localtimestamp(3),
    sort char(8) NOT NULL,
    hints int NOT NULL DEFAULT 0
);

CREATE TABLE users (
    username varchar(40) PRIMARY KEY,
    pwd varchar(40) NOT NULL,
    qq varchar(40),
    web varchar(40),
    email varchar(40)
);

CREATE TABLE ballot (
    id int PRIMARY KEY,
    count bigint NOT NULL DEFAULT 0
);
INSERT INTO ballot (id) SELECT generate_series(1, 7);

CREATE FUNCTION sp_checkuser(username text) RETURNS SETOF users LANGUAGE sql
AS 'SELECT * FROM users WHERE username = $1';

CREATE FUNCTION sp_adduser2(username text, pwd text, qq text, web text, emial text) RETURNS int LANGUAGE sql
AS 'WITH i AS (INSERT INTO users VALUES ($1, $2, $3, $4, $5) RETURNING 1) SELECT count(*)::int FROM i';

CREATE FUNCTION sp_log(username text, password text) RETURNS SETOF users LANGUAGE sql
AS 'SELECT * FROM users WHERE username = $1 AND pwd = $2';

CREATE FUNCTION sp_addarticle(title text, sort text, content text) RETURNS int LANGUAGE sql
AS 'WITH i AS (INSERT INTO article (title, sort, content) VALUES ($1, $2, $3) RETURNING 1) SELECT count(*)::int FROM i';

CREATE FUNCTION sp_addhints(articleid bigint) RETURNS int LANGUAGE sql
AS 'WITH u AS (UPDATE article SET hints = hints + 1 WHERE id = $1 RETURNING 1) SELECT count(*)::int FROM u';

-- show1 reads title, content, date and hints at ordinals 1, 2, 3 and 7; 5 and 6 are not read.
CREATE FUNCTION sp_getarticlebyid(articleid bigint)
RETURNS TABLE (id bigint, title text, content text, adddate timestamp, sort char(8), unused5 text, unused6 text, hints int)
LANGUAGE sql AS 'SELECT id, title, content, adddate, sort, NULL, NULL, hints FROM article WHERE id = $1';

CREATE FUNCTION sp_getnewarticle(nameclass text) RETURNS TABLE (id bigint, title text) LANGUAGE sql
AS 'SELECT id, title FROM article WHERE sort = $1 ORDER BY id DESC LIMIT 10';

CREATE FUNCTION sp_gethotarticle() RETURNS TABLE (id bigint, title text) LANGUAGE sql
AS 'SELECT id, title FROM article ORDER BY hints DESC, id DESC LIMIT 10';

-- A category letter (as list1 names them) lists that category; any other text lists the articles
-- whose title holds it.
CREATE FUNCTION sp_getarticle(nameclass text) RETURNS TABLE (id bigint, title text, adddate timestamp) LANGUAGE sql
AS 'SELECT id, title, adddate FROM article
    WHERE CASE WHEN $1 IN (''n'', ''a'', ''h'', ''t'', ''x'', ''g'') THEN sort = $1 ELSE strpos(title, $1) > 0 END
    ORDER BY id DESC';

CREATE FUNCTION sp_addballot(btid int) RETURNS int LANGUAGE sql
AS 'WITH u AS (UPDATE ballot SET count = count + 1 WHERE id = $1 RETURNING 1) SELECT count(*)::int FROM u';

-- bt_show shows row 7 - N beside option N, so the options come last to first.
CREATE FUNCTION sp_getballot() RETURNS TABLE (id int, count bigint) LANGUAGE sql
AS 'SELECT id, count FROM ballot ORDER BY id DESC';
