-- Stand-in for SQL Server: the T-SQL built-ins that the pages' given SQL uses, as PostgreSQL functions and one operator.
CREATE OR REPLACE FUNCTION IsNull(anyelement, anyelement) RETURNS anyelement AS 'SELECT coalesce($1, $2)' LANGUAGE sql IMMUTABLE;
CREATE OR REPLACE FUNCTION STR(numeric) RETURNS text AS 'SELECT lpad(round($1)::text, 10)' LANGUAGE sql IMMUTABLE;
CREATE OR REPLACE FUNCTION LTrim(numeric) RETURNS text AS 'SELECT $1::text' LANGUAGE sql IMMUTABLE;
DROP OPERATOR IF EXISTS + (text, text);
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);
