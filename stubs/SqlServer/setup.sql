-- Stand-in for SQL Server (the TDS listener) that hands statements to PostgreSQL.
-- This file: what the stand-in's PostgreSQL database needs so the translated T-SQL runs.
-- start.sh runs it as the PostgreSQL superuser on the freshly created database.

-- T-SQL string concatenation: 'a' + col
CREATE OPERATOR public.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = pg_catalog.textcat);

-- bit columns are boolean here; T-SQL compares them with 0/1 (actif=1)
CREATE FUNCTION public.tsql_bool_eq(boolean, integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 = ($2 <> 0)';
CREATE FUNCTION public.tsql_bool_ne(boolean, integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 <> ($2 <> 0)';
CREATE FUNCTION public.tsql_int_eq(integer, boolean) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT ($1 <> 0) = $2';
CREATE FUNCTION public.tsql_int_ne(integer, boolean) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT ($1 <> 0) <> $2';
CREATE OPERATOR public.= (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = public.tsql_bool_eq);
CREATE OPERATOR public.<> (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = public.tsql_bool_ne);
CREATE OPERATOR public.= (LEFTARG = integer, RIGHTARG = boolean, FUNCTION = public.tsql_int_eq);
CREATE OPERATOR public.<> (LEFTARG = integer, RIGHTARG = boolean, FUNCTION = public.tsql_int_ne);

-- and write 0/1 into them (VALUES (1), DEFAULT 0, an int parameter): integer -> boolean on assignment
UPDATE pg_catalog.pg_cast SET castcontext = 'a'
 WHERE castsource = 'integer'::regtype AND casttarget = 'boolean'::regtype;

-- the dbo schema of each catalog (a catalog exists for the stand-in when <catalog>_dbo does)
CREATE SCHEMA dalrimex_dbo AUTHORIZATION "SES_APP";
CREATE SCHEMA ses_dbo AUTHORIZATION "SES_APP";
