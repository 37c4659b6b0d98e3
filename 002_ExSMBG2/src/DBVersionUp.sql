-- DBVersionUp.sql: the SQL Server branch's database upgrade (DBVersionUp.vb, ApplyDBVersionUp), read as
-- Shift_JIS from the program's folder after VersionUpSqlsever's own steps. Keep this file ASCII and CRLF.
--
-- One block per stored DBVersion a.b.c, opened by the comment "Ver.a.b.c START" and closed by the comment
-- "Ver.a.b.c END" (each written between slash-star and star-slash, exactly as the code searches for them;
-- the code skips the line break right after the START marker). ApplyDBVersionUp runs the block of the
-- version DBVersion holds, splitting it at each SQL Split comment into statements that run in one
-- transaction, reads DBVersion again and goes on with the block of the new version until no block matches.
-- Each block is the T-SQL form of the Access branch's step (DBVersionUp.VersionUpSequence.vb VersionUp) from that version
-- to the next: its statements, then DBVersion set to the next version and the DBVersionUpLog row
-- VersionUp writes (SetDBVersionUpLog: now, the version, "DBVersionUp is completed.", this machine).
-- Jet TEXT(n) is nvarchar(n), LONG int, DOUBLE float; ADD COLUMN is ADD; a key named PrimaryKey is named
-- after its table (SQL Server's constraint names are unique in the database); the existence checks of the
-- Access steps (isExistsTable, isExistsColumn) are OBJECT_ID and COL_LENGTH tests, and a step that adds a
-- column without checking does the same here.

/* Ver.0.0.0 START */
-- 0.0.0 -> 0.0.1: 0.0.0 has no schema step (DBVersionUp.VersionUpSequence.vb VersionUp): it only moves on to 0.0.1
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '1'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.1', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.0 END */

/* Ver.0.0.1 START */
-- 0.0.1 -> 0.0.2: VersionUp0_0_2 (DBVersionUp.Versions0_0_2To0_0_25.vb)
ALTER TABLE INF_CONDITION ADD SERCH_NYUGAI1 nvarchar(1)
/*SQL Split*/
ALTER TABLE INF_PATIENT ADD LAST_MEAS_DATE nvarchar(8)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '2'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.2', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.1 END */

/* Ver.0.0.2 START */
-- 0.0.2 -> 0.0.3: VersionUp0_0_3 (DBVersionUp.Versions0_0_2To0_0_25.vb)
ALTER TABLE INF_MASTER ADD DAILY_GRAPH_UPDOWN_COLOR nvarchar(1)
/*SQL Split*/
ALTER TABLE INF_MASTER ADD DAILY_GRAPH_UP_DEFF nvarchar(3)
/*SQL Split*/
ALTER TABLE INF_MASTER ADD DAILY_GRAPH_DOWN_DEFF nvarchar(3)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '3'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.3', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.2 END */

/* Ver.0.0.3 START */
-- 0.0.3 -> 0.0.4: VersionUp0_0_4 (DBVersionUp.Versions0_0_2To0_0_25.vb)
IF COL_LENGTH('INF_MASTER', 'TZTYPE_DEFAULT') IS NULL
    ALTER TABLE INF_MASTER ADD TZTYPE_DEFAULT nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '4'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.4', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.3 END */

/* Ver.0.0.4 START */
-- 0.0.4 -> 0.0.5: VersionUp0_0_5 (DBVersionUp.Versions0_0_2To0_0_25.vb)
ALTER TABLE INF_MASTER ADD DAILYGRAPH_START_TIME_DEFAULT nvarchar(4)
/*SQL Split*/
ALTER TABLE INF_CONFIG ADD DAILYGRAPH_START_TIME nvarchar(4)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '5'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.5', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.4 END */

/* Ver.0.0.5 START */
-- 0.0.5 -> 0.0.6: VersionUp0_0_6 (DBVersionUp.Versions0_0_2To0_0_25.vb)
ALTER TABLE INF_MASTER ADD DIPS_DATA_ADRR nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '6'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.6', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.5 END */

/* Ver.0.0.6 START */
-- 0.0.6 -> 0.0.7: VersionUp0_0_7 (DBVersionUp.Versions0_0_2To0_0_25.vb)
ALTER TABLE INF_ENVIRONMENT ADD AUTO_SOFTKEYBOAD nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '7'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.7', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.6 END */

/* Ver.0.0.7 START */
-- 0.0.7 -> 0.0.8: VersionUp0_0_8 (DBVersionUp.Versions0_0_2To0_0_25.vb; DATA_FREE_INPUT: DataFreeInputDao.CreateTable)
ALTER TABLE INF_MASTER ADD COMMENT_INPUT nvarchar(1)
/*SQL Split*/
ALTER TABLE INF_MASTER ADD MEMO_INPUT nvarchar(1)
/*SQL Split*/
IF OBJECT_ID('DATA_FREE_INPUT', 'U') IS NULL
CREATE TABLE DATA_FREE_INPUT (
     PATIENT_ID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,[MEMO] nvarchar(255)
    ,[COMMENT] nvarchar(255)
    ,CONSTRAINT PK_DATA_WEIGHT PRIMARY KEY (PATIENT_ID, MEAS_DAY)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '8'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.8', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.7 END */

/* Ver.0.0.8 START */
-- 0.0.8 -> 0.0.9: VersionUp0_0_9 (DBVersionUp.Versions0_0_2To0_0_25.vb)
ALTER TABLE INF_MASTER ADD TIMEBLOCK_STRIPE_FILL nvarchar(1)
/*SQL Split*/
ALTER TABLE INF_MASTER ADD GRAPH_TARGET_RENGE_FILL nvarchar(1)
/*SQL Split*/
ALTER TABLE INF_CONDITION ADD CHK_TOP10 nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '9'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.9', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.8 END */

/* Ver.0.0.9 START */
-- 0.0.9 -> 0.0.10: VersionUp0_0_10 (DBVersionUp.Versions0_0_2To0_0_25.vb; AddColumnHinkaiForPOCT and MakePoctDevice in their
-- SQLSERVER forms, DBVersionUp.PoctTablesAndVersionRecords.vb; DATA_QC: DataQCDataDao.CreateTbl; DATA_ORDER: DataOrderDao.CreateTable)
IF OBJECT_ID('INF_COMM_SETTING', 'U') IS NULL
CREATE TABLE INF_COMM_SETTING (
     TERM_ID nvarchar(15)
    ,SMBG_SERIAL nvarchar(1)
    ,SMBG_HID nvarchar(1)
    ,SMBG_BLE nvarchar(1)
    ,POCT_HID nvarchar(1)
    ,POCT_RFID nvarchar(1)
    ,CONSTRAINT PK_INF_COMM_SETTING PRIMARY KEY (TERM_ID)
)
/*SQL Split*/
IF COL_LENGTH('INF_ENVIRONMENT', 'AUTO_SAVE2') IS NULL
    ALTER TABLE INF_ENVIRONMENT ADD AUTO_SAVE2 nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_ENVIRONMENT', 'ALL_DOWNLOAD2') IS NULL
    ALTER TABLE INF_ENVIRONMENT ADD ALL_DOWNLOAD2 nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'BARCORD_ID') IS NULL
    ALTER TABLE INF_MASTER ADD BARCORD_ID nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'NOREAD_ID_TEXT') IS NULL
    ALTER TABLE INF_MASTER ADD NOREAD_ID_TEXT nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('DATA_HINKAI', 'SENSOR_LOTNO') IS NULL
BEGIN
    ALTER TABLE DATA_HINKAI ADD SENSOR_LOTNO nvarchar(20)
    ALTER TABLE DATA_HINKAI ALTER COLUMN BCRUNIT_SERIAL nvarchar(20)
END
/*SQL Split*/
IF OBJECT_ID('DATA_QC', 'U') IS NULL
CREATE TABLE DATA_QC (
     SERIAL_NO nvarchar(20)
    ,MEAS_DAY nvarchar(8)
    ,MEAS_TIME nvarchar(8)
    ,MEAS_VALUE int
    ,QC_PASS nvarchar(5)
    ,CONT_MARK nvarchar(1)
    ,DEL_MARK nvarchar(1)
    ,TEMP_ERR_MARK nvarchar(1)
    ,HL_FLG nvarchar(1)
    ,SENSOR_LOTNO nvarchar(25)
    ,REAGENT_LOTNO nvarchar(25)
    ,MEAS_USERID nvarchar(15)
    ,QC_MEAS_SEQ nvarchar(8)
    ,REAGENT_TYPE nvarchar(1)
    ,UPPER_LIMIT nvarchar(5)
    ,LOWER_LIMIT nvarchar(5)
    ,REGENT_EXPRY_DATE nvarchar(8)
    ,SENSOR_EXPRY_DATE nvarchar(8)
    ,CONSTRAINT PK_DATA_QC PRIMARY KEY (SERIAL_NO, MEAS_DAY, MEAS_TIME)
)
/*SQL Split*/
IF OBJECT_ID('INF_POCT_DEVICE', 'U') IS NULL
CREATE TABLE INF_POCT_DEVICE (
     SERIAL_NO nvarchar(20)
    ,PRODUCT_CD nvarchar(20)
    ,DEVICE_NAME nvarchar(100)
    ,DEVICE_RYAKU nvarchar(100)
    ,LAST_MEAS_SEQ nvarchar(10)
    ,LAST_QC_MEAS_SEQ nvarchar(10)
    ,LAST_DOWNLOAD nvarchar(14)
    ,CHARGE_STATE nvarchar(1)
    ,USE_END_DATE nvarchar(8)
    ,UPDATE_DATE nvarchar(8)
    ,CONSTRAINT INF_POCT_DEVICE_PrimaryKey PRIMARY KEY (SERIAL_NO)
)
/*SQL Split*/
IF OBJECT_ID('DATA_ORDER', 'U') IS NULL
CREATE TABLE DATA_ORDER (
     ORDER_NO nvarchar(15)
    ,ORDER_DATE nvarchar(8)
    ,PATIENT_ID nvarchar(15)
    ,CONSTRAINT PK_DATA_ORDER PRIMARY KEY (ORDER_NO)
)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'CSV_OUTPUT_FLG') IS NULL
    ALTER TABLE INF_MASTER ADD CSV_OUTPUT_FLG nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'CSV_OUTPUT_FLG2') IS NULL
    ALTER TABLE INF_MASTER ADD CSV_OUTPUT_FLG2 nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'HL7_OUTPUT_FLG') IS NULL
    ALTER TABLE INF_MASTER ADD HL7_OUTPUT_FLG nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '10'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.10', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.9 END */

