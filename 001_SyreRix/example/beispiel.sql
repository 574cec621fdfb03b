-- The rows the example host needs, in the databases of 005_CALTEZO/db/setup.sh:
--   psql -h localhost -U pelvetor -f 001_SyreRix/example/beispiel.sql   (password pelvetor)
-- Company 1 (its database Pelvetor.mdb is "pelvetor", its document store /tmp/), user "admin"
-- (the registry value LastUser) and the customer who wrote the example's mail, address 1, with the
-- address counter at 1 as the program leaves it, so the next address gets number 2.
\connect pelvetormain
INSERT INTO firma (firrid, firname1, firdir_db, firdir_dokvl, firdir_dokabl, firsql, firloek)
VALUES (1, 'Beispielfirma', '/tmp', '/tmp/', '/tmp/', 'A', ' ') ON CONFLICT DO NOTHING;
\connect pelvetor
INSERT INTO benutzer (usrbenutzer, usrname, usrmailsig, usrwvoutlook, usrchdr1, usrchdr2, usrcbot1, usrcbot2, usrctab1, usrctab2,
                      usrctaba1, usrctaba2, usrctabc1, usrctabc2, usrcgridh1, usrcgridh2, usrcgridr)
VALUES ('admin', 'Administrator', '', 0, '0', '0', '0', '0', '0', '0', '0', '0', '0', '0', '0', '0', '0') ON CONFLICT DO NOTHING;
INSERT INTO adresse (adadnr, adadtype, adsube, adznf1, ademail, adfadnr, adzuskennz, adloek)
VALUES (1, 'P', 'Kunde Karl', 'Kunde', 'kunde@example.com', 0, 'P', ' ') ON CONFLICT DO NOTHING;
INSERT INTO code_pos (ctpcodename, ctpindex, ctpcodeart, ctpnum1)
VALUES ('NUMBERS', 'AD', 'S', 1) ON CONFLICT DO NOTHING;
