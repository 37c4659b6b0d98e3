-- The database every program starts on, at its newest layout (SQLite, for the data stand-in in stubs/Data).
-- Make it beside the programs: sqlite3 bin/SMBG.db < db/schema.sql
-- Integer columns are INT (read back as Integer), text VARCHAR/TEXT, decimals FLOAT, dates DATETIME.

-- 006_MeterImageSettings: images registered for the meter (002 DBVersionUp.9, WrkMeterImageDao.CreateTable).
CREATE TABLE IF NOT EXISTS WORK_METER_IMAGE (
  TERM_ID VARCHAR(15),
  CUSTOM_IMAGE_PATH VARCHAR(255),
  CUSTOM_DISP_TIME VARCHAR(2),
  NAME_IMAGE_PATH VARCHAR(255),
  REGIST_DATE VARCHAR(14)
);
