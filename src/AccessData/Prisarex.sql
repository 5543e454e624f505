-- Prisarex.prk: the table Frm_ConnectionCheck reads (the add-in's start-up renames a .prk of this name to .mdb). Access SQL, one statement per line.
CREATE TABLE [TallyLocations] ([id] COUNTER, [TallyLoc] TEXT(255), [DataLoc] TEXT(255));
