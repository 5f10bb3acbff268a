-- The licence table of the weighing program and the date function that the renewal form reads.
CREATE TABLE IF NOT EXISTS "oLegalValue" (
    id serial PRIMARY KEY,
    xk1 text, xk2 text, xk3 text,
    "xExpD" text, "xExpR" integer,
    "xST1" text, "xST2" text, "xST3" text,
    "xRT1" text, "xRT2" text, "xRT3" text,
    "xT" integer,
    xg1 text, xg2 text, xg3 text, xg4 text, xg5 text,
    xp1 text, xp2 text, xp3 text, xp4 text, xp5 text,
    "xSaghRec" text, "xSD" text, "xED" text, "xESD" text, "xRDM" text, "xChRCHash" text
);

CREATE OR REPLACE FUNCTION "xDate"() RETURNS text LANGUAGE sql AS $$ SELECT to_char(current_date, 'YYYY/MM/DD') $$;
