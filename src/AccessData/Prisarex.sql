-- Prisarex.prk (PRISAREX\T_CAAT): the table Frm_ConnectionCheck reads (the add-in's start-up renames a Prisarex.prk it finds to Prisarex.mdb). Access SQL, one statement per line.
CREATE TABLE [TallyLocations] ([id] COUNTER, [TallyLoc] TEXT(255), [DataLoc] TEXT(255));
