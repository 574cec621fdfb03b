-- Firmenverzeichnis PelvetorMain (im Original PelvetorMain.mdb, vom Outlook-Add-In über gCnnM geöffnet) für PostgreSQL 15.
CREATE TABLE firma (
    firrid bigint,
    firname1 varchar,
    firname2 varchar,
    firland varchar,
    firplz varchar,
    firort varchar,
    firuidnr varchar,
    firdir_db varchar,
    firdir_dokvl varchar,
    firdir_dokabl varchar,
    firloek varchar,
    firaeda timestamp,
    firaeuser varchar,
    firerda timestamp,
    fireruser varchar,
    firsql varchar(1),
    firsqlsvr varchar(100),
    PRIMARY KEY (firrid)
);
