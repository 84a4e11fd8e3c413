-- Stand-in for the host program TORTERIO: the display names that it keeps for the columns of a report's data set.
CREATE TABLE IF NOT EXISTS column_display_name (
    data_set text,
    column_name text,
    display_name text NOT NULL,
    PRIMARY KEY (data_set, column_name)
);
INSERT INTO column_display_name VALUES
    ('Rechnungsverwaltung', 'Nummer', 'Rechnungsnummer'),
    ('Rechnungsverwaltung', 'Datum', 'Rechnungsdatum'),
    ('Rechnungsverwaltung', 'Betrag', 'Betrag (EUR)')
ON CONFLICT DO NOTHING;
