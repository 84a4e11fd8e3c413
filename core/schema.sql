-- Tables of invoice management.
CREATE TABLE IF NOT EXISTS rechnung (
    id serial PRIMARY KEY,
    nummer text NOT NULL,
    datum date NOT NULL,
    betrag numeric(12, 2) NOT NULL
);

-- Document categories of the data source; DBLayer.AddDocCategories adds the one of invoice management.
CREATE TABLE IF NOT EXISTS doc_category (
    id serial PRIMARY KEY,
    name text NOT NULL UNIQUE
);
