' Stand-in for Microsoft SQL Server (part of the TDS listener): the functions, operators and types created once per
' PostgreSQL database so that T-SQL expressions keep their meaning there.
Public Module Compat
    Public Const Version As Integer = 1

    ''' <summary>
    ''' Unlike SQL Server's database-wide rowversion counter, the trigger stamps each row from the
    ''' microsecond clock, kept only above that row's previous value; scope_identity gives the
    ''' session's lastval().
    ''' </summary>
    Public ReadOnly Statements As String() = {
        "CREATE DOMAIN tsql_bit AS smallint",
        "CREATE DOMAIN tsql_rowversion AS bytea",
        "CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat)",
        "CREATE FUNCTION isnull(anycompatible, anycompatible) RETURNS anycompatible LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)'",
        "CREATE FUNCTION isnull(timestamp, integer) RETURNS timestamp LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, timestamp ''1900-01-01'' + $2 * interval ''1 day'')'",
        "CREATE FUNCTION getdate() RETURNS timestamp LANGUAGE sql VOLATILE AS 'SELECT CAST(statement_timestamp() AS timestamp(3))'",
        "CREATE FUNCTION scope_identity() RETURNS numeric LANGUAGE plpgsql VOLATILE AS $$ BEGIN RETURN lastval(); EXCEPTION WHEN others THEN RETURN NULL; END $$",
        "CREATE FUNCTION tsql_ts_minus_int(timestamp, integer) RETURNS timestamp LANGUAGE sql IMMUTABLE AS 'SELECT $1 - $2 * interval ''1 day'''",
        "CREATE OPERATOR - (LEFTARG = timestamp, RIGHTARG = integer, FUNCTION = tsql_ts_minus_int)",
        "CREATE FUNCTION tsql_rowversion_trg() RETURNS trigger LANGUAGE plpgsql AS $$
DECLARE
  old_v bigint := 0;
  new_v bigint;
  o text;
BEGIN
  IF TG_OP = 'UPDATE' THEN
    o := to_jsonb(OLD) ->> TG_ARGV[0];
    IF o IS NOT NULL AND length(o) = 18 THEN old_v := ('x' || substr(o, 3))::bit(64)::bigint; END IF;
  END IF;
  new_v := greatest(floor(extract(epoch FROM clock_timestamp()) * 1000000)::bigint, old_v + 1);
  NEW := jsonb_populate_record(NEW, jsonb_build_object(TG_ARGV[0], '\x' || lpad(to_hex(new_v), 16, '0')));
  RETURN NEW;
END $$",
        "CREATE FUNCTION tsql_compat_version() RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT " & Version & "'"
    }
End Module