/* Ver.0.0.10 START */
-- 0.0.10 -> 0.0.11: VersionUp0_0_11 (DBVersionUp.Versions0_0_2To0_0_25.vb; INF_GRAPH_JK_TZ: DataInfGraphJkTzDao.CreateTable)
IF COL_LENGTH('INF_ENVIRONMENT', 'TREND_GRAPH_HIKAKU_STYLE') IS NULL
    ALTER TABLE INF_ENVIRONMENT ADD TREND_GRAPH_HIKAKU_STYLE nvarchar(1)
/*SQL Split*/
IF OBJECT_ID('INF_GRAPH_JK_TZ', 'U') IS NULL
CREATE TABLE INF_GRAPH_JK_TZ (
     PATIENT_ID nvarchar(15)
    ,TIMEZONE_1 nvarchar(1)
    ,TIMEZONE_2 nvarchar(1)
    ,TIMEZONE_3 nvarchar(1)
    ,TIMEZONE_4 nvarchar(1)
    ,TIMEZONE_5 nvarchar(1)
    ,TIMEZONE_6 nvarchar(1)
    ,TIMEZONE_7 nvarchar(1)
    ,TIMEZONE_8 nvarchar(1)
    ,CONSTRAINT PK_INF_GRAPH_JK_TZ PRIMARY KEY (PATIENT_ID)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '11'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.11', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.10 END */

/* Ver.0.0.11 START */
-- 0.0.11 -> 0.0.12: VersionUp0_0_12 (DBVersionUp.Versions0_0_2To0_0_25.vb; tables: MakeInfMeasUser, MakeWorkPoct*Sync,
-- MakeInfPoctSetup, MakePoctUname in DBVersionUp.PoctTablesAndVersionRecords.vb, MakePoctPname, MakePoctIdRenewalInf in DBVersionUp.Versions0_0_48To0_0_63.vb)
IF OBJECT_ID('INF_MEAS_USER', 'U') IS NULL
CREATE TABLE INF_MEAS_USER (
     USER_ID nvarchar(15)
    ,USER_KANANAME nvarchar(100)
    ,USER_NAME nvarchar(100)
    ,USER_TYPE nvarchar(1)
    ,LAST_ACCESS_DATETIME nvarchar(14)
    ,USE_START_DATE nvarchar(8)
    ,USE_END_DATE nvarchar(8)
    ,UPDATE_DATE nvarchar(8)
    ,CONSTRAINT PK_INF_MEAS_USER PRIMARY KEY (USER_ID)
)
/*SQL Split*/
IF COL_LENGTH('INF_POCT_DEVICE', 'DEVICE_RYAKU') IS NOT NULL
    ALTER TABLE INF_POCT_DEVICE DROP COLUMN DEVICE_RYAKU
/*SQL Split*/
IF COL_LENGTH('INF_POCT_DEVICE', 'CHARGE_STATE') IS NOT NULL
    ALTER TABLE INF_POCT_DEVICE DROP COLUMN CHARGE_STATE
/*SQL Split*/
IF OBJECT_ID('INF_POCT_DEVICE', 'U') IS NOT NULL AND COL_LENGTH('INF_POCT_DEVICE', 'DOCK_FLG') IS NULL
    ALTER TABLE INF_POCT_DEVICE ADD DOCK_FLG nvarchar(1)
/*SQL Split*/
IF OBJECT_ID('INF_POCT_DEVICE', 'U') IS NOT NULL AND COL_LENGTH('INF_POCT_DEVICE', 'DOCK_TERMID') IS NULL
    ALTER TABLE INF_POCT_DEVICE ADD DOCK_TERMID nvarchar(30)
/*SQL Split*/
IF OBJECT_ID('WORK_POCT_UNAME_SYNC', 'U') IS NULL
CREATE TABLE WORK_POCT_UNAME_SYNC (
     USER_ID nvarchar(15)
    ,USER_KANANAME nvarchar(100)
    ,CONSTRAINT PK_WORK_POCT_UNAME_SYNC PRIMARY KEY (USER_ID)
)
/*SQL Split*/
IF OBJECT_ID('WORK_POCT_PNAME_SYNC', 'U') IS NULL
CREATE TABLE WORK_POCT_PNAME_SYNC (
     SYNC_ID nvarchar(15)
    ,PATIENT_KANA nvarchar(100)
    ,PNAME_DISPLAY nvarchar(1)
    ,ID_TYPE nvarchar(1)
    ,MEAS_TIMEBLOCK1 nvarchar(4)
    ,MEAS_TIMEBLOCK2 nvarchar(4)
    ,MEAS_TIMEBLOCK3 nvarchar(4)
    ,MEAS_TIMEBLOCK4 nvarchar(4)
    ,MEAS_TIMEBLOCK5 nvarchar(4)
    ,MEAS_TIMEBLOCK6 nvarchar(4)
    ,MEAS_TIMEBLOCK7 nvarchar(4)
    ,MEAS_TIMEBLOCK8 nvarchar(4)
    ,TARGET_LOWER_LIMIT int
    ,TARGET_UPPER_LIMIT int
    ,CONSTRAINT PK_WORK_POCT_PNAME_SYNC PRIMARY KEY (SYNC_ID)
)
/*SQL Split*/
IF OBJECT_ID('INF_POCT_SETUP', 'U') IS NULL
CREATE TABLE INF_POCT_SETUP (
     ID nvarchar(1)
    ,Brightness nvarchar(1)
    ,BuzzerVol nvarchar(1)
    ,BuzzerTone nvarchar(1)
    ,Unit nvarchar(1)
    ,DateFormat nvarchar(1)
    ,Alarm1Enable nvarchar(1)
    ,Alarm1Time nvarchar(4)
    ,Alarm1PerDay nvarchar(7)
    ,Alarm2Enable nvarchar(1)
    ,Alarm2Time nvarchar(4)
    ,Alarm2PerDay nvarchar(7)
    ,Alarm3Enable nvarchar(1)
    ,Alarm3Time nvarchar(4)
    ,Alarm3PerDay nvarchar(7)
    ,Alarm4Enable nvarchar(1)
    ,Alarm4Time nvarchar(4)
    ,Alarm4PerDay nvarchar(7)
    ,Alarm5Enable nvarchar(1)
    ,Alarm5Time nvarchar(4)
    ,Alarm5PerDay nvarchar(7)
    ,Alarm6Enable nvarchar(1)
    ,Alarm6Time nvarchar(4)
    ,Alarm6PerDay nvarchar(7)
    ,Alarm7Enable nvarchar(1)
    ,Alarm7Time nvarchar(4)
    ,Alarm7PerDay nvarchar(7)
    ,Alarm8Enable nvarchar(1)
    ,Alarm8Time nvarchar(4)
    ,Alarm8PerDay nvarchar(7)
    ,QCLockEnable nvarchar(1)
    ,QCLockUse nvarchar(3)
    ,QCAlarmEnable nvarchar(1)
    ,QCAlarmLimitPeriod nvarchar(1)
    ,QCAlarmWarnTerm nvarchar(1)
    ,ColorUse nvarchar(3)
    ,AutoMeasPeriod nvarchar(1)
    ,IDNurseReadEnable nvarchar(1)
    ,IDNurseRetainEnable nvarchar(1)
    ,IDNurseMultiDigits nvarchar(1)
    ,IDNurseDigit nvarchar(2)
    ,IDNurseRetainTime nvarchar(2)
    ,IDPatientReadEnable nvarchar(1)
    ,IDPatientDigit nvarchar(2)
    ,IDOrderReadEnable nvarchar(1)
    ,IDOrderDigit nvarchar(2)
    ,IDSensorReadEnable nvarchar(1)
    ,IDMissReadCode nvarchar(1)
    ,PWNormal nvarchar(7)
    ,PWNormalRetainTime nvarchar(2)
    ,PWAdmin nvarchar(7)
    ,PWAdminRetainTime nvarchar(2)
    ,TempBarcodeEnable nvarchar(1)
    ,TempBarcodeDigit nvarchar(16)
    ,TempBarcode nvarchar(16)
    ,NurseInfoDefault nvarchar(15)
    ,PatientInfoDefName nvarchar(15)
    ,PatientInfoDefNameDisp nvarchar(1)
    ,PatientInfoDefTZBB nvarchar(4)
    ,PatientInfoDefTZAB nvarchar(4)
    ,PatientInfoDefTZBL nvarchar(4)
    ,PatientInfoDefTZAL nvarchar(4)
    ,PatientInfoDefTZBD nvarchar(4)
    ,PatientInfoDefTZAD nvarchar(4)
    ,PatientInfoDefTZBS nvarchar(4)
    ,PatientInfoDefTZMN nvarchar(4)
    ,PatientInfoDefThrLow nvarchar(3)
    ,PatientInfoDefThrHigh nvarchar(3)
    ,OpeChgInfoMeasEnd nvarchar(1)
    ,OpeChgInfoReqUSBConn nvarchar(1)
    ,CONSTRAINT PK_INF_POCT_SETUP PRIMARY KEY (ID)
)
/*SQL Split*/
IF OBJECT_ID('METER_POCT_UNAME', 'U') IS NULL
CREATE TABLE METER_POCT_UNAME (
     SERIAL_NO nvarchar(20)
    ,USER_ID nvarchar(15)
    ,USER_KANANAME nvarchar(100)
    ,CONSTRAINT PK_METER_POCT_UNAME PRIMARY KEY (SERIAL_NO)
)
/*SQL Split*/
IF OBJECT_ID('METER_POCT_PNAME', 'U') IS NULL
CREATE TABLE METER_POCT_PNAME (
     SERIAL_NO nvarchar(20)
    ,SYNC_ID nvarchar(15)
    ,PATIENT_KANA nvarchar(100)
    ,PNAME_DISPLAY nvarchar(1)
    ,ID_TYPE nvarchar(1)
    ,MEAS_TIMEBLOCK1 nvarchar(4)
    ,MEAS_TIMEBLOCK2 nvarchar(4)
    ,MEAS_TIMEBLOCK3 nvarchar(4)
    ,MEAS_TIMEBLOCK4 nvarchar(4)
    ,MEAS_TIMEBLOCK5 nvarchar(4)
    ,MEAS_TIMEBLOCK6 nvarchar(4)
    ,MEAS_TIMEBLOCK7 nvarchar(4)
    ,MEAS_TIMEBLOCK8 nvarchar(4)
    ,TARGET_LOWER_LIMIT int
    ,TARGET_UPPER_LIMIT int
    ,CONSTRAINT PK_METER_POCT_PNAME PRIMARY KEY (SERIAL_NO)
)
/*SQL Split*/
IF OBJECT_ID('POCT_ID_RENEWAL_INF', 'U') IS NULL
CREATE TABLE POCT_ID_RENEWAL_INF (
     SERIAL_NO nvarchar(20)
    ,USER_UP_DATE nvarchar(8)
    ,PATIENT_UP_DATE nvarchar(8)
    ,CONSTRAINT PK_POCT_ID_RENEWAL_INF PRIMARY KEY (SERIAL_NO)
)
/*SQL Split*/
ALTER TABLE INF_PATIENT ADD LAST_ACCESS_DATETIME nvarchar(14)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '12'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.12', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.11 END */

/* Ver.0.0.12 START */
-- 0.0.12 -> 0.0.13: VersionUp0_0_13 (DBVersionUp.Versions0_0_2To0_0_25.vb; MakeInfReportFIleName, DBVersionUp.Versions0_0_48To0_0_63.vb)
IF OBJECT_ID('INF_REPORT_FILE_NAME', 'U') IS NULL
CREATE TABLE INF_REPORT_FILE_NAME (
     FILE_TYPE nvarchar(1)
    ,FILE_NM_1 nvarchar(1)
    ,FILE_NM_SEP_1 nvarchar(1)
    ,FILE_NM_2 nvarchar(1)
    ,FILE_NM_SEP_2 nvarchar(1)
    ,FILE_NM_3 nvarchar(1)
    ,FILE_NM_SEP_3 nvarchar(1)
    ,FILE_NM_4 nvarchar(1)
    ,FILE_NM_SEP_4 nvarchar(1)
    ,FILE_NM_5 nvarchar(1)
    ,DATE_TIME_FORMAT nvarchar(30)
    ,FILE_NM_TEXT1 nvarchar(100)
    ,FILE_NM_TEXT2 nvarchar(100)
    ,FILE_NM_TEXT3 nvarchar(100)
    ,FILE_NM_TEXT4 nvarchar(100)
    ,CONSTRAINT PK_INF_REPORT_FILE_NAME PRIMARY KEY (FILE_TYPE)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '13'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.13', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.12 END */

/* Ver.0.0.13 START */
-- 0.0.13 -> 0.0.14: VersionUp0_0_14 (DBVersionUp.Versions0_0_2To0_0_25.vb; MakeMstProtokol, DBVersionUp.Versions0_0_48To0_0_63.vb)
IF OBJECT_ID('MST_PROTOCOL', 'U') IS NULL
CREATE TABLE MST_PROTOCOL (
     PROTOCOL_ID nvarchar(15)
    ,REMARKS nvarchar(100)
    ,REGIST_DATE nvarchar(8)
    ,CONSTRAINT PK_PROTOCOL_NO PRIMARY KEY (PROTOCOL_ID)
)
/*SQL Split*/
IF COL_LENGTH('INF_PATIENT', 'PROTOCOL_ID') IS NULL
    ALTER TABLE INF_PATIENT ADD PROTOCOL_ID nvarchar(15)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'ANALYSIS_USE') IS NULL
    ALTER TABLE INF_MASTER ADD ANALYSIS_USE nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '14'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.14', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.13 END */

/* Ver.0.0.14 START */
-- 0.0.14 -> 0.0.15: VersionUp0_0_15 (DBVersionUp.Versions0_0_2To0_0_25.vb)
IF COL_LENGTH('INF_MASTER', 'OMRON_SC_SYSTEM') IS NULL
    ALTER TABLE INF_MASTER ADD OMRON_SC_SYSTEM nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '15'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.15', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.14 END */

/* Ver.0.0.15 START */
-- 0.0.15 -> 0.0.16: VersionUp0_0_16 (DBVersionUp.Versions0_0_2To0_0_25.vb; MakeInfCsv, MakePoctListUpdate in DBVersionUp.PoctTablesAndVersionRecords.vb)
IF OBJECT_ID('INF_CSV', 'U') IS NULL
CREATE TABLE INF_CSV (
     CLINIC_NAME nvarchar(100)
    ,OTHER_SYSNAME nvarchar(10)
    ,OUTPUT_TYPE nvarchar(1)
    ,AUTO_OUTPUT nvarchar(1)
    ,HEADER_OUTPUT nvarchar(1)
    ,FILE_NM_FMT nvarchar(15)
    ,FILE_NM_ADD nvarchar(1)
    ,FILE_NM_PREFIX nvarchar(10)
    ,FILE_NM_SUFFIX nvarchar(10)
    ,CONSTRAINT PK_INF_CSV PRIMARY KEY (CLINIC_NAME)
)
/*SQL Split*/
IF OBJECT_ID('POCT_ID_RENEWAL_INF', 'U') IS NOT NULL
    ALTER TABLE POCT_ID_RENEWAL_INF DROP COLUMN USER_UP_DATE
/*SQL Split*/
IF OBJECT_ID('POCT_ID_RENEWAL_INF', 'U') IS NOT NULL
    ALTER TABLE POCT_ID_RENEWAL_INF DROP COLUMN PATIENT_UP_DATE
/*SQL Split*/
IF OBJECT_ID('POCT_ID_RENEWAL_INF', 'U') IS NOT NULL
    ALTER TABLE POCT_ID_RENEWAL_INF ADD USER_UP_DATE nvarchar(14)
/*SQL Split*/
IF OBJECT_ID('POCT_ID_RENEWAL_INF', 'U') IS NOT NULL
    ALTER TABLE POCT_ID_RENEWAL_INF ADD PATIENT_UP_DATE nvarchar(14)
/*SQL Split*/
IF OBJECT_ID('POCT_LIST_UPDATE', 'U') IS NULL
CREATE TABLE POCT_LIST_UPDATE (
     UPDATE_TIME nvarchar(6)
)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'GRAPH_RANGE_STYLE') IS NULL
    ALTER TABLE INF_MASTER ADD GRAPH_RANGE_STYLE nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'GRAPH_RANGE_UPPER') IS NULL
    ALTER TABLE INF_MASTER ADD GRAPH_RANGE_UPPER nvarchar(4)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '16'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.16', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.15 END */

