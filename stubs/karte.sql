-- Stand-in for the hospital records ("karte") database, an outside system that DBCommonKarte callers read:
-- the tables they read, in SQLite. Make it with: sqlite3 bin/KARTE.db < stubs/karte.sql

-- Patients of the hospital records (DataKartePatientDao 011, 011's MyPUSetting): 004 copies birthday, ward and room.
CREATE TABLE IF NOT EXISTS KARTE_PATIENT (
  PATIENT_ID VARCHAR(15) NOT NULL,
  PATIENT_NM TEXT, NAME_KANA TEXT, SEIBETU TEXT(1), BIRTHDAY TEXT(8), NYUIN_DATE TEXT(8), TAIIN_DATE TEXT(8),
  BYOTO_CODE TEXT, ROOM_NO TEXT, LAST_ACCESS_DATETIME TEXT(14),
  -- 009_PatientImport writes the patients it imports, with these too
  NAME_KANJI TEXT, UPDATE_PCNAME TEXT, SAVE_DATETIME TEXT(14), UPDATE_DATETIME TEXT(14),
  CONSTRAINT PK_KARTE_PATIENT PRIMARY KEY (PATIENT_ID)
);

-- 009_PatientImport: the HCP users it clears ("Delete HCP information"; layout of 002 DBVersionUp.PoctTablesAndVersionRecords);
-- 011_CALRITIX reads them too (MyPUSetting.GetKarteUserInfo / GetKarteUserList*).
CREATE TABLE IF NOT EXISTS INF_MEAS_USER (
  USER_ID VARCHAR(15),
  USER_KANANAME VARCHAR(100),
  USER_NAME VARCHAR(100),
  USER_TYPE TEXT(1),
  LAST_ACCESS_DATETIME TEXT(14),
  USE_START_DATE TEXT(8),
  USE_END_DATE TEXT(8),
  UPDATE_DATE TEXT(8)
);
