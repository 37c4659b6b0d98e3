-- The database every program starts on, at its newest layout (SQLite, for the data stand-in in stubs/Data).
-- Make it beside the programs: sqlite3 bin/SMBG.db < db/schema.sql
-- Integer columns are INT (read back as Integer), text VARCHAR/TEXT, decimals FLOAT, dates DATETIME.

-- 016_TimezonePatternRegist: meal-time patterns (layout of 002 DBVersionUp.4 VersionUp0_0_38); zones are HHmm.
CREATE TABLE IF NOT EXISTS INF_TIMEZONE_PATTERN (
  PATTERN_ID INT,
  PATTERN_NAME VARCHAR(30),
  ZONE_01 VARCHAR(4),
  ZONE_02 VARCHAR(4),
  ZONE_03 VARCHAR(4),
  ZONE_04 VARCHAR(4),
  ZONE_05 VARCHAR(4),
  ZONE_06 VARCHAR(4),
  ZONE_07 VARCHAR(4),
  ZONE_08 VARCHAR(4),
  CONSTRAINT PK_INF_TIMEZONE_PATTERN PRIMARY KEY (PATTERN_ID)
);

-- 016_TimezonePatternRegist: the master's default time zones, which the default pattern copies
-- (INF_MASTER's other columns and its start row belong with the other parts' INF_MASTER block).
CREATE TABLE IF NOT EXISTS INF_MASTER (
  TZ_TIME1_0 TEXT(4),
  TZ_TIME1_1 TEXT(4),
  TZ_TIME1_2 TEXT(4),
  TZ_TIME1_3 TEXT(4),
  TZ_TIME1_4 TEXT(4),
  TZ_TIME2_0 TEXT(4),
  TZ_TIME2_1 TEXT(4),
  TZ_TIME2_2 TEXT(4)
);