/* Ver.0.0.16 START */
-- 0.0.16 -> 0.0.17: VersionUp0_0_17 (DBVersionUp.Versions0_0_2To0_0_25.vb)
IF COL_LENGTH('INF_MASTER', 'SYUKEI_VALUE_ROUND') IS NULL
    ALTER TABLE INF_MASTER ADD SYUKEI_VALUE_ROUND nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'RATIO_RATE_ROUND') IS NULL
    ALTER TABLE INF_MASTER ADD RATIO_RATE_ROUND nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '17'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.17', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.16 END */

/* Ver.0.0.17 START */
-- 0.0.17 -> 0.0.18: VersionUp0_0_18 (DBVersionUp.Versions0_0_2To0_0_25.vb)
IF COL_LENGTH('INF_POCT_SETUP', 'IDSensorRetainEnable') IS NULL
    ALTER TABLE INF_POCT_SETUP ADD IDSensorRetainEnable nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_POCT_SETUP', 'IDSensorRetainTime') IS NULL
    ALTER TABLE INF_POCT_SETUP ADD IDSensorRetainTime nvarchar(2)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '18'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.18', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.17 END */

/* Ver.0.0.18 START */
-- 0.0.18 -> 0.0.19: VersionUp0_0_19 (DBVersionUp.Versions0_0_2To0_0_25.vb)
IF COL_LENGTH('INF_MASTER', 'MONTHLY_AVERAGE_GRAPH') IS NULL
    ALTER TABLE INF_MASTER ADD MONTHLY_AVERAGE_GRAPH nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'TRENDGRAPH_HIKAKU_SIMULATION') IS NULL
    ALTER TABLE INF_MASTER ADD TRENDGRAPH_HIKAKU_SIMULATION nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'CV_HIKAKU_DISP') IS NULL
    ALTER TABLE INF_MASTER ADD CV_HIKAKU_DISP nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '19'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.19', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.18 END */

/* Ver.0.0.19 START */
-- 0.0.19 -> 0.0.20: VersionUp0_0_20 (DBVersionUp.Versions0_0_2To0_0_25.vb)
IF COL_LENGTH('INF_DISPLAY_DETAIL', 'TT_24HOUR_FORMAT') IS NULL
    ALTER TABLE INF_DISPLAY_DETAIL ADD TT_24HOUR_FORMAT nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'LOGBOOK_COMMENT_OUTPUT') IS NULL
    ALTER TABLE INF_MASTER ADD LOGBOOK_COMMENT_OUTPUT nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'LOGBOOK_LAYOUT_BOTHPRINT') IS NULL
    ALTER TABLE INF_MASTER ADD LOGBOOK_LAYOUT_BOTHPRINT nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '20'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.20', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.19 END */

/* Ver.0.0.20 START */
-- 0.0.20 -> 0.0.21: the misspelt LOGBOOK_COMMET_OUTPUT fix that VersionUp (DBVersionUp.VersionUpSequence.vb) runs between the
-- 0.0.20 and 0.0.21 steps, then VersionUp0_0_21 (DBVersionUp.Versions0_0_2To0_0_25.vb; DataPatientDao)
IF COL_LENGTH('INF_MASTER', 'LOGBOOK_COMMET_OUTPUT') IS NOT NULL
BEGIN
    ALTER TABLE INF_MASTER DROP COLUMN LOGBOOK_COMMET_OUTPUT
    IF COL_LENGTH('INF_MASTER', 'LOGBOOK_COMMENT_OUTPUT') IS NULL
        ALTER TABLE INF_MASTER ADD LOGBOOK_COMMENT_OUTPUT nvarchar(1)
