-- Stand-in: the two Oracle functions that the page's SQL uses and PostgreSQL lacks.
CREATE OR REPLACE FUNCTION nvl(value anyelement, fallback anyelement) RETURNS anyelement
    LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE(value, fallback)';

CREATE OR REPLACE FUNCTION trunc(value timestamp) RETURNS date
    LANGUAGE sql IMMUTABLE AS 'SELECT CAST(value AS date)';
