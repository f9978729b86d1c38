CREATE TABLE Objekt (Name TEXT, Rekh REAL, Rekm REAL, Reks REAL, Dekg REAL, Dekm REAL, Deks REAL);
CREATE TABLE Beobachtungsort (Ort TEXT, Longg REAL, Longm REAL, Longs REAL, Latg REAL, Latm REAL, Lats REAL);