END
/*SQL Split*/
IF COL_LENGTH('INF_PATIENT', 'BYOTO_CODE') IS NOT NULL
    ALTER TABLE INF_PATIENT DROP COLUMN BYOTO_CODE
/*SQL Split*/
IF COL_LENGTH('INF_PATIENT', 'ROOM_NO') IS NOT NULL
    ALTER TABLE INF_PATIENT DROP COLUMN ROOM_NO
/*SQL Split*/
ALTER TABLE INF_PATIENT ADD BYOTO_CODE nvarchar(30)
/*SQL Split*/
ALTER TABLE INF_PATIENT ADD ROOM_NO nvarchar(30)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '21'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.21', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.20 END */

/* Ver.0.0.21 START */
-- 0.0.21 -> 0.0.22: VersionUp0_0_22 (DBVersionUp.Versions0_0_2To0_0_25.vb)
IF COL_LENGTH('INF_DISPLAY_DETAIL', 'AD_ALL_ITEM_PRINT') IS NULL
    ALTER TABLE INF_DISPLAY_DETAIL ADD AD_ALL_ITEM_PRINT nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '22'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.22', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.21 END */

/* Ver.0.0.22 START */
-- 0.0.22 -> 0.0.23: VersionUp0_0_23 (DBVersionUp.Versions0_0_2To0_0_25.vb)
IF COL_LENGTH('INF_DISPLAY_MODE', 'POSITION_SAVE_FLG') IS NULL
    ALTER TABLE INF_DISPLAY_MODE ADD POSITION_SAVE_FLG nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_DISPLAY_MODE', 'SIZE_VARIABLE_FLG') IS NULL
    ALTER TABLE INF_DISPLAY_MODE ADD SIZE_VARIABLE_FLG nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '23'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.23', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.22 END */

/* Ver.0.0.23 START */
-- 0.0.23 -> 0.0.24: VersionUp0_0_24 (DBVersionUp.Versions0_0_2To0_0_25.vb)
IF COL_LENGTH('DATA_HINKAI', 'REGIST_DATE') IS NULL
    ALTER TABLE DATA_HINKAI ADD REGIST_DATE nvarchar(14)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '24'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.24', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.23 END */

/* Ver.0.0.24 START */
-- 0.0.24 -> 0.0.25: VersionUp0_0_25 (DBVersionUp.Versions0_0_2To0_0_25.vb; MakeDataAutoPrint, DBVersionUp.Versions0_0_48To0_0_63.vb)
IF OBJECT_ID('DATA_AUTO_PRINT', 'U') IS NULL
CREATE TABLE DATA_AUTO_PRINT (
     TERM_ID nvarchar(15)
    ,REGIST_DATETIME nvarchar(14)
    ,PATIENT_ID nvarchar(15)
    ,START_DATE nvarchar(8)
    ,END_DATE nvarchar(8)
    ,CONSTRAINT PK_DATA_AUTO_PRINT PRIMARY KEY (TERM_ID, REGIST_DATETIME, PATIENT_ID)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '25'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.25', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.24 END */

/* Ver.0.0.25 START */
-- 0.0.25 -> 0.0.26: VersionUp0_0_26 (DBVersionUp.Versions0_0_26To0_0_38.vb)
IF OBJECT_ID('T_TEMP', 'U') IS NULL
CREATE TABLE T_TEMP (
     PATIENT_ID nvarchar(15)
    ,ENTRY_DATE nvarchar(8)
    ,ENTRY_TIME nvarchar(4)
    ,TEMP nvarchar(6)
    ,DEVICE_ID int
    ,SUB_ID int
    ,DELETE_FLG nvarchar(1)
    ,SYNC_ENT_DATETIME nvarchar(17)
    ,SYNC_KEY_DATETIME nvarchar(17)
)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'WEEKLY_CHART') IS NULL
    ALTER TABLE INF_MASTER ADD WEEKLY_CHART nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_DISPLAY_DETAIL', 'WCG_GRAPHLINE') IS NULL
    ALTER TABLE INF_DISPLAY_DETAIL ADD WCG_GRAPHLINE nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_DISPLAY_DETAIL', 'WCG_SDRANGE') IS NULL
    ALTER TABLE INF_DISPLAY_DETAIL ADD WCG_SDRANGE nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '26'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.26', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.25 END */

/* Ver.0.0.26 START */
-- 0.0.26 -> 0.0.27: VersionUp0_0_27 (DBVersionUp.Versions0_0_26To0_0_38.vb; isColumnTypeDouble: a float column)
IF OBJECT_ID('INF_POCT_MASTER', 'U') IS NULL
CREATE TABLE INF_POCT_MASTER (
     BYOTO_USE_KBN nvarchar(1)
    ,MEAS_USER_AUTH_KBN nvarchar(1)
    ,MEAS_USER_ALL_AUTH_KBN nvarchar(1)
)
/*SQL Split*/
IF OBJECT_ID('DATA_POCT_UNREGIST', 'U') IS NULL
CREATE TABLE DATA_POCT_UNREGIST (
     SERIAL_NO nvarchar(20)
    ,MEAS_DAY nvarchar(8)
    ,MEAS_TIME nvarchar(4)
    ,MEAS_SEQ nvarchar(10)
    ,PRODUCT_CD nvarchar(20)
    ,PATIENT_ID nvarchar(15)
    ,MEAS_USERID nvarchar(15)
    ,GLUCOSE int
    ,HL_FLG nvarchar(1)
    ,MARK nvarchar(1)
    ,MEAS_TZ nvarchar(1)
    ,CAUSE_FLG nvarchar(1)
    ,SENSOR_LOTNO nvarchar(20)
    ,PATIENT_ID_STATUS nvarchar(2)
    ,MEAS_USERID_STATUS nvarchar(2)
    ,REGIST_DATETIME nvarchar(14)
)
/*SQL Split*/
IF COL_LENGTH('DATA_POCT_UNREGIST', 'BYOTO_AUTH') IS NULL
    ALTER TABLE DATA_POCT_UNREGIST ADD BYOTO_AUTH nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('DATA_POCT_UNREGIST', 'SOFT_VER') IS NULL
    ALTER TABLE DATA_POCT_UNREGIST ADD SOFT_VER nvarchar(4)
/*SQL Split*/
IF OBJECT_ID('WORK_ESMBG_TEMP', 'U') IS NULL
CREATE TABLE WORK_ESMBG_TEMP (
     ESMBG_ID nvarchar(15)
    ,DOWNLOAD_DATETIME nvarchar(16)
    ,ENTRY_DATE nvarchar(8)
    ,ENTRY_TIME nvarchar(4)
    ,TEMP nvarchar(6)
    ,DEVICE_ID int
    ,SUB_ID int
    ,DELETE_FLG nvarchar(1)
    ,SYNC_ENT_DATETIME nvarchar(17)
    ,SYNC_KEY_DATETIME nvarchar(17)
    ,CONSTRAINT PK_WORK_ESMBG_TEMP PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, DEVICE_ID, SYNC_KEY_DATETIME)
)
/*SQL Split*/
IF NOT EXISTS (SELECT * FROM sys.columns WHERE object_id = OBJECT_ID('WORK_ESMBG_BOLUS') AND name = 'NORMAL_VALUE' AND system_type_id = TYPE_ID('float'))
    ALTER TABLE WORK_ESMBG_BOLUS ALTER COLUMN NORMAL_VALUE float
/*SQL Split*/
IF NOT EXISTS (SELECT * FROM sys.columns WHERE object_id = OBJECT_ID('WORK_ESMBG_BOLUS') AND name = 'SQARE_VALUE' AND system_type_id = TYPE_ID('float'))
    ALTER TABLE WORK_ESMBG_BOLUS ALTER COLUMN SQARE_VALUE float
/*SQL Split*/
IF NOT EXISTS (SELECT * FROM sys.columns WHERE object_id = OBJECT_ID('WORK_ESMBG_FOOD') AND name = 'CARBO' AND system_type_id = TYPE_ID('float'))
    ALTER TABLE WORK_ESMBG_FOOD ALTER COLUMN CARBO float
/*SQL Split*/
IF COL_LENGTH('T_FOOD', 'MEAL_TYPE') IS NULL
    ALTER TABLE T_FOOD ADD MEAL_TYPE nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('WORK_ESMBG_FOOD', 'MEAL_TYPE') IS NULL
    ALTER TABLE WORK_ESMBG_FOOD ADD MEAL_TYPE nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '27'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.27', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.26 END */

/* Ver.0.0.27 START */
-- 0.0.27 -> 0.0.28: VersionUp0_0_28 (DBVersionUp.Versions0_0_26To0_0_38.vb)
IF COL_LENGTH('INF_POCT_MASTER', 'MEAS_NAME_CHECK_KBN') IS NULL
    ALTER TABLE INF_POCT_MASTER ADD MEAS_NAME_CHECK_KBN nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_POCT_MASTER', 'PATIENT_NAME_CHECK_KBN') IS NULL
    ALTER TABLE INF_POCT_MASTER ADD PATIENT_NAME_CHECK_KBN nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_POCT_MASTER', 'NAME_CHECK_USE_KBN') IS NULL
    ALTER TABLE INF_POCT_MASTER ADD NAME_CHECK_USE_KBN nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '28'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.28', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.27 END */

/* Ver.0.0.28 START */
-- 0.0.28 -> 0.0.29: VersionUp0_0_29 (DBVersionUp.Versions0_0_26To0_0_38.vb; INF_HISTOGRAM_RANGE and its rows:
-- DataInfHistogramRangeDao.CreateTable(True))
IF COL_LENGTH('INF_DISPLAY_DETAIL', 'LB_INPUT_FORMAT') IS NULL
    ALTER TABLE INF_DISPLAY_DETAIL ADD LB_INPUT_FORMAT nvarchar(1)
