-- Stand-in for the outside reporting database Pelvetor_Auswertung: its view Projektcontrolling (a table here) and its copy Projektcontrolling_stat, which 005_CALTEZO fills.
CREATE TABLE projektcontrolling (
    projektnr integer,
    projektname varchar,
    sollkosten numeric,
    istkosten numeric
);
CREATE TABLE projektcontrolling_stat (
    projektnr integer,
    projektname varchar,
    sollkosten numeric,
    istkosten numeric
);
