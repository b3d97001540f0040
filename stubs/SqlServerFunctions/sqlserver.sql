-- A stand-in for SQL Server's own functions and operators that the program's SQL uses and PostgreSQL lacks,
-- so that SQL runs unchanged on PostgreSQL: GETDATE(), CONVERT(nvarchar(n), x), IIF(c, a, b), + between
-- strings, and SCOPE_IDENTITY() for the id of the row just inserted.
create or replace function getdate() returns timestamp language sql as 'select localtimestamp';
create or replace function nvarchar(integer) returns integer language sql as 'select $1';
create or replace function convert(integer, anyelement) returns text language sql as 'select $2::text';
create or replace function iif(boolean, text, text) returns text language sql as 'select case when $1 then $2 else $3 end';
create or replace function iif(boolean, numeric, numeric) returns numeric language sql as 'select case when $1 then $2 else $3 end';
create or replace function scope_identity() returns bigint language sql as 'select lastval()';
drop operator if exists + (text, text);
create operator + (leftarg = text, rightarg = text, function = textcat);
