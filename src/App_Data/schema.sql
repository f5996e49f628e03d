-- The sites that default.aspx shows: grid 1 the commissioned ones, grid 2 the others.
CREATE TABLE sites (
    id serial PRIMARY KEY,
    name text NOT NULL,
    commissioned boolean NOT NULL DEFAULT false
);

INSERT INTO sites (name, commissioned)
SELECT 'Site ' || n, n % 3 <> 0 FROM generate_series(1, 30) AS n;
