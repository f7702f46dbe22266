-- Translation table read at start (Spanish menus, lang 3); empty.
CREATE TABLE Translate (Id LONG, English TEXT COLLATE NOCASE, Name TEXT COLLATE NOCASE, Spanish TEXT COLLATE NOCASE);
