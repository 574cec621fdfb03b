-- Stand-in for the supplier table of the outside database Projektcontrolling (another system), which 002_BrasaRa updates.
CREATE TABLE lieferanten (
    liefnr integer,
    liefname varchar,
    is_transferred_to_pelvetor smallint,
    PRIMARY KEY (liefnr)
);
