' Builds, in module-level fields, the lookup tables for meter settings. The tables cover reading
' settings from the meter, showing them on a settings form, sending them back to the meter and
' storing them in the INF_POCT_SETUP database table. InitAllTable fills every table, and
' UpdateMeterSettingInfoGetTableA later rebuilds only the read-command table for a given meter
' version. The internal-data numbers 1 to 169 link the tables. TransInfoTableA says which read
' reply, characters and bits hold each number; DispInfoTableA names the form control that shows
' it; TransInvInfoTableB names the write row that sends it back; TransInternToDBDataTable names
' the database column it is stored in. The array-based lists keep an empty slot 0 from their
' declarations, so their real entries start at index 1. strMakeSortKey turns text into a string of
' three-digit codes through DicSort, so plain string comparison follows that table's character
' order.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

''' <summary>
''' Every field here is module-level, so there is one shared copy for the whole program. Code that
''' reads a table before InitAllTable has run finds the dictionaries still Nothing and each array
''' holding only its empty slot 0.
''' </summary>
Module DefineMeterSettings

    ''' <summary>
    ''' Read-command rows, keyed 1 to 32 (only 1 to 30 below meter version 1.0).
    ''' ClassTransInternFromMeterInfo.intInfoTableNo points at these keys.
    ''' UpdateMeterSettingInfoGetTableA replaces this dictionary with a new one, so any reference
    ''' saved earlier keeps the old rows.
    ''' </summary>
    Friend MeterSettingInfoTableA As Dictionary(Of Integer, ClassMeterInfoGet)
    ''' <summary>
    ''' Keyed by internal-data number. Each value names the read row, the character span and, for
    ''' bit fields, the bits that hold that number in the meter's reply.
    ''' </summary>
    Friend TransInfoTableA As Dictionary(Of Integer, ClassTransInternFromMeterInfo)
    ''' <summary>
    ''' Keyed by a running row number from 1 to 172, not by internal-data number; the internal-data
    ''' number sits in intInternInfoNo. Several rows can share one internal number, as the two
    ''' buttons of a radio pair do.
    ''' </summary>
    Friend DispInfoTableA As Dictionary(Of Integer, ClassDispInternInfo)
    ''' <summary>
    ''' Keyed by a running row number from 1 to 145. Each value pairs a MeterSettingWriteTableB key
    ''' with the internal-data number that is sent through that write row.
    ''' </summary>
    Friend TransInvInfoTableB As Dictionary(Of Integer, ClassInvInternInfo)
    ''' <summary>
    ''' Write rows keyed 1 to 29. ClassInvInternInfo.intInfoTableNo refers to these keys, and each
    ''' row carries the command ID, the payload length, a default payload, a meter version and a
    ''' special-handling code.
    ''' </summary>
    Friend MeterSettingWriteTableB As Dictionary(Of Integer, ClassWriteMeterSetting)

    '
    ' メータ設定情報取得コマンド定数①
    '
    Friend Const CmdIdMeter000 As String = "000" '日付時刻取得
    ''' <summary>
    ''' Command IDs are three-digit strings copied into strCmdId by the tables below. InitDicSort
    ''' also reuses many of them purely as three-digit sort codes, so changing one of these values
    ''' also changes the order that strMakeSortKey produces.
    ''' </summary>
    Friend Const CmdIdMeter001 As String = "001"
    Friend Const CmdIdMeter002 As String = "002"
    Friend Const CmdIdMeter003 As String = "003"
    Friend Const CmdIdMeter004 As String = "004"
    Friend Const CmdIdMeter007 As String = "007"
    Friend Const CmdIdMeter008 As String = "008"
    Friend Const CmdIdMeter009 As String = "009"
    Friend Const CmdIdMeter010 As String = "010"
    Friend Const CmdIdMeter011 As String = "011"
    Friend Const CmdIdMeter012 As String = "012"
    Friend Const CmdIdMeter014 As String = "014"
    Friend Const CmdIdMeter015 As String = "015"
    Friend Const CmdIdMeter016 As String = "016"
    Friend Const CmdIdMeter017 As String = "017"
    Friend Const CmdIdMeter018 As String = "018"
    Friend Const CmdIdMeter019 As String = "019"
    Friend Const CmdIdMeter020 As String = "020"
    Friend Const CmdIdMeter021 As String = "021"
    Friend Const CmdIdMeter022 As String = "022"
    Friend Const CmdIdMeter023 As String = "023"
    Friend Const CmdIdMeter024 As String = "024"
    Friend Const CmdIdMeter026 As String = "026"

    ''' <summary>
    ''' The IDs from 100 to 117 serve twice: some are read commands in MeterSettingInfoTableA, and
    ''' InitDicSort uses 100 to 117 as the sort codes for lowercase q to z and for digits.
    ''' </summary>
    Friend Const CmdIdMeter100 As String = "100"
    Friend Const CmdIdMeter101 As String = "101"
    Friend Const CmdIdMeter102 As String = "102"
    Friend Const CmdIdMeter103 As String = "103"
    Friend Const CmdIdMeter104 As String = "104"
    Friend Const CmdIdMeter105 As String = "105"
    Friend Const CmdIdMeter107 As String = "107"
    Friend Const CmdIdMeter110 As String = "110"
    Friend Const CmdIdMeter111 As String = "111"
    Friend Const CmdIdMeter112 As String = "112"
    Friend Const CmdIdMeter113 As String = "113"
    Friend Const CmdIdMeter115 As String = "115"
    Friend Const CmdIdMeter116 As String = "116"
    Friend Const CmdIdMeter117 As String = "117"
    Friend Const CmdIdMeter120 As String = "120"
    Friend Const CmdIdMeter121 As String = "121"
    Friend Const CmdIdMeter122 As String = "122"
    Friend Const CmdIdMeter123 As String = "123"
    Friend Const CmdIdMeter125 As String = "125"

    Friend Const CmdIdMeter130 As String = "130"
    Friend Const CmdIdMeter131 As String = "131"
    Friend Const CmdIdMeter132 As String = "132"
    Friend Const CmdIdMeter133 As String = "133"
    Friend Const CmdIdMeter135 As String = "135"

    Friend Const CmdIdMeter200 As String = "200"
    Friend Const CmdIdMeter201 As String = "201"
    Friend Const CmdIdMeter202 As String = "202"

    Friend Const CmdIdMeter300 As String = "300"
    Friend Const CmdIdMeter301 As String = "301"
    Friend Const CmdIdMeter302 As String = "302"
    Friend Const CmdIdMeter303 As String = "303"
    Friend Const CmdIdMeter304 As String = "304"
    Friend Const CmdIdMeter305 As String = "305"
    Friend Const CmdIdMeter306 As String = "306"
    Friend Const CmdIdMeter307 As String = "307"
    Friend Const CmdIdMeter308 As String = "308"
    Friend Const CmdIdMeter309 As String = "309"

    Friend Const CmdIdMeter400 As String = "400"
    Friend Const CmdIdMeter401 As String = "401"
    Friend Const CmdIdMeter402 As String = "402"
    Friend Const CmdIdMeter403 As String = "403"
    Friend Const CmdIdMeter404 As String = "404"

    Friend Const CmdIdMeter500 As String = "500"
    Friend Const CmdIdMeter501 As String = "501"
    Friend Const CmdIdMeter502 As String = "502"
    Friend Const CmdIdMeter503 As String = "503"
    Friend Const CmdIdMeter504 As String = "504"
    Friend Const CmdIdMeter505 As String = "505"
    Friend Const CmdIdMeter506 As String = "506"
    Friend Const CmdIdMeter507 As String = "507"
    Friend Const CmdIdMeter508 As String = "508"
    Friend Const CmdIdMeter509 As String = "509"
    Friend Const CmdIdMeter510 As String = "510"
    Friend Const CmdIdMeter511 As String = "511"
    Friend Const CmdIdMeter512 As String = "512"
    Friend Const CmdIdMeter513 As String = "513"

    Friend Const CmdIdMeter600 As String = "600"
    Friend Const CmdIdMeter601 As String = "601"
    Friend Const CmdIdMeter602 As String = "602"
    Friend Const CmdIdMeter603 As String = "603"

    Friend Const CmdIdMeter700 As String = "700"
    Friend Const CmdIdMeter701 As String = "701"
    Friend Const CmdIdMeter702 As String = "702"

    ''' <summary>
    ''' Holds the same "702" as CmdIdMeter702, so rows built from either constant cannot be told
    ''' apart by strCmdId. The read table uses this name and the write table uses the plain one.
    ''' </summary>
    Friend Const CmdIdMeter702_OFF As String = "702"
    Friend Const CmdIdMeter703 As String = "703"

    '
    '内部処理用データ定数①
    '
    Friend Const Brightness As Integer = 1 '輝度(ﾓｰﾄﾞ)
    ''' <summary>
    ''' Internal-data numbers. Every value from 1 to 169 is a key of TransInfoTableA, and the same
    ''' numbers appear as DispInfoTableA.intInternInfoNo, ClassInvInternInfo.intTransTableNo and
    ''' ClassTransMeterSettingToDBData.intIntenalDataNo. Renumbering one of them means every table
    ''' must be changed to match.
    ''' </summary>
    Friend Const Buzzer As Integer = 2 'ブザー音量
    Friend Const BuzzerTone As Integer = 3 'ブザー音(ﾓｰﾄﾞ)
    Friend Const Unit As Integer = 4 '単位
    Friend Const DateFormat As Integer = 5 '表示形式
    Friend Const SerialNo As Integer = 6 '製造番号
    Friend Const MachineName As Integer = 7 '機種
    Friend Const Alarm1Enable As Integer = 8 'アラーム(ON/OFF)
    Friend Const Alarm1TimeH As Integer = 9 'アラームタイム時
    Friend Const Alarm1TimeM As Integer = 10 'アラームタイム分
    Friend Const Alarm1EMon As Integer = 11 'アラームイベント月
    Friend Const Alarm1ETue As Integer = 12 'アラームイベント火
    Friend Const Alarm1EWed As Integer = 13 'アラームイベント水
    Friend Const Alarm1EThr As Integer = 14 'アラームイベント木
    Friend Const Alarm1EFri As Integer = 15 'アラームイベント金
    Friend Const Alarm1ESat As Integer = 16 'アラームイベント土
    Friend Const Alarm1ESun As Integer = 17 'アラームイベント日
    ''' <summary>
    ''' Each alarm takes ten consecutive numbers: enable, hour, minute, then Monday to Sunday. So
    ''' AlarmNEnable is 8 + 10 × (N − 1), giving 18 for alarm 2 and 78 for alarm 8. The init
    ''' routines write alarms 1 to 7 as plain literals 1 to 77 and use these names only from alarm 8
    ''' on, so those literals must keep matching these values.
    ''' </summary>
    Friend Const Alarm2Enable As Integer = 18
    Friend Const Alarm2TimeH As Integer = 19
    Friend Const Alarm2TimeM As Integer = 20
    Friend Const Alarm2EMon As Integer = 21
    Friend Const Alarm2ETue As Integer = 22
    Friend Const Alarm2EWed As Integer = 23
    Friend Const Alarm2EThr As Integer = 24
    Friend Const Alarm2EFri As Integer = 25
    Friend Const Alarm2ESat As Integer = 26
    Friend Const Alarm2ESun As Integer = 27
    Friend Const Alarm3Enable As Integer = 28
    Friend Const Alarm3TimeH As Integer = 29
    Friend Const Alarm3TimeM As Integer = 30
    Friend Const Alarm3EMon As Integer = 31
    Friend Const Alarm3ETue As Integer = 32
    Friend Const Alarm3EWed As Integer = 33
    Friend Const Alarm3EThr As Integer = 34
    Friend Const Alarm3EFri As Integer = 35
    Friend Const Alarm3ESat As Integer = 36
    Friend Const Alarm3ESun As Integer = 37
    Friend Const Alarm4Enable As Integer = 38
    Friend Const Alarm4TimeH As Integer = 39
    Friend Const Alarm4TimeM As Integer = 40
    Friend Const Alarm4EMon As Integer = 41
    Friend Const Alarm4ETue As Integer = 42
    Friend Const Alarm4EWed As Integer = 43
    Friend Const Alarm4EThr As Integer = 44
    Friend Const Alarm4EFri As Integer = 45
    Friend Const Alarm4ESat As Integer = 46
    Friend Const Alarm4ESun As Integer = 47
    Friend Const Alarm5Enable As Integer = 48
    Friend Const Alarm5TimeH As Integer = 49
    Friend Const Alarm5TimeM As Integer = 50
    Friend Const Alarm5EMon As Integer = 51
    Friend Const Alarm5ETue As Integer = 52
    Friend Const Alarm5EWed As Integer = 53
    Friend Const Alarm5EThr As Integer = 54
    Friend Const Alarm5EFri As Integer = 55
    Friend Const Alarm5ESat As Integer = 56
    Friend Const Alarm5ESun As Integer = 57
    Friend Const Alarm6Enable As Integer = 58
    Friend Const Alarm6TimeH As Integer = 59
    Friend Const Alarm6TimeM As Integer = 60
    Friend Const Alarm6EMon As Integer = 61
    Friend Const Alarm6ETue As Integer = 62
    Friend Const Alarm6EWed As Integer = 63
    Friend Const Alarm6EThr As Integer = 64
    Friend Const Alarm6EFri As Integer = 65
    Friend Const Alarm6ESat As Integer = 66
    Friend Const Alarm6ESun As Integer = 67
    Friend Const Alarm7Enable As Integer = 68
    Friend Const Alarm7TimeH As Integer = 69
    Friend Const Alarm7TimeM As Integer = 70
    Friend Const Alarm7EMon As Integer = 71
    Friend Const Alarm7ETue As Integer = 72
    Friend Const Alarm7EWed As Integer = 73
    Friend Const Alarm7EThr As Integer = 74
    Friend Const Alarm7EFri As Integer = 75
    Friend Const Alarm7ESat As Integer = 76
    Friend Const Alarm7ESun As Integer = 77
    Friend Const Alarm8Enable As Integer = 78
    Friend Const Alarm8TimeH As Integer = 79
    Friend Const Alarm8TimeM As Integer = 80
    Friend Const Alarm8EMon As Integer = 81
    Friend Const Alarm8ETue As Integer = 82
    Friend Const Alarm8EWed As Integer = 83
    Friend Const Alarm8EThr As Integer = 84
    Friend Const Alarm8EFri As Integer = 85
    Friend Const Alarm8ESat As Integer = 86
    Friend Const Alarm8ESun As Integer = 87
    ''' <summary>
    ''' From 78 up to 169 the numbers run on without gaps. The init routines for DispInfoTableA and
    ''' TransInvInfoTableB rely on this when they reuse these names simply as the next sequential
    ''' row key.
    ''' </summary>
    Friend Const QCLockEnable As Integer = 88 'QCロック有効
    Friend Const QCLockUseLow As Integer = 89
    Friend Const QCLockUseNormal As Integer = 90
    Friend Const QCLockUseHigh As Integer = 91
    Friend Const QCAlarmEnable As Integer = 92
    Friend Const QCAlarmLimitPeriod As Integer = 93
    Friend Const QCAlarmWarnTerm As Integer = 94
    Friend Const ColorUseHigh As Integer = 95 'HIGH-GREENの文字色使用有無
    Friend Const ColorUseLow As Integer = 96 'LOW-YELLOW 
    Friend Const ColorUsrDeleted As Integer = 97 '削除項目の文字色使用有無 
    Friend Const AutoMeasPeriod As Integer = 98 '自動測定時間帯入力有無
    Friend Const IDNurseReadEnable As Integer = 99 'HCP ID読込別
    Friend Const IDNurseRetainEnable As Integer = 100 'HCP ID保持設定
    Friend Const IDNurseMultiDigits As Integer = 101 'HCP ID数字複数設定
    Friend Const IDNurseDigit As Integer = 102 'HCPID桁数
    Friend Const IDNurseRetainTime As Integer = 103 'HCPID保持時間
    Friend Const IDPatientReadEnable As Integer = 104 'PatientID読込別
    Friend Const IDPatientDigit As Integer = 105 'PatientID桁数
    Friend Const IDOrderReadEnable As Integer = 106 'Global ID読込別
    Friend Const IDOrderDigit As Integer = 107 'Global ID桁数
    Friend Const IDSensorReadEnable As Integer = 108 'SensorID読込別
    Friend Const IDSensorRetainEnable As Integer = 109 'SensorID保持設定
    Friend Const IDSensorRetainTime As Integer = 110 'SensorID保持時間
    Friend Const IDMissReadCode As Integer = 111
    Friend Const PWNormal As Integer = 112 'パスワード保持設定
    Friend Const PWNormalRetainTime As Integer = 113 'パスワード保持時間
    Friend Const PWAdmin As Integer = 114
    Friend Const PWAdminRetainTime As Integer = 115
    Friend Const TempBarcodeEnable As Integer = 116 '仮バーコード(センサ用)有無
    Friend Const TempBarcodeDigit As Integer = 117 'TempBarcodeDigit
    Friend Const TempBarcode As Integer = 118 'TempBarcode
    ''' <summary>
    ''' Numbers 119 to 139 and 141 hold results and counters read from the meter.
    ''' TransInternToDBDataTable and TransInvInfoTableB have no entry for them, so they are never
    ''' stored or sent back, and their form rows are marked not writable.
    ''' </summary>
    Friend Const MeasResultNo As Integer = 119
    Friend Const ControlResultNo As Integer = 120
    Friend Const QCResultMemNoH As Integer = 121 'QCRESULTメモリーNo(H)
    Friend Const QCResultMemNoN As Integer = 122 'QCRESULTメモリーNo(N)
    Friend Const QCResultMemNoL As Integer = 123 'QCRESULTメモリーNo(L)
    Friend Const QCResultJudgeH As Integer = 124 'QCRESULT判定(H)
    Friend Const QCResultJudgeN As Integer = 125 'QCRESULT判定(N)
    Friend Const QCResultJudgeL As Integer = 126 'QCRESULT判定(L)
    Friend Const QCResultNGOutRangeH As Integer = 127 'QCRESULTNG内容 範囲外 (H)
    Friend Const QCResultNGOutRangeN As Integer = 128 'QCRESULTNG内容 範囲外 (N)
    Friend Const QCResultNGOutRangeL As Integer = 129 'QCRESULTNG内容 範囲外 (L)
    Friend Const QCResultNGExpiryH As Integer = 130 'QCRESULTNG内容 有効期限切れ (H)
    Friend Const QCResultNGExpiryN As Integer = 131 'QCRESULTNG内容 有効期限切れ (N)
    Friend Const QCResultNGExpiryL As Integer = 132 'QCRESULTNG内容 有効期限切れ (L)
    Friend Const QCResultNGNoMeasH As Integer = 133 'QCRESULTNG内容 未測定 (H)
    Friend Const QCResultNGNoMeasN As Integer = 134 'QCRESULTNG内容 未測定 (N)
    Friend Const QCResultNGNoMeasL As Integer = 135 'QCRESULTNG内容 未測定 (L)
    Friend Const QCResultNGQCAlarmH As Integer = 136 'QCRESULTNG内容 QCアラーム(H)
    Friend Const QCResultNGQCAlarmN As Integer = 137 'QCRESULTNG内容 QCアラーム(N)
    Friend Const QCResultNGQCAlarmL As Integer = 138 'QCRESULTNG内容 QCアラーム(L)
    ''' <summary>
    ''' NurseInfoNo and PatientInfoNo come from 4-character fields of separate read commands (120
    ''' and 130). The default names 140 and 142 come from commands 123 and 133.
    ''' </summary>
    Friend Const NurseInfoNo As Integer = 139
    Friend Const NurseInfoDefault As Integer = 140 'ID看護師初期値
    Friend Const PatientInfoNo As Integer = 141
    Friend Const PatientInfoDefName As Integer = 142 'ID患者初期値
    Friend Const PatientInfoDefNameDisp As Integer = 143 'ユーザーID入力にてID表示
    Friend Const PatientInfoDefTZBBH As Integer = 144 '初期値(BB)時間帯H
    Friend Const PatientInfoDefTZBBM As Integer = 145 '初期値(BB)時間帯Min
    Friend Const PatientInfoDefTZABH As Integer = 146 '初期値(AB)時間帯H
    Friend Const PatientInfoDefTZABM As Integer = 147 '初期値(AB)時間帯Min
    Friend Const PatientInfoDefTZBLH As Integer = 148 '初期値(BL)時間帯H
    Friend Const PatientInfoDefTZBLM As Integer = 149 '初期値(BL)時間帯Min
    Friend Const PatientInfoDefTZALH As Integer = 150 '初期値(AL)時間帯H
    Friend Const PatientInfoDefTZALM As Integer = 151 '初期値(AL)時間帯Min
    Friend Const PatientInfoDefTZBDH As Integer = 152 '初期値(BD)時間帯H
    Friend Const PatientInfoDefTZBDM As Integer = 153 '初期値(BD)時間帯Min
    Friend Const PatientInfoDefTZADH As Integer = 154 '初期値(AD)時間帯H
    Friend Const PatientInfoDefTZADM As Integer = 155 '初期値(AD)時間帯Min
    Friend Const PatientInfoDefTZBSH As Integer = 156 '初期値(BS)時間帯H
    Friend Const PatientInfoDefTZBSM As Integer = 157 '初期値(BS)時間帯Min
    Friend Const PatientInfoDefTZMNH As Integer = 158 '初期値(MN)時間帯H
    Friend Const PatientInfoDefTZMNM As Integer = 159 '初期値(MN)時間帯Min
    Friend Const PatientInfoDefThrLow As Integer = 160 '体温下限初期値
    Friend Const PatientInfoDefThrHigh As Integer = 161 '体温上限初期値
    Friend Const OpeChgInfoMeasEnd As Integer = 162 '操作チェンジ測定終了時
    Friend Const OpeChgInfoReqUSBConn As Integer = 163 'USB接続要求時
    Friend Const DouketaIDUserDigit As Integer = 164 '同桁認否桁 HCP
    Friend Const DouketaIDPatientDigit As Integer = 165 '同桁認否桁 PT
    Friend Const DouketaIDUserChar As Integer = 166 '同桁認否文字種 HCP
    Friend Const DouketaIDPatientChar As Integer = 167 '同桁認否文字種 PT
    Friend Const RFIDCommTiming As Integer = 168 'RFID通信タイミング
    ''' <summary>
    ''' Read from bit 5 of the single character at start 1 of the command-000 reply. Brightness
    ''' reads bits 3 and 4 of the 2-character field that begins at the same start.
    ''' </summary>
    Friend Const DateDispSetting As Integer = 169 'シリアル

    ''' <summary>
    ''' Name used as the table name of the CREATE TABLE statement that InitSQLCreateSettingTable
    ''' builds.
    ''' </summary>
    Friend Const DBMeterSettingTableName As String = "INF_POCT_SETUP"
    ''' <summary>
    ''' Nothing until InitSQLCreateSettingTable runs. That routine assigns it from scratch each time
    ''' before appending columns, so a rebuild does not keep the previous text.
    ''' </summary>
    Friend strSQLCreateSettingTable As String

    ''' <summary>
    ''' Database column numbers. Each one equals that column's index in DBMeterSettingTableInfo,
    ''' whose slot 0 is empty, so DBMeterSettingTableInfo(DBAlarm1Time) is "Alarm1Time" with width
    ''' 4. These are also the intDBDataNo values in TransInternToDBDataTable.
    ''' </summary>
    Public Const DBBrightness As Integer = 1 '輝度(ﾓｰﾄﾞ)
    Public Const DBBuzzerVol As Integer = 2 'ブザー音量
    Public Const DBBuzzerTone As Integer = 3 'ブザー音(ﾓｰﾄﾞ)
    Public Const DBUnit As Integer = 4 '単位
    Public Const DBDateFormat As Integer = 5 '表示形式
    ''' <summary>
    ''' Each alarm has three columns, so DBAlarmNEnable is 6 + 3 × (N − 1), which gives 27 for alarm
    ''' 8. One Time column holds both hour and minute, and one PerDay column holds all seven day
    ''' flags.
    ''' </summary>
    Public Const DBAlarm1Enable As Integer = 6 'アラーム(ON/OFF)
    Public Const DBAlarm1Time As Integer = 7 'アラームタイム
    Public Const DBAlarm1PerDay As Integer = 8 'アラームイベント
    Public Const DBAlarm2Enable As Integer = 9
    Public Const DBAlarm2Time As Integer = 10
    Public Const DBAlarm2PerDay As Integer = 11
    Public Const DBAlarm3Enable As Integer = 12
    Public Const DBAlarm3Time As Integer = 13
    Public Const DBAlarm3PerDay As Integer = 14
    Public Const DBAlarm4Enable As Integer = 15
    Public Const DBAlarm4Time As Integer = 16
    Public Const DBAlarm4PerDay As Integer = 17
    Public Const DBAlarm5Enable As Integer = 18
    Public Const DBAlarm5Time As Integer = 19
    Public Const DBAlarm5PerDay As Integer = 20
    Public Const DBAlarm6Enable As Integer = 21
    Public Const DBAlarm6Time As Integer = 22
    Public Const DBAlarm6PerDay As Integer = 23
    Public Const DBAlarm7Enable As Integer = 24
    Public Const DBAlarm7Time As Integer = 25
    Public Const DBAlarm7PerDay As Integer = 26
    Public Const DBAlarm8Enable As Integer = 27
    Public Const DBAlarm8Time As Integer = 28
    Public Const DBAlarm8PerDay As Integer = 29
    Public Const DBQCLockEnable As Integer = 30
    ''' <summary>
    ''' One column holds three internal values, QCLockUseLow, Normal and High, as sub-codes 1 to 3
    ''' of transform code 4 in TransInternToDBDataTable; this is why its width is 3.
    ''' </summary>
    Public Const DBQCLockUse As Integer = 31
    Public Const DBQCAlarmEnable As Integer = 32
    Public Const DBQCAlarmLimitPeriod As Integer = 33
    Public Const DBQCAlarmWarnTerm As Integer = 34
    ''' <summary>
    ''' Packs ColorUseHigh, ColorUseLow and ColorUsrDeleted as sub-codes 1 to 3, width 3.
    ''' AutoMeasPeriod, read from the same meter byte, has a column of its own.
    ''' </summary>
    Public Const DBColorUse As Integer = 35 'QCの文字色使用有無
    Public Const DBAutoMeasPeriod As Integer = 36 '自動測定時間帯入力有無
    Public Const DBIDNurseReadEnable As Integer = 37 'HCP ID読込別
    Public Const DBIDNurseRetainEnable As Integer = 38 'HCP ID保持設定
    Public Const DBIDNurseMultiDigits As Integer = 39 'HCP ID数字複数設定
    Public Const DBIDNurseDigit As Integer = 40 'HCP ID桁数
    Public Const DBIDNurseRetainTime As Integer = 41 'HCP ID保持時間
    Public Const DBIDPatientReadEnable As Integer = 42 'PatientID読込別
    Public Const DBIDPatientDigit As Integer = 43 'PatientID桁数
    Public Const DBIDOrderReadEnable As Integer = 44 'Global ID読込別
    Public Const DBIDOrderDigit As Integer = 45 'Global ID桁数
    Public Const DBIDSensorReadEnable As Integer = 46 'SensorID読込別
    Public Const DBIDSensorRetainEnable As Integer = 47 'SensorID保持設定
    Public Const DBIDSensorRetainTime As Integer = 48 'SensorID保持時間
    Public Const DBIDMissReadCode As Integer = 49
    Public Const DBPWNormal As Integer = 50 'パスワード
    Public Const DBPWNormalRetainTime As Integer = 51 'パスワード保持時間
    Public Const DBPWAdmin As Integer = 52
    Public Const DBPWAdminRetainTime As Integer = 53
    Public Const DBTempBarcodeEnable As Integer = 54 'TempBarcodeEnable
    Public Const DBTempBarcodeDigit As Integer = 55 'TempBarcodeDigit
    Public Const DBTempBarcode As Integer = 56 'TempBarcode
    Public Const DBNurseInfoDefault As Integer = 57 'NurseInfoDefault
    Public Const DBPatientInfoDefName As Integer = 58 'PatientInfoDefName
    Public Const DBPatientInfoDefNameDisp As Integer = 59 'PtDispByUserInput
    ''' <summary>
    ''' Each time-zone column holds an hour and a minute internal value (transform code 2), which is
    ''' why each has width 4.
    ''' </summary>
    Public Const DBPatientInfoDefTZBB As Integer = 60 ''PtTempTZBB
    Public Const DBPatientInfoDefTZAB As Integer = 61 ''PtTempTZAB
    Public Const DBPatientInfoDefTZBL As Integer = 62 ''PtTempTZBL
    Public Const DBPatientInfoDefTZAL As Integer = 63 ''PtTempTZAL
    Public Const DBPatientInfoDefTZBD As Integer = 64 ''PtTempTZBD
    Public Const DBPatientInfoDefTZAD As Integer = 65 ''PtTempTZAD
    Public Const DBPatientInfoDefTZBS As Integer = 66 ''PtTempTZBS
    Public Const DBPatientInfoDefTZMN As Integer = 67 ''PtTempTZMN
    Public Const DBPatientInfoDefThrLow As Integer = 68 ''PtTempThLow
    Public Const DBPatientInfoDefThrHigh As Integer = 69 ''PtTempThHigh
    ''' <summary>
    ''' Columns 70 to 77 take one internal value each, with transform code 1.
    ''' </summary>
    Public Const DBOpeChgInfoMeasEnd As Integer = 70 ''OPEChgMeasEnd
    Public Const DBOpeChgInfoReqUSBConn As Integer = 71 ''OPECReqUSBConn
    Public Const DBDouketaIDUserDigit As Integer = 72 ''DouketaUserDigit
    Public Const DBDouketaIDPatientDigit As Integer = 73 ''DouketaPatDigit
    Public Const DBDouketaUserChar As Integer = 74 ''DouketaUserChar
    Public Const DBDouketaPatientChar As Integer = 75 ''DouketaPatChar
    Public Const DBRFIDCommTiming As Integer = 76 ''RFIDCommTiming
    Public Const DBDateDispSetting As Integer = 77 ''DateDispSetting

    ''' <summary>
    ''' Version strings stored in ClassWriteMeterSetting.strVersion. Most write rows carry "0.62",
    ''' and only the rows for commands 702 and 703 carry "1.00". The read table's default version
    ''' "0.66" is a separate literal.
    ''' </summary>
    Public Const METER_VERSION_0_62 As String = "0.62"
    Public Const METER_VERSION_1_00 As String = "1.00"

    '----------------------------------
    '書込みメータ設定定数（データリスト：デフォルト値）
    '----------------------------------
    Private Const DefMS01 As String = "0000|" 'Reserve
    ''' <summary>
    ''' Default payloads for MeterSettingWriteTableB. Each ends in "|", and its full length
    ''' including the pipe equals the intSendLen given with it. For example, DefMS02 has 8
    ''' characters and is sent by command 010 with length 8. Across DefMS02 to DefMS09 the first
    ''' digit runs 0 to 7, the same values as the options "0" to "7" on the read rows for command
    ''' 010.
    ''' </summary>
    Private Const DefMS02 As String = "0000000|" '7桁 普段使い用パスワード
    Private Const DefMS03 As String = "1000000|" '7桁 管理者用パスワード
    Private Const DefMS04 As String = "2000000|" 'Reserve
    Private Const DefMS05 As String = "3000000|" 'Reserve
    Private Const DefMS06 As String = "4000000|" 'Reserve
    Private Const DefMS07 As String = "5000000|" 'Reserve
    Private Const DefMS08 As String = "6000000|" 'Reserve
    Private Const DefMS09 As String = "7000000|" 'Reserve
    ''' <summary>
    ''' DefMS10 to DefMS12 are 3 characters with the pipe, and serve the 3-character commands 011,
    ''' 012 and 014. DefMS12 is also reused by the rows for commands 703 and 701.
    ''' </summary>
    Private Const DefMS10 As String = "00|" '個体識別情報（患者ID）桁数
    Private Const DefMS11 As String = "00|"
    Private Const DefMS12 As String = "00|" 'Reserve
    Private Const DefMS13 As String = "001200|" 'Reserve
    Private Const DefMS14 As String = "0011|" 'Reserve
    Private Const DefMS15 As String = "0011|" 'Reserve
    Private Const DefMS16 As String = "000000|" 'Reserve
    Private Const DefMS17 As String = "0000|" 'Reserve
    Private Const DefMS18 As String = "0000|" 'Reserve
    Private Const DefMS19 As String = "0000|" 'Reserve
    Private Const DefMS20 As String = "0|" 'Reserve
    Private Const DefMS21 As String = "0000000000|" 'Reserve
    ''' <summary>
    ''' 11 characters with the pipe, the length of command 021. The password rows in TransInfoTableA
    ''' read 7 characters from start 2 and a 2-character retain time from start 9, ending at
    ''' character 10. DefMS21 and DefMS22 differ only in their first character, 0 and 1.
    ''' </summary>
    Private Const DefMS22 As String = "1000000000|"
    ''' <summary>
    ''' Four zeros, sixteen A's and the pipe make 21 characters, the length of command 024.
    ''' TransInfoTableA reads that reply as a bit field (start 1, length 2), a digit count (start 3,
    ''' length 2) and the barcode (start 5, length 16), which ends at 20.
    ''' </summary>
    Private Const DefMS23 As String = "0000AAAAAAAAAAAAAAAA|"
    Private Const DefMS24 As String = "AAAAAAAAAAAAAAA|" '仮バーコード
    Private Const DefMS25 As String = "AAAAAAAAAAAAAAA00000000000000000000000000000000000000000|" 'Reserve
    Private Const DefMS26 As String = "00|" 'Reserve
    ''' <summary>
    ''' 7 characters with the pipe, matching command 702. MeterSettingWriteTableB uses it for both
    ''' key 16 and key 19.
    ''' </summary>
    Private Const DefMS27 As String = "1211UP|" 'Reserve
    ''' <summary>
    ''' The comment names RFID timing, but no write row in this module uses DefMS26 or DefMS28; key
    ''' 28 (command 703) sends DefMS12.
    ''' </summary>
    Private Const DefMS28 As String = "00|" ' RFID通信タイミング
    '----------------------------------------------------------------


    Friend ComboBoxCheckList(0) As ClassComboBoxCheck
    ''' <summary>
    ''' Both check lists are declared with one element, slot 0, which keeps default fields (Nothing
    ''' strings, zero). AddComboBoxCheckList and AddTextBoxCheckList append from index 1 upward, so
    ''' code walking these lists meets an empty first entry.
    ''' </summary>
    Friend TextBoxChekckList(0) As ClassTextBoxCheck

    ''' <summary>
    ''' One "must be selected" rule: the combo box named here has to have a choice before the
    ''' settings can be accepted, otherwise strErrMsg is shown.
    ''' </summary>
    Friend Structure ClassComboBoxCheck
        ''' <summary>
        ''' A form control name. Each name listed in InitComboBoxCheckList also appears as a control
        ''' name in DispInfoTableA.
        ''' </summary>
        Public strComboBox As String
        Public strErrMsg As String
    End Structure

    ''' <summary>
    ''' One text-box rule. The same box can appear in several entries, one per check.
    ''' </summary>
    Friend Structure ClassTextBoxCheck
        Public strTextBox As String
        ''' <summary>
        ''' Upper limit on length. InitTextBoxCheckList uses 7 for passwords, 15 for default names
        ''' and 16 for the temporary barcode, the same widths as the matching database columns and
        ''' read spans.
        ''' </summary>
        Public intMaxLength As Integer
        ''' <summary>
        ''' InitTextBoxCheckList uses codes 0 to 3. A box that needs both a length check and a
        ''' character check is listed twice, once with 0 and once with 2 or 3.
        ''' </summary>
        Public intType As Integer '0 : None, 1 : Number, 2 : Alphabet and Number
        Public strErrMsg As String
    End Structure

    'メータ設定情報取得テーブル構造体
    Friend Structure ClassMeterInfoGet
        ''' <summary>
        ''' Three-digit command ID taken from the CmdIdMeter constants.
        ''' </summary>
        Public strCmdId As String
        ''' <summary>
        ''' Either "" or a one-character selector. Command 010 uses "0" to "7" for eight alarm rows
        ''' and command 021 uses "0" and "1" for two password rows, so one command ID can fill
        ''' several read rows.
        ''' </summary>
        Public strOption As String
        ''' <summary>
        ''' Expected reply length. For every command that also has a write row, this equals that
        ''' row's intSendLen (for example 8 for 010 and 57 for 133).
        ''' </summary>
        Public intRecvLen As Integer
    End Structure

    ''' <summary>
    ''' One database column definition; its position in DBMeterSettingTableInfo is the DB constant
    ''' for that column.
    ''' </summary>
    Friend Structure ClassDBMeterSettingInfo
        Public strColumnName As String
        ''' <summary>
        ''' Despite the name, this is the CHAR width used in the CREATE TABLE statement, not a
        ''' position; ("Alarm1PerDay", 7) becomes "Alarm1PerDay CHAR(7)".
        ''' </summary>
        Public intColumnNo As Integer
    End Structure

    ''' <summary>
    ''' Slot 0 stays empty, which is why InitSQLCreateSettingTable starts its loop at 1 and why the
    ''' DB constants begin at 1.
    ''' </summary>
    Friend DBMeterSettingTableInfo(0) As ClassDBMeterSettingInfo

    'メータ設定情報取得内部処理データテーブル　＊＊＊＊使用は未定
    Friend Structure ClassTransInternFromMeterInfo
        ''' <summary>
        ''' Key into MeterSettingInfoTableA. For example, 4 is command 010 with option "0", the
        ''' source of alarm 1. The method code is stored as a string because
        ''' AddNewToClassTransInternFromMeterInfo converts it with CStr.
        ''' </summary>
        Public intInfoTableNo As Integer '1個の内部処理データに関する情報を格納するメータ設定情報に対応する
        '内部処理データに関する情報を格納するメータ設定情報テーブルへのポインタ
        Public intMethod As String
        ''' <summary>
        ''' Start and length of the span in the read reply. They are checked against intRecvLen: for
        ''' example, the patient threshold High reads 4 characters from start 53, which ends at 56
        ''' of the 57-character reply from command 133.
        ''' </summary>
        Public intDStart As Integer '受信データの内部処理データに対応する値を格納する開始位置
        Public intDLen As Integer '受信データの内部処理データに対応する値を格納する長さ
        ''' <summary>
        ''' Only rows with method 3 set a non-zero bit count, of 1 or 2. Rows with method 0 or 2 set
        ''' both bit fields to zero. QCAlarmLimitPeriod, for example, takes bits 1 and 2 of the
        ''' 2-character field at start 1.
        ''' </summary>
        Public intBStart As Integer 'Byte単位で取得した場合、内部処理データのビット位置（０～７）
        Public intBLen As Integer 'ビット単位で取得した場合、内部処理データのビット数（0～7）
    End Structure

    'display情報
    Friend Structure ClassDispInternInfo
        ''' <summary>
        ''' Must match a control name on the settings form exactly; the consumer finds the control
        ''' by this string.
        ''' </summary>
        Public strControlName As String 'コントロール名
        ''' <summary>
        ''' Internal-data number, which is a key into TransInfoTableA. The two buttons of a radio
        ''' pair share one number and differ in intType.
        ''' </summary>
        Public intInternInfoNo As Integer '内部処理データNo
        ''' <summary>
        ''' The rows here use 0, 1 and 2. Radio pairs put 0 on the first button and 1 on the second,
        ''' and labels that only show counters use 2.
        ''' </summary>
        Public intType As Integer
        '　Type＝０：Integer型。ComboBoxに比較して取得内部処理データテーブルの値をセットする
        '   Type=1: Boolean型
        '   Type=2: False/True型 (FalseのときTrueと表示する)
        '   Type=3  True/False型 (TrueのときTrueと表示する)
        Public blWritable As Boolean 'テキストボックスの場合、設定ウインドウで一括取得するときに使う
    End Structure

    '取得情報内部処理データテーブル(逆引き用（設定ウインドウより目的の操作が行われたときに更新のき
    Friend Structure ClassInvInternInfo
        ''' <summary>
        ''' A key into MeterSettingWriteTableB, not into the read table. IDNurse values, for
        ''' example, point at write key 17, which sends command 015, the same command they are read
        ''' from through read key 15.
        ''' </summary>
        Public intInfoTableNo As Integer
        ''' <summary>
        ''' The internal-data number carried by that write row.
        ''' </summary>
        Public intTransTableNo As Integer
    End Structure

    '書込みメータ設定テーブル構造体
    Friend Structure ClassWriteMeterSetting
        ''' <summary>
        ''' Three-digit command ID. Several keys can hold the same ID with different defaults, as
        ''' command 010 does for keys 2 to 9.
        ''' </summary>
        Public strCmdId As String
        ''' <summary>
        ''' Equals Len(strDefData) with the trailing pipe counted, and equals the read length of the
        ''' same command.
        ''' </summary>
        Public intSendLen As Integer
        Public strDefData As String
        ''' <summary>
        ''' "0.62" or "1.00". Only the rows for commands 702 and 703 carry "1.00".
        ''' </summary>
        Public strVersion As String
        ''' <summary>
        ''' 0 by default. Only write key 19 is given METER_SETTING_SPKBN_1_USER_ID_CHECK.
        ''' </summary>
        Public intSPKbn As Integer
    End Structure

    ''' <summary>
    ''' 設定区分値：HCPのユーザーID認証を行わない
    ''' </summary>
    ''' <remarks></remarks>
    Public Const METER_SETTING_SPKBN_1_USER_ID_CHECK As Integer = 1

    ''' <summary>
    ''' Slot 0 stays zeroed; AddTransToDBData appends entries from index 1 on.
    ''' </summary>
    Friend TransInternToDBDataTable(0) As ClassTransMeterSettingToDBData

    ''' <summary>
    ''' Tells how one internal value is written into one database column, including cases where
    ''' several internal values share a column.
    ''' </summary>
    Friend Structure ClassTransMeterSettingToDBData
        ''' <summary>
        ''' Internal-data number; serial number, machine name and the read-only results have no
        ''' entry.
        ''' </summary>
        Public intIntenalDataNo As Integer
        Public intDBDataNo As Integer
        ''' <summary>
        ''' 1 copies one value into its own column. 2 puts an hour and a minute into a 4-character
        ''' column (sub 1 hour, sub 2 minute). 3 puts seven day flags into a 7-character column (sub
        ''' 1 Monday to sub 7 Sunday). 4 puts three flags into a 3-character column.
        ''' </summary>
        Public intTRanseCode As Integer
        ''' <summary>
        ''' Part index within the shared column, from 1 to 7. It is always 1 when intTRanseCode is
        ''' 1.
        ''' </summary>
        Public intTSubCode As Integer
    End Structure

    ''' <summary>
    ''' Maps one character to a three-digit code. InitDicSort fills it, and until then it is
    ''' Nothing, so strMakeSortKey cannot be used before InitAllTable.
    ''' </summary>
    Friend DicSort As Dictionary(Of String, String)

    ''' <summary>
    ''' Appends one write row to LTable. Dictionary.Add throws ArgumentException if intKey is
    ''' already present, so each key may appear once per table build.
    ''' </summary>
    Private Sub AddnewToClassWriteMeterSetting(ByVal LTable As Dictionary(Of Integer, ClassWriteMeterSetting), _
                                                    ByVal intKey As Integer, ByVal strCmdId As String, _
                                                    ByVal intSendLen As Integer, ByVal strDefData As String, ByVal strVersion As String, _
                                                    Optional ByVal nSPKbn As Integer = 0)
        ' A Structure local, so its fields start at their defaults and all five are then set. Add
        ' stores a copy in the dictionary, so later changes to this local would not reach the
        ' table.
        Dim WriteSetting As ClassWriteMeterSetting

        WriteSetting.strCmdId = strCmdId
        WriteSetting.intSendLen = intSendLen
        WriteSetting.strDefData = strDefData
        WriteSetting.strVersion = strVersion
        WriteSetting.intSPKbn = nSPKbn
        ' LTable must already be created; InitWriteMeterSettinTableB creates it with New before
        ' any call.
        LTable.Add(intKey, WriteSetting)
    End Sub

    ''' <summary>
    ''' Appends one read row. A duplicate key makes Dictionary.Add throw, so each read key is used
    ''' once.
    ''' </summary>
    Private Sub AddNewToClassMeterInfoGet(ByVal LTable As Dictionary(Of Integer, ClassMeterInfoGet), _
                                                ByVal intKey As Integer, ByVal strCmdId As String, _
                                                ByVal strOption As String, ByVal intRecvLen As Integer)
        Dim MeterInfoGet As ClassMeterInfoGet

        MeterInfoGet.strCmdId = strCmdId
        MeterInfoGet.strOption = strOption
        MeterInfoGet.intRecvLen = intRecvLen
        ' The dictionary keeps a copy of the structure because ClassMeterInfoGet is a value type.
        LTable.Add(intKey, MeterInfoGet)
    End Sub
    ''' <summary>
    ''' Friend, unlike the read and write helpers, so code outside this module can also add
    ''' conversion rows, using the same argument order as the calls in InitTransIntDataFromMeterA.
    ''' </summary>
    Friend Sub AddNewToClassTransInternFromMeterInfo(ByVal LTable As Dictionary(Of Integer, ClassTransInternFromMeterInfo), _
                                                         ByVal intKey As Integer, ByVal intInfoTableNo As Integer, ByVal intMethod As Integer, _
                                                         ByVal intDStart As Integer, ByVal intDLen As Integer, _
                                                         ByVal intBStart As Integer, ByVal intBLen As Integer)
        Dim TransInternInfoFromMeter As ClassTransInternFromMeterInfo
        With TransInternInfoFromMeter
            .intInfoTableNo = intInfoTableNo
            ' The field is a String, so the method 3 is stored as "3". Code that tests intMethod
            ' compares against that string form or converts it back.
            .intMethod = CStr(intMethod)
            .intDStart = intDStart
            .intDLen = intDLen
            .intBStart = intBStart
            .intBLen = intBLen
        End With
        ' Throws on a repeated internal-data key, so two read spans cannot be registered for one
        ' number.
        LTable.Add(intKey, TransInternInfoFromMeter)
    End Sub

    ''' <summary>
    ''' Public helper that appends one form-control row. The key is only a row number, so the same
    ''' internal number may appear under several keys.
    ''' </summary>
    Public Sub AddNewToClassDispInternInfo(ByVal Llist As Dictionary(Of Integer, ClassDispInternInfo), _
                                                ByVal intKey As Integer, ByVal strControlName As String, _
                                                ByVal intInternInfoNo As Integer, ByVal intType As Integer, _
                                                ByVal blWritable As Boolean)
        Dim TransInternInfo As ClassDispInternInfo

        TransInternInfo.strControlName = strControlName
        TransInternInfo.intInternInfoNo = intInternInfoNo
        TransInternInfo.intType = intType
        TransInternInfo.blWritable = blWritable
        ' A duplicate row key makes Add throw; InitDispIntDataA uses keys 1 to 172 each once.
        Llist.Add(intKey, TransInternInfo)

    End Sub

    ''' <summary>
    ''' Appends one reverse-lookup row linking a write key to an internal number.
    ''' </summary>
    Public Sub AddNewToClassInvInternInfo(ByVal lList As Dictionary(Of Integer, ClassInvInternInfo), _
                                                ByVal intKey As Integer, ByVal intInfoTableNo As Integer, ByVal intTransTableNo As Integer)
        ' The local variable has the same name as its structure type. Inside this Sub,
        ' ClassInvInternInfo.intInfoTableNo refers to the variable's field, not to the type.
        Dim ClassInvInternInfo As ClassInvInternInfo
        ClassInvInternInfo.intInfoTableNo = intInfoTableNo
        ClassInvInternInfo.intTransTableNo = intTransTableNo
        lList.Add(intKey, ClassInvInternInfo)
    End Sub

    ''' <summary>
    ''' Builds every table. InitDBMeterSettingInfo must run before InitSQLCreateSettingTable, which
    ''' reads the column array. A second call rebuilds the dictionaries from scratch but adds
    ''' another copy of every entry to the array lists and to the CREATE TABLE column list, since
    ''' those arrays are never reset.
    ''' </summary>
    Friend Sub InitAllTable()
        ' Called without a version, so the default "0.66" applies and read keys 31 and 32 are not
        ' added until UpdateMeterSettingInfoGetTableA is given 1.0 or higher.
        InitMeterSettingInfoGetTableA()

        InitTransIntDataFromMeterA()
        InitDispIntDataA()

        InitTranseInvInternInfoB()
        ' The write table fills in key order except for keys 16 to 21; lookups go by key, so that
        ' order does not affect them.
        InitWriteMeterSettinTableB()
        InitComboBoxCheckList()
        InitTextBoxCheckList()
        ' Fills the column array used just below; the two calls must keep this order.
        InitDBMeterSettingInfo()
        ' Its output depends on the current contents of DBMeterSettingTableInfo.
        InitSQLCreateSettingTable()
        InitTransInternToDBDataTable()
        InitDicSort()
    End Sub

    ''' <summary>
    ''' Rebuilds only MeterSettingInfoTableA for the meter version given. "1.00" gives 32 rows, and
    ''' "0.62" gives 30 because it is below 1.0. The other tables are left as they are.
    ''' </summary>
    Friend Sub UpdateMeterSettingInfoGetTableA(ByVal strVersion As String)
        InitMeterSettingInfoGetTableA(strVersion)

    End Sub

    ''' <summary>
    ''' The version controls whether read keys 31 and 32 exist. CDbl parses it with the current
    ''' culture, and with the default "0.66" the test 0.66 &gt;= 1.0 fails.
    ''' </summary>
    Private Sub InitMeterSettingInfoGetTableA(Optional ByVal strVersion As String = "0.66")
        ' A new dictionary on every call, so rows from a previous version do not remain.
        MeterSettingInfoTableA = New Dictionary(Of Integer, ClassMeterInfoGet)
        ' Read key 1 is the 5-character reply to command 000. TransInfoTableA reads brightness,
        ' buzzer volume and tone, unit, date format and DateDispSetting from it.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 1, CmdIdMeter000, "", 5) '日付時刻データ取得ｺﾏﾝﾄﾞ

        ' Commands 003 and 009 each return 21 characters. The serial number is read from key 2 (12
        ' characters from start 9) and the machine name from key 3 (20 characters from start 1).
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 2, CmdIdMeter003, "", 21) '機種情報
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 3, CmdIdMeter009, "", 21) '機種情報
        ' Keys 4 to 11 all send command 010 and differ only in the option "0" to "7".
        ' TransInfoTableA reads alarms 1 to 8 from them with one layout: hour at 2, minute at 4
        ' and flags at 6.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 4, CmdIdMeter010, "0", 8) 'システム設定データコマンド：ポイントモード取得
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 5, CmdIdMeter010, "1", 8) 'システム設定データコマンド：特定項目取得　その１
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 6, CmdIdMeter010, "2", 8) 'システム設定データコマンド：特定項目取得　その２
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 7, CmdIdMeter010, "3", 8) 'システム設定データコマンド：特定項目取得　その３
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 8, CmdIdMeter010, "4", 8) 'システム設定データコマンド：特定項目取得　その４
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 9, CmdIdMeter010, "5", 8) 'システム設定データコマンド：特定項目取得　その５
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 10, CmdIdMeter010, "6", 8) 'システム設定データコマンド：特定項目取得　その６
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 11, CmdIdMeter010, "7", 8) 'システム設定データコマンド：特定項目取得　その７

        ' Keys 12 to 14 feed the QC lock bits, the QC alarm fields and the color flags, each from
        ' a 2-character field at start 1 of a 3-character reply.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 12, CmdIdMeter011, "", 3) '輝度設定
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 13, CmdIdMeter012, "", 3) 'ブザー設定
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 14, CmdIdMeter014, "", 3) 'ブザー音選択
        ' Key 15 (command 015, 7 characters) carries the HCP ID flags, digit count and retain
        ' time.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 15, CmdIdMeter015, "", 7) '表示設定（単位、表示形式）
        ' Keys 16 to 18 (commands 016 to 018) are read as the patient, order and sensor ID
        ' settings in TransInfoTableA, whatever the alarm labels say.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 16, CmdIdMeter016, "", 5) 'アラーム１
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 17, CmdIdMeter017, "", 5) 'アラーム２
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 18, CmdIdMeter018, "", 5) 'アラーム３
        ' The 2-character reply of command 020 yields one character, IDMissReadCode.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 19, CmdIdMeter020, "", 2)
        ' The same command with option "0" and "1" gives the two password rows, keys 20 and 21.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 20, CmdIdMeter021, "0", 11) 'ＩＤ１
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 21, CmdIdMeter021, "1", 11) 'ＩＤ２
        ' Key 22 (command 024, 21 characters) carries the temporary-barcode flag, digit count and
        ' 16-character barcode.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 22, CmdIdMeter024, "", 21) 'パスワード

        ' Keys 23, 24, 26 and 28 (commands 100, 110, 120, 130) each yield one 4-character number:
        ' MeasResultNo, ControlResultNo, NurseInfoNo and PatientInfoNo.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 23, CmdIdMeter100, "", 5) 'Alarm4
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 24, CmdIdMeter110, "", 5) 'Alarm5
        ' Key 25 (command 116, 31 characters) holds all the QC result fields, read up to character
        ' 30.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 25, CmdIdMeter116, "", 31) ' 患者測定初期値
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 26, CmdIdMeter120, "", 5) 'Alram7
        ' Key 27 (command 123) gives the 15-character default HCP name.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 27, CmdIdMeter123, "", 16) '仮バーコード（センサ用）
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 28, CmdIdMeter130, "", 5) 'Alarm6
        ' Key 29 (command 133, 57 characters) holds the patient defaults: name, display flag,
        ' eight time zones and two thresholds.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 29, CmdIdMeter133, "", 57)
        ' Key 30 (command 701) gives two 1-character operation-change values.
        AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 30, CmdIdMeter701, "", 3) 'OperationChange
        ' If strVersion does not convert, for example "", CDbl throws. The empty Catch keeps keys
        ' 1 to 30 and returns normally.
        Try
            ' TransInfoTableA rows for the Douketa and RFID values point at keys 31 and 32. Below
            ' 1.0 those keys do not exist here, so lookups for them have to cope with their
            ' absence.
            If CDbl(strVersion) >= 1.0 Then
                ' Reads command 702 under its _OFF constant, 7 characters. The four Douketa values
                ' come from this reply.
                AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 31, CmdIdMeter702_OFF, "", 7)
                ' Command 703, 3 characters; RFIDCommTiming is read from bit 0 of its field at
                ' start 1.
                AddNewToClassMeterInfoGet(MeterSettingInfoTableA, 32, CmdIdMeter703, "", 3) 'OperationChange
            End If

        Catch ex As Exception

        End Try

    End Sub

    '内部データ、テーブルAの作成
    ' 本プログラムの内部処理データテーブル（テーブルA）
    '   a) 内部処理データNo
    '   b) 機種IDNo
    '   c) 内部処理データの関する情報を格納するメータ設定情報テーブルA（内部処理データテーブル）のポインタ
    '     ・対応するメータ設定情報取得テーブルA
    '       　１）メータコマンドの種別　２）内部処理データの値を取得する場合の方法
    '           ＊１蓄積データ中のインデックス番号による（メータがサポートするコマンド）
    '           ＊２蓄積データの中のインデックス番号のイベント若しくはコメント情報によって検索
    '             （本プログラムの内部処理データへの変換が必要）
    '           ＊３テーブル検索する場合（事実上、リテラル値による検索のみとなる）
    '         ３）蓄積データの中のインデックス番号
    '             どの値を使用するのか？　ゼロが適当
    '       d) 方法の内容
    '       e) 検索開始位置
    '       f) 検索数（もしくはビット貫数）
    '       g) データの場合、検索開始位置から検索数に対応する値を内部処理データに変換する
    '       h) ビットの場合、
    ' 　　  i) 内部処理データテーブル（テーブルA)

    '内部処理データNoとメータ設定情報取得テーブル（テーブルA）、メータ設定情報テーブル(テーブルA)
    Private Sub InitTransIntDataFromMeterA()


        ' A new dictionary on each call. Keys are internal-data numbers, so a duplicate in the
        ' list below makes Add throw.
        TransInfoTableA = New Dictionary(Of Integer, ClassTransInternFromMeterInfo)
        With TransInfoTableA
            '           (キー、情報元テーブルNo、方法(000から059）、データの検索開始位置、
            ' 　         検索長、ビット位置（const Break = &H0F FF)、ビット数
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 1, 1, 3, 1, 2, 3, 2) '輝度(ﾓｰﾄﾞ)
            ' Volume (bits 0 and 1), tone (bit 2), unit (bit 4) and date format (bit 5) all come
            ' from the same 2 characters at start 3. No row here reads bit 3 of that field.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 2, 1, 3, 3, 2, 0, 2) 'ブザー音量
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 3, 1, 3, 3, 2, 2, 1) 'ブザー音(ﾓｰﾄﾞ)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 4, 1, 3, 3, 2, 4, 1) '単位
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 5, 1, 3, 3, 2, 5, 1) '表示形式
            ' Method 0 rows take a plain character span; this one is 12 characters from start 9 of
            ' read key 2.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 6, 2, 0, 9, 12, 0, 0) '製造番号
            ' The machine name is 20 characters from start 1 of read key 3, filling the reply
            ' except its last character.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 7, 3, 0, 1, 20, 0, 0) '機種
            ' For alarm 1 (read key 4, command 010 option "0"), the enable flag is bit 0 of the 2
            ' characters at start 6. Hour and minute are the method-2 spans that follow, and
            ' Monday to Sunday are bits 1 to 7 of the same field.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 8, 4, 3, 6, 2, 0, 1) 'アラーム(ON/OFF)
            ' Hour at start 2 and minute at start 4, each 2 characters. With the flags at 6 and 7,
            ' an alarm uses characters 2 to 7 of the 8-character reply.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 9, 4, 2, 2, 2, 0, 0) 'アラームタイム時
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 10, 4, 2, 4, 2, 0, 0) 'アラームタイム分
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 11, 4, 3, 6, 2, 1, 1) 'アラームイベント月
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 12, 4, 3, 6, 2, 2, 1) 'アラームイベント火
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 13, 4, 3, 6, 2, 3, 1) 'アラームイベント水
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 14, 4, 3, 6, 2, 4, 1) 'アラームイベント木
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 15, 4, 3, 6, 2, 5, 1) 'アラームイベント金
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 16, 4, 3, 6, 2, 6, 1) 'アラームイベント土
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 17, 4, 3, 6, 2, 7, 1) 'アラームイベント日
            ' Alarms 2 to 7 repeat alarm 1's spans and bits, moving only the read key from 5 to
            ' 10. The literal internal keys here must stay equal to the AlarmN constants.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 18, 5, 3, 6, 2, 0, 1) 'アラームON
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 19, 5, 2, 2, 2, 0, 0) 'アラームタイム時
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 20, 5, 2, 4, 2, 0, 0) 'アラームタイム分
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 21, 5, 3, 6, 2, 1, 1) 'アラームイベント月
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 22, 5, 3, 6, 2, 2, 1) 'アラームイベント火
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 23, 5, 3, 6, 2, 3, 1) 'アラームイベント水
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 24, 5, 3, 6, 2, 4, 1) 'アラームイベント木
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 25, 5, 3, 6, 2, 5, 1) 'アラームイベント金
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 26, 5, 3, 6, 2, 6, 1) 'アラームイベント土
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 27, 5, 3, 6, 2, 7, 1) 'アラームイベント日

            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 28, 6, 3, 6, 2, 0, 1) 'アラームON
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 29, 6, 2, 2, 2, 0, 0) 'アラームタイム時
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 30, 6, 2, 4, 2, 0, 0) 'アラームタイム分
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 31, 6, 3, 6, 2, 1, 1) 'アラームイベント月
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 32, 6, 3, 6, 2, 2, 1) 'アラームイベント火
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 33, 6, 3, 6, 2, 3, 1) 'アラームイベント水
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 34, 6, 3, 6, 2, 4, 1) 'アラームイベント木
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 35, 6, 3, 6, 2, 5, 1) 'アラームイベント金
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 36, 6, 3, 6, 2, 6, 1) 'アラームイベント土
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 37, 6, 3, 6, 2, 7, 1) 'アラームイベント日

            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 38, 7, 3, 6, 2, 0, 1) 'アラームON
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 39, 7, 2, 2, 2, 0, 0) 'アラームタイム時
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 40, 7, 2, 4, 2, 0, 0) 'アラームタイム分
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 41, 7, 3, 6, 2, 1, 1) 'アラームイベント月
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 42, 7, 3, 6, 2, 2, 1) 'アラームイベント火
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 43, 7, 3, 6, 2, 3, 1) 'アラームイベント水
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 44, 7, 3, 6, 2, 4, 1) 'アラームイベント木
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 45, 7, 3, 6, 2, 5, 1) 'アラームイベント金
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 46, 7, 3, 6, 2, 6, 1) 'アラームイベント土
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 47, 7, 3, 6, 2, 7, 1) 'アラームイベント日

            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 48, 8, 3, 6, 2, 0, 1) 'アラームON
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 49, 8, 2, 2, 2, 0, 0) 'アラームタイム時
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 50, 8, 2, 4, 2, 0, 0) 'アラームタイム分
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 51, 8, 3, 6, 2, 1, 1) 'アラームイベント月
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 52, 8, 3, 6, 2, 2, 1) 'アラームイベント火
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 53, 8, 3, 6, 2, 3, 1) 'アラームイベント水
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 54, 8, 3, 6, 2, 4, 1) 'アラームイベント木
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 55, 8, 3, 6, 2, 5, 1) 'アラームイベント金
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 56, 8, 3, 6, 2, 6, 1) 'アラームイベント土
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 57, 8, 3, 6, 2, 7, 1) 'アラームイベント日

            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 58, 9, 3, 6, 2, 0, 1) 'アラームON
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 59, 9, 2, 2, 2, 0, 0) 'アラームタイム時
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 60, 9, 2, 4, 2, 0, 0) 'アラームタイム分
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 61, 9, 3, 6, 2, 1, 1) 'アラームイベント月
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 62, 9, 3, 6, 2, 2, 1) 'アラームイベント火
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 63, 9, 3, 6, 2, 3, 1) 'アラームイベント水
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 64, 9, 3, 6, 2, 4, 1) 'アラームイベント木
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 65, 9, 3, 6, 2, 5, 1) 'アラームイベント金
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 66, 9, 3, 6, 2, 6, 1) 'アラームイベント土
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 67, 9, 3, 6, 2, 7, 1) 'アラームイベント日

            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 68, 10, 3, 6, 2, 0, 1) 'アラームON
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 69, 10, 2, 2, 2, 0, 0) 'アラームタイム時
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 70, 10, 2, 4, 2, 0, 0) 'アラームタイム分
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 71, 10, 3, 6, 2, 1, 1) 'アラームイベント月
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 72, 10, 3, 6, 2, 2, 1) 'アラームイベント火
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 73, 10, 3, 6, 2, 3, 1) 'アラームイベント水
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 74, 10, 3, 6, 2, 4, 1) 'アラームイベント木
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 75, 10, 3, 6, 2, 5, 1) 'アラームイベント金
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 76, 10, 3, 6, 2, 6, 1) 'アラームイベント土
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, 77, 10, 3, 6, 2, 7, 1) 'アラームイベント日

            ' From alarm 8 on, the named constants are used as keys. Read key 11 is command 010
            ' with option "7".
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, Alarm8Enable, 11, 3, 6, 2, 0, 1) 'アラームON
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, Alarm8TimeH, 11, 2, 2, 2, 0, 0) 'アラームタイム時
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, Alarm8TimeM, 11, 2, 4, 2, 0, 0) 'アラームタイム分
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, Alarm8EMon, 11, 3, 6, 2, 1, 1) 'アラームイベント月
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, Alarm8ETue, 11, 3, 6, 2, 2, 1) 'アラームイベント火
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, Alarm8EWed, 11, 3, 6, 2, 3, 1) 'アラームイベント水
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, Alarm8EThr, 11, 3, 6, 2, 4, 1) 'アラームイベント木
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, Alarm8EFri, 11, 3, 6, 2, 5, 1) 'アラームイベント金
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, Alarm8ESat, 11, 3, 6, 2, 6, 1) 'アラームイベント土
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, Alarm8ESun, 11, 3, 6, 2, 7, 1) 'アラームイベント日

            ' The four QC lock flags are bits 0 to 3 of the 2 characters at start 1 of command
            ' 011's reply.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCLockEnable, 12, 3, 1, 2, 0, 1) 'QCロック有無
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCLockUseLow, 12, 3, 1, 2, 1, 1)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCLockUseNormal, 12, 3, 1, 2, 2, 1)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCLockUseHigh, 12, 3, 1, 2, 3, 1)
            ' QC alarm enable is bit 0. LimitPeriod is 2 bits from bit 1, so it takes values 0 to
            ' 3, and WarnTerm is 2 bits from bit 4. Bit 3 is not read.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCAlarmEnable, 13, 3, 1, 2, 0, 1) 'QCアラーム
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCAlarmLimitPeriod, 13, 3, 1, 2, 1, 2)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCAlarmWarnTerm, 13, 3, 1, 2, 4, 2)
            ' The color and auto-measurement flags are bits 0 to 3 of command 014's field at start
            ' 1.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, ColorUseHigh, 14, 3, 1, 2, 0, 1) 'HIGH-GREENの文字色使用有無
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, ColorUseLow, 14, 3, 1, 2, 1, 1) 'LOW-YELLOWの文字色使用有無
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, ColorUsrDeleted, 14, 3, 1, 2, 2, 1) '削除項目の文字色使用有無
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, AutoMeasPeriod, 14, 3, 1, 2, 3, 1) '自動測定時間帯入力有無

            ' HCP ID flags are bits 0 to 2 of the field at start 1. The digit count (start 3) and
            ' retain time (start 5) are 2-character spans, filling characters 1 to 6 of the
            ' 7-character reply.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDNurseReadEnable, 15, 3, 1, 2, 0, 1) 'HCP ID読込別
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDNurseRetainEnable, 15, 3, 1, 2, 1, 1) 'HCP ID保持設定
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDNurseMultiDigits, 15, 3, 1, 2, 2, 1) 'HCP ID数字複数設定
            ' Read as a 2-character span, which is why the database column IDNurseDigit has width
            ' 2.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDNurseDigit, 15, 2, 3, 2, 0, 0) 'HCP ID桁数
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDNurseRetainTime, 15, 2, 5, 2, 0, 0) 'HCP ID保持時間

            ' The patient, order and sensor ID rows reuse the same layout, a flag field at 1 and a
            ' 2-character number at 3, on read keys 16 to 18.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDPatientReadEnable, 16, 3, 1, 2, 0, 1) 'PatientID読込別
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDPatientDigit, 16, 2, 3, 2, 0, 0) 'PatientID桁数

            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDOrderReadEnable, 17, 3, 1, 2, 0, 1) 'Global ID読込別
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDOrderDigit, 17, 2, 3, 2, 0, 0) 'Global ID桁数

            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDSensorReadEnable, 18, 3, 1, 2, 0, 1) 'SensorID読込別
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDSensorRetainEnable, 18, 3, 1, 2, 1, 1) 'SensorID保持設定
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDSensorRetainTime, 18, 2, 3, 2, 0, 0) 'SensorID保持時間
            ' A single character at start 1 of the 2-character reply to command 020.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, IDMissReadCode, 19, 0, 1, 1, 0, 0)

            ' The two passwords share one layout on different read keys (20 and 21): 7 characters
            ' from start 2, then a 2-character retain time at 9.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PWNormal, 20, 0, 2, 7, 0, 0) 'パスワード
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PWNormalRetainTime, 20, 2, 9, 2, 0, 0) 'パスワード保持時間
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PWAdmin, 21, 0, 2, 7, 0, 0) 'パスワード
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PWAdminRetainTime, 21, 2, 9, 2, 0, 0) 'パスワード保持時間

            ' The temporary barcode's flag, digit count and 16-character value together cover
            ' characters 1 to 20 of command 024's reply.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, TempBarcodeEnable, 22, 3, 1, 2, 0, 1) 'TempBarcodeEnable
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, TempBarcodeDigit, 22, 2, 3, 2, 0, 0) 'TempBarcodeDigit
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, TempBarcode, 22, 0, 5, 16, 0, 0) 'TempBarcode

            ' A 4-character count at start 1 of a 5-character reply; ControlResultNo uses the same
            ' span on read key 24.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, MeasResultNo, 23, 2, 1, 4, 0, 0) 'MeasResultNo
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, ControlResultNo, 24, 2, 1, 4, 0, 0) 'ControlResultNo
            ' QC memory numbers are three 4-character spans at 1, 5 and 9. The judge and NG flags
            ' that follow are single characters from start 13.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultMemNoH, 25, 0, 1, 4, 0, 0) 'QC Result Mem. No.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultMemNoN, 25, 0, 5, 4, 0, 0) 'QC Result Mem. No.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultMemNoL, 25, 0, 9, 4, 0, 0) 'QC Result Mem. No.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultJudgeH, 25, 2, 13, 1, 0, 0) 'QC Result Judge(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultJudgeN, 25, 2, 14, 1, 0, 0) 'QC Result Judge(N)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultJudgeL, 25, 2, 15, 1, 0, 0) 'QC Result Judge(L)
            ' The out-of-range flags sit at 16 to 18 and the expiry flags at 22 to 24; no row
            ' reads characters 19 to 21.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultNGOutRangeH, 25, 2, 16, 1, 0, 0) 'QC NG Info Out of Range(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultNGOutRangeN, 25, 2, 17, 1, 0, 0) 'QC NG Info Out of Range(N)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultNGOutRangeL, 25, 2, 18, 1, 0, 0) 'QC NG Info Out of Range(L)
            ' The flags run in H, N, L order: expiry at 22 to 24, no-measurement at 25 to 27 and
            ' QC alarm at 28 to 30.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultNGExpiryH, 25, 2, 22, 1, 0, 0) 'QC NG Info Expiry Date(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultNGExpiryN, 25, 2, 23, 1, 0, 0) 'QC NG Info Expiry Date(N)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultNGExpiryL, 25, 2, 24, 1, 0, 0) 'QC NG Info Expiry Date(L)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultNGNoMeasH, 25, 2, 25, 1, 0, 0) 'QC NG Info No Meas(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultNGNoMeasN, 25, 2, 26, 1, 0, 0) 'QC NG Info No Meas(N)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultNGNoMeasL, 25, 2, 27, 1, 0, 0) 'QC NG Info No Meas(L)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultNGQCAlarmH, 25, 2, 28, 1, 0, 0) 'QC NG Info QC Alarm(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultNGQCAlarmN, 25, 2, 29, 1, 0, 0) 'QC NG Info QC Alarm(N)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, QCResultNGQCAlarmL, 25, 2, 30, 1, 0, 0) 'QC NG Info QC Alarm(L)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, NurseInfoNo, 26, 2, 1, 4, 0, 0) 'ID Nurse Info No.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, NurseInfoDefault, 27, 0, 1, 15, 0, 0) 'ID Nurse Info Default Name
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoNo, 28, 2, 1, 4, 0, 0) 'ID Patient Info No.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefName, 29, 0, 1, 15, 0, 0) 'ID Patient Info. Default Name
            ' A bit flag (bit 0 of 2 characters at start 16) right after the 15-character default
            ' name.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefNameDisp, 29, 3, 16, 2, 0, 1) 'ID Patient Info. Disp. by User-ID
            ' Eight time zones, each an hour span and a minute span of 2 characters, from start 18
            ' to 49. BL hour, for example, is at 26 and its minute at 28.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZBBH, 29, 2, 18, 2, 0, 0) 'ID Patient Info. Default Time Zone BB(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZBBM, 29, 2, 20, 2, 0, 0) 'ID Patient Info. Default Time Zone BB(M)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZABH, 29, 2, 22, 2, 0, 0) 'ID Patient Info. Default Time Zone AB(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZABM, 29, 2, 24, 2, 0, 0) 'ID Patient Info. Default Time Zone AB(M)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZBLH, 29, 2, 26, 2, 0, 0) 'ID Patient Info. Default Time Zone BL(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZBLM, 29, 2, 28, 2, 0, 0) 'ID Patient Info. Default Time Zone BL(M)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZALH, 29, 2, 30, 2, 0, 0) 'ID Patient Info. Default Time Zone AL(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZALM, 29, 2, 32, 2, 0, 0) 'ID Patient Info. Default Time Zone AL(M)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZBDH, 29, 2, 34, 2, 0, 0) 'ID Patient Info. Default Time Zone BD(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZBDM, 29, 2, 36, 2, 0, 0) 'ID Patient Info. Default Time Zone BD(M)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZADH, 29, 2, 38, 2, 0, 0) 'ID Patient Info. Default Time Zone AD(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZADM, 29, 2, 40, 2, 0, 0) 'ID Patient Info. Default Time Zone AD(M)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZBSH, 29, 2, 42, 2, 0, 0) 'ID Patient Info. Default Time Zone BS(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZBSM, 29, 2, 44, 2, 0, 0) 'ID Patient Info. Default Time Zone BS(M)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZMNH, 29, 2, 46, 2, 0, 0) 'ID Patient Info. Default Time Zone MN(H)
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefTZMNM, 29, 2, 48, 2, 0, 0) 'ID Patient Info. Default Time Zone MN(M)
            ' The low threshold is 3 characters at 50 and the high threshold 4 characters at 53,
            ' ending at character 56.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefThrLow, 29, 2, 50, 3, 0, 0) 'ID Patient Info. Default Threshold Low
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, PatientInfoDefThrHigh, 29, 2, 53, 4, 0, 0) 'ID Patient Info. Default Threshold High
            ' Two single characters at start 1 and start 2 of command 701's reply.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, OpeChgInfoMeasEnd, 30, 2, 1, 1, 0, 0) 'Op. Change Info. when Meas. End.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, OpeChgInfoReqUSBConn, 30, 2, 2, 1, 0, 0) 'Op. Change Info. when Req. USB Conn.
            ' Source key 31 exists in MeterSettingInfoTableA only after a version of 1.0 or above
            ' was loaded. The two digit counts are 2-character spans and the two character
            ' settings are 1-character method-0 spans.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, DouketaIDUserDigit, 31, 2, 1, 2, 0, 0) 'Douketa ID User Digit
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, DouketaIDPatientDigit, 31, 2, 3, 2, 0, 0) 'Douketa ID Patient Digit
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, DouketaIDUserChar, 31, 0, 5, 1, 0, 0) 'Douketa ID User Char
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, DouketaIDPatientChar, 31, 0, 6, 1, 0, 0) 'Douketa ID Patient Char
            ' Source key 32 has the same version condition as key 31.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, RFIDCommTiming, 32, 3, 1, 2, 0, 1) 'RFID Comm. Timing 
            ' Reads 1 character at start 1 of command 000 and takes bit 5. Brightness's
            ' 2-character field starts at the same place but uses bits 3 and 4.
            AddNewToClassTransInternFromMeterInfo(TransInfoTableA, DateDispSetting, 1, 3, 1, 1, 5, 1)

        End With

    End Sub

    'Formカスタマイズコントロール情報にコントロール名、情報テーブルAのキーをセットする
    Private Sub InitDispIntDataA()

        ' A new dictionary on each call; the keys run 1 to 172 with no repeats.
        DispInfoTableA = New Dictionary(Of Integer, ClassDispInternInfo)
        With DispInfoTableA
            '           (キー、Formカスタマイズコントロール名、情報テーブルA(TransInfoTableA)へのキー、型、書込み
            AddNewToClassDispInternInfo(DispInfoTableA, 1, "cmbbLightLevel", 1, 0, True) '輝度(ﾓｰﾄﾞ)
            AddNewToClassDispInternInfo(DispInfoTableA, 2, "cmbbBuzzVol", 2, 0, True) 'ブザー音量
            ' The two radio buttons both map internal number 3. Only the second is marked
            ' writable, so one row per pair carries the value back.
            AddNewToClassDispInternInfo(DispInfoTableA, 3, "rbtnBuzTone1", 3, 0, False) 'ブザー音(ﾓｰﾄﾞ)
            AddNewToClassDispInternInfo(DispInfoTableA, 4, "rbtnBuzTone2", 3, 1, True) 'ブザー音(ﾓｰﾄﾞ)
            AddNewToClassDispInternInfo(DispInfoTableA, 5, "rbtnUnit1", 4, 0, False) '単位
            AddNewToClassDispInternInfo(DispInfoTableA, 6, "rbtnUnit2", 4, 1, True) '単位
            AddNewToClassDispInternInfo(DispInfoTableA, 7, "rbtnDateForm1", 5, 0, False) '表示形式
            AddNewToClassDispInternInfo(DispInfoTableA, 8, "rbtnDateForm2", 5, 1, True) '表示形式
            ' Serial number and machine name are shown but marked not writable. They also have no
            ' write-table or database mapping.
            AddNewToClassDispInternInfo(DispInfoTableA, 9, "txtSerialNo", 6, 0, False) '製造番号
            AddNewToClassDispInternInfo(DispInfoTableA, 10, "txtMachineName", 7, 0, False) '機種
            ' Check boxes use type 1; hour combos use type 0.
            AddNewToClassDispInternInfo(DispInfoTableA, 11, "cbAlarm1", 8, 1, True) 'アラーム(ON/OFF)
            AddNewToClassDispInternInfo(DispInfoTableA, 12, "cmbbAlm1TimeH", 9, 0, True) 'アラームタイム時
            AddNewToClassDispInternInfo(DispInfoTableA, 13, "cmbbAlm1TimeM", 10, 1, True) 'アラームタイム分
            AddNewToClassDispInternInfo(DispInfoTableA, 14, "cbAlarm1Mon", 11, 1, True) 'アラームイベント月
            AddNewToClassDispInternInfo(DispInfoTableA, 15, "cbAlarm1Tue", 12, 1, True) 'アラームイベント火
            AddNewToClassDispInternInfo(DispInfoTableA, 16, "cbAlarm1Wed", 13, 1, True) 'アラームイベント水
            AddNewToClassDispInternInfo(DispInfoTableA, 17, "cbAlarm1Thr", 14, 1, True) 'アラームイベント木
            AddNewToClassDispInternInfo(DispInfoTableA, 18, "cbAlarm1Fri", 15, 1, True) 'アラームイベント金
            AddNewToClassDispInternInfo(DispInfoTableA, 19, "cbAlarm1Sat", 16, 1, True) 'アラームイベント土
            AddNewToClassDispInternInfo(DispInfoTableA, 20, "cbAlarm1Sun", 17, 1, True) 'アラームイベント日
            AddNewToClassDispInternInfo(DispInfoTableA, 21, "cbAlarm2", 18, 1, True) 'アラームON
            AddNewToClassDispInternInfo(DispInfoTableA, 22, "cmbbAlm2TimeH", 19, 0, True) 'アラームタイム時
            AddNewToClassDispInternInfo(DispInfoTableA, 23, "cmbbAlm2TimeM", 20, 1, True) 'アラームタイム分
            AddNewToClassDispInternInfo(DispInfoTableA, 24, "cbAlarm2Mon", 21, 1, True) 'アラームイベント月
            AddNewToClassDispInternInfo(DispInfoTableA, 25, "cbAlarm2Tue", 22, 1, True) 'アラームイベント火
            AddNewToClassDispInternInfo(DispInfoTableA, 26, "cbAlarm2Wed", 23, 1, True) 'アラームイベント水
            AddNewToClassDispInternInfo(DispInfoTableA, 27, "cbAlarm2Thr", 24, 1, True) 'アラームイベント木
            AddNewToClassDispInternInfo(DispInfoTableA, 28, "cbAlarm2Fri", 25, 1, True) 'アラームイベント金
            AddNewToClassDispInternInfo(DispInfoTableA, 29, "cbAlarm2Sat", 26, 1, True) 'アラームイベント土
            AddNewToClassDispInternInfo(DispInfoTableA, 30, "cbAlarm2Sun", 27, 1, True) 'アラームイベント日
            AddNewToClassDispInternInfo(DispInfoTableA, 31, "cbAlarm3", 28, 1, True) 'アラームON
            AddNewToClassDispInternInfo(DispInfoTableA, 32, "cmbbAlm3TimeH", 29, 0, True) 'アラームタイム時
            AddNewToClassDispInternInfo(DispInfoTableA, 33, "cmbbAlm3TimeM", 30, 1, True) 'アラームタイム分
            AddNewToClassDispInternInfo(DispInfoTableA, 34, "cbAlarm3Mon", 31, 1, True) 'アラームイベント月
            AddNewToClassDispInternInfo(DispInfoTableA, 35, "cbAlarm3Tue", 32, 1, True) 'アラームイベント火
            AddNewToClassDispInternInfo(DispInfoTableA, 36, "cbAlarm3Wed", 33, 1, True) 'アラームイベント水
            AddNewToClassDispInternInfo(DispInfoTableA, 37, "cbAlarm3Thr", 34, 1, True) 'アラームイベント木
            AddNewToClassDispInternInfo(DispInfoTableA, 38, "cbAlarm3Fri", 35, 1, True) 'アラームイベント金
            AddNewToClassDispInternInfo(DispInfoTableA, 39, "cbAlarm3Sat", 36, 1, True) 'アラームイベント土
            AddNewToClassDispInternInfo(DispInfoTableA, 40, "cbAlarm3Sun", 37, 1, True) 'アラームイベント日
            AddNewToClassDispInternInfo(DispInfoTableA, 41, "cbAlarm4", 38, 1, True) 'アラームON
            AddNewToClassDispInternInfo(DispInfoTableA, 42, "cmbbAlm4TimeH", 39, 0, True) 'アラームタイム時
            AddNewToClassDispInternInfo(DispInfoTableA, 43, "cmbbAlm4TimeM", 40, 1, True) 'アラームタイム分
            AddNewToClassDispInternInfo(DispInfoTableA, 44, "cbAlarm4Mon", 41, 1, True) 'アラームイベント月
            AddNewToClassDispInternInfo(DispInfoTableA, 45, "cbAlarm4Tue", 42, 1, True) 'アラームイベント火
            AddNewToClassDispInternInfo(DispInfoTableA, 46, "cbAlarm4Wed", 43, 1, True) 'アラームイベント水
            AddNewToClassDispInternInfo(DispInfoTableA, 47, "cbAlarm4Thr", 44, 1, True) 'アラームイベント木
            AddNewToClassDispInternInfo(DispInfoTableA, 48, "cbAlarm4Fri", 45, 1, True) 'アラームイベント金
            AddNewToClassDispInternInfo(DispInfoTableA, 49, "cbAlarm4Sat", 46, 1, True) 'アラームイベント土
            AddNewToClassDispInternInfo(DispInfoTableA, 50, "cbAlarm4Sun", 47, 1, True) 'アラームイベント日
            AddNewToClassDispInternInfo(DispInfoTableA, 51, "cbAlarm5", 48, 1, True) 'アラームON
            AddNewToClassDispInternInfo(DispInfoTableA, 52, "cmbbAlm5TimeH", 49, 0, True) 'アラームタイム時
            AddNewToClassDispInternInfo(DispInfoTableA, 53, "cmbbAlm5TimeM", 50, 1, True) 'アラームタイム分
            AddNewToClassDispInternInfo(DispInfoTableA, 54, "cbAlarm5Mon", 51, 1, True) 'アラームイベント月
            AddNewToClassDispInternInfo(DispInfoTableA, 55, "cbAlarm5Tue", 52, 1, True) 'アラームイベント火
            AddNewToClassDispInternInfo(DispInfoTableA, 56, "cbAlarm5Wed", 53, 1, True) 'アラームイベント水
            AddNewToClassDispInternInfo(DispInfoTableA, 57, "cbAlarm5Thr", 54, 1, True) 'アラームイベント木
            AddNewToClassDispInternInfo(DispInfoTableA, 58, "cbAlarm5Fri", 55, 1, True) 'アラームイベント金
            AddNewToClassDispInternInfo(DispInfoTableA, 59, "cbAlarm5Sat", 56, 1, True) 'アラームイベント土
            AddNewToClassDispInternInfo(DispInfoTableA, 60, "cbAlarm5Sun", 57, 1, True) 'アラームイベント日
            AddNewToClassDispInternInfo(DispInfoTableA, 61, "cbAlarm6", 58, 1, True) 'アラームON
            AddNewToClassDispInternInfo(DispInfoTableA, 62, "cmbbAlm6TimeH", 59, 0, True) 'アラームタイム時
            AddNewToClassDispInternInfo(DispInfoTableA, 63, "cmbbAlm6TimeM", 60, 1, True) 'アラームタイム分
            AddNewToClassDispInternInfo(DispInfoTableA, 64, "cbAlarm6Mon", 61, 1, True) 'アラームイベント月
            AddNewToClassDispInternInfo(DispInfoTableA, 65, "cbAlarm6Tue", 62, 1, True) 'アラームイベント火
            AddNewToClassDispInternInfo(DispInfoTableA, 66, "cbAlarm6Wed", 63, 1, True) 'アラームイベント水
            AddNewToClassDispInternInfo(DispInfoTableA, 67, "cbAlarm6Thr", 64, 1, True) 'アラームイベント木
            AddNewToClassDispInternInfo(DispInfoTableA, 68, "cbAlarm6Fri", 65, 1, True) 'アラームイベント金
            AddNewToClassDispInternInfo(DispInfoTableA, 69, "cbAlarm6Sat", 66, 1, True) 'アラームイベント土
            AddNewToClassDispInternInfo(DispInfoTableA, 70, "cbAlarm6Sun", 67, 1, True) 'アラームイベント日
            AddNewToClassDispInternInfo(DispInfoTableA, 71, "cbAlarm7", 68, 1, True) 'アラームON
            AddNewToClassDispInternInfo(DispInfoTableA, 72, "cmbbAlm7TimeH", 69, 0, True) 'アラームタイム時
            AddNewToClassDispInternInfo(DispInfoTableA, 73, "cmbbAlm7TimeM", 70, 1, True) 'アラームタイム分
            AddNewToClassDispInternInfo(DispInfoTableA, 74, "cbAlarm7Mon", 71, 1, True) 'アラームイベント月
            AddNewToClassDispInternInfo(DispInfoTableA, 75, "cbAlarm7Tue", 72, 1, True) 'アラームイベント火
            AddNewToClassDispInternInfo(DispInfoTableA, 76, "cbAlarm7Wed", 73, 1, True) 'アラームイベント水
            AddNewToClassDispInternInfo(DispInfoTableA, 77, "cbAlarm7Thr", 74, 1, True) 'アラームイベント木
            ' From here on the row keys reuse the internal-data constants only as the next
            ' sequential numbers. Key Alarm8Enable (78), for example, holds cbAlarm7Fri for
            ' internal number 75. Rows are matched by control name and intInternInfoNo, never by
            ' what the key's name says.
            AddNewToClassDispInternInfo(DispInfoTableA, Alarm8Enable, "cbAlarm7Fri", 75, 1, True) 'アラームイベント金
            AddNewToClassDispInternInfo(DispInfoTableA, Alarm8TimeH, "cbAlarm7Sat", 76, 1, True) 'アラームイベント土
            AddNewToClassDispInternInfo(DispInfoTableA, Alarm8TimeM, "cbAlarm7Sun", 77, 1, True) 'アラームイベント日
            ' Alarm 8's controls begin here, under keys 81 to 87 and the keys that follow.
            AddNewToClassDispInternInfo(DispInfoTableA, Alarm8EMon, "cbAlarm8", Alarm8Enable, 1, True) 'アラームON
            AddNewToClassDispInternInfo(DispInfoTableA, Alarm8ETue, "cmbbAlm8TimeH", Alarm8TimeH, 0, True) 'アラームタイム時
            AddNewToClassDispInternInfo(DispInfoTableA, Alarm8EWed, "cmbbAlm8TimeM", Alarm8TimeM, 1, True) 'アラームタイム分
            AddNewToClassDispInternInfo(DispInfoTableA, Alarm8EThr, "cbAlarm8Mon", Alarm8EMon, 1, True) 'アラームイベント月
            AddNewToClassDispInternInfo(DispInfoTableA, Alarm8EFri, "cbAlarm8Tue", Alarm8ETue, 1, True) 'アラームイベント火
            AddNewToClassDispInternInfo(DispInfoTableA, Alarm8ESat, "cbAlarm8Wed", Alarm8EWed, 1, True) 'アラームイベント水
            AddNewToClassDispInternInfo(DispInfoTableA, Alarm8ESun, "cbAlarm8Thr", Alarm8EThr, 1, True) 'アラームイベント木
            AddNewToClassDispInternInfo(DispInfoTableA, QCLockEnable, "cbAlarm8Fri", Alarm8EFri, 1, True) 'アラームイベント金
            AddNewToClassDispInternInfo(DispInfoTableA, QCLockUseLow, "cbAlarm8Sat", Alarm8ESat, 1, True) 'アラームイベント土
            AddNewToClassDispInternInfo(DispInfoTableA, QCLockUseNormal, "cbAlarm8Sun", Alarm8ESun, 1, True) 'アラームイベント日
            ' The QC lock check boxes map internal numbers 88 to 91.
            AddNewToClassDispInternInfo(DispInfoTableA, QCLockUseHigh, "cbQCRockGBRock", QCLockEnable, 1, True) 'QCロック有無
            AddNewToClassDispInternInfo(DispInfoTableA, QCAlarmEnable, "cbQCRockUseLow", QCLockUseLow, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, QCAlarmLimitPeriod, "cbQCRockUseNormal", QCLockUseNormal, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, QCAlarmWarnTerm, "cbQCRockUseHigh", QCLockUseHigh, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, ColorUseHigh, "cbQCAlarm", QCAlarmEnable, 1, True) 'QCアラーム
            ' The two QC period combos use type 0 with integer values.
            AddNewToClassDispInternInfo(DispInfoTableA, ColorUseLow, "cmbbQCExpiryDate", QCAlarmLimitPeriod, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, ColorUsrDeleted, "cmbbQCAlarmWarn", QCAlarmWarnTerm, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, AutoMeasPeriod, "cbUseHighColor", ColorUseHigh, 1, True) 'HIGH-GREENの文字色使用有無
            AddNewToClassDispInternInfo(DispInfoTableA, IDNurseReadEnable, "cbUseLowColor", ColorUseLow, 1, True) 'LOW-YELLOWの文字色使用有無
            AddNewToClassDispInternInfo(DispInfoTableA, IDNurseRetainEnable, "cbUseDeleteColor", ColorUsrDeleted, 1, True) '削除項目の文字色使用有無
            AddNewToClassDispInternInfo(DispInfoTableA, IDNurseMultiDigits, "cbAutoMeasTimeZoneInput", AutoMeasPeriod, 1, True) '自動測定時間帯入力有無
            AddNewToClassDispInternInfo(DispInfoTableA, IDNurseDigit, "cbUseIDNurse", IDNurseReadEnable, 1, True) 'HCP ID読込別
            AddNewToClassDispInternInfo(DispInfoTableA, IDNurseRetainTime, "cbIDNurseKeeping", IDNurseRetainEnable, 1, True) 'HCP ID保持設定
            AddNewToClassDispInternInfo(DispInfoTableA, IDPatientReadEnable, "cbIDNurseMultiDig", IDNurseMultiDigits, 1, True) 'HCP ID数字複数設定
            ' The NumericUpDown controls for digit counts and retain times use type 0.
            AddNewToClassDispInternInfo(DispInfoTableA, IDPatientDigit, "nudIDNurseDigit", IDNurseDigit, 0, True) 'HCP ID桁数
            AddNewToClassDispInternInfo(DispInfoTableA, IDOrderReadEnable, "nudIDNurseKeepingTime", IDNurseRetainTime, 0, True) 'HCP ID保持時間
            AddNewToClassDispInternInfo(DispInfoTableA, IDOrderDigit, "cbIDPatientUse", IDPatientReadEnable, 1, True) 'PatientID読込別
            AddNewToClassDispInternInfo(DispInfoTableA, IDSensorReadEnable, "nudIDPatientDigit", IDPatientDigit, 0, True) 'PatientID桁数
            AddNewToClassDispInternInfo(DispInfoTableA, IDSensorRetainEnable, "cbIDOrderUse", IDOrderReadEnable, 1, True) 'Global ID読込別
            AddNewToClassDispInternInfo(DispInfoTableA, IDSensorRetainTime, "nudIDOrderDigit", IDOrderDigit, 0, True) 'Global ID桁数
            AddNewToClassDispInternInfo(DispInfoTableA, IDMissReadCode, "cbIDSensorUse", IDSensorReadEnable, 1, True) 'SensorID読込別
            AddNewToClassDispInternInfo(DispInfoTableA, PWNormal, "cbIDSensorKeeping", IDSensorRetainEnable, 1, True) 'SensorID保持設定
            AddNewToClassDispInternInfo(DispInfoTableA, PWNormalRetainTime, "nudIDSensorKeepingTime", IDSensorRetainTime, 0, True) 'SensorID保持時間
            ' Type 2 with a combo box; the other type-2 rows are read-only labels.
            AddNewToClassDispInternInfo(DispInfoTableA, PWAdmin, "cmbbIDUnreadChar", IDMissReadCode, 2, True)
            ' The two password text boxes are also checked by TextBoxChekckList for 7 digits.
            AddNewToClassDispInternInfo(DispInfoTableA, PWAdminRetainTime, "txtPassWordNormal", PWNormal, 0, True) 'パスワード
            AddNewToClassDispInternInfo(DispInfoTableA, TempBarcodeEnable, "nudPassWdNormalKeepingTime", PWNormalRetainTime, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, TempBarcodeDigit, "txtPassWordAdmin", PWAdmin, 0, True) 'パスワード
            AddNewToClassDispInternInfo(DispInfoTableA, TempBarcode, "nudPassWdAdminKeepingTime", PWAdminRetainTime, 0, True)

            AddNewToClassDispInternInfo(DispInfoTableA, MeasResultNo, "cbTempIDSensorUse", TempBarcodeEnable, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, ControlResultNo, "nudTempIDSensorDigit", TempBarcodeDigit, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultMemNoH, "txtTempBarCodeSensor", TempBarcode, 0, True)
            ' Counters shown in labels are not writable and have no write or database mapping.
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultMemNoN, "lblMeasBGDataNo", MeasResultNo, 2, False)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultMemNoL, "lblContBGDataNo", ControlResultNo, 2, False)

            ' All QC result rows are shown read-only with type 0.
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultJudgeH, "lblRecordNoHigh", QCResultMemNoH, 0, False) 'QC Result Mem. No.
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultJudgeN, "lblRecordNoNorm", QCResultMemNoN, 0, False) 'QC Result Mem. No.
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultJudgeL, "lblRecordNoLow", QCResultMemNoL, 0, False) 'QC Result Mem. No.
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultNGOutRangeH, "cmbbQCResultHigh", QCResultJudgeH, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultNGOutRangeN, "cmbbQCResultNorm", QCResultJudgeN, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultNGOutRangeL, "cmbbQCResultLow", QCResultJudgeL, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultNGExpiryH, "cmbbQCNGOutOfRangeHigh", QCResultNGOutRangeH, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultNGExpiryN, "cmbbQCNGOutOfRangeNorm", QCResultNGOutRangeN, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultNGExpiryL, "cmbbQCNGOutOfRangeLow", QCResultNGOutRangeL, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultNGNoMeasH, "cmbbQCNGNoExpiryHigh", QCResultNGExpiryH, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultNGNoMeasN, "cmbbQCNGNoExpiryNorm", QCResultNGExpiryN, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultNGNoMeasL, "cmbbQCNGNoExpiryLow", QCResultNGExpiryL, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultNGQCAlarmH, "cmbbQCNGNoMeasHigh", QCResultNGNoMeasH, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultNGQCAlarmN, "cmbbQCNGNoMeasNorm", QCResultNGNoMeasN, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, QCResultNGQCAlarmL, "cmbbQCNGNoMeasLow", QCResultNGNoMeasL, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, NurseInfoNo, "cmbbQCNGExpiryHigh", QCResultNGQCAlarmH, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, NurseInfoDefault, "cmbbQCNGExpiryNorm", QCResultNGQCAlarmN, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoNo, "cmbbQCNGExpiryLow", QCResultNGQCAlarmL, 0, False)
            ' Labels for the HCP and patient info numbers are read-only. The default-name text
            ' boxes next to them are writable.
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefName, "lblNurseInfoNo", NurseInfoNo, 2, False)
            ' Its length and character class are checked twice in TextBoxChekckList.
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefNameDisp, "txtIDNurseInfoDefault", NurseInfoDefault, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZBBH, "lblPatientInfoNo", PatientInfoNo, 2, False)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZBBM, "txtPatientTempName", PatientInfoDefName, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZABH, "cbDispPatientTempName", PatientInfoDefNameDisp, 0, True)
            ' Time-zone hour combos use type 0 and minute combos type 1, following the same
            ' pattern as the alarm hour and minute combos.
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZABM, "cmbbTimeZoneBBH", PatientInfoDefTZBBH, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZBLH, "cmbbTimeZoneBBM", PatientInfoDefTZBBM, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZBLM, "cmbbTimeZoneABH", PatientInfoDefTZABH, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZALH, "cmbbTimeZoneABM", PatientInfoDefTZABM, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZALM, "cmbbTimeZoneBLH", PatientInfoDefTZBLH, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZBDH, "cmbbTimeZoneBLM", PatientInfoDefTZBLM, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZBDM, "cmbbTimeZoneALH", PatientInfoDefTZALH, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZADH, "cmbbTimeZoneALM", PatientInfoDefTZALM, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZADM, "cmbbTimeZoneBDH", PatientInfoDefTZBDH, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZBSH, "cmbbTimeZoneBDM", PatientInfoDefTZBDM, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZBSM, "cmbbTimeZoneADH", PatientInfoDefTZADH, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZMNH, "cmbbTimeZoneADM", PatientInfoDefTZADM, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefTZMNM, "cmbbTimeZoneBSH", PatientInfoDefTZBSH, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefThrLow, "cmbbTimeZoneBSM", PatientInfoDefTZBSM, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, PatientInfoDefThrHigh, "cmbbTimeZoneMNH", PatientInfoDefTZMNH, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, OpeChgInfoMeasEnd, "cmbbTimeZoneMNM", PatientInfoDefTZMNM, 1, True)
            ' The thresholds are NumericUpDown controls with type 1.
            AddNewToClassDispInternInfo(DispInfoTableA, OpeChgInfoReqUSBConn, "nudPatientTempThresholdLow", PatientInfoDefThrLow, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, DouketaIDUserDigit, "nmdPatientTempThresholdHigh", PatientInfoDefThrHigh, 1, True)
            ' A radio pair on OpeChgInfoMeasEnd, first button type 0 and not writable, second type
            ' 1 and writable.
            AddNewToClassDispInternInfo(DispInfoTableA, DouketaIDPatientDigit, "rbtnOpeEndMeas1", OpeChgInfoMeasEnd, 0, False)
            AddNewToClassDispInternInfo(DispInfoTableA, DouketaIDUserChar, "rbtnOpeEndMeas2", OpeChgInfoMeasEnd, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, DouketaIDPatientChar, "cbOpeReqUSBConn", OpeChgInfoReqUSBConn, 1, True)
            AddNewToClassDispInternInfo(DispInfoTableA, RFIDCommTiming, "txtDouketaUserChar", DouketaIDUserChar, 0, True)
            AddNewToClassDispInternInfo(DispInfoTableA, DateDispSetting, "txtDouketaPatientChar", DouketaIDPatientChar, 0, True)
            ' The internal constants stop at 169, so the last three row keys are plain literals
            ' 170 to 172.
            AddNewToClassDispInternInfo(DispInfoTableA, 170, "rbtnRFIDCommTiming1", RFIDCommTiming, 0, False) 'RFID Comm. Timing
            AddNewToClassDispInternInfo(DispInfoTableA, 171, "rbtnRFIDCommTiming2", RFIDCommTiming, 1, True) 'RFID Comm. Timing
            ' The last row shows DateDispSetting in a combo box.
            AddNewToClassDispInternInfo(DispInfoTableA, 172, "cmbbDateDispSetting", DateDispSetting, 0, True)
        End With

    End Sub

    ''' <summary>
    ''' Builds the reverse lookup from internal-data number to write row. Each writable internal
    ''' value is listed once.
    ''' </summary>
    Private Sub InitTranseInvInternInfoB()

        ' Recreated on each call; the keys run 1 to 145 without repeats.
        TransInvInfoTableB = New Dictionary(Of Integer, ClassInvInternInfo)

        ' Argument order after the table: row key, write key, internal number. The settings read
        ' from command 000 go back through write key 1, and alarms 1 to 8 through write keys 2 to
        ' 9, all of which send command 010.
        With TransInvInfoTableB
            '輝度(ﾓｰﾄﾞ)
            AddNewToClassInvInternInfo(TransInvInfoTableB, 1, 1, 1)
            'ブザー音量
            AddNewToClassInvInternInfo(TransInvInfoTableB, 2, 1, 2)
            'ブザー音(ﾓｰﾄﾞ)
            AddNewToClassInvInternInfo(TransInvInfoTableB, 3, 1, 3)
            '単位
            AddNewToClassInvInternInfo(TransInvInfoTableB, 4, 1, 4)
            '表示形式
            AddNewToClassInvInternInfo(TransInvInfoTableB, 5, 1, 5)
            'アラームON
            AddNewToClassInvInternInfo(TransInvInfoTableB, 6, 2, 8)
            'アラームタイム時
            AddNewToClassInvInternInfo(TransInvInfoTableB, 7, 2, 9)
            'アラームタイム分
            AddNewToClassInvInternInfo(TransInvInfoTableB, 8, 2, 10)
            'アラームイベント月
            AddNewToClassInvInternInfo(TransInvInfoTableB, 9, 2, 11)
            'アラームイベント火
            AddNewToClassInvInternInfo(TransInvInfoTableB, 10, 2, 12)
            'アラームイベント水
            AddNewToClassInvInternInfo(TransInvInfoTableB, 11, 2, 13)
            'アラームイベント木
            AddNewToClassInvInternInfo(TransInvInfoTableB, 12, 2, 14)
            'アラームイベント金
            AddNewToClassInvInternInfo(TransInvInfoTableB, 13, 2, 15)
            'アラームイベント土
            AddNewToClassInvInternInfo(TransInvInfoTableB, 14, 2, 16)
            'アラームイベント日
            AddNewToClassInvInternInfo(TransInvInfoTableB, 15, 2, 17)
            'アラームON
            AddNewToClassInvInternInfo(TransInvInfoTableB, 16, 3, 18)
            'アラームタイム時
            AddNewToClassInvInternInfo(TransInvInfoTableB, 17, 3, 19)
            'アラームタイム分
            AddNewToClassInvInternInfo(TransInvInfoTableB, 18, 3, 20)
            'アラームイベント月
            AddNewToClassInvInternInfo(TransInvInfoTableB, 19, 3, 21)
            'アラームイベント火
            AddNewToClassInvInternInfo(TransInvInfoTableB, 20, 3, 22)
            'アラームイベント水
            AddNewToClassInvInternInfo(TransInvInfoTableB, 21, 3, 23)
            'アラームイベント木
            AddNewToClassInvInternInfo(TransInvInfoTableB, 22, 3, 24)
            'アラームイベント金
            AddNewToClassInvInternInfo(TransInvInfoTableB, 23, 3, 25)
            'アラームイベント土
            AddNewToClassInvInternInfo(TransInvInfoTableB, 24, 3, 26)
            'アラームイベント日
            AddNewToClassInvInternInfo(TransInvInfoTableB, 25, 3, 27)

            'アラームON
            AddNewToClassInvInternInfo(TransInvInfoTableB, 26, 4, 28)
            'アラームタイム時
            AddNewToClassInvInternInfo(TransInvInfoTableB, 27, 4, 29)
            'アラームタイム分
            AddNewToClassInvInternInfo(TransInvInfoTableB, 28, 4, 30)
            'アラームイベント月
            AddNewToClassInvInternInfo(TransInvInfoTableB, 29, 4, 31)
            'アラームイベント火
            AddNewToClassInvInternInfo(TransInvInfoTableB, 30, 4, 32)
            'アラームイベント水
            AddNewToClassInvInternInfo(TransInvInfoTableB, 31, 4, 33)
            'アラームイベント木
            AddNewToClassInvInternInfo(TransInvInfoTableB, 32, 4, 34)
            'アラームイベント金
            AddNewToClassInvInternInfo(TransInvInfoTableB, 33, 4, 35)
            'アラームイベント土
            AddNewToClassInvInternInfo(TransInvInfoTableB, 34, 4, 36)
            'アラームイベント日
            AddNewToClassInvInternInfo(TransInvInfoTableB, 35, 4, 37)

            'アラームON
            AddNewToClassInvInternInfo(TransInvInfoTableB, 36, 5, 38)
            'アラームタイム時
            AddNewToClassInvInternInfo(TransInvInfoTableB, 37, 5, 39)
            'アラームタイム分
            AddNewToClassInvInternInfo(TransInvInfoTableB, 38, 5, 40)
            'アラームイベント月
            AddNewToClassInvInternInfo(TransInvInfoTableB, 39, 5, 41)
            'アラームイベント火
            AddNewToClassInvInternInfo(TransInvInfoTableB, 40, 5, 42)
            'アラームイベント水
            AddNewToClassInvInternInfo(TransInvInfoTableB, 41, 5, 43)
            'アラームイベント木
            AddNewToClassInvInternInfo(TransInvInfoTableB, 42, 5, 44)
            'アラームイベント金
            AddNewToClassInvInternInfo(TransInvInfoTableB, 43, 5, 45)
            'アラームイベント土
            AddNewToClassInvInternInfo(TransInvInfoTableB, 44, 5, 46)
            'アラームイベント日
            AddNewToClassInvInternInfo(TransInvInfoTableB, 45, 5, 47)

            'アラームON
            AddNewToClassInvInternInfo(TransInvInfoTableB, 46, 6, 48)
            'アラームタイム時
            AddNewToClassInvInternInfo(TransInvInfoTableB, 47, 6, 49)
            'アラームタイム分
            AddNewToClassInvInternInfo(TransInvInfoTableB, 48, 6, 50)
            'アラームイベント月
            AddNewToClassInvInternInfo(TransInvInfoTableB, 49, 6, 51)
            'アラームイベント火
            AddNewToClassInvInternInfo(TransInvInfoTableB, 50, 6, 52)
            'アラームイベント水
            AddNewToClassInvInternInfo(TransInvInfoTableB, 51, 6, 53)
            'アラームイベント木
            AddNewToClassInvInternInfo(TransInvInfoTableB, 52, 6, 54)
            'アラームイベント金
            AddNewToClassInvInternInfo(TransInvInfoTableB, 53, 6, 55)
            'アラームイベント土
            AddNewToClassInvInternInfo(TransInvInfoTableB, 54, 6, 56)
            'アラームイベント日
            AddNewToClassInvInternInfo(TransInvInfoTableB, 55, 6, 57)

            'アラームON
            AddNewToClassInvInternInfo(TransInvInfoTableB, 56, 7, 58)
            'アラームタイム時
            AddNewToClassInvInternInfo(TransInvInfoTableB, 57, 7, 59)
            'アラームタイム分
            AddNewToClassInvInternInfo(TransInvInfoTableB, 58, 7, 60)
            'アラームイベント月
            AddNewToClassInvInternInfo(TransInvInfoTableB, 59, 7, 61)
            'アラームイベント火
            AddNewToClassInvInternInfo(TransInvInfoTableB, 60, 7, 62)
            'アラームイベント水
            AddNewToClassInvInternInfo(TransInvInfoTableB, 61, 7, 63)
            'アラームイベント木
            AddNewToClassInvInternInfo(TransInvInfoTableB, 62, 7, 64)
            'アラームイベント金
            AddNewToClassInvInternInfo(TransInvInfoTableB, 63, 7, 65)
            'アラームイベント土
            AddNewToClassInvInternInfo(TransInvInfoTableB, 64, 7, 66)
            'アラームイベント日
            AddNewToClassInvInternInfo(TransInvInfoTableB, 65, 7, 67)

            'アラームON
            AddNewToClassInvInternInfo(TransInvInfoTableB, 66, 8, 68)
            'アラームタイム時
            AddNewToClassInvInternInfo(TransInvInfoTableB, 67, 8, 69)
            'アラームタイム分
            AddNewToClassInvInternInfo(TransInvInfoTableB, 68, 8, 70)
            'アラームイベント月
            AddNewToClassInvInternInfo(TransInvInfoTableB, 69, 8, 71)
            'アラームイベント火
            AddNewToClassInvInternInfo(TransInvInfoTableB, 70, 8, 72)
            'アラームイベント水
            AddNewToClassInvInternInfo(TransInvInfoTableB, 71, 8, 73)
            'アラームイベント木
            AddNewToClassInvInternInfo(TransInvInfoTableB, 72, 8, 74)
            'アラームイベント金
            AddNewToClassInvInternInfo(TransInvInfoTableB, 73, 8, 75)
            'アラームイベント土
            AddNewToClassInvInternInfo(TransInvInfoTableB, 74, 8, 76)
            'アラームイベント日
            AddNewToClassInvInternInfo(TransInvInfoTableB, 75, 8, 77)

            'アラームON
            AddNewToClassInvInternInfo(TransInvInfoTableB, 76, 9, Alarm8Enable)
            'アラームタイム時
            AddNewToClassInvInternInfo(TransInvInfoTableB, 77, 9, Alarm8TimeH)
            'アラームタイム分
            AddNewToClassInvInternInfo(TransInvInfoTableB, Alarm8Enable, 9, Alarm8TimeM)
            'アラームイベント月
            AddNewToClassInvInternInfo(TransInvInfoTableB, Alarm8TimeH, 9, Alarm8EMon)
            'アラームイベント火
            AddNewToClassInvInternInfo(TransInvInfoTableB, Alarm8TimeM, 9, Alarm8ETue)
            'アラームイベント水
            AddNewToClassInvInternInfo(TransInvInfoTableB, Alarm8EMon, 9, Alarm8EWed)
            'アラームイベント木
            AddNewToClassInvInternInfo(TransInvInfoTableB, Alarm8ETue, 9, Alarm8EThr)
            'アラームイベント金
            AddNewToClassInvInternInfo(TransInvInfoTableB, Alarm8EWed, 9, Alarm8EFri)
            'アラームイベント土
            AddNewToClassInvInternInfo(TransInvInfoTableB, Alarm8EThr, 9, Alarm8ESat)
            'アラームイベント日
            AddNewToClassInvInternInfo(TransInvInfoTableB, Alarm8EFri, 9, Alarm8ESun)

            ' From here the row keys are only sequential numbers written as constant names. The
            ' write key and internal number in the last two arguments carry the meaning.
            AddNewToClassInvInternInfo(TransInvInfoTableB, Alarm8ESat, 10, QCLockEnable)
            AddNewToClassInvInternInfo(TransInvInfoTableB, Alarm8ESun, 10, QCLockUseLow)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCLockEnable, 10, QCLockUseNormal)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCLockUseLow, 10, QCLockUseHigh)
            ' The QC alarm values go through write key 11 (command 012) and the color flags
            ' through key 12 (command 014).
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCLockUseNormal, 11, QCAlarmEnable) 'QC Alarm
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCLockUseHigh, 11, QCAlarmLimitPeriod)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCAlarmEnable, 11, QCAlarmWarnTerm)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCAlarmLimitPeriod, 12, ColorUseHigh) 'Color Uasage for Action Category
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCAlarmWarnTerm, 12, ColorUseLow)
            AddNewToClassInvInternInfo(TransInvInfoTableB, ColorUseHigh, 12, ColorUsrDeleted)
            AddNewToClassInvInternInfo(TransInvInfoTableB, ColorUseLow, 12, AutoMeasPeriod)
            ' HCP ID values use write key 17, which sends command 015 with DefMS16, not key 13,
            ' which sends the same command with DefMS13.
            AddNewToClassInvInternInfo(TransInvInfoTableB, ColorUsrDeleted, 17, IDNurseReadEnable)
            AddNewToClassInvInternInfo(TransInvInfoTableB, AutoMeasPeriod, 17, IDNurseRetainEnable)

            AddNewToClassInvInternInfo(TransInvInfoTableB, IDNurseReadEnable, 17, IDNurseMultiDigits)
            AddNewToClassInvInternInfo(TransInvInfoTableB, IDNurseRetainEnable, 17, IDNurseDigit)
            AddNewToClassInvInternInfo(TransInvInfoTableB, IDNurseMultiDigits, 17, IDNurseRetainTime)
            ' Patient ID settings go through write key 18 (command 016).
            AddNewToClassInvInternInfo(TransInvInfoTableB, IDNurseDigit, 18, IDPatientReadEnable)
            AddNewToClassInvInternInfo(TransInvInfoTableB, IDNurseRetainTime, 18, IDPatientDigit)

            ' Order ID settings use write key 20 (command 017) and sensor ID settings key 21
            ' (command 018).
            AddNewToClassInvInternInfo(TransInvInfoTableB, IDPatientReadEnable, 20, IDOrderReadEnable)
            AddNewToClassInvInternInfo(TransInvInfoTableB, IDPatientDigit, 20, IDOrderDigit)

            AddNewToClassInvInternInfo(TransInvInfoTableB, IDOrderReadEnable, 21, IDSensorReadEnable)
            AddNewToClassInvInternInfo(TransInvInfoTableB, IDOrderDigit, 21, IDSensorRetainEnable)
            AddNewToClassInvInternInfo(TransInvInfoTableB, IDSensorReadEnable, 21, IDSensorRetainTime)
            ' IDMissReadCode goes through write key 22 (command 020).
            AddNewToClassInvInternInfo(TransInvInfoTableB, IDSensorRetainEnable, 22, IDMissReadCode)
            ' The normal password and its retain time go through write key 23 and the admin ones
            ' through key 24, both command 021, matching the two read options.
            AddNewToClassInvInternInfo(TransInvInfoTableB, IDSensorRetainTime, 23, PWNormal)
            AddNewToClassInvInternInfo(TransInvInfoTableB, IDMissReadCode, 23, PWNormalRetainTime)
            AddNewToClassInvInternInfo(TransInvInfoTableB, PWNormal, 24, PWAdmin)
            AddNewToClassInvInternInfo(TransInvInfoTableB, PWNormalRetainTime, 24, PWAdminRetainTime)

            ' The temporary-barcode values go through write key 25 (command 024).
            AddNewToClassInvInternInfo(TransInvInfoTableB, PWAdmin, 25, TempBarcodeEnable)
            AddNewToClassInvInternInfo(TransInvInfoTableB, PWAdminRetainTime, 25, TempBarcodeDigit)
            AddNewToClassInvInternInfo(TransInvInfoTableB, TempBarcodeEnable, 25, TempBarcode)
            ' The default HCP name goes through write key 26 (command 123).
            AddNewToClassInvInternInfo(TransInvInfoTableB, TempBarcodeDigit, 26, NurseInfoDefault)

            ' All the patient default values go through write key 27 (command 133), the
            ' 57-character payload.
            AddNewToClassInvInternInfo(TransInvInfoTableB, TempBarcode, 27, PatientInfoDefName)
            AddNewToClassInvInternInfo(TransInvInfoTableB, MeasResultNo, 27, PatientInfoDefNameDisp)
            AddNewToClassInvInternInfo(TransInvInfoTableB, ControlResultNo, 27, PatientInfoDefTZBBH)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultMemNoH, 27, PatientInfoDefTZBBM)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultMemNoN, 27, PatientInfoDefTZABH)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultMemNoL, 27, PatientInfoDefTZABM)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultJudgeH, 27, PatientInfoDefTZBLH)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultJudgeN, 27, PatientInfoDefTZBLM)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultJudgeL, 27, PatientInfoDefTZALH)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultNGOutRangeH, 27, PatientInfoDefTZALM)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultNGOutRangeN, 27, PatientInfoDefTZBDH)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultNGOutRangeL, 27, PatientInfoDefTZBDM)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultNGExpiryH, 27, PatientInfoDefTZADH)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultNGExpiryN, 27, PatientInfoDefTZADM)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultNGExpiryL, 27, PatientInfoDefTZBSH)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultNGNoMeasH, 27, PatientInfoDefTZBSM)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultNGNoMeasN, 27, PatientInfoDefTZMNH)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultNGNoMeasL, 27, PatientInfoDefTZMNM)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultNGQCAlarmH, 27, PatientInfoDefThrLow)
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultNGQCAlarmN, 27, PatientInfoDefThrHigh)
            ' The operation-change values go through write key 29 (command 701).
            AddNewToClassInvInternInfo(TransInvInfoTableB, QCResultNGQCAlarmL, 29, OpeChgInfoMeasEnd)
            AddNewToClassInvInternInfo(TransInvInfoTableB, NurseInfoNo, 29, OpeChgInfoReqUSBConn)
            ' The Douketa values go through write key 19, command 702, the only row that carries
            ' METER_SETTING_SPKBN_1_USER_ID_CHECK.
            AddNewToClassInvInternInfo(TransInvInfoTableB, NurseInfoDefault, 19, DouketaIDUserDigit)
            AddNewToClassInvInternInfo(TransInvInfoTableB, PatientInfoNo, 19, DouketaIDPatientDigit)
            AddNewToClassInvInternInfo(TransInvInfoTableB, PatientInfoDefName, 19, DouketaIDUserChar)
            AddNewToClassInvInternInfo(TransInvInfoTableB, PatientInfoDefNameDisp, 19, DouketaIDPatientChar)
            ' RFIDCommTiming goes through write key 28 (command 703, version "1.00").
            AddNewToClassInvInternInfo(TransInvInfoTableB, PatientInfoDefTZBBH, 28, RFIDCommTiming)
            ' DateDispSetting goes back through write key 1, the command-000 row it is read from.
            AddNewToClassInvInternInfo(TransInvInfoTableB, PatientInfoDefTZBBM, 1, DateDispSetting)
        End With

    End Sub

    ''' <summary>
    ''' Builds the write rows; the argument order after the table is key, command, length, default
    ''' payload, version, special code.
    ''' </summary>
    Private Sub InitWriteMeterSettinTableB()
        ' A new dictionary on each call, so a repeated key inside this routine makes Add throw.
        MeterSettingWriteTableB = New Dictionary(Of Integer, ClassWriteMeterSetting)
        ' Key 1 sends command 000 with the 5-character default DefMS01.
        With MeterSettingWriteTableB
            'CmdIdMeter000 時刻設定
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 1, CmdIdMeter000, 5, DefMS01, METER_VERSION_0_62, 0)

            'CmdIdMeter010 システム設定
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 2, CmdIdMeter010, 8, DefMS02, METER_VERSION_0_62, 0) '普段使い
            ' Keys 2 to 9 all send command 010 with 8 characters; only their defaults differ.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 3, CmdIdMeter010, 8, DefMS03, METER_VERSION_0_62, 0) '管理者
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 4, CmdIdMeter010, 8, DefMS04, METER_VERSION_0_62, 0)
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 5, CmdIdMeter010, 8, DefMS05, METER_VERSION_0_62, 0)
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 6, CmdIdMeter010, 8, DefMS06, METER_VERSION_0_62, 0)
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 7, CmdIdMeter010, 8, DefMS07, METER_VERSION_0_62, 0) 'CmdIdMeter010 システム設定
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 8, CmdIdMeter010, 8, DefMS08, METER_VERSION_0_62, 0)
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 9, CmdIdMeter010, 8, DefMS09, METER_VERSION_0_62, 0)

            ' Keys 10 to 12 are the 3-character commands 011, 012 and 014.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 10, CmdIdMeter011, 3, DefMS10, METER_VERSION_0_62, 0) '個体識別：患者ID桁数
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 11, CmdIdMeter012, 3, DefMS11, METER_VERSION_0_62, 0)
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 12, CmdIdMeter014, 3, DefMS12, METER_VERSION_0_62, 0)
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 13, CmdIdMeter015, 7, DefMS13, METER_VERSION_0_62, 0)
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 14, CmdIdMeter016, 5, DefMS14, METER_VERSION_0_62, 0) 'アラーム１
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 15, CmdIdMeter017, 5, DefMS15, METER_VERSION_0_62, 0) 'アラーム２
            ' Key 16 sends command 702 with DefMS27 under version "1.00". TransInvInfoTableB
            ' points at key 19 for 702 instead.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 16, CmdIdMeter702, 7, DefMS27, METER_VERSION_1_00, 0)
            ' Keys 18 and 20 are added before 17 and 19; this does not matter to lookups by key.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 18, CmdIdMeter016, 5, DefMS17, METER_VERSION_0_62, 0) 'アラーム４
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 20, CmdIdMeter017, 5, DefMS19, METER_VERSION_0_62, 0) 'アラーム５

            ' Key 17 sends command 015 with DefMS16. It is the write row that TransInvInfoTableB
            ' gives for the HCP ID values.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 17, CmdIdMeter015, 7, DefMS16, METER_VERSION_0_62, 0) 'アラーム３
            ' Same command and default as key 16, but it carries special code 1 and is the row
            ' TransInvInfoTableB uses for the Douketa values.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 19, CmdIdMeter702, 7, DefMS27, METER_VERSION_1_00, METER_SETTING_SPKBN_1_USER_ID_CHECK) ' ●●アラーム３のﾀｲﾐﾝｸﾞのバグの為 Ver1.00ではﾃﾞﾌｫﾙﾄ値をｺﾏﾝﾄﾞ「014」ﾃﾞｰﾀから「702」ﾃﾞｰﾀに変更しOFF表示指定for仕様書１-Ｂ
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 21, CmdIdMeter018, 5, DefMS18, METER_VERSION_0_62, 0) 'アラーム６

            ' Key 22 sends the 2-character command 020.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 22, CmdIdMeter020, 2, DefMS20, METER_VERSION_0_62, 0)
            ' Keys 23 and 24 both send command 021; their defaults differ only in the first
            ' character.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 23, CmdIdMeter021, 11, DefMS21, METER_VERSION_0_62, 0) '個体識別ID１
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 24, CmdIdMeter021, 11, DefMS22, METER_VERSION_0_62, 0) '個体識別ID２
            ' Key 25 sends command 024 with the 21-character DefMS23.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 25, CmdIdMeter024, 21, DefMS23, METER_VERSION_0_62, 0) 'パスワード

            ' Keys 26 and 27 send commands 123 and 133 with lengths 16 and 57.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 26, CmdIdMeter123, 16, DefMS24, METER_VERSION_0_62, 0) '仮バーコード
            ' The 57-character payload covers every patient-default span read from the same
            ' command.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 27, CmdIdMeter133, 57, DefMS25, METER_VERSION_0_62, 0)
            ' Key 28 sends command 703 under version "1.00" and reuses the 3-character DefMS12.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 28, CmdIdMeter703, 3, DefMS12, METER_VERSION_1_00, 0) 'Therm-Type入力開始 仕様書‐D2

            ' Key 29 sends command 701 under version "0.62", also with DefMS12.
            AddNewToClassWriteMeterSetting(MeterSettingWriteTableB, 29, CmdIdMeter701, 3, DefMS12, METER_VERSION_0_62, 0) 'Operation Change 
        End With

    End Sub


    ''' <summary>
    ''' Appends the combo boxes that must have a selection. The names must match the form's control
    ''' names used in DispInfoTableA.
    ''' </summary>
    Private Sub InitComboBoxCheckList()
        ' Entries are appended in call order from index 1, so this is the order in which the
        ' checks are stored.
        AddComboBoxCheckList("cmbbBuzzVol", "Buzzer sound volume is not set.") 'ブザー音量
        AddComboBoxCheckList("cmbbLightLevel", "Lighting setting is not selected.") '輝度(ﾓｰﾄﾞ)
        AddComboBoxCheckList("cmbbTimeZoneBBH", "Patient information default time zone (before breakfast, hour) is not set.") '初期値(BB)時間帯H
        AddComboBoxCheckList("cmbbTimeZoneBBM", "Patient information default time zone (before breakfast, minute) is not set.") '初期値(BB)時間帯Min
        AddComboBoxCheckList("cmbbTimeZoneABH", "Patient information default time zone (after breakfast, hour) is not set.") '初期値(AB)時間帯H
        AddComboBoxCheckList("cmbbTimeZoneABM", "Patient information default time zone (after breakfast, minute) is not set.") '初期値(AB)時間帯Min
        AddComboBoxCheckList("cmbbTimeZoneBLH", "Patient information default time zone (before lunch, hour) is not set.") '初期値(BL)時間帯H
        AddComboBoxCheckList("cmbbTimeZoneBLM", "Patient information default time zone (before lunch, minute) is not set.") '初期値(BL)時間帯Min
        AddComboBoxCheckList("cmbbTimeZoneALH", "Patient information default time zone (after lunch, hour) is not set.") '初期値(AL)時間帯H
        AddComboBoxCheckList("cmbbTimeZoneALM", "Patient information default time zone (after lunch, minute) is not set.") '初期値(AL)時間帯Min
        AddComboBoxCheckList("cmbbTimeZoneBDH", "Patient information default time zone (before dinner, hour) is not set.") '初期値(BD)時間帯H
        AddComboBoxCheckList("cmbbTimeZoneBDM", "Patient information default time zone (before dinner, minute) is not set.") '初期値(BD)時間帯Min
        AddComboBoxCheckList("cmbbTimeZoneADH", "Patient information default time zone (after dinner, hour) is not set.") '初期値(AD)時間帯H
        AddComboBoxCheckList("cmbbTimeZoneADM", "Patient information default time zone (after dinner, minute) is not set.") '初期値(AD)時間帯Min
        AddComboBoxCheckList("cmbbTimeZoneBSH", "Patient information default time zone (before bed, hour) is not set.") '初期値(BS)時間帯H
        ' Each alarm and time-zone combo pair gets one message for the hour and one for the
        ' minute.
        AddComboBoxCheckList("cmbbTimeZoneBSM", "Patient information default time zone (before bed, minute)) is not set.") '初期値(BS)時間帯Min
        AddComboBoxCheckList("cmbbTimeZoneMNH", "Patient information default time zone (nighttime, hour)) is not set.") '初期値(MN)時間帯H
        AddComboBoxCheckList("cmbbTimeZoneMNM", "Patient information default time zone (nighttime, minute)) is not set.") '初期値(MN)時間帯Min
        AddComboBoxCheckList("cmbbAlm1TimeH", "Time (hour) of Alarm 1 is not set.") 'アラームタイム時
        AddComboBoxCheckList("cmbbAlm1TimeM", "Time (minute) of Alarm 1 is not set.") 'アラームタイム分
        AddComboBoxCheckList("cmbbAlm2TimeH", "Time (hour) of Alarm 2 is not set.") 'アラームタイム時
        AddComboBoxCheckList("cmbbAlm2TimeM", "Time (minute) of Alarm 2 is not set.") 'アラームタイム分
        AddComboBoxCheckList("cmbbAlm3TimeH", "Time (hour) of Alarm 3 is not set.") 'アラームタイム時
        AddComboBoxCheckList("cmbbAlm3TimeM", "Time (minute) of Alarm 3 is not set.") 'アラームタイム分
        AddComboBoxCheckList("cmbbAlm4TimeH", "Time (hour) of Alarm 4 is not set.") 'アラームタイム時
        AddComboBoxCheckList("cmbbAlm4TimeM", "Time (minute) of Alarm 4 is not set.") 'アラームタイム分
        AddComboBoxCheckList("cmbbAlm5TimeH", "Time (hour) of Alarm 5 is not set.") 'アラームタイム時
        AddComboBoxCheckList("cmbbAlm5TimeM", "Time (minute) of Alarm 5 is not set.") 'アラームタイム分
        AddComboBoxCheckList("cmbbAlm6TimeH", "Time (hour) of Alarm 6 is not set.") 'アラームタイム時
        AddComboBoxCheckList("cmbbAlm6TimeM", "Time (minute) of Alarm 6 is not set.") 'アラームタイム分
        AddComboBoxCheckList("cmbbAlm7TimeH", "Time (hour) of Alarm 7 is not set.") 'アラームタイム時
        AddComboBoxCheckList("cmbbAlm7TimeM", "Time (minute) of Alarm 7 is not set.") 'アラームタイム分
        AddComboBoxCheckList("cmbbAlm8TimeH", "Time (hour) of Alarm 8 is not set.") 'アラームタイム時
        AddComboBoxCheckList("cmbbAlm8TimeM", "Time (minute) of Alarm 8 is not set.") 'アラームタイム分
    End Sub

    ''' <summary>
    ''' Appends one entry at the end of ComboBoxCheckList.
    ''' </summary>
    Private Sub AddComboBoxCheckList(ByVal strComboBox As String, ByVal strErrMsg As String)
        Dim intLastNo As Integer

        ' The current length becomes the new index. On the first call the array has one slot, so
        ' the entry goes to index 1 and the array grows to 2.
        intLastNo = ComboBoxCheckList.Count
        ' Array.Resize makes a larger copy and replaces the module field, so every append copies
        ' the whole array.
        Array.Resize(ComboBoxCheckList, ComboBoxCheckList.Count + 1)
        ComboBoxCheckList(intLastNo).strComboBox = strComboBox
        ComboBoxCheckList(intLastNo).strErrMsg = strErrMsg
    End Sub

    ''' <summary>
    ''' Appends the text-box rules. The limits 7, 15 and 16 match the database column widths for
    ''' passwords, default names and the barcode.
    ''' </summary>
    Private Sub InitTextBoxCheckList()
        ' Type 1 with length 7 for both passwords.
        AddTextBoxCheckList("txtPassWordNormal", 7, 1, "Usual password is not correct. Enter 7 digits.") '普段使い用パスワード
        AddTextBoxCheckList("txtPassWordAdmin", 7, 1, "Administrator password is not correct. Enter 7 digits.") '管理者用パスワード
        AddTextBoxCheckList("txtIDNurseInfoDefault", 15, 0, "HCP name in HCP information initial values is too long.") 'ID看護師初期値
        ' A second entry for the same box, with type 2 and its own message.
        AddTextBoxCheckList("txtIDNurseInfoDefault", 15, 2, "HCP name in HCP information initial values contains unusable characters (double-byte characters).") 'ID看護師初期値
        AddTextBoxCheckList("txtPatientTempName", 15, 0, "HCP name in patient information initial values is too long.")
        AddTextBoxCheckList("txtPatientTempName", 15, 2, "HCP name in patient information initial values contains unusable characters (double-byte characters).")
        AddTextBoxCheckList("txtTempBarCodeSensor", 16, 0, "Temporary use barcode (sensor) is too long.")
        ' Type 3 is used only for the temporary barcode.
        AddTextBoxCheckList("txtTempBarCodeSensor", 16, 3, "Temporary use barcode (sensor) contains characters except one-byte alphanumeric characters and symbols (+,-,/).")

    End Sub

    ''' <summary>
    ''' Appends one text-box rule at the end of TextBoxChekckList.
    ''' </summary>
    Private Sub AddTextBoxCheckList(ByVal strTextBox As String, ByVal intMaxLength As Integer, ByVal intType As Integer, ByVal strErrMsg As String)
        Dim intLastNo As Integer

        ' The length before resizing is the index of the new slot, so entries start at 1.
        intLastNo = TextBoxChekckList.Count
        Array.Resize(TextBoxChekckList, intLastNo + 1)
        TextBoxChekckList(intLastNo).strTextBox = strTextBox
        TextBoxChekckList(intLastNo).intMaxLength = intMaxLength
        TextBoxChekckList(intLastNo).intType = intType
        TextBoxChekckList(intLastNo).strErrMsg = strErrMsg

    End Sub

    ''' <summary>
    ''' Appends the 77 database columns. Their order must match DBBrightness to DBDateDispSetting,
    ''' because those constants are used as indexes into this array.
    ''' </summary>
    Private Sub InitDBMeterSettingInfo()
        ' Entry 1; each second argument becomes a CHAR width.
        AddDBMeteSettingInfo("Brightness", 1)
        AddDBMeteSettingInfo("BuzzerVol", 1)
        AddDBMeteSettingInfo("BuzzerTone", 1)
        AddDBMeteSettingInfo("Unit", 1)
        AddDBMeteSettingInfo("DateFormat", 1)
        AddDBMeteSettingInfo("Alarm1Enable", 1)
        ' Width 4 holds the 2-digit hour and 2-digit minute that TransInternToDBDataTable puts
        ' here with transform code 2.
        AddDBMeteSettingInfo("Alarm1Time", 4)
        ' Width 7 holds one flag per day, Monday to Sunday, as sub-codes 1 to 7 of transform code
        ' 3.
        AddDBMeteSettingInfo("Alarm1PerDay", 7)
        AddDBMeteSettingInfo("Alarm2Enable", 1)
        AddDBMeteSettingInfo("Alarm2Time", 4)
        AddDBMeteSettingInfo("Alarm2PerDay", 7)
        AddDBMeteSettingInfo("Alarm3Enable", 1)
        AddDBMeteSettingInfo("Alarm3Time", 4)
        AddDBMeteSettingInfo("Alarm3PerDay", 7)
        AddDBMeteSettingInfo("Alarm4Enable", 1)
        AddDBMeteSettingInfo("Alarm4Time", 4)
        AddDBMeteSettingInfo("Alarm4PerDay", 7)
        AddDBMeteSettingInfo("Alarm5Enable", 1)
        AddDBMeteSettingInfo("Alarm5Time", 4)
        AddDBMeteSettingInfo("Alarm5PerDay", 7)
        AddDBMeteSettingInfo("Alarm6Enable", 1)
        AddDBMeteSettingInfo("Alarm6Time", 4)
        AddDBMeteSettingInfo("Alarm6PerDay", 7)
        AddDBMeteSettingInfo("Alarm7Enable", 1)
        AddDBMeteSettingInfo("Alarm7Time", 4)
        AddDBMeteSettingInfo("Alarm7PerDay", 7)
        AddDBMeteSettingInfo("Alarm8Enable", 1)
        AddDBMeteSettingInfo("Alarm8Time", 4)
        AddDBMeteSettingInfo("Alarm8PerDay", 7)
        AddDBMeteSettingInfo("QCLockEnable", 1)
        ' Width 3 for the three QC lock use flags.
        AddDBMeteSettingInfo("QCLockUse", 3)
        AddDBMeteSettingInfo("QCAlarmEnable", 1)
        AddDBMeteSettingInfo("QCAlarmLimitPeriod", 1)
        AddDBMeteSettingInfo("QCAlarmWarnTerm", 1)
        AddDBMeteSettingInfo("ColorUse", 3)
        AddDBMeteSettingInfo("AutoMeasPeriod", 1)
        AddDBMeteSettingInfo("IDNurseReadEnable", 1)
        AddDBMeteSettingInfo("IDNurseRetainEnable", 1)
        AddDBMeteSettingInfo("IDNurseMultiDigits", 1)
        AddDBMeteSettingInfo("IDNurseDigit", 2)
        AddDBMeteSettingInfo("IDNurseRetainTime", 2)
        AddDBMeteSettingInfo("IDPatientReadEnable", 1)
        AddDBMeteSettingInfo("IDPatientDigit", 2)
        AddDBMeteSettingInfo("IDOrderReadEnable", 1)
        AddDBMeteSettingInfo("IDOrderDigit", 2)
        AddDBMeteSettingInfo("IDSensorReadEnable", 1)
        AddDBMeteSettingInfo("IDSensorRetainEnable", 1)
        AddDBMeteSettingInfo("IDSensorRetainTime", 2)
        AddDBMeteSettingInfo("IDMissReadCode", 1)
        ' Width 7 matches the 7-character password read span and the text-box limit of 7.
        AddDBMeteSettingInfo("PWNormal", 7)
        AddDBMeteSettingInfo("PWNormalRetainTime", 2)
        AddDBMeteSettingInfo("PWAdmin", 7)
        AddDBMeteSettingInfo("PWAdminRetainTime", 2)
        AddDBMeteSettingInfo("TempBarcodeEnable", 1)
        AddDBMeteSettingInfo("TempBarcodeDigit", 16)
        AddDBMeteSettingInfo("TempBarcode", 16)
        AddDBMeteSettingInfo("NurseInfoDefault", 15)
        AddDBMeteSettingInfo("PatientInfoDefName", 15)
        AddDBMeteSettingInfo("PatientInfoDefNameDisp", 1)
        ' The eight patient time-zone columns are width 4, with hour and minute packed as for
        ' alarm times.
        AddDBMeteSettingInfo("PatientInfoDefTZBB", 4)
        AddDBMeteSettingInfo("PatientInfoDefTZAB", 4)
        AddDBMeteSettingInfo("PatientInfoDefTZBL", 4)
        AddDBMeteSettingInfo("PatientInfoDefTZAL", 4)
        AddDBMeteSettingInfo("PatientInfoDefTZBD", 4)
        AddDBMeteSettingInfo("PatientInfoDefTZAD", 4)
        AddDBMeteSettingInfo("PatientInfoDefTZBS", 4)
        AddDBMeteSettingInfo("PatientInfoDefTZMN", 4)
        AddDBMeteSettingInfo("PatientInfoDefThrLow", 3)
        AddDBMeteSettingInfo("PatientInfoDefThrHigh", 3)
        AddDBMeteSettingInfo("OpeChgInfoMeasEnd", 1)
        AddDBMeteSettingInfo("OpeChgInfoReqUSBConn", 1)
        AddDBMeteSettingInfo("DouketaIDUserDigit", 2)
        AddDBMeteSettingInfo("DouketaIDPatientDigit", 2)
        AddDBMeteSettingInfo("DouketaUserChar", 1)
        AddDBMeteSettingInfo("DouketaPatientChar", 1)
        AddDBMeteSettingInfo("RFIDCommTiming", 1)
        AddDBMeteSettingInfo("DateDispSetting", 1)
    End Sub

    ''' <summary>
    ''' Appends one column definition at the end of DBMeterSettingTableInfo.
    ''' </summary>
    Private Sub AddDBMeteSettingInfo(ByVal strColumnName As String, ByVal intColumnNo As Integer)
        Dim intLastNo As Integer

        ' The length before resizing is the new index, so Brightness lands at 1, matching
        ' DBBrightness.
        intLastNo = DBMeterSettingTableInfo.Count
        Array.Resize(DBMeterSettingTableInfo, intLastNo + 1)
        DBMeterSettingTableInfo(intLastNo).strColumnName = strColumnName
        DBMeterSettingTableInfo(intLastNo).intColumnNo = intColumnNo
    End Sub

    ''' <summary>
    ''' Builds the CREATE TABLE text from DBMeterSettingTableInfo and stores it in
    ''' strSQLCreateSettingTable. The result starts "CREATE TABLE INF_POCT_SETUP (Id INT PRIMARY KEY
    ''' , Brightness CHAR(1), BuzzerVol CHAR(1)".
    ''' </summary>
    Private Sub InitSQLCreateSettingTable()

        Dim i As Integer

        ' Starts with an Id primary-key column; every later column is appended after a ", "
        ' separator.
        strSQLCreateSettingTable = "CREATE TABLE" & " " & DBMeterSettingTableName & " " & "(Id INT PRIMARY KEY "

        ' Starts at 1 to skip the empty slot 0 and stops at the last index, Count − 1.
        For i = 1 To DBMeterSettingTableInfo.Count - 1
            ' Format with "#0" writes the width with at least one digit, so 7 becomes "7" and 16
            ' becomes "16".
            strSQLCreateSettingTable = strSQLCreateSettingTable & ", " & DBMeterSettingTableInfo(i).strColumnName & " " & "CHAR(" & _
            Format(DBMeterSettingTableInfo(i).intColumnNo, "#0") & ")"
        Next

        ' Closes the column list; the statement has no trailing semicolon.
        strSQLCreateSettingTable = strSQLCreateSettingTable & ")"


    End Sub

    ''' <summary>
    ''' Appends the mapping from internal number to database column. The argument order is internal
    ''' number, column number, transform code, sub-code.
    ''' </summary>
    Private Sub InitTransInternToDBDataTable()
        '内部
        AddTransToDBData(1, 1, 1, 1)
        ' Buzzer volume to date format copy one value each into columns 2 to 5.
        AddTransToDBData(2, 2, 1, 1)
        AddTransToDBData(3, 3, 1, 1)
        AddTransToDBData(4, 4, 1, 1)
        AddTransToDBData(5, 5, 1, 1)
        ' Internal 8 (Alarm1Enable) goes to column 6; internal numbers 6 and 7 have no column.
        AddTransToDBData(8, 6, 1, 1)
        ' Alarm 1's hour (9) and minute (10) both go to column 7, Alarm1Time CHAR(4), as part 1
        ' and part 2.
        AddTransToDBData(9, 7, 2, 1) 'アラームタイムをHとMにわける
        AddTransToDBData(10, 7, 2, 2)
        ' Internal 11 to 17 fill the seven places of column 8, Alarm1PerDay CHAR(7), from Monday
        ' (1) to Sunday (7).
        AddTransToDBData(11, 8, 3, 1) 'アラームのｲﾍﾞﾝﾄを7桁にする
        AddTransToDBData(12, 8, 3, 2)
        AddTransToDBData(13, 8, 3, 3)
        AddTransToDBData(14, 8, 3, 4)
        AddTransToDBData(15, 8, 3, 5)
        AddTransToDBData(16, 8, 3, 6)
        AddTransToDBData(17, 8, 3, 7)
        AddTransToDBData(18, 9, 1, 1)
        AddTransToDBData(19, 10, 2, 1) 'アラームタイムをHとMにわける
        AddTransToDBData(20, 10, 2, 2)
        AddTransToDBData(21, 11, 3, 1) 'アラームのｲﾍﾞﾝﾄを7桁にする
        AddTransToDBData(22, 11, 3, 2)
        AddTransToDBData(23, 11, 3, 3)
        AddTransToDBData(24, 11, 3, 4)
        AddTransToDBData(25, 11, 3, 5)
        AddTransToDBData(26, 11, 3, 6)
        AddTransToDBData(27, 11, 3, 7)
        AddTransToDBData(28, 12, 1, 1)
        AddTransToDBData(29, 13, 2, 1) 'アラームタイムをHとMにわける
        AddTransToDBData(30, 13, 2, 2)
        AddTransToDBData(31, 14, 3, 1) 'アラームのｲﾍﾞﾝﾄを7桁にする
        AddTransToDBData(32, 14, 3, 2)
        AddTransToDBData(33, 14, 3, 3)
        AddTransToDBData(34, 14, 3, 4)
        AddTransToDBData(35, 14, 3, 5)
        AddTransToDBData(36, 14, 3, 6)
        AddTransToDBData(37, 14, 3, 7)
        AddTransToDBData(38, 15, 1, 1)
        AddTransToDBData(39, 16, 2, 1) 'アラームタイムをHとMにわける
        AddTransToDBData(40, 16, 2, 2)
        AddTransToDBData(41, 17, 3, 1) 'アラームのｲﾍﾞﾝﾄを7桁にする
        AddTransToDBData(42, 17, 3, 2)
        AddTransToDBData(43, 17, 3, 3)
        AddTransToDBData(44, 17, 3, 4)
        AddTransToDBData(45, 17, 3, 5)
        AddTransToDBData(46, 17, 3, 6)
        AddTransToDBData(47, 17, 3, 7)
        AddTransToDBData(48, 18, 1, 1)
        AddTransToDBData(49, 19, 2, 1) 'アラームタイムをHとMにわける
        AddTransToDBData(50, 19, 2, 2)
        AddTransToDBData(51, 20, 3, 1) 'アラームのｲﾍﾞﾝﾄを7桁にする
        AddTransToDBData(52, 20, 3, 2)
        AddTransToDBData(53, 20, 3, 3)
        AddTransToDBData(54, 20, 3, 4)
        AddTransToDBData(55, 20, 3, 5)
        AddTransToDBData(56, 20, 3, 6)
        AddTransToDBData(57, 20, 3, 7)
        AddTransToDBData(58, 21, 1, 1)
        AddTransToDBData(59, 22, 2, 1) 'アラームタイムをHとMにわける
        AddTransToDBData(60, 22, 2, 2)
        AddTransToDBData(61, 23, 3, 1) 'アラームのｲﾍﾞﾝﾄを7桁にする
        AddTransToDBData(62, 23, 3, 2)
        AddTransToDBData(63, 23, 3, 3)
        AddTransToDBData(64, 23, 3, 4)
        AddTransToDBData(65, 23, 3, 5)
        AddTransToDBData(66, 23, 3, 6)
        AddTransToDBData(67, 23, 3, 7)
        AddTransToDBData(68, 24, 1, 1)
        AddTransToDBData(69, 25, 2, 1) 'アラームタイムをHとMにわける
        AddTransToDBData(70, 25, 2, 2)
        AddTransToDBData(71, 26, 3, 1) 'アラームのｲﾍﾞﾝﾄを7桁にする
        AddTransToDBData(72, 26, 3, 2)
        AddTransToDBData(73, 26, 3, 3)
        AddTransToDBData(74, 26, 3, 4)
        AddTransToDBData(75, 26, 3, 5)
        AddTransToDBData(76, 26, 3, 6)
        AddTransToDBData(77, 26, 3, 7)
        ' Alarm 8 uses columns 27 to 29 with the same three transform codes.
        AddTransToDBData(Alarm8Enable, 27, 1, 1)
        AddTransToDBData(Alarm8TimeH, 28, 2, 1) 'アラームタイムをHとMにわける
        AddTransToDBData(Alarm8TimeM, 28, 2, 2)
        AddTransToDBData(Alarm8EMon, 29, 3, 1) 'アラームのｲﾍﾞﾝﾄを7桁にする
        AddTransToDBData(Alarm8ETue, 29, 3, 2)
        AddTransToDBData(Alarm8EWed, 29, 3, 3)
        AddTransToDBData(Alarm8EThr, 29, 3, 4)
        AddTransToDBData(Alarm8EFri, 29, 3, 5)
        AddTransToDBData(Alarm8ESat, 29, 3, 6)
        AddTransToDBData(Alarm8ESun, 29, 3, 7)
        AddTransToDBData(QCLockEnable, 30, 1, 1)
        ' The three QC lock use flags fill column 31 with transform code 4, parts 1 to 3.
        AddTransToDBData(QCLockUseLow, 31, 4, 1)
        AddTransToDBData(QCLockUseNormal, 31, 4, 2)
        AddTransToDBData(QCLockUseHigh, 31, 4, 3)
        AddTransToDBData(QCAlarmEnable, 32, 1, 1)
        AddTransToDBData(QCAlarmLimitPeriod, 33, 1, 1)
        AddTransToDBData(QCAlarmWarnTerm, 34, 1, 1)
        ' The three color flags share column 35 in the same way; AutoMeasPeriod gets column 36 of
        ' its own.
        AddTransToDBData(ColorUseHigh, 35, 4, 1)
        AddTransToDBData(ColorUseLow, 35, 4, 2)
        AddTransToDBData(ColorUsrDeleted, 35, 4, 3)
        AddTransToDBData(AutoMeasPeriod, 36, 1, 1)
        AddTransToDBData(IDNurseReadEnable, 37, 1, 1)
        AddTransToDBData(IDNurseRetainEnable, 38, 1, 1)
        AddTransToDBData(IDNurseMultiDigits, 39, 1, 1)
        AddTransToDBData(IDNurseDigit, 40, 1, 1)
        AddTransToDBData(IDNurseRetainTime, 41, 1, 1)
        AddTransToDBData(IDPatientReadEnable, 42, 1, 1)
        AddTransToDBData(IDPatientDigit, 43, 1, 1)
        AddTransToDBData(IDOrderReadEnable, 44, 1, 1)
        AddTransToDBData(IDOrderDigit, 45, 1, 1)
        AddTransToDBData(IDSensorReadEnable, 46, 1, 1)
        AddTransToDBData(IDSensorRetainEnable, 47, 1, 1)
        AddTransToDBData(IDSensorRetainTime, 48, 1, 1)
        AddTransToDBData(IDMissReadCode, 49, 1, 1)
        AddTransToDBData(PWNormal, 50, 1, 1)
        AddTransToDBData(PWNormalRetainTime, 51, 1, 1)
        AddTransToDBData(PWAdmin, 52, 1, 1)
        AddTransToDBData(PWAdminRetainTime, 53, 1, 1)
        AddTransToDBData(TempBarcodeEnable, 54, 1, 1)
        AddTransToDBData(TempBarcodeDigit, 55, 1, 1)
        AddTransToDBData(TempBarcode, 56, 1, 1)
        AddTransToDBData(NurseInfoDefault, 57, 1, 1)
        AddTransToDBData(PatientInfoDefName, 58, 1, 1)
        AddTransToDBData(PatientInfoDefNameDisp, 59, 1, 1)
        ' Each time zone's hour and minute share one column with transform code 2, the same
        ' packing used for alarm times.
        AddTransToDBData(PatientInfoDefTZBBH, 60, 2, 1)
        AddTransToDBData(PatientInfoDefTZBBM, 60, 2, 2)
        AddTransToDBData(PatientInfoDefTZABH, 61, 2, 1)
        AddTransToDBData(PatientInfoDefTZABM, 61, 2, 2)
        AddTransToDBData(PatientInfoDefTZBLH, 62, 2, 1)
        AddTransToDBData(PatientInfoDefTZBLM, 62, 2, 2)
        AddTransToDBData(PatientInfoDefTZALH, 63, 2, 1)
        AddTransToDBData(PatientInfoDefTZALM, 63, 2, 2)
        AddTransToDBData(PatientInfoDefTZBDH, 64, 2, 1)
        AddTransToDBData(PatientInfoDefTZBDM, 64, 2, 2)
        AddTransToDBData(PatientInfoDefTZADH, 65, 2, 1)
        AddTransToDBData(PatientInfoDefTZADM, 65, 2, 2)
        AddTransToDBData(PatientInfoDefTZBSH, 66, 2, 1)
        AddTransToDBData(PatientInfoDefTZBSM, 66, 2, 2)
        AddTransToDBData(PatientInfoDefTZMNH, 67, 2, 1)
        AddTransToDBData(PatientInfoDefTZMNM, 67, 2, 2)
        ' From the thresholds to DateDispSetting each value has its own column with code 1.
        AddTransToDBData(PatientInfoDefThrLow, 68, 1, 1)
        AddTransToDBData(PatientInfoDefThrHigh, 69, 1, 1)
        AddTransToDBData(OpeChgInfoMeasEnd, 70, 1, 1)
        AddTransToDBData(OpeChgInfoReqUSBConn, 71, 1, 1)
        AddTransToDBData(DouketaIDUserDigit, 72, 1, 1)
        AddTransToDBData(DouketaIDPatientDigit, 73, 1, 1)
        AddTransToDBData(DouketaIDUserChar, 74, 1, 1)
        AddTransToDBData(DouketaIDPatientChar, 75, 1, 1)
        AddTransToDBData(RFIDCommTiming, 76, 1, 1)
        AddTransToDBData(DateDispSetting, 77, 1, 1)

    End Sub

    ''' <summary>
    ''' Appends one mapping entry at the end of TransInternToDBDataTable.
    ''' </summary>
    Private Sub AddTransToDBData(ByVal intIntenalDataNo As Integer, ByVal intDBDataNo As Integer, ByVal intTRanseCode As Integer, ByVal intTSubCode As Integer)
        Dim intLastNo As Integer
        ' The length before resizing becomes the new index, so the first entry lands at 1.
        intLastNo = TransInternToDBDataTable.Count

        ' Resize copies the array and replaces the module field with the larger one.
        Array.Resize(TransInternToDBDataTable, intLastNo + 1)
        TransInternToDBDataTable(intLastNo).intIntenalDataNo = intIntenalDataNo
        TransInternToDBDataTable(intLastNo).intDBDataNo = intDBDataNo
        TransInternToDBDataTable(intLastNo).intTRanseCode = intTRanseCode
        TransInternToDBDataTable(intLastNo).intTSubCode = intTSubCode

    End Sub

    '************ソート順キー作成****************************************
    Friend Function strMakeSortKey(ByVal strKeyName As String) As String
        ' Builds a key by replacing each character with its three-digit DicSort code. Every code
        ' has exactly three digits, so comparing two keys as strings compares them code by code.
        ' For example "A" gives "058", which sorts before "a" ("084") and before "0" ("110").
        Dim strMakeKey As String = ""
        Dim LCnt As Integer

        ' Runs over every character; an empty string returns "". A Nothing argument throws
        ' NullReferenceException at .Length, outside the Try.
        For LCnt = 1 To strKeyName.Length
            Try
                ' Chars is zero-based, hence LCnt − 1. Lookup is case-sensitive, so "A" and "a"
                ' get different codes.
                strMakeKey = strMakeKey & DicSort(strKeyName(LCnt - 1).ToString)
            Catch ex As Exception
                ' A character not in DicSort throws KeyNotFoundException, and the code for a space
                ' ("120") is used instead, so unknown characters sort with spaces, after
                ' everything else. If DicSort is Nothing, this fallback lookup also throws and
                ' leaves the function.
                strMakeKey = strMakeKey & DicSort(" ")
            End Try
        Next

        ' The result has three digits per input character: "Ab" becomes "058085".
        Return strMakeKey

    End Function

    ''' <summary>
    ''' Fills the character-to-code table that strMakeSortKey uses. The codes run from 000 to 120 in
    ''' the order they are added.
    ''' </summary>
    Private Sub InitDicSort()

        ' A new dictionary on each call; a character added twice would make Add throw.
        DicSort = New Dictionary(Of String, String)

        ' Half-width katakana come first, 000 to 057. Some codes reuse the CmdIdMeter constants
        ' only because they hold the same three-digit text.
        DicSort.Add("ｱ", CmdIdMeter000)
        DicSort.Add("ｲ", CmdIdMeter001)
        DicSort.Add("ｳ", CmdIdMeter002)
        DicSort.Add("ｴ", CmdIdMeter003)
        DicSort.Add("ｵ", CmdIdMeter004)
        ' A literal is used wherever no command constant has that value.
        DicSort.Add("ｶ", "005")
        DicSort.Add("ｷ", "006")
        DicSort.Add("ｸ", CmdIdMeter007)
        DicSort.Add("ｹ", CmdIdMeter008)
        DicSort.Add("ｺ", CmdIdMeter009)
        DicSort.Add("ｻ", CmdIdMeter010)
        DicSort.Add("ｼ", CmdIdMeter011)
        DicSort.Add("ｽ", CmdIdMeter012)
        DicSort.Add("ｾ", "013")
        DicSort.Add("ｿ", CmdIdMeter014)
        DicSort.Add("ﾀ", CmdIdMeter015)
        DicSort.Add("ﾁ", CmdIdMeter016)
        DicSort.Add("ﾂ", CmdIdMeter017)
        DicSort.Add("ﾃ", CmdIdMeter018)
        DicSort.Add("ﾄ", CmdIdMeter019)
        DicSort.Add("ﾅ", CmdIdMeter020)
        DicSort.Add("ﾆ", CmdIdMeter021)
        DicSort.Add("ﾇ", CmdIdMeter022)
        DicSort.Add("ﾈ", CmdIdMeter023)
        DicSort.Add("ﾉ", CmdIdMeter024)
        DicSort.Add("ﾊ", "025")
        DicSort.Add("ﾋ", CmdIdMeter026)
        DicSort.Add("ﾌ", "027")
        DicSort.Add("ﾍ", "028")
        DicSort.Add("ﾎ", "029")
        DicSort.Add("ﾏ", "030")
        DicSort.Add("ﾐ", "031")
        DicSort.Add("ﾑ", "032")
        DicSort.Add("ﾒ", "033")
        DicSort.Add("ﾓ", "034")
        DicSort.Add("ﾔ", "035")
        DicSort.Add("ﾕ", "036")
        DicSort.Add("ﾖ", "037")
        DicSort.Add("ﾗ", "038")
        DicSort.Add("ﾘ", "039")
        DicSort.Add("ﾙ", "040")
        DicSort.Add("ﾚ", "041")
        DicSort.Add("ﾛ", "042")
        DicSort.Add("ﾜ", "043")
        DicSort.Add("ｦ", "044")
        DicSort.Add("ﾝ", "045")
        ' Small kana and the long-vowel mark, 046 to 055, sort after the full kana.
        DicSort.Add("ｧ", "046")
        DicSort.Add("ｨ", "047")
        DicSort.Add("ｩ", "048")
        DicSort.Add("ｪ", "049")
        DicSort.Add("ｫ", "050")
        DicSort.Add("ｬ", "051")
        DicSort.Add("ｭ", "052")
        DicSort.Add("ｮ", "053")
        DicSort.Add("ｯ", "054")
        DicSort.Add("ｰ", "055")
        ' The voiced and semi-voiced marks are separate half-width characters with their own
        ' codes, so "ｶﾞ" becomes "005056".
        DicSort.Add("ﾞ", "056")
        DicSort.Add("ﾟ", "057")
        ' Uppercase letters get 058 to 083, after all katakana.
        DicSort.Add("A", "058")
        DicSort.Add("B", "059")
        DicSort.Add("C", "060")
        DicSort.Add("D", "061")
        DicSort.Add("E", "062")
        DicSort.Add("F", "063")
        DicSort.Add("G", "064")
        DicSort.Add("H", "065")
        DicSort.Add("I", "066")
        DicSort.Add("J", "067")
        DicSort.Add("K", "068")
        DicSort.Add("L", "069")
        DicSort.Add("M", "070")
        DicSort.Add("N", "071")
        DicSort.Add("O", "072")
        DicSort.Add("P", "073")
        DicSort.Add("Q", "074")
        DicSort.Add("R", "075")
        DicSort.Add("S", "076")
        DicSort.Add("T", "077")
        DicSort.Add("U", "078")
        DicSort.Add("V", "079")
        DicSort.Add("W", "080")
        DicSort.Add("X", "081")
        DicSort.Add("Y", "082")
        DicSort.Add("Z", "083")
        ' Lowercase letters continue from 084 to 109.
        DicSort.Add("a", "084")
        DicSort.Add("b", "085")
        DicSort.Add("c", "086")
        DicSort.Add("d", "087")
        DicSort.Add("e", "088")
        DicSort.Add("f", "089")
        DicSort.Add("g", "090")
        DicSort.Add("h", "091")
        DicSort.Add("i", "092")
        DicSort.Add("j", "093")
        DicSort.Add("k", "094")
        DicSort.Add("l", "095")
        DicSort.Add("m", "096")
        DicSort.Add("n", "097")
        DicSort.Add("o", "098")
        DicSort.Add("p", "099")
        ' The codes q to z come from command constants 100 to 109 where those exist.
        DicSort.Add("q", CmdIdMeter100)
        DicSort.Add("r", CmdIdMeter101)
        DicSort.Add("s", CmdIdMeter102)
        DicSort.Add("t", CmdIdMeter103)
        DicSort.Add("u", CmdIdMeter104)
        DicSort.Add("v", CmdIdMeter105)
        DicSort.Add("w", "106")
        DicSort.Add("x", CmdIdMeter107)
        DicSort.Add("y", "108")
        DicSort.Add("z", "109")
        ' Digits get 110 to 119, so in these keys digits sort after all letters.
        DicSort.Add("0", CmdIdMeter110)
        DicSort.Add("1", CmdIdMeter111)
        DicSort.Add("2", CmdIdMeter112)
        DicSort.Add("3", CmdIdMeter113)
        DicSort.Add("4", "114")
        DicSort.Add("5", CmdIdMeter115)
        DicSort.Add("6", CmdIdMeter116)
        DicSort.Add("7", CmdIdMeter117)
        DicSort.Add("8", "118")
        DicSort.Add("9", "119")
        ' The space has the highest code, 120, and strMakeSortKey also uses it for every unlisted
        ' character.
        DicSort.Add(" ", CmdIdMeter120)

    End Sub

End Module
