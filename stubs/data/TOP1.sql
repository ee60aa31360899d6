-- Sample of the Obretor table of TOP1.mdb (flights), for the Jet stand-in over SQLite.
CREATE TABLE Obretor (
    "id" INTEGER,
    "Servizio" TEXT,
    "descrizione" TEXT,
    "dest" TEXT,
    "descrizione dest" TEXT,
    "Cod Partenza" TEXT,
    "Partenza" TEXT,
    "Cod Arrivo" TEXT,
    "Arrivo" TEXT,
    "Inizio" DATE,
    "VP" TEXT
);
INSERT INTO Obretor ("id", "Servizio", "descrizione", "dest", "descrizione dest", "Cod Partenza", "Partenza", "Cod Arrivo", "Arrivo", "Inizio", "VP") VALUES (1, 'VOLO01', 'CHARTER PALERMO', 'PMO', 'PALERMO', 'MXP', 'MILANO MALPENSA', 'PMO', 'PALERMO', '2024-04-01', 'N');
INSERT INTO Obretor ("id", "Servizio", "descrizione", "dest", "descrizione dest", "Cod Partenza", "Partenza", "Cod Arrivo", "Arrivo", "Inizio", "VP") VALUES (2, 'VOLO02', 'CHARTER ATENE', 'ATH', 'ATENE', 'FCO', 'ROMA FIUMICINO', 'ATH', 'ATENE', '2024-06-01', 'Y');