/*SQL Split*/
IF OBJECT_ID('INF_HISTOGRAM_RANGE', 'U') IS NULL
BEGIN
    CREATE TABLE INF_HISTOGRAM_RANGE (
         RANGE_NO int
        ,RANGE_FROM int
        ,RANGE_TO int
        ,CONSTRAINT PK_INF_HISTOGRAM_RANGE PRIMARY KEY (RANGE_NO)
    )
    INSERT INTO INF_HISTOGRAM_RANGE (RANGE_NO, RANGE_FROM, RANGE_TO) VALUES (1, 0, 69)
    INSERT INTO INF_HISTOGRAM_RANGE (RANGE_NO, RANGE_FROM, RANGE_TO) VALUES (2, 70, 139)
    INSERT INTO INF_HISTOGRAM_RANGE (RANGE_NO, RANGE_FROM, RANGE_TO) VALUES (3, 140, 179)
    INSERT INTO INF_HISTOGRAM_RANGE (RANGE_NO, RANGE_FROM, RANGE_TO) VALUES (4, 180, 249)
    INSERT INTO INF_HISTOGRAM_RANGE (RANGE_NO, RANGE_FROM, RANGE_TO) VALUES (5, 250, NULL)
END
/*SQL Split*/
IF COL_LENGTH('INF_DISPLAY_DETAIL', 'DATA_MANUAL_ENTRY') IS NULL
    ALTER TABLE INF_DISPLAY_DETAIL ADD DATA_MANUAL_ENTRY nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_ENVIRONMENT', 'LOGBOOK_ROW_STRIPE') IS NULL
    ALTER TABLE INF_ENVIRONMENT ADD LOGBOOK_ROW_STRIPE nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_ENVIRONMENT', 'LOGBOOK_DISP_ROW') IS NULL
    ALTER TABLE INF_ENVIRONMENT ADD LOGBOOK_DISP_ROW nvarchar(2)
/*SQL Split*/
IF COL_LENGTH('INF_CONFIG', 'ULTRA_MIN1') IS NULL
    ALTER TABLE INF_CONFIG ADD ULTRA_MIN1 nvarchar(3)
/*SQL Split*/
IF COL_LENGTH('INF_CONFIG', 'ULTRA_MIN2') IS NULL
    ALTER TABLE INF_CONFIG ADD ULTRA_MIN2 nvarchar(3)
/*SQL Split*/
IF COL_LENGTH('INF_CONFIG', 'ULTRA_MIN3') IS NULL
    ALTER TABLE INF_CONFIG ADD ULTRA_MIN3 nvarchar(3)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'USE_ULTRA_MIN') IS NULL
    ALTER TABLE INF_MASTER ADD USE_ULTRA_MIN nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'ULTRA_MIN1') IS NULL
    ALTER TABLE INF_MASTER ADD ULTRA_MIN1 nvarchar(3)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'ULTRA_MIN2') IS NULL
    ALTER TABLE INF_MASTER ADD ULTRA_MIN2 nvarchar(3)
/*SQL Split*/
IF COL_LENGTH('INF_MASTER', 'ULTRA_MIN3') IS NULL
    ALTER TABLE INF_MASTER ADD ULTRA_MIN3 nvarchar(3)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '29'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.29', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.28 END */

/* Ver.0.0.29 START */
-- 0.0.29 -> 0.0.30: VersionUp0_0_30 (DBVersionUp.Versions0_0_26To0_0_38.vb)
IF COL_LENGTH('INF_POCT_MASTER', 'USE_POCT_UNREGIST') IS NULL
    ALTER TABLE INF_POCT_MASTER ADD USE_POCT_UNREGIST nvarchar(1)
/*SQL Split*/
IF OBJECT_ID('DATA_POCT_UNREGIST', 'U') IS NOT NULL
    DROP TABLE DATA_POCT_UNREGIST
/*SQL Split*/
CREATE TABLE DATA_POCT_UNREGIST (
     PRODUCT_CD nvarchar(20)
    ,SERIAL_NO nvarchar(20)
    ,PATIENT_ID nvarchar(15)
    ,MEAS_USERID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,MEAS_TIME nvarchar(4)
    ,MEAS_SEQ nvarchar(10)
    ,GLUCOSE int
    ,HL_FLG nvarchar(1)
    ,MARK nvarchar(1)
    ,MEAS_TZ nvarchar(1)
    ,CAUSE_FLG nvarchar(1)
    ,SENSOR_LOTNO nvarchar(20)
    ,PATIENT_ID_STATUS nvarchar(2)
    ,MEAS_USERID_STATUS nvarchar(2)
    ,SOFT_VER nvarchar(4)
    ,REGIST_DATETIME nvarchar(14)
    ,CONSTRAINT PK_DATA_POCT_UNREGIST PRIMARY KEY (SERIAL_NO, MEAS_DAY, MEAS_TIME, GLUCOSE)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '30'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.30', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.29 END */

/* Ver.0.0.30 START */
-- 0.0.30 -> 0.0.31: VersionUp0_0_31 (DBVersionUp.Versions0_0_26To0_0_38.vb)
IF COL_LENGTH('INF_AUTO_PRINT', 'AUTO_JPEG_TARGET') IS NULL
    ALTER TABLE INF_AUTO_PRINT ADD AUTO_JPEG_TARGET nvarchar(50)
/*SQL Split*/
IF COL_LENGTH('INF_AUTO_PRINT', 'JPEG_PATH') IS NULL
    ALTER TABLE INF_AUTO_PRINT ADD JPEG_PATH nvarchar(255)
/*SQL Split*/
IF COL_LENGTH('INF_AUTO_PRINT', 'JPEG_PID_FOLDER') IS NULL
    ALTER TABLE INF_AUTO_PRINT ADD JPEG_PID_FOLDER nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '31'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.31', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.30 END */

/* Ver.0.0.31 START */
-- 0.0.31 -> 0.0.32: VersionUp0_0_32 (DBVersionUp.Versions0_0_26To0_0_38.vb)
IF OBJECT_ID('DATA_POCT_UNREGIST', 'U') IS NOT NULL
    DROP TABLE DATA_POCT_UNREGIST
/*SQL Split*/
CREATE TABLE DATA_POCT_UNREGIST (
     PRODUCT_CD nvarchar(20)
    ,SERIAL_NO nvarchar(20)
    ,PATIENT_ID nvarchar(15)
    ,MEAS_USERID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,MEAS_TIME nvarchar(4)
    ,MEAS_SEQ nvarchar(10)
    ,GLUCOSE int
    ,HL_FLG nvarchar(1)
    ,MARK nvarchar(1)
    ,MEAS_TZ nvarchar(1)
    ,CAUSE_FLG nvarchar(1)
    ,SENSOR_LOTNO nvarchar(20)
    ,PATIENT_ID_STATUS nvarchar(2)
    ,MEAS_USERID_STATUS nvarchar(2)
    ,SOFT_VER nvarchar(4)
    ,REGIST_DATETIME nvarchar(14)
    ,CONSTRAINT PK_DATA_POCT_UNREGIST PRIMARY KEY (SERIAL_NO, MEAS_DAY, MEAS_TIME, MEAS_SEQ, GLUCOSE)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '32'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.32', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.31 END */

/* Ver.0.0.32 START */
-- 0.0.32 -> 0.0.33: VersionUp0_0_33 (DBVersionUp.Versions0_0_26To0_0_38.vb; AlterColCharLength, DBVersionUp.SchemaChecks.vb: its VARCHAR(n) is
-- Jet's TEXT(n), nvarchar(n) here)
IF OBJECT_ID('T_FOOD', 'U') IS NOT NULL
    ALTER TABLE T_FOOD ALTER COLUMN PATIENT_ID nvarchar(15)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '33'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.33', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.32 END */

/* Ver.0.0.33 START */
-- 0.0.33 -> 0.0.34: VersionUp0_0_34 (DBVersionUp.Versions0_0_26To0_0_38.vb)
IF OBJECT_ID('INF_MASTER', 'U') IS NOT NULL AND COL_LENGTH('INF_MASTER', 'DISP_CALC_DAY_ONLY') IS NULL
    ALTER TABLE INF_MASTER ADD DISP_CALC_DAY_ONLY nvarchar(1) DEFAULT '0'
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '34'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.34', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.33 END */

/* Ver.0.0.34 START */
-- 0.0.34 -> 0.0.35: VersionUp0_0_35 (DBVersionUp.Versions0_0_26To0_0_38.vb)
IF OBJECT_ID('INF_DATA_OTHER', 'U') IS NULL
CREATE TABLE INF_DATA_OTHER (
     PATIENT_ID nvarchar(15)
    ,OTHER_NO int
    ,OTHER_NAME nvarchar(20)
    ,OTHER_Y_SCALE nvarchar(20)
    ,OTHER_Y_MIN nvarchar(10)
    ,OTHER_Y_MAX nvarchar(10)
    ,OTHER_AVELINE nvarchar(1)
    ,OTHER_TRDLINE nvarchar(1)
    ,CONSTRAINT PK_INF_DATA_OTHER PRIMARY KEY (PATIENT_ID, OTHER_NO)
)
/*SQL Split*/
IF OBJECT_ID('DATA_OTHER01', 'U') IS NULL
CREATE TABLE DATA_OTHER01 (
     PATIENT_ID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,D01 nvarchar(10)
    ,B01 nvarchar(100)
    ,CONSTRAINT PK_DATA_OTHER01 PRIMARY KEY (PATIENT_ID, MEAS_DAY)
)
/*SQL Split*/
IF OBJECT_ID('DATA_OTHER02', 'U') IS NULL
CREATE TABLE DATA_OTHER02 (
     PATIENT_ID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,D01 nvarchar(10)
    ,B01 nvarchar(100)
    ,CONSTRAINT PK_DATA_OTHER02 PRIMARY KEY (PATIENT_ID, MEAS_DAY)
)
/*SQL Split*/
IF OBJECT_ID('DATA_OTHER03', 'U') IS NULL
CREATE TABLE DATA_OTHER03 (
     PATIENT_ID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,D01 nvarchar(10)
    ,B01 nvarchar(100)
    ,CONSTRAINT PK_DATA_OTHER03 PRIMARY KEY (PATIENT_ID, MEAS_DAY)
)
/*SQL Split*/
IF OBJECT_ID('DATA_OTHER04', 'U') IS NULL
CREATE TABLE DATA_OTHER04 (
     PATIENT_ID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,D01 nvarchar(10)
    ,B01 nvarchar(100)
    ,CONSTRAINT PK_DATA_OTHER04 PRIMARY KEY (PATIENT_ID, MEAS_DAY)
)
/*SQL Split*/
IF OBJECT_ID('DATA_OTHER05', 'U') IS NULL
CREATE TABLE DATA_OTHER05 (
     PATIENT_ID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,D01 nvarchar(10)
    ,B01 nvarchar(100)
    ,CONSTRAINT PK_DATA_OTHER05 PRIMARY KEY (PATIENT_ID, MEAS_DAY)
)
/*SQL Split*/
IF OBJECT_ID('DATA_OTHER06', 'U') IS NULL
CREATE TABLE DATA_OTHER06 (
     PATIENT_ID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,D01 nvarchar(10)
    ,B01 nvarchar(100)
    ,CONSTRAINT PK_DATA_OTHER06 PRIMARY KEY (PATIENT_ID, MEAS_DAY)
)
/*SQL Split*/
IF OBJECT_ID('DATA_OTHER07', 'U') IS NULL
CREATE TABLE DATA_OTHER07 (
     PATIENT_ID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,D01 nvarchar(10)
    ,B01 nvarchar(100)
    ,CONSTRAINT PK_DATA_OTHER07 PRIMARY KEY (PATIENT_ID, MEAS_DAY)
)
/*SQL Split*/
IF OBJECT_ID('DATA_OTHER08', 'U') IS NULL
CREATE TABLE DATA_OTHER08 (
     PATIENT_ID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,D01 nvarchar(10)
    ,B01 nvarchar(100)
    ,CONSTRAINT PK_DATA_OTHER08 PRIMARY KEY (PATIENT_ID, MEAS_DAY)
)
/*SQL Split*/
IF OBJECT_ID('DATA_OTHER09', 'U') IS NULL
CREATE TABLE DATA_OTHER09 (
     PATIENT_ID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,D01 nvarchar(10)
    ,B01 nvarchar(100)
    ,CONSTRAINT PK_DATA_OTHER09 PRIMARY KEY (PATIENT_ID, MEAS_DAY)
)
/*SQL Split*/
IF OBJECT_ID('DATA_OTHER10', 'U') IS NULL
CREATE TABLE DATA_OTHER10 (
     PATIENT_ID nvarchar(15)
    ,MEAS_DAY nvarchar(8)
    ,D01 nvarchar(10)
    ,B01 nvarchar(100)
    ,CONSTRAINT PK_DATA_OTHER10 PRIMARY KEY (PATIENT_ID, MEAS_DAY)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '35'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.35', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.34 END */

/* Ver.0.0.35 START */
-- 0.0.35 -> 0.0.36: VersionUp0_0_36 (DBVersionUp.Versions0_0_26To0_0_38.vb)
IF OBJECT_ID('T_WEIGHT', 'U') IS NULL
CREATE TABLE T_WEIGHT (
     PATIENT_ID nvarchar(15)
    ,ENTRY_DATE nvarchar(8)
    ,ENTRY_TIME nvarchar(4)
    ,WEIGHT float
    ,BODY_FAT float
    ,DEVICE_ID int
    ,SUB_ID int
    ,DELETE_FLG nvarchar(1)
    ,SYNC_ENT_DATETIME nvarchar(17)
    ,SYNC_KEY_DATETIME nvarchar(17)
    ,CONSTRAINT PK_T_WEIGHT PRIMARY KEY (PATIENT_ID, ENTRY_DATE, ENTRY_TIME)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '36'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.36', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.35 END */

/* Ver.0.0.36 START */
-- 0.0.36 -> 0.0.37: VersionUp0_0_37 (DBVersionUp.Versions0_0_26To0_0_38.vb)
IF OBJECT_ID('DATA_HINKAI', 'U') IS NOT NULL AND COL_LENGTH('DATA_HINKAI', 'ORDER_NO') IS NULL
    ALTER TABLE DATA_HINKAI ADD ORDER_NO nvarchar(15)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '37'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.37', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.36 END */

/* Ver.0.0.37 START */
-- 0.0.37 -> 0.0.38: VersionUp0_0_38 (DBVersionUp.Versions0_0_26To0_0_38.vb)
IF OBJECT_ID('INF_TIMEZONE_PATTERN', 'U') IS NULL
CREATE TABLE INF_TIMEZONE_PATTERN (
     PATTERN_ID int
    ,PATTERN_NAME nvarchar(30)
    ,ZONE_01 nvarchar(4)
    ,ZONE_02 nvarchar(4)
    ,ZONE_03 nvarchar(4)
    ,ZONE_04 nvarchar(4)
    ,ZONE_05 nvarchar(4)
    ,ZONE_06 nvarchar(4)
    ,ZONE_07 nvarchar(4)
    ,ZONE_08 nvarchar(4)
    ,CONSTRAINT PK_INF_TIMEZONE_PATTERN PRIMARY KEY (PATTERN_ID)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '38'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.38', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.37 END */

/* Ver.0.0.38 START */
-- 0.0.38 -> 0.0.39: VersionUp0_0_39 (DBVersionUp.Versions0_0_39To0_0_47.vb)
IF OBJECT_ID('INF_MASTER', 'U') IS NOT NULL AND COL_LENGTH('INF_MASTER', 'TG_GRAPH') IS NULL
    ALTER TABLE INF_MASTER ADD TG_GRAPH nvarchar(1)
/*SQL Split*/
IF OBJECT_ID('INF_TG_SETTING', 'U') IS NULL
CREATE TABLE INF_TG_SETTING (
     TG_TYPE nvarchar(1)
    ,TG_AVELINE nvarchar(1)
    ,TG_TRLINE nvarchar(1)
    ,TG4_SCALEY_MAX nvarchar(4)
    ,TG4_SCALEY_MIN nvarchar(4)
    ,TG4_SCALEY_VAL nvarchar(4)
    ,TG4_GUIDELINE_VAL_HI nvarchar(4)
    ,TG4_GUIDELINE_VAL_MI nvarchar(4)
    ,TG4_GUIDELINE_VAL_LO nvarchar(4)
    ,TG2_SCALEY_MAX nvarchar(4)
    ,TG2_SCALEY_MIN nvarchar(4)
    ,TG2_SCALEY_VAL nvarchar(4)
    ,TG2_GUIDELINE_VAL_HI nvarchar(4)
    ,TG2_GUIDELINE_VAL_MI nvarchar(4)
    ,TG2_GUIDELINE_VAL_LO nvarchar(4)
    ,TG_PATIENT_SAVE nvarchar(1)
)
/*SQL Split*/
IF OBJECT_ID('INF_TG_CONFIG', 'U') IS NULL
CREATE TABLE INF_TG_CONFIG (
     PATIENT_ID nvarchar(15)
    ,TG_TYPE nvarchar(1)
    ,TG_AVELINE nvarchar(1)
    ,TG_TRLINE nvarchar(1)
    ,TG4_SCALEY_MAX nvarchar(4)
    ,TG4_SCALEY_MIN nvarchar(4)
    ,TG4_SCALEY_VAL nvarchar(4)
    ,TG4_GUIDELINE_VAL_HI nvarchar(4)
    ,TG4_GUIDELINE_VAL_MI nvarchar(4)
    ,TG4_GUIDELINE_VAL_LO nvarchar(4)
    ,TG2_SCALEY_MAX nvarchar(4)
    ,TG2_SCALEY_MIN nvarchar(4)
    ,TG2_SCALEY_VAL nvarchar(4)
    ,TG2_GUIDELINE_VAL_HI nvarchar(4)
    ,TG2_GUIDELINE_VAL_MI nvarchar(4)
    ,TG2_GUIDELINE_VAL_LO nvarchar(4)
    ,CONSTRAINT PK_INF_TG_CONFIG PRIMARY KEY (PATIENT_ID)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '39'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.39', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.38 END */

/* Ver.0.0.39 START */
-- 0.0.39 -> 0.0.40: VersionUp0_0_40 (DBVersionUp.Versions0_0_39To0_0_47.vb)
IF OBJECT_ID('WORK_ESMBG_ACTIVITY', 'U') IS NULL
CREATE TABLE WORK_ESMBG_ACTIVITY (
     ESMBG_ID nvarchar(15)
    ,DOWNLOAD_DATETIME nvarchar(16)
    ,ENTRY_DATE nvarchar(8)
    ,ENTRY_TIME nvarchar(4)
    ,ACTIVITY float
    ,STEP int
    ,DATA_KBN nvarchar(1)
    ,TIME_KBN nvarchar(1)
    ,DEVICE_ID int
    ,SUB_ID int
    ,DELETE_FLG nvarchar(1)
    ,SYNC_ENT_DATETIME nvarchar(17)
    ,SYNC_KEY_DATETIME nvarchar(17)
    ,CONSTRAINT PK_WORK_ESMBG_ACTIVITY PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, ENTRY_DATE, ENTRY_TIME)
)
/*SQL Split*/
IF OBJECT_ID('T_ESMBG_ACTIVITY', 'U') IS NULL
CREATE TABLE T_ESMBG_ACTIVITY (
     PATIENT_ID nvarchar(15)
    ,ENTRY_DATE nvarchar(8)
    ,ENTRY_TIME nvarchar(4)
    ,ACTIVITY float
    ,STEP int
    ,DATA_KBN nvarchar(1)
    ,TIME_KBN nvarchar(1)
    ,DEVICE_ID int
    ,SUB_ID int
    ,DELETE_FLG nvarchar(1)
    ,SYNC_ENT_DATETIME nvarchar(17)
    ,SYNC_KEY_DATETIME nvarchar(17)
    ,CONSTRAINT PK_T_ESMBG_ACTIVITY PRIMARY KEY (PATIENT_ID, ENTRY_DATE, ENTRY_TIME)
)
/*SQL Split*/
IF OBJECT_ID('WORK_ESMBG_ACTIVITY_DAY', 'U') IS NULL
CREATE TABLE WORK_ESMBG_ACTIVITY_DAY (
     ESMBG_ID nvarchar(15)
    ,DOWNLOAD_DATETIME nvarchar(16)
    ,ENTRY_DATE nvarchar(8)
    ,ACTIVITY float
    ,STEP int
    ,DATA_KBN nvarchar(1)
    ,TIME_KBN nvarchar(1)
    ,DEVICE_ID int
    ,SUB_ID int
    ,DELETE_FLG nvarchar(1)
    ,SYNC_ENT_DATETIME nvarchar(17)
    ,SYNC_KEY_DATETIME nvarchar(17)
    ,CONSTRAINT PK_WORK_ESMBG_ACTIVITY_DAY PRIMARY KEY (ESMBG_ID, DOWNLOAD_DATETIME, ENTRY_DATE)
)
/*SQL Split*/
IF OBJECT_ID('T_ESMBG_ACTIVITY_DAY', 'U') IS NULL
CREATE TABLE T_ESMBG_ACTIVITY_DAY (
     PATIENT_ID nvarchar(15)
    ,ENTRY_DATE nvarchar(8)
    ,ACTIVITY float
    ,STEP int
    ,DATA_KBN nvarchar(1)
    ,TIME_KBN nvarchar(1)
    ,DEVICE_ID int
    ,SUB_ID int
    ,DELETE_FLG nvarchar(1)
    ,SYNC_ENT_DATETIME nvarchar(17)
    ,SYNC_KEY_DATETIME nvarchar(17)
    ,CONSTRAINT PK_T_ESMBG_ACTIVITY_DAY PRIMARY KEY (PATIENT_ID, ENTRY_DATE)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '40'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.40', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.39 END */

/* Ver.0.0.40 START */
-- 0.0.40 -> 0.0.41: VersionUp0_0_41 (DBVersionUp.Versions0_0_39To0_0_47.vb; ChangeTc48ColumnFloat on T_C48_INFO_WORK). T_TEMP's new
-- key: SQL Server alters no column of a key and keys only NOT NULL columns, so the old key (PK_T_TEMP or
-- PrimaryKey, where there is one) is dropped first and PATIENT_ID is made NOT NULL as well
IF EXISTS (SELECT * FROM sys.key_constraints WHERE parent_object_id = OBJECT_ID('T_TEMP') AND name = 'PK_T_TEMP')
    ALTER TABLE T_TEMP DROP CONSTRAINT PK_T_TEMP
/*SQL Split*/
IF EXISTS (SELECT * FROM sys.key_constraints WHERE parent_object_id = OBJECT_ID('T_TEMP') AND name = 'PrimaryKey')
    ALTER TABLE T_TEMP DROP CONSTRAINT PrimaryKey
/*SQL Split*/
IF OBJECT_ID('T_TEMP', 'U') IS NOT NULL
    ALTER TABLE T_TEMP ALTER COLUMN DEVICE_ID int NOT NULL
/*SQL Split*/
IF OBJECT_ID('T_TEMP', 'U') IS NOT NULL
    ALTER TABLE T_TEMP ALTER COLUMN SYNC_KEY_DATETIME nvarchar(17) NOT NULL
/*SQL Split*/
IF OBJECT_ID('T_TEMP', 'U') IS NOT NULL
    ALTER TABLE T_TEMP ALTER COLUMN PATIENT_ID nvarchar(15) NOT NULL
/*SQL Split*/
IF OBJECT_ID('T_TEMP', 'U') IS NOT NULL
    ALTER TABLE T_TEMP ADD CONSTRAINT PK_T_TEMP PRIMARY KEY (PATIENT_ID, DEVICE_ID, SYNC_KEY_DATETIME)
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_01_1_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_01_2_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_02_1_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_02_2_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_03_1_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_03_2_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_04_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_05_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_06_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_07_1_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_07_2_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_07_3_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_07_4_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO_WORK', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO_WORK ALTER COLUMN CHECK_07_5_TIME float
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '41'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.41', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.40 END */

/* Ver.0.0.41 START */
-- 0.0.41 -> 0.0.42: VersionUp0_0_42 (DBVersionUp.Versions0_0_39To0_0_47.vb)
IF OBJECT_ID('INF_CONDITION', 'U') IS NOT NULL AND COL_LENGTH('INF_CONDITION', 'SERCH_PATIENT_DIV') IS NULL
    ALTER TABLE INF_CONDITION ADD SERCH_PATIENT_DIV nvarchar(1)
/*SQL Split*/
IF OBJECT_ID('INF_CONDITION', 'U') IS NOT NULL AND COL_LENGTH('INF_CONDITION', 'SERCH_BYOTO_ID') IS NULL
    ALTER TABLE INF_CONDITION ADD SERCH_BYOTO_ID nvarchar(30)
/*SQL Split*/
IF OBJECT_ID('INF_CONDITION', 'U') IS NOT NULL AND COL_LENGTH('INF_CONDITION', 'SERCH_ROOM_NO') IS NULL
    ALTER TABLE INF_CONDITION ADD SERCH_ROOM_NO nvarchar(30)
/*SQL Split*/
IF OBJECT_ID('INF_CONDITION', 'U') IS NOT NULL AND COL_LENGTH('INF_CONDITION', 'SERCH_PROTECT') IS NULL
    ALTER TABLE INF_CONDITION ADD SERCH_PROTECT nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '42'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.42', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.41 END */

/* Ver.0.0.42 START */
-- 0.0.42 -> 0.0.43: VersionUp0_0_43 (DBVersionUp.Versions0_0_39To0_0_47.vb; AlterColCharLength, DBVersionUp.SchemaChecks.vb, as in 0.0.33)
IF OBJECT_ID('T_BASAL', 'U') IS NOT NULL
    ALTER TABLE T_BASAL ALTER COLUMN PATIENT_ID nvarchar(15)
/*SQL Split*/
IF OBJECT_ID('T_BASAL_INFO', 'U') IS NOT NULL
    ALTER TABLE T_BASAL_INFO ALTER COLUMN PATIENT_ID nvarchar(15)
/*SQL Split*/
IF OBJECT_ID('T_BASAL_TEMP', 'U') IS NOT NULL
    ALTER TABLE T_BASAL_TEMP ALTER COLUMN PATIENT_ID nvarchar(15)
/*SQL Split*/
IF OBJECT_ID('T_BOLUS', 'U') IS NOT NULL
    ALTER TABLE T_BOLUS ALTER COLUMN PATIENT_ID nvarchar(15)
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN PATIENT_ID nvarchar(15)
/*SQL Split*/
IF OBJECT_ID('T_EVENT', 'U') IS NOT NULL
    ALTER TABLE T_EVENT ALTER COLUMN PATIENT_ID nvarchar(15)
/*SQL Split*/
IF OBJECT_ID('T_FOOD_PICTURE', 'U') IS NOT NULL
    ALTER TABLE T_FOOD_PICTURE ALTER COLUMN PATIENT_ID nvarchar(15)
/*SQL Split*/
IF OBJECT_ID('T_GLUCOSE', 'U') IS NOT NULL
    ALTER TABLE T_GLUCOSE ALTER COLUMN PATIENT_ID nvarchar(15)
/*SQL Split*/
IF OBJECT_ID('T_INSULIN', 'U') IS NOT NULL
    ALTER TABLE T_INSULIN ALTER COLUMN PATIENT_ID nvarchar(15)
/*SQL Split*/
IF OBJECT_ID('T_WALK', 'U') IS NOT NULL
    ALTER TABLE T_WALK ALTER COLUMN PATIENT_ID nvarchar(15)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '43'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.43', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.42 END */

/* Ver.0.0.43 START */
-- 0.0.43 -> 0.0.44: VersionUp0_0_44 (DBVersionUp.Versions0_0_39To0_0_47.vb)
IF OBJECT_ID('INF_KARTE_OPTION', 'U') IS NOT NULL AND COL_LENGTH('INF_KARTE_OPTION', 'KNJ_DBTYPE') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD KNJ_DBTYPE nvarchar(1)
/*SQL Split*/
IF OBJECT_ID('INF_KARTE_OPTION', 'U') IS NOT NULL AND COL_LENGTH('INF_KARTE_OPTION', 'KNJ_SERVER') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD KNJ_SERVER nvarchar(255)
/*SQL Split*/
IF OBJECT_ID('INF_KARTE_OPTION', 'U') IS NOT NULL AND COL_LENGTH('INF_KARTE_OPTION', 'KNJ_DBNAME') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD KNJ_DBNAME nvarchar(128)
/*SQL Split*/
IF OBJECT_ID('INF_KARTE_OPTION', 'U') IS NOT NULL AND COL_LENGTH('INF_KARTE_OPTION', 'KNJ_USER') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD KNJ_USER nvarchar(20)
/*SQL Split*/
IF OBJECT_ID('INF_KARTE_OPTION', 'U') IS NOT NULL AND COL_LENGTH('INF_KARTE_OPTION', 'KNJ_PASS') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD KNJ_PASS nvarchar(127)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '44'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.44', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.43 END */

/* Ver.0.0.44 START */
-- 0.0.44 -> 0.0.45: VersionUp0_0_45 (DBVersionUp.Versions0_0_39To0_0_47.vb)
IF COL_LENGTH('DATA_HINKAI', 'SYNC_KEY_DATETIME') IS NOT NULL
    ALTER TABLE DATA_HINKAI ALTER COLUMN SYNC_KEY_DATETIME nvarchar(50)
/*SQL Split*/
IF COL_LENGTH('DATA_HINKAI_LOG', 'SYNC_KEY_DATETIME') IS NOT NULL
    ALTER TABLE DATA_HINKAI_LOG ALTER COLUMN SYNC_KEY_DATETIME nvarchar(50)
/*SQL Split*/
IF COL_LENGTH('T_GLUCOSE_R', 'SYNC_KEY_DATETIME') IS NOT NULL
    ALTER TABLE T_GLUCOSE_R ALTER COLUMN SYNC_KEY_DATETIME nvarchar(50)
/*SQL Split*/
IF COL_LENGTH('WORK_ESMBG_GLUCOSE', 'SYNC_KEY_DATETIME') IS NOT NULL
    ALTER TABLE WORK_ESMBG_GLUCOSE ALTER COLUMN SYNC_KEY_DATETIME nvarchar(50)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '45'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.45', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.44 END */

/* Ver.0.0.45 START */
-- 0.0.45 -> 0.0.46: VersionUp0_0_46 (DBVersionUp.Versions0_0_39To0_0_47.vb)
IF OBJECT_ID('INF_INIT_VIEW', 'U') IS NULL
CREATE TABLE INF_INIT_VIEW (
     TERM_ID nvarchar(30)
    ,VIEW_ID nvarchar(2)
    ,IS_COPY nvarchar(1)
    ,CONSTRAINT PK_INF_INIT_VIEW PRIMARY KEY (TERM_ID)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '46'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.46', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.45 END */

/* Ver.0.0.46 START */
-- 0.0.46 -> 0.0.47: VersionUp0_0_47 (DBVersionUp.Versions0_0_39To0_0_47.vb)
IF OBJECT_ID('DATA_TARGET', 'U') IS NULL
CREATE TABLE DATA_TARGET (
     PATIENT_ID nvarchar(15)
    ,TARGET_ID nvarchar(2)
    ,TARGET_VAL nvarchar(255)
    ,REGIST_DATETIME nvarchar(14)
    ,CONSTRAINT PK_DATA_TARGET PRIMARY KEY (PATIENT_ID, TARGET_ID)
)
/*SQL Split*/
IF COL_LENGTH('INF_CONFIG', 'DAILYGRAPH_CALC_DIV') IS NULL
    ALTER TABLE INF_CONFIG ADD DAILYGRAPH_CALC_DIV nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '47'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.47', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.46 END */

/* Ver.0.0.47 START */
-- 0.0.47 -> 0.0.48: VersionUp0_0_48 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('INF_CONFIG', 'DISP_LB_CURB_STEPS') IS NULL
    ALTER TABLE INF_CONFIG ADD DISP_LB_CURB_STEPS nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_CONFIG', 'DISP_LB_INSULIN') IS NULL
    ALTER TABLE INF_CONFIG ADD DISP_LB_INSULIN nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_CONFIG', 'DISP_LB_STEP') IS NULL
    ALTER TABLE INF_CONFIG ADD DISP_LB_STEP nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_CONFIG', 'DISP_LB_CALORIE') IS NULL
    ALTER TABLE INF_CONFIG ADD DISP_LB_CALORIE nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '48'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.48', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.47 END */

/* Ver.0.0.48 START */
-- 0.0.48 -> 0.0.49: VersionUp0_0_49 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('INF_ENVIRONMENT', 'PRINT_GRAY_SCALE') IS NULL
    ALTER TABLE INF_ENVIRONMENT ADD PRINT_GRAY_SCALE nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '49'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.49', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.48 END */

/* Ver.0.0.49 START */
-- 0.0.49 -> 0.0.50: VersionUp0_0_50 (DBVersionUp.Versions0_0_48To0_0_63.vb); its INF_KARTE_OPTION row (SetInitData_DBVersionUp0_0_50)
-- is written by VersionUpSqlsever after this script
IF COL_LENGTH('INF_KARTE_OPTION', 'KARTE_OPTION') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD KARTE_OPTION nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_KARTE_OPTION', 'CSV_OUTPUT_FLG') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD CSV_OUTPUT_FLG nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_KARTE_OPTION', 'CSV_OUTPUT_FLG2') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD CSV_OUTPUT_FLG2 nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_KARTE_OPTION', 'HL7_OUTPUT_FLG') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD HL7_OUTPUT_FLG nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_KARTE_OPTION', 'CSV_SAVE_PATH') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD CSV_SAVE_PATH nvarchar(255)
/*SQL Split*/
IF COL_LENGTH('INF_KARTE_OPTION', 'CSV_SAVE_PATH2') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD CSV_SAVE_PATH2 nvarchar(255)
/*SQL Split*/
IF COL_LENGTH('INF_KARTE_OPTION', 'HL7_SAVE_PATH') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD HL7_SAVE_PATH nvarchar(255)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '50'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.50', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.49 END */

/* Ver.0.0.50 START */
-- 0.0.50 -> 0.0.51: VersionUp0_0_51 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('INF_AUTO_PRINT', 'PDF_DATE_FOLDER') IS NULL
    ALTER TABLE INF_AUTO_PRINT ADD PDF_DATE_FOLDER nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_AUTO_PRINT', 'XPS_DATE_FOLDER') IS NULL
    ALTER TABLE INF_AUTO_PRINT ADD XPS_DATE_FOLDER nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_AUTO_PRINT', 'JPEG_DATE_FOLDER') IS NULL
    ALTER TABLE INF_AUTO_PRINT ADD JPEG_DATE_FOLDER nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '51'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.51', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.50 END */

/* Ver.0.0.51 START */
-- 0.0.51 -> 0.0.52: VersionUp0_0_52 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('DATA_TARGET', 'TARGET_VAL') IS NOT NULL
    ALTER TABLE DATA_TARGET ALTER COLUMN TARGET_VAL nvarchar(255)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '52'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.52', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.51 END */

/* Ver.0.0.52 START */
-- 0.0.52 -> 0.0.53: VersionUp0_0_53 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('INF_DISPLAY_MODE', 'MINIMIZE_START_FLG') IS NULL
    ALTER TABLE INF_DISPLAY_MODE ADD MINIMIZE_START_FLG nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_DISPLAY_MODE', 'FOREGROUND_FLG') IS NULL
    ALTER TABLE INF_DISPLAY_MODE ADD FOREGROUND_FLG nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '53'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.53', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.52 END */

/* Ver.0.0.53 START */
-- 0.0.53 -> 0.0.54: VersionUp0_0_54 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('INF_MASTER', 'USE_CAPTURE') IS NULL
    ALTER TABLE INF_MASTER ADD USE_CAPTURE nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '54'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.54', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.53 END */

/* Ver.0.0.54 START */
-- 0.0.54 -> 0.0.55: VersionUp0_0_55 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('INF_KARTE_OPTION', 'HIDDEN_KNJ_DB_INFO') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD HIDDEN_KNJ_DB_INFO nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '55'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.55', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.54 END */

/* Ver.0.0.55 START */
-- 0.0.55 -> 0.0.56: VersionUp0_0_56 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('INF_CSV', 'CSV_PID_FOLDER') IS NULL
    ALTER TABLE INF_CSV ADD CSV_PID_FOLDER nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_CSV', 'CSV_DATE_FOLDER') IS NULL
    ALTER TABLE INF_CSV ADD CSV_DATE_FOLDER nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '56'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.56', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.55 END */

/* Ver.0.0.56 START */
-- 0.0.56 -> 0.0.57: VersionUp0_0_57 (DBVersionUp.Versions0_0_48To0_0_63.vb; ChangeTc48ColumnFloat on T_C48_INFO)
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_01_1_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_01_2_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_02_1_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_02_2_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_03_1_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_03_2_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_04_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_05_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_06_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_07_1_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_07_2_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_07_3_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_07_4_TIME float
/*SQL Split*/
IF OBJECT_ID('T_C48_INFO', 'U') IS NOT NULL
    ALTER TABLE T_C48_INFO ALTER COLUMN CHECK_07_5_TIME float
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '57'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.57', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.56 END */

/* Ver.0.0.57 START */
-- 0.0.57 -> 0.0.58: VersionUp0_0_58 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('INF_KARTE_OPTION', 'KRT_QUERY_OPTION') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD KRT_QUERY_OPTION nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('INF_KARTE_OPTION', 'QUERY_OUTPUT_PATH') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD QUERY_OUTPUT_PATH nvarchar(255)
/*SQL Split*/
IF COL_LENGTH('INF_KARTE_OPTION', 'QUERY_WAIT_SEC') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD QUERY_WAIT_SEC nvarchar(2)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '58'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.58', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.57 END */

/* Ver.0.0.58 START */
-- 0.0.58 -> 0.0.59: VersionUp0_0_59 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('DATA_HINKAI', 'GLUCOSE_COMMENT') IS NULL
    ALTER TABLE DATA_HINKAI ADD GLUCOSE_COMMENT nvarchar(255)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '59'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.59', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.58 END */

/* Ver.0.0.59 START */
-- 0.0.59 -> 0.0.60: VersionUp0_0_60 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('INF_ENVIRONMENT', 'SHORT_CUT_INF') IS NULL
    ALTER TABLE INF_ENVIRONMENT ADD SHORT_CUT_INF nvarchar(50)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '60'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.60', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.59 END */

/* Ver.0.0.60 START */
-- 0.0.60 -> 0.0.61: VersionUp0_0_61 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('INF_COMM_SETTING', 'SMBG_NFC') IS NULL
    ALTER TABLE INF_COMM_SETTING ADD SMBG_NFC nvarchar(1)
/*SQL Split*/
IF COL_LENGTH('WORK_METER_SETUP', 'METER_SETTING_1840_3') IS NULL
    ALTER TABLE WORK_METER_SETUP ADD METER_SETTING_1840_3 nvarchar(2)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '61'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.61', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.60 END */

/* Ver.0.0.61 START */
-- 0.0.61 -> 0.0.62: VersionUp0_0_62 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF OBJECT_ID('INF_PATIENT_AUTO_PRINT', 'U') IS NULL
CREATE TABLE INF_PATIENT_AUTO_PRINT (
     PATIENT_ID nvarchar(15)
    ,USE_UNIQUE_AUTO_PRINT nvarchar(1)
    ,AUTO_PRINT_TARGET nvarchar(50)
    ,AUTO_PDF_TARGET nvarchar(50)
    ,AUTO_XPS_TARGET nvarchar(50)
    ,AUTO_JPEG_TARGET nvarchar(50)
    ,CONSTRAINT PK_INF_PATIENT_AUTO_PRINT PRIMARY KEY (PATIENT_ID)
)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '62'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.62', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.61 END */

/* Ver.0.0.62 START */
-- 0.0.62 -> 0.0.63: VersionUp0_0_63 (DBVersionUp.Versions0_0_48To0_0_63.vb)
IF COL_LENGTH('INF_KARTE_OPTION', 'SOCKET_POCT_SEND') IS NULL
    ALTER TABLE INF_KARTE_OPTION ADD SOCKET_POCT_SEND nvarchar(1)
/*SQL Split*/
UPDATE DBVersion SET DBMajorNo = '0', DBMinorNo = '0', DBRevisionNo = '63'
/*SQL Split*/
INSERT INTO DBVersionUpLog (InsertDateTime, DBVersion, Message, TERM_ID)
    VALUES (GETDATE(), '0.0.63', 'DBVersionUp is completed.', HOST_NAME())
/* Ver.0.0.62 END */
