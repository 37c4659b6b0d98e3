' Runs the link to one HID meter as a table-driven state machine. The public Event methods turn
' connect, disconnect, received reports, timeouts, form and database notifications into event
' numbers 1 to 9, and TaskDispatch calls TaskTable(state-1)(event-1) under objLock; each handler
' sends the next text command through objParent.HIDCommCntr and sets intTaskState for the reply it
' expects. Database work runs on threads started on objParent.DBAccess.ReqDB, and the DB-OK
' handlers read the shared result objects only when blEndFlag is set. Records gather in lRecvData
' until FileCreater writes them, and intTimeCnt counts timeout events down before a wait ends.
Imports System.Threading
Imports System.Threading.Thread
Imports CALRITIX.Common

''' <summary>
''' Each handler below runs inside TaskDispatch's SyncLock, so one event is handled at a time per
''' instance, and anything a handler does, including form updates and the 1.5 second sleep in
''' ReqDBCheckMeterLocation, delays the next event.
''' </summary>
Public Class ClassMainFormTask
    '#################################################################################
    'メインフォームのタスク処理をするクラス
    '　テーブル駆動方式で状態遷移を行う
    '#################################################################################

    '定数定義
    Const CLASS_NAME = "ClassMainFormTask"
    Const blTimeOutDisableForDebug As Boolean = False 'デバッグ用タイムアウト無効化
    ''' <summary>
    ''' Set from outside the class; in STATE_004 Proc0406 treats it like an expired countdown and
    ''' runs its request check at the next timeout event, clearing it only on the branch where a
    ''' data request is pending.
    ''' </summary>
    Friend blReqRenewalDisp As Boolean = False '再描画要求
    ''' <summary>
    ''' Becomes True once the meter clock has been checked or set (Proc1103, Proc1204) and is set
    ''' back to False by Proc2106 on each new connection; while True, Proc1103 evaluates the R700
    ''' reply and skips the name and clock reads.
    ''' </summary>
    Friend mMachineReadFlg As Boolean
    ''' <summary>
    ''' Holds the result of isMeterWritable for the latest R700 reply; False stops the sequence
    ''' before any patient or HCP sync and makes DispRecvStatus(6) insert (Unwritable) into the
    ''' label.
    ''' </summary>
    Friend blMeterWriteEnable As Boolean = False

    'その他定数
    Const MY_REPORT_LENGTH = 64
    ''' <summary>
    ''' Proc2106 sends strENQ to open the exchange; incoming ACK and NAK are recognised by comparing
    ''' the first received byte with bACK and bNAK in EventOnRecv.
    ''' </summary>
    Friend Const strENQ As String = ChrW(5)
    Friend Const strEOT As String = ChrW(4)
    Friend Const strNAK As String = ChrW(21)
    Friend Const strACK As String = ChrW(6)
    Friend Const bACK As Byte = &H6
    Friend Const bENQ As Byte = &H5
    Friend Const bNAK As Byte = &H15
    Friend Const bEOT As Byte = &H4
    ''' <summary>
    ''' Reload values for intTimeCnt, which handlers decrement once per EVENT_TIME_OUT; a wait
    ''' therefore ends on the TIME_LIMIT-th timeout event, e.g. after a load of 30 the events 1 to
    ''' 29 only decrement and event 30 acts.
    ''' </summary>
    Const TIME_LIMIT1 = 30 '送信タイムアウト時間（秒）
    ''' <summary>
    ''' Loaded whenever the task settles in STATE_004 with nothing pending, so Proc0406 checks for a
    ''' new data request once every 600 timeout events.
    ''' </summary>
    Const TIME_LIMIT2 = 600 '返事待ちタイムアウト時間（秒）
    ''' <summary>
    ''' Loaded instead of TIME_LIMIT1 after commands that write to the meter (clock set, deletions,
    ''' patient and HCP records), giving those replies a longer wait.
    ''' </summary>
    Const TIME_LIMIT3 = 100 '書込み時リトライタイムアウト時間（秒）

    '　クラスで使用するHID通信関数
    Private objParent As MainForm
    ''' <summary>
    ''' Current state 1 to 31, used as the row of TaskTable; a value outside that range makes the
    ''' array index in TaskDispatch throw.
    ''' </summary>
    Private intTaskState As Integer
    ''' <summary>
    ''' Copy of the latest report; EventOnRecv fills positions 1 to 64 and does not write
    ''' bRecvBuff(0), so all parsing starts at position 1.
    ''' </summary>
    Private bRecvBuff(MY_REPORT_LENGTH) As Byte
    Private intHIDNo As Integer
    Private sFormCtlrTbl As MainForm.MyFormCtrl
    ''' <summary>
    ''' Element 0 holds the first reply (part A) and element 1 the second reply (part B) of the
    ''' record being read; the two are concatenated when the record is stored.
    ''' </summary>
    Private strRecvData(3) As String
    ''' <summary>
    ''' First 31 characters of the meter's reply to ENQ; the trimmed slice Mid(strHeaderInfo, 16,
    ''' 12) is the serial number sent with every database request and written into logs.
    ''' </summary>
    Private strHeaderInfo As String
    ''' <summary>
    ''' Becomes True when any measurement or control record was collected during the current
    ''' reading; at the end it chooses Reception is completed over No data.
    ''' </summary>
    Private blDiffDataExistFlag As Boolean
    ''' <summary>
    ''' Records received so far in the current block; its Count doubles as the index of the next
    ''' record requested from the meter.
    ''' </summary>
    Private lRecvData As List(Of String)
    ''' <summary>
    ''' Countdown of EVENT_TIME_OUT events for the current wait; a value of 1 makes the next timeout
    ''' act at once, which is why finished readings set it to 1 before entering STATE_004.
    ''' </summary>
    Private intTimeCnt As Integer
    ''' <summary>
    ''' Last sequence numbers stored in the database; -1 keeps the record count reported by the
    ''' meter as the progress maximum, any other value ends the block when a record carrying that
    ''' number arrives.
    ''' </summary>
    Private lngMeasLastSeqNo As Long
    Private lngContLastSeqNo As Long
    ''' <summary>
    ''' When True, sequence numbers are not compared, so a block ends only on the meter's NAK and
    ''' every record on the meter is read.
    ''' </summary>
    Private blAllDataReadSetting As Boolean
    ''' <summary>
    ''' Record count from the R100 or R110 reply, replaced by the sequence-number distance in
    ''' Proc0703 or Proc0903 when a last number is known; used as progress maximum and in log lines.
    ''' </summary>
    Private intMaxRecvData As Integer
    ''' <summary>
    ''' Copied from sDBSyncInfo in Proc2408; the patient part runs first and Proc2808 checks the HCP
    ''' flag after it, so both can run in one reading.
    ''' </summary>
    Private blDBSyncPatientUpdate As Boolean
    Private blDBSyncNurseUpdate As Boolean
    ''' <summary>
    ''' Patient list from the database; Proc2708 reads its sData again after each write and stops
    ''' when it is Nothing, and Proc2808 sets the whole field to Nothing.
    ''' </summary>
    Private sDBSPInfo As ClsThdDBAccess.DBSyncPatientInfo
    ''' <summary>
    ''' Elements 1 and 2 hold the two write commands for the current patient; element 1 is sent
    ''' first and element 2 only after the meter acknowledges it.
    ''' </summary>
    Private strCmdPatientInf(2) As String
    Private sDBSNInfo As ClsThdDBAccess.DBSyncNurseInfo
    ''' <summary>
    ''' Elements 1 to 3 hold the R700, R009 and R001 commands built by MakeCMDReadState;
    ''' intCMDReadMSCnt tells Proc1103 which of them the current reply answers.
    ''' </summary>
    Private bCMDReadMS(3)() As Byte
    Private intCMDReadMSCnt As Integer
    ''' <summary>
    ''' 0 until the meter acknowledges COMMAND, then 1; Proc0303 only keeps receiving while it is 0,
    ''' and Proc0304 sends R009 only on the first ACK.
    ''' </summary>
    Private intGetInitStateCnt As Integer
    ''' <summary>
    ''' Appended to the header line of the measurement file by WriteMeasData.
    ''' </summary>
    Private strMeterLocationKbn As String
    ''' <summary>
    ''' Read from sDataReadMode in Proc2508: "0" reads measurement and control records, "1" only
    ''' measurements, "2" only control records, and any other value neither.
    ''' </summary>
    Private strDataReadMode As String
    ''' <summary>
    ''' Result objects shared with database threads; each ReqDB method clears blEndFlag before
    ''' starting its thread, and the matching DB-OK handler acts only when the flag is True.
    ''' </summary>
    Private sDBMeasRelInfo As New ClsThdDBAccess.ClsDBMeasInfo
    Private sDBSyncInfo As New ClsThdDBAccess.ClsIDUpdateInfo
    Private sDBMeterLocKbn As New ClsThdDBAccess.ClsMeterLocKbn
    ''' <summary>
    ''' Passed as the extra parameter of the location request in ReqDBGetMeterLocKbn; Proc2508 then
    ''' reads strDataReadMode from it.
    ''' </summary>
    Private sDataReadMode As New ClsThdDBAccess.ClsDataReadMode
    Private sDBGetSyncPatList As New ClsThdDBAccess.ClsGetInfoSyncPatient
    Private sDBWriteMeterPatInfo As New ClsThdDBAccess.ClsWriteMeterPatInfo
    Private sDBGetSyncNurseInfo As New ClsThdDBAccess.ClsGetInfoSyncNurse
    Private sDBWriteMeterNurseInfo As New ClsThdDBAccess.ClsWriteMeterNurseInfo
    Private sDBRenewIDInfoRenew As New ClsThdDBAccess.ClsRenewIDInfoRenew
    Private sDBCheckMeterLocation As New ClsThdDBAccess.ClsCheckMeterLocation

    ''' <summary>
    ''' Progress of the R700 read in STATE_003: INIT means not yet sent, READ means the next text is
    ''' its reply, READ_END means done; Proc0101 and Proc1502 set it back to INIT.
    ''' </summary>
    Private intBattelyInfoReadKbn As Integer '残量情報取得状態
    ''' <summary>
    ''' Name taken from the R009 reply; passed with the location check in ReqDBCheckMeterLocation.
    ''' </summary>
    Private strMachineName As String


    ''残量情報取得状態
    Const BATTELY_READ_KBN_INIT = 0 '初期化中
    Const BATTELY_READ_KBN_READ = 1 '取得中
    Const BATTELY_READ_KBN_READ_END = 2 '終了

    ''' <summary>
    ''' States are 1-based rows: TaskDispatch calls TaskTable(state - 1)(event - 1), and TaskTable
    ''' lists TaskTbl01 to TaskTbl31 in order, so STATE_n must stay the nth row; e.g. STATE_007 with
    ''' EVENT_RECV_TEXT (3) calls TaskTbl07(2), which is Proc0703.
    ''' </summary>
    Const STATE_001 = 1 '状態０１：未接続
    Const STATE_002 = 2 '状態０２：通信接続中
    Const STATE_003 = 3 '状態０３：情報取得中
    Const STATE_004 = 4 '状態０４：情報取得完了
    Const STATE_005 = 5 '状態０５：処理中（データ削除）
    Const STATE_006 = 6 '状態０６：処理中（差分分受信）
    Const STATE_007 = 7 '状態０７：処理中（全件受信）
    Const STATE_008 = 8 '状態０８：処理中（管理情報受信指示）
    Const STATE_009 = 9 '状態０９：処理中（管理情報受信）
    Const STATE_010 = 10 '状態１０：処理中（個数データ受信）
    Const STATE_011 = 11 '状態１１：処理中（書込可否情報受信）
    Const STATE_012 = 12 '状態１２：処理中（現在時刻受信）
    Const STATE_013 = 13 '状態１３：処理中（設定後の現在時刻受信）
    Const STATE_014 = 14 '状態１４：処理中（データ削除後書込み）
    Const STATE_015 = 15 '状態１５：処理中（データ書込み終了）
    Const STATE_016 = 16 '状態１６：処理中（データ１件送信時）
    Const STATE_017 = 17 '状態１７：処理中（データ削除完了後）
    Const STATE_018 = 18 '状態１８：処理中（次のデータ送信時）
    Const STATE_019 = 19 '状態１９：処理中（データ書き込み終了時)
    Const STATE_020 = 20 '状態２０：処理中（全データ書き込み終了時)
    Const STATE_021 = 21 '状態２１：＜Ｅ＞未接続•エラー中
    Const STATE_022 = 22 '状態２２：＜Ｅ＞データ•書き込み不可
    Const STATE_023 = 23 '状態２３：＜Ｅ＞未接続•エラー中
    Const STATE_024 = 24 '状態２４：＜Ｅ＞未接続•エラー中
    Const STATE_025 = 25 '状態２５：＜Ｅ＞DB通信エラー
    Const STATE_026 = 26 '状態２６：未接続（エラー）
    Const STATE_027 = 27 '状態２７：＜Ｅ＞未接続•エラー中
    Const STATE_028 = 28 '状態２８：処理中（データ削除完了後）
    Const STATE_029 = 29 '状態２９：処理中（管理情報受信指示）
    Const STATE_030 = 30 '状態３０：処理中（全データ書き込み終了時)
    Const STATE_031 = 31 '状態３１：処理中（データ１件送信時）


    ''イベント種類
    Const EVENT_ON_COMM = 1 'イベント０１：通信接続完了
    Const EVENT_OFF_COMM = 2 'イベント０２：通信切断完了
    Const EVENT_RECV_TEXT = 3 'イベント０３：データ受信（通常データ）
    Const EVENT_RECV_ACK = 4 'イベント０４：データ受信（ACK）
    Const EVENT_RECV_NAK = 5 'イベント０５：データ受信（NAK）
    Const EVENT_TIME_OUT = 6 'イベント０６：タイムアウトエラー
    Const EVENT_SET_END = 7 'イベント０７：メインフォームセット完了
    Const EVENT_DB_OK = 8 'イベント０８：ＤＢデータ取得完了
    Const EVENT_DB_NG = 9 'イベント０９：ＤＢデータ取得異常終了

    'タスクテーブル（イベント　ごと）
    Private TaskTbl01() As HandleTask = {AddressOf Proc0101, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Waiting for the reply to ENQ: text goes to Proc0203, a stray ACK or NAK only keeps
    ''' receiving, and timeouts count down in Proc_TimeOut1.
    ''' </summary>
    Private TaskTbl02() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm1, AddressOf Proc0203, AddressOf Proc_RecvGarbage, AddressOf Proc_RecvGarbage, AddressOf Proc_TimeOut1, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Start-up exchange: the ACK to COMMAND reaches Proc0304 and text replies reach Proc0303; a
    ''' failed database request in this state drops the link through Proc_Abort.
    ''' </summary>
    Private TaskTbl03() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm1, AddressOf Proc0303, AddressOf Proc0304, AddressOf Proc_RecvGarbage, AddressOf Proc_TimeOut1, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Abort}
    ''' <summary>
    ''' Idle state; besides a disconnect, only timeouts do anything (Proc0406), and database results
    ''' arriving here are ignored.
    ''' </summary>
    Private TaskTbl04() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc0406, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Reached after a failed link set-up; only a disconnect moves the task on.
    ''' </summary>
    Private TaskTbl05() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Measurement read: text is part A of a record (Proc0603) and a NAK means there is no record
    ''' at the requested index (Proc0605).
    ''' </summary>
    Private TaskTbl06() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc0603, AddressOf Proc_RecvGarbage, AddressOf Proc0605, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Part B of a measurement record goes to Proc0703.
    ''' </summary>
    Private TaskTbl07() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc0703, AddressOf Proc_RecvGarbage, AddressOf Proc_RecvGarbage, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Control-record read, same pattern as STATE_006 with Proc0803 and Proc0805.
    ''' </summary>
    Private TaskTbl08() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc0803, AddressOf Proc_RecvGarbage, AddressOf Proc0805, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Part B of a control record goes to Proc0903.
    ''' </summary>
    Private TaskTbl09() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc0903, AddressOf Proc_RecvGarbage, AddressOf Proc_RecvGarbage, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Entered after a reply timeout or a refused clock set; only the disconnect handler Proc1002
    ''' leaves it.
    ''' </summary>
    Private TaskTbl10() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc1002, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Replies to R700, R009 and R001 arrive here in turn and all go to Proc1103.
    ''' </summary>
    Private TaskTbl11() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc1103, AddressOf Proc_RecvGarbage, AddressOf Proc_RecvGarbage, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' After the clock-set command: ACK goes to Proc1204, NAK to Proc1205, text is dropped by
    ''' Proc_RecvGarbage.
    ''' </summary>
    Private TaskTbl12() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_RecvGarbage, AddressOf Proc1204, AddressOf Proc1205, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Reply to R100, the measurement count, goes to Proc1303.
    ''' </summary>
    Private TaskTbl13() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc1303, AddressOf Proc_RecvGarbage, AddressOf Proc_RecvGarbage, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Reply to R110, the control count, goes to Proc1403.
    ''' </summary>
    Private TaskTbl14() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc1403, AddressOf Proc_RecvGarbage, AddressOf Proc_RecvGarbage, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Waits for EVENT_SET_END, after which Proc1507 starts a reading if one was requested.
    ''' </summary>
    Private TaskTbl15() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc1502, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc1507, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' ACK to the patient deletion W131 goes to Proc1604.
    ''' </summary>
    Private TaskTbl16() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_RecvGarbage, AddressOf Proc1604, AddressOf Proc_RecvGarbage, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' ACK to the first patient command goes to Proc1704.
    ''' </summary>
    Private TaskTbl17() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_RecvGarbage, AddressOf Proc1704, AddressOf Proc_RecvGarbage, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' ACK to the second patient command goes to Proc1804.
    ''' </summary>
    Private TaskTbl18() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_RecvGarbage, AddressOf Proc1804, AddressOf Proc_RecvGarbage, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' ACK to the HCP deletion W121 goes to Proc1904.
    ''' </summary>
    Private TaskTbl19() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_RecvGarbage, AddressOf Proc1904, AddressOf Proc_RecvGarbage, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' ACK to an HCP command goes to Proc2004.
    ''' </summary>
    Private TaskTbl20() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_RecvGarbage, AddressOf Proc2004, AddressOf Proc_RecvGarbage, AddressOf Proc_TimeOut2, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Start-up delay: timeouts count down in Proc2106 until ENQ is sent, and a disconnect returns
    ''' to STATE_001 through Proc2102.
    ''' </summary>
    Private TaskTbl21() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc2102, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc2106, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' Entered instead of STATE_015 when IsBgShow was True; timeouts go to Proc2206, which keeps
    ''' the task here while IsBgShow stays True.
    ''' </summary>
    Private TaskTbl22() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc1502, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc2206, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore}
    ''' <summary>
    ''' States 23 to 31 wait for a database thread: EVENT_DB_OK goes to the state's own handler,
    ''' EVENT_DB_NG to Proc_DbErr, and meter traffic and timeouts are ignored.
    ''' </summary>
    Private TaskTbl23() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc2308, AddressOf Proc_DbErr}
    Private TaskTbl24() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc2408, AddressOf Proc_DbErr}
    Private TaskTbl25() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc2508, AddressOf Proc_DbErr}
    Private TaskTbl26() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc2608, AddressOf Proc_DbErr}
    Private TaskTbl27() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc2708, AddressOf Proc_DbErr}
    Private TaskTbl28() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc2808, AddressOf Proc_DbErr}
    Private TaskTbl29() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc2908, AddressOf Proc_DbErr}
    Private TaskTbl30() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc3008, AddressOf Proc_DbErr}
    Private TaskTbl31() As HandleTask = {AddressOf Proc_Abnorm, AddressOf Proc_ShutComm3, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc_Ignore, AddressOf Proc3108, AddressOf Proc_DbErr}

    'タスクテーブル（全体）
    Private TaskTable()() As HandleTask = _
     {TaskTbl01, TaskTbl02, TaskTbl03, TaskTbl04, TaskTbl05, TaskTbl06, TaskTbl07, TaskTbl08, TaskTbl09, TaskTbl10, _
    TaskTbl11, TaskTbl12, TaskTbl13, TaskTbl14, TaskTbl15, TaskTbl16, TaskTbl17, TaskTbl18, TaskTbl19, TaskTbl20, _
    TaskTbl21, TaskTbl22, TaskTbl23, TaskTbl24, TaskTbl25, TaskTbl26, TaskTbl27, TaskTbl28, TaskTbl29, TaskTbl30, TaskTbl31}

    'スレッド動作のためのクラス
    Private objLock As New Object()
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="objform">メインフォームオブジェクト</param>
    ''' <param name="intHITblDNo">Hidテーブル番号</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal objform As MainForm, ByVal intHITblDNo As Integer, ByVal sFormCtlrTbl As MainForm.MyFormCtrl)
        ' Starts in STATE_001 with an empty record list; nothing is sent to the meter until
        ' EventOnComm arrives.
        objParent = objform
        intHIDNo = intHITblDNo
        intTaskState = STATE_001
        'フォームコントロールテーブル保存
        Me.sFormCtlrTbl = sFormCtlrTbl
        ' TaskStateLogging keeps Shared fields, so the Reset below clears the transition history
        ' for every instance, not only this one.
        lRecvData = New List(Of String)

        '状態遷移ログのリセット
        TaskStateLogging.Reset()
    End Sub
    ''' <summary>
    ''' 通信接続完了通知
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EventOnComm()

        TaskDispatch(EVENT_ON_COMM)

    End Sub
    ''' <summary>
    ''' 通信切断完了通知
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EventOffComm()
        TaskDispatch(EVENT_OFF_COMM)

    End Sub
    ''' <summary>
    ''' 受信データ処理
    ''' </summary>
    ''' <param name="bRecvData">機種コントロールクラスから受け取るデータ</param>
    ''' <param name="blResult">受信結果</param>
    ''' <remarks></remarks>
    Public Sub EventOnRecv(ByVal bRecvData As Byte(), ByVal blResult As Boolean)

        ' Only a successful receive is dispatched: the report is copied, then its first byte picks
        ' the event, 0x06 for ACK, 0x15 for NAK, anything else text. A failed receive raises no
        ' event, so the current wait ends through timeouts.
        If blResult Then

            ' Copies positions 1 to 64; bRecvData must have at least 65 elements or the loop
            ' throws.
            For n As Integer = 1 To MY_REPORT_LENGTH
                bRecvBuff(n) = bRecvData(n) '受信データをクラスに渡す
            Next

            '受信データのタイプによるタスクディスパッチ処理
            If bRecvData(1) = bACK Then
                TaskDispatch(EVENT_RECV_ACK)
            ElseIf bRecvData(1) = bNAK Then
                TaskDispatch(EVENT_RECV_NAK)
            Else
                TaskDispatch(EVENT_RECV_TEXT)
            End If
        End If

    End Sub
    ''' <summary>
    ''' タイムアウト通知
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EventOnTimeOut()
        TaskDispatch(EVENT_TIME_OUT)
    End Sub
    ''' <summary>
    ''' メインフォームのステートのセットが終わったことを通知
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EventOnFormSetEnd()
        TaskDispatch(EVENT_SET_END)
    End Sub
    ''' <summary>
    ''' ＤＢアクセスが正常終了したことを通知
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EventEndDBAccOK()
        TaskDispatch(EVENT_DB_OK)
    End Sub
    ''' <summary>
    ''' ＤＢアクセスが異常終了したことを通知
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EventEndDBAccNG()
        TaskDispatch(EVENT_DB_NG)
    End Sub
    ''' <summary>
    ''' タスクディスパッチ処理（スレッドから呼ばれるため排他制御）
    ''' </summary>
    ''' <param name="iEventNo">イベント番号</param>
    ''' <remarks></remarks>
    Private Sub TaskDispatch(ByVal iEventNo As Integer)

        '状態遷移ログの追加
        TaskStateLogging.AddLog(intTaskState, iEventNo)

        'スレッドからも呼ばれるため排他制御
        SyncLock objLock
            '処理コール
            TaskTable(intTaskState - 1)(iEventNo - 1).Invoke(iEventNo)
        End SyncLock
    End Sub

    'タスクルーチン*****************************************************************************
    ''' <summary>
    ''' 処理本体群
    ''' </summary>
    ''' <param name="iEventNo"></param>
    ''' <remarks></remarks>
    Private Sub Proc_Abnorm(ByVal iEventNo As Integer)

        ' Handler for events that are not expected in the current state, such as a second connect;
        ' it logs and shows a modal message but leaves intTaskState unchanged.
        OutputLog(CLASS_NAME, "Proc_Abnorm", 1, "Task01, Table=" + Format(intHIDNo, "") + ", Event=" + Format(iEventNo, "") + ", State=" + Format(intTaskState, ""))
        MsgBox("Task State of the HID is unusual. Task01, Table=" & Format(intHIDNo, "") & ", Event=" & Format(iEventNo, "") & ", State=" & Format(intTaskState, ""), MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "CALRITIX")

    End Sub

    ''' <summary>
    ''' Table filler for events that need no action; the state stays as it is.
    ''' </summary>
    Private Sub Proc_Ignore(ByVal iEventNo As Integer)

        'イベント無視

    End Sub
    ''' <summary>
    ''' Run on a database failure in STATE_003: calls ThreadAbort and hid_close like Proc_ShutComm1
    ''' but resets only the status label, not the other meter labels, then returns to STATE_001.
    ''' </summary>
    Private Sub Proc_Abort(ByVal iEventNo As Integer)

        'スレッドアボート処理

        ''DisplayStateControlのステートを未接続に変更
        DispHIDStatus(0)

        objParent.HIDCommCntr.ThreadAbort(intHIDNo) 'アボート処理
        objParent.HIDCommCntr.hid_close(intHIDNo) '通信を切断

        '受信データクリア（リトライ時に不要データを取り込まない）
        lRecvData.Clear()


        intTaskState = STATE_001 'イベント番号設定

    End Sub
    ''' <summary>
    ''' Disconnect during link set-up (states 2 and 3): clears the form fields, calls ThreadAbort
    ''' and hid_close and empties lRecvData, then waits for the next connect in STATE_001.
    ''' </summary>
    Private Sub Proc_ShutComm1(ByVal iEventNo As Integer)

        '通信切断処理

        'フォームのHID関連ステートをクリア
        initformHID()

        objParent.HIDCommCntr.ThreadAbort(intHIDNo) 'アボート処理
        objParent.HIDCommCntr.hid_close(intHIDNo) '通信を切断

        '受信データクリア（リトライ時に不要データを取り込まない）
        lRecvData.Clear()

        intTaskState = STATE_001   'イベント番号設定

    End Sub
    ''' <summary>
    ''' Used in STATE_004 and STATE_005 and closes the handle without ThreadAbort; in STATE_005
    ''' Proc_TimeOut1 has already called ThreadAbort.
    ''' </summary>
    Private Sub Proc_ShutComm2(ByVal iEventNo As Integer)
        '通信切断処理(2)

        'フォームのHID関連ステートをクリア
        initformHID()

        objParent.HIDCommCntr.hid_close(intHIDNo) '通信を切断

        '受信データクリア（リトライ時に不要データを取り込まない）
        lRecvData.Clear()

        intTaskState = STATE_001   'イベント番号設定

    End Sub
    ''' <summary>
    ''' Used during transfers and database waits; besides closing it calls MainMode.EndDataRecv, as
    ''' every path that ends a reading does.
    ''' </summary>
    Private Sub Proc_ShutComm3(ByVal iEventNo As Integer)
        '通信切断処理(3)

        'フォームのHID関連ステートをクリア
        initformHID()

        objParent.HIDCommCntr.ThreadAbort(intHIDNo) 'アボート処理
        objParent.HIDCommCntr.hid_close(intHIDNo) '通信を切断

        '受信データクリア（リトライ時に不要データを取り込まない）
        lRecvData.Clear()

        'データ受信中をロック
        objParent.MainMode.EndDataRecv()

        intTaskState = STATE_001 'イベント番号設定

    End Sub


    ''' <summary>
    ''' Counts down the ENQ reply wait; with intTimeCnt loaded to TIME_LIMIT1 by Proc2106, events 1
    ''' to 29 only decrement and event 30 shows Abnormal communication establishment and parks the
    ''' task in STATE_005 until a disconnect.
    ''' </summary>
    Private Sub Proc_TimeOut1(ByVal iEventNo As Integer)

        'タイムアウト処理（独自）

        If intTimeCnt <= 1 Then
            'DisplayStateControlのステートを通信確立異常に変更
            DispHIDStatus(1)

            '初期化中のスレッドはアボート
            objParent.HIDCommCntr.ThreadAbort(intHIDNo)

            '通信のプロセスキューをクリア
            objParent.MainMode.intRecvHID(intHIDNo)

            intTaskState = STATE_005  'イベント番号設定

        Else

            intTimeCnt = intTimeCnt - 1
        End If

    End Sub
    ''' <summary>
    ''' Reply wait of all transfer states; on expiry it shows DispHIDStatus(STATE_003), whose value
    ''' 3 selects Abnormal communication, and parks the task in STATE_010, leaving EndDataRecv to
    ''' Proc1002 on the later disconnect.
    ''' </summary>
    Private Sub Proc_TimeOut2(ByVal iEventNo As Integer)

        'タイムアウト処理（独自）返事待ちタイムアウト

        If intTimeCnt = 1 Then
            ''DisplayStateControlのステートを通信異常に変更
            DispHIDStatus(STATE_003)

            '受信状態表示をクリア
            DispRecvStatus(0)

            '返事待ちのスレッドはアボート
            objParent.HIDCommCntr.ThreadAbort(intHIDNo)

            '通信のプロセスキューをクリア
            lRecvData.Clear()

            intTaskState = STATE_010  'イベント番号設定

        Else

            intTimeCnt = intTimeCnt - 1

        End If

    End Sub
    ''' <summary>
    ''' Runs when a database thread reports failure in states 23 to 31: shows DB connection error
    ''' (index 5, the value of STATE_005), ends the reading and idles in STATE_004 with the long
    ''' TIME_LIMIT2 countdown.
    ''' </summary>
    Private Sub Proc_DbErr(ByVal iEventNo As Integer)
        '状態表示
        DispHIDStatus(STATE_005)

        'プログレスバー消去
        sFormCtlrTbl.pgbDataRcv.Visible = False

        '受信状態表示を初期化
        DispRecvStatus(0)

        'データ受信中をクリア
        objParent.MainMode.EndDataRecv()

        '受信状態表示を初期化
        DispRecvStatus(0)

        intTimeCnt = TIME_LIMIT2

        intTaskState = STATE_004
    End Sub
    ''' <summary>
    ''' Unexpected reply while waiting: the report is dropped and hid_recv_thread_entry is called
    ''' again; intTimeCnt is not reloaded, so such replies do not lengthen the wait.
    ''' </summary>
    Private Sub Proc_RecvGarbage(ByVal iEventNo As Integer)

        '応答の返事待ち継続

        '通信のプロセスキューをクリア
        objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)

    End Sub
    ''' <summary>
    ''' Connect handler: clears data from any earlier meter and loads intTimeCnt from
    ''' lGetTimePrevEstablishComm, so Proc2106 sends ENQ on that many-th timeout event; e.g. the
    ''' default 50 gives 49 decrements and ENQ on the 50th.
    ''' </summary>
    Private Sub Proc0101(ByVal iEventNo As Integer)
        'フォーム初期化

        'データ保持メンバ初期化
        strHeaderInfo = ""

        'データ保持メンバ初期化
        strMachineName = ""

        intBattelyInfoReadKbn = BATTELY_READ_KBN_INIT '残量情報取得状態

        ' lGetTimePrevEstablishComm returns at least 1, so the = 1 test in Proc2106 is reached by
        ' counting down.
        intTimeCnt = CInt(lGetTimePrevEstablishComm())

        DispHIDStatus(4)

        intTaskState = STATE_021 'イベント番号設定
    End Sub
    ''' <summary>
    ''' The first text after ENQ is the meter header: it fills the product, serial and version
    ''' labels, is kept as strHeaderInfo, and COMMAND is sent; the ACK expected next is handled by
    ''' Proc0304 in STATE_003.
    ''' </summary>
    Private Sub Proc0203(ByVal iEventNo As Integer)

        '接続完了通知の処理
        Dim bCmd(MY_REPORT_LENGTH) As Byte

        Try
            intTimeCnt = TIME_LIMIT1

            '***** 画面にＨｈＩＤを表示
            DispMachineInfo(bRecvBuff)

            'ヘッダー情報を保存（ログに情報を残すために取得する）
            strHeaderInfo = strByte2String(bRecvBuff, 1, STATE_031)

            '***** COMMANDコマンドを送信
            FillByte(bCmd, 0)
            ' COMMAND is seven characters, matching the length argument 7.
            blString2Byte("COMMAND", 1, 7, bCmd, 1)
            objParent.HIDCommCntr.hid_puts(intHIDNo, bCmd, MY_REPORT_LENGTH)

            '排他処理を抜ける

            objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)

            intGetInitStateCnt = 0 'フォーム上での初期状態取得カウンタ
            intTaskState = STATE_003  'イベント番号設定

        Catch ex As Exception
            ' Any exception is reported through TaskException and the state stays STATE_002, so
            ' later text or the timeout countdown decides what happens next.
            TaskException(ex.Message, intHIDNo, intTaskState, iEventNo)
        End Try

    End Sub

    ''' <summary>
    ''' Text in STATE_003 is first the R009 reply, then the R700 reply. With IsBgShow the sequence
    ''' ends in STATE_022; otherwise a pending data request jumps straight to the database read in
    ''' STATE_023, skipping R700 if not yet read, and without one it ends in STATE_015.
    ''' </summary>
    Private Sub Proc0303(ByVal iEventNo As Integer)
        '***** 初期状態獲得中

        If intGetInitStateCnt = 0 Then
            '上位復帰中なら排他処理を抜ける
            objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)

        Else

            ' The first 13 characters of the R009 reply are the machine name; taken only while
            ' intBattelyInfoReadKbn is INIT, so the later R700 reply does not overwrite the label.
            If intBattelyInfoReadKbn = BATTELY_READ_KBN_INIT Then
                '機種名画面表示
                sFormCtlrTbl.lblMachineName.Text = strByte2String(bRecvBuff, 1, 13)
                strMachineName = sFormCtlrTbl.lblMachineName.Text
            End If

            '上位からの設定がある場合*****************************************************
            If objParent.IsBgShow Then

                If intBattelyInfoReadKbn = BATTELY_READ_KBN_INIT Then '初期化中なら

                    '書込み可否コマンドの送信
                    SendReadBatteryInfo()
                    intTimeCnt = TIME_LIMIT1
                    '排他処理を抜ける
                    objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                    intBattelyInfoReadKbn = BATTELY_READ_KBN_READ

                ElseIf intBattelyInfoReadKbn = BATTELY_READ_KBN_READ Then   '取得中なら

                    '結果を変数にセット
                    Dim iData As Integer = bHex2Bin1(strByte2String(bRecvBuff, 1, 2))
                    ' The first two characters of the R700 reply, converted by bHex2Bin1, carry
                    ' the bit tested by isMeterWritable.
                    blMeterWriteEnable = isMeterWritable(iData)

                    OutputLog("ClassMainFromTask", "Proc0303", 3, "BG export flag = for setting " & blMeterWriteEnable & "(" & Trim(Mid(strHeaderInfo, 16, 12)) & ")")

                    intBattelyInfoReadKbn = BATTELY_READ_KBN_READ_END


                    'DisplayStateControlのステートをデータ受信中へ
                    DispHIDStatus(STATE_002)
                    '受信中処理
                    DispRecvStatus(6)
                    intTaskState = STATE_022

                Else

                    '通常は起きない(残量情報取得終了後)なのでステート進行のみ

                    'DisplayStateControlのステートをデータ受信中へ
                    DispHIDStatus(STATE_002)
                    '受信中処理
                    DispRecvStatus(6)
                    intTaskState = STATE_022

                End If

                Exit Sub

            End If

            'ユーザーからのリクエストを取得******************************************************

            If objParent.MainMode.blReqDataRecv = True Then
                'データ取得依頼が入っていれば

                ReqDBGetMeasRelInfo()

                'イベント番号設定
                intTaskState = STATE_023

                Exit Sub

            End If

            'データ取得依頼がなければ
            If intBattelyInfoReadKbn = BATTELY_READ_KBN_INIT Then '初期化中なら

                '書込み可否コマンドの送信
                SendReadBatteryInfo()
                intTimeCnt = TIME_LIMIT1
                '排他処理を抜ける
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                intBattelyInfoReadKbn = BATTELY_READ_KBN_READ

            ElseIf intBattelyInfoReadKbn = BATTELY_READ_KBN_READ Then   '取得中なら

                '結果を変数にセット
                Dim iData As Integer = bHex2Bin1(strByte2String(bRecvBuff, 1, 2))
                blMeterWriteEnable = isMeterWritable(iData)

                OutputLog("ClassMainFromTask", "Proc0303", 3, "BG export flag (2)= for setting" & blMeterWriteEnable & "(" & Trim(Mid(strHeaderInfo, 16, 12)) & ")")

                intBattelyInfoReadKbn = BATTELY_READ_KBN_READ_END


                'DisplayStateControlのステートをデータ受信中へ
                DispHIDStatus(STATE_002)
                '受信中処理
                DispRecvStatus(6)
                intTaskState = STATE_015

            Else

                '通常は起きない(残量情報取得終了後)なのでステート進行のみ

                'DisplayStateControlのステートをデータ受信中へ
                DispHIDStatus(STATE_002)
                '受信中処理
                DispRecvStatus(6)
                intTaskState = STATE_015

            End If


        End If
    End Sub

    ''' <summary>
    ''' The first ACK in STATE_003 answers COMMAND and triggers the R009 read with a fresh
    ''' TIME_LIMIT1 wait; later ACKs only keep receiving.
    ''' </summary>
    Private Sub Proc0304(ByVal iEventNo As Integer)
        '***** 初期状態獲得中

        If intGetInitStateCnt = 0 Then

            SendReadMachineName() '機種名読込コマンドの送信
            intGetInitStateCnt = 1 'フォーム上での初期状態取得カウンタを１に

            '次のHIDデータの読込
            objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)

            intTimeCnt = TIME_LIMIT1
        Else

            '次のHIDデータの読込
            objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)

        End If

    End Sub
    ''' <summary>
    ''' Idle tick in STATE_004: counts down and, at 1 or on a redraw request, checks
    ''' MainMode.blReqDataRecv. With a request it starts the R700, R009, R001 reads in STATE_011
    ''' (the literal 11); without one it reloads TIME_LIMIT2 and keeps idling.
    ''' </summary>
    Private Sub Proc0406(ByVal iEventNo As Integer)

        '******* データ無しならアイドル処理

        If intTimeCnt <= 1 Or blReqRenewalDisp = True Then

            'DisplayStateControlのステートをアイドルに
            DispHIDStatus(STATE_002)

            If objParent.MainMode.blReqDataRecv = True Then
                'データ取得依頼が入っていれば

                '再描画要求クリア
                blReqRenewalDisp = False

                'コマンド作成
                MakeCMDReadState()

                'コマンド書き込み実行　３種全てセット
                intCMDReadMSCnt = 1
                'コマンド送信
                objParent.HIDCommCntr.hid_puts(intHIDNo, bCMDReadMS(1), MY_REPORT_LENGTH)
                intTimeCnt = TIME_LIMIT1
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                intTaskState = 11 'イベント番号設定
            Else
                intTimeCnt = TIME_LIMIT2
            End If
        Else
            intTimeCnt = intTimeCnt - 1
        End If

    End Sub
    ''' <summary>
    ''' Part A of a measurement record is the first 51 characters; the B request repeats the same
    ''' index, lRecvData.Count, so both halves belong to one record.
    ''' </summary>
    Private Sub Proc0603(ByVal iEventNo As Integer)

        Dim bCmd(MY_REPORT_LENGTH) As Byte
        strRecvData(0) = strByte2String(bRecvBuff, 1, 51)
        SendReqMeasDataB(lRecvData.Count)
        'Return to the end of thread
        objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
        intTimeCnt = TIME_LIMIT1
        intTaskState = STATE_007
    End Sub
    ''' <summary>
    ''' NAK to a measurement request means no record at that index: what was collected is written,
    ''' then the control-record count is requested with R110.
    ''' </summary>
    Private Sub Proc0605(ByVal iEventNo As Integer)
        WriteMeasData(lRecvData, strHeaderInfo)



        If lRecvData.Count > 0 Then
            blDiffDataExistFlag = True
        End If

        lRecvData.Clear()

        SendReadContDatNoState()
        objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
        intTimeCnt = TIME_LIMIT1
        intTaskState = STATE_014
    End Sub
    ''' <summary>
    ''' Completes one measurement record from part A (51 characters) and part B (30 characters), or
    ''' ends the measurement block when the sequence number matches the stored last one.
    ''' </summary>
    Private Sub Proc0703(ByVal iEventNo As Integer)

        strRecvData(1) = strByte2String(bRecvBuff, 1, 30)
        Dim lSeqNo As Long
        ' The record's sequence number is in characters 48 to 52 of part A.
        lSeqNo = CLng(Mid(strRecvData(0), 48, 5))
        ' On the first record the progress maximum becomes the sequence distance to the stored
        ' last number, wrapping at 65536; e.g. current 5 and last 65530 give (5 + 65536) - 65530 =
        ' 11, while current 120 and last 100 give 20.
        If lRecvData.Count = 0 Then
            If blAllDataReadSetting = False Then
                If lngMeasLastSeqNo = -1 Then
                Else
                    If lSeqNo >= lngMeasLastSeqNo Then
                        intMaxRecvData = lSeqNo - lngMeasLastSeqNo
                    Else
                        intMaxRecvData = (lSeqNo + 65536) - lngMeasLastSeqNo
                    End If
                End If
            End If
            With sFormCtlrTbl.pgbDataRcv
                .Visible = True
                .Minimum = 0
                .Maximum = intMaxRecvData
                .Value = 0
            End With
            DispRecvStatus(4)
        End If

        ' A match ends the block: the matching record is not added, the collected ones are
        ' written, and R110 moves on to the control count; lRecvData is cleared later on every
        ' path of Proc1403.
        If lSeqNo = lngMeasLastSeqNo And blAllDataReadSetting = False Then

            'ファイルに書き出し
            WriteMeasData(lRecvData, strHeaderInfo)

            'ログ出力
            OutputLog(CLASS_NAME, "Proc0703", 2, CStr(intMaxRecvData) + " blood glucose data is received.(" + sFormCtlrTbl.lblSerialNo.Text + ")...")


            If lRecvData.Count > 0 Then
                blDiffDataExistFlag = True
            End If

            SendReadContDatNoState() '管理ブラケットは差分か全件かのフラグ設定せず
            objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
            intTimeCnt = TIME_LIMIT1
            intTaskState = STATE_014
        Else
            Dim strRecv As String = ""
            ' GetAuthInfo returns the HCP result followed by the patient result, each OK, NG or
            ' NO, and this is appended after parts A and B in the stored line.
            strRecv = GetAuthInfo(strRecvData(0) & strRecvData(1))
            lRecvData.Add(strRecvData(0) & strRecvData(1) & strRecv)
            With sFormCtlrTbl.pgbDataRcv
                ' Value is clamped to Maximum, since the list can grow past the maximum fixed at
                ' the first record.
                If lRecvData.Count > .Maximum Then
                    .Value = .Maximum
                Else
                    .Value = lRecvData.Count
                End If
            End With

            ' The next A request uses the new Count, e.g. after three stored records R102A0003|
            ' asks for index 3.
            SendReqMeasDataA(lRecvData.Count)
            objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
            intTimeCnt = TIME_LIMIT1
            intTaskState = STATE_006
        End If

    End Sub

    ''' <summary>
    ''' Control counterpart of Proc0603: part A is the first 39 characters and R112B repeats the
    ''' same index.
    ''' </summary>
    Private Sub Proc0803(ByVal iEventNo As Integer)
        strRecvData(0) = strByte2String(bRecvBuff, 1, 39)
        SendReqContDataB(lRecvData.Count)
        'Return to the end of thread
        objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
        intTimeCnt = TIME_LIMIT1
        intTaskState = STATE_009
    End Sub
    ''' <summary>
    ''' NAK ends the control block: records are written, the status shows Reception is completed if
    ''' anything was collected in this reading or No data otherwise, and the meter location check
    ''' starts before idling.
    ''' </summary>
    Private Sub Proc0805(ByVal iEventNo As Integer)

        WriteContData(lRecvData, strHeaderInfo)

        'データないはあるかのフラグ
        If lRecvData.Count > 0 Then
            blDiffDataExistFlag = True
        End If

        lRecvData.Clear()


        '完了送信
        If blDiffDataExistFlag Then

            'DisplayStateControlのステートを全データ受信完了に設定
            DispRecvStatus(2)

        Else
            'DisplayStateControlのステートを全データ受信完了に設定
            DispRecvStatus(3)

        End If

        'プログレスバー消去
        sFormCtlrTbl.pgbDataRcv.Visible = False

        'データ受信中をクリア
        objParent.MainMode.EndDataRecv()

        'DBのMIN_UPPER_ARRAYを参照し、操作者チェック、ペイシェントチェックのどちらが必要かを
        'FORMコントロールの変数にセットし後に画面描写に反映する処理
        ReqDBCheckMeterLocation()

        ' intTimeCnt = 1 makes the very next timeout in STATE_004 run Proc0406's request check
        ' instead of waiting TIME_LIMIT2 events.
        intTimeCnt = 1

        intTaskState = STATE_004 'イベント番号設定

    End Sub
    ''' <summary>
    ''' Control counterpart of Proc0703: part B is 43 characters, the sequence number sits in
    ''' characters 35 to 39 of part A, and a match finishes the whole reading and returns to
    ''' STATE_004.
    ''' </summary>
    Private Sub Proc0903(ByVal iEventNo As Integer)

        strRecvData(1) = strByte2String(bRecvBuff, 1, 43)
        Dim lSeqNo As Long = CLng(Mid(strRecvData(0), 35, 5))
        If lRecvData.Count = 0 Then
            If blAllDataReadSetting = False Then
                If lngContLastSeqNo = -1 Then
                Else
                    If lSeqNo >= lngContLastSeqNo Then
                        intMaxRecvData = lSeqNo - lngContLastSeqNo
                    Else
                        ' Same wrap rule as Proc0703, e.g. current 3 and last 65535 give (3 +
                        ' 65536) - 65535 = 4.
                        intMaxRecvData = (lSeqNo + 65536) - lngContLastSeqNo
                    End If
                End If
            End If
            With sFormCtlrTbl.pgbDataRcv
                .Visible = True
                .Minimum = 0
                .Maximum = intMaxRecvData
                .Value = 0
            End With
            DispRecvStatus(5)
        End If


        If lSeqNo = lngContLastSeqNo And blAllDataReadSetting = False Then

            'ファイルに書き出し
            WriteContData(lRecvData, strHeaderInfo)

            'ログ出力
            OutputLog(CLASS_NAME, "Proc0903", 2, CStr(intMaxRecvData) + " control data is received. (" + sFormCtlrTbl.lblSerialNo.Text + ")...")

            If lRecvData.Count > 0 Then
                blDiffDataExistFlag = True
            End If
            lRecvData.Clear()
            If blDiffDataExistFlag Then
                'DisplayStateControlのステートを全データ受信完了に設定
                DispRecvStatus(2)
            Else
                'DisplayStateControlのステートを全データ受信完了に設定
                DispRecvStatus(3)
            End If

            intTimeCnt = 1
            'プログレスバー消去
            sFormCtlrTbl.pgbDataRcv.Visible = False

            'データ受信中をクリア
            objParent.MainMode.EndDataRecv()

            'DBのMIN_UPPER_ARRAYを参照し、操作者チェック、ペイシェントチェックのどちらが必要かを
            'FORMコントロールの変数にセットし後に画面描写に反映する処理
            ReqDBCheckMeterLocation()

            intTaskState = STATE_004 'イベント番号設定

        Else
            ' Control lines are stored without the GetAuthInfo suffix.
            lRecvData.Add(strRecvData(0) & strRecvData(1))
            With sFormCtlrTbl.pgbDataRcv
                If lRecvData.Count > .Maximum Then
                    .Value = .Maximum
                Else
                    .Value = lRecvData.Count
                End If
            End With

            SendReqContDataA(lRecvData.Count)
            objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
            intTimeCnt = TIME_LIMIT1
            intTaskState = STATE_008
        End If
    End Sub

    ''' <summary>
    ''' The way out of STATE_010: on disconnect it resets the form, closes the handle and ends the
    ''' reading.
    ''' </summary>
    Private Sub Proc1002(ByVal iEventNo As Integer)

        'フォームのHID関連ステートをクリア
        initformHID()

        objParent.HIDCommCntr.hid_close(intHIDNo) '通信を切断

        'データ受信中をロックをクリア
        objParent.MainMode.EndDataRecv()

        intTaskState = STATE_001 'イベント番号設定

    End Sub

    ''' <summary>
    ''' Walks the replies to bCMDReadMS in order. After a new connection it reads the R700 state,
    ''' the R009 name and the R001 clock; once mMachineReadFlg is True only the R700 reply is
    ''' evaluated. A writable meter goes on to the sync database request in STATE_024, after a clock
    ''' set if needed; otherwise the task idles.
    ''' </summary>
    Private Sub Proc1103(ByVal iEventNo As Integer)

        Dim bCmd(2) As Byte
        If mMachineReadFlg = False Then
            If intCMDReadMSCnt = 1 Then

                Dim iData As Integer = bHex2Bin1(strByte2String(bRecvBuff, 1, 2))

                ' Bit 0x80 of the R700 value chooses pbsChargeing when set and pbsChargStart when
                ' clear; e.g. 0x90 shows charging and is writable, 0x10 is writable only.
                If (iData And &H80) = 0 Then
                    DispChargeStatus(pgbStatus.pbsChargStart)
                Else
                    DispChargeStatus(pgbStatus.pbsChargeing)
                End If

                blMeterWriteEnable = isMeterWritable(iData)

                OutputLog("ClassMainFromTask", "Proc1103(1)", 3, "BG export flag=" & blMeterWriteEnable & "(" & Trim(Mid(strHeaderInfo, 16, 12)) & ")")

                '機械名取得へ移行
                intCMDReadMSCnt = 2
                objParent.HIDCommCntr.hid_puts(intHIDNo, bCMDReadMS(2), MY_REPORT_LENGTH)
                intTimeCnt = TIME_LIMIT1
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)

            ElseIf intCMDReadMSCnt = 2 Then

                sFormCtlrTbl.lblMachineName.Text = strByte2String(bRecvBuff, 1, 13)
                strMachineName = sFormCtlrTbl.lblMachineName.Text

                intCMDReadMSCnt = 3
                objParent.HIDCommCntr.hid_puts(intHIDNo, bCMDReadMS(3), MY_REPORT_LENGTH)
                intTimeCnt = TIME_LIMIT1
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)

            Else
                If blMeterWriteEnable = False Then

                    'データ受信中をクリア
                    objParent.MainMode.EndDataRecv()
                    '受信状態表示を初期化
                    DispRecvStatus(0)

                    intTimeCnt = TIME_LIMIT2
                    intTaskState = STATE_004

                Else

                    ' The R001 reply is read as a 12-character clock; prefixing 20 gives the
                    ' 14-character layout blChkDateTime compares with the PC string, date in 1 to
                    ' 8 and time in 9 to 14.
                    Dim sTemp As String = strByte2String(bRecvBuff, 1, 12)
                    sTemp = "20" + sTemp 'チェック関数が年を4桁にしているため
                    If blChkDateTime(sTemp) Then
                        mMachineReadFlg = True
                        'データ送信中状態を表示
                        ReqDBGetSyncInfo()
                        intTaskState = STATE_024

                    Else
                        OutputLog(CLASS_NAME, "Proc1103", 2, "Time correction of BG is started. (" + sFormCtlrTbl.lblSerialNo.Text + ")...")
                        ' A clock outside the tolerance is set with W001 and the answer is awaited
                        ' in STATE_012 with the longer TIME_LIMIT3.
                        SendSetTimeNow()
                        intTimeCnt = TIME_LIMIT3
                        objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                        intTaskState = STATE_012
                    End If
                End If
            End If
        Else
            ' Once the clock has been handled, only the reply at intCMDReadMSCnt = 1 is evaluated
            ' and the counter is not advanced.
            If intCMDReadMSCnt = 1 Then

                Dim iData As Integer = bHex2Bin1(strByte2String(bRecvBuff, 1, 2))

                If (iData And &H80) = 0 Then
                    DispChargeStatus(pgbStatus.pbsChargStart)
                Else
                    DispChargeStatus(pgbStatus.pbsChargeing)
                End If

                blMeterWriteEnable = isMeterWritable(iData)
                If blMeterWriteEnable = False Then

                    'データ受信中をクリア
                    objParent.MainMode.EndDataRecv()
                    '受信状態表示を初期化
                    DispRecvStatus(0)

                    intTimeCnt = TIME_LIMIT2
                    intTaskState = STATE_004

                Else
                    'データ送信中状態を表示
                    ReqDBGetSyncInfo()
                    intTaskState = STATE_024

                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' ACK to the clock set: mMachineReadFlg stops further clock reads for this connection, and the
    ''' same writable test as Proc1103 decides between sync and idle.
    ''' </summary>
    Private Sub Proc1204(ByVal iEventNo As Integer)
        MainForm.ShowToolTicp("Information", "PocketChem BG time is updated.  ", ToolTipIcon.Info, 2000)
        OutputLog(CLASS_NAME, "Proc1204", 2, "Time correction of BG is completed.(" + sFormCtlrTbl.lblSerialNo.Text + ")...")
        mMachineReadFlg = True
        If blMeterWriteEnable = True Then
            'データ送信中状態を表示
            ReqDBGetSyncInfo()
            intTaskState = STATE_024
        Else

            intTimeCnt = TIME_LIMIT2
            'データ受信中をクリア
            objParent.MainMode.EndDataRecv()
            DispRecvStatus(0)
            intTaskState = STATE_004
        End If
    End Sub
    ''' <summary>
    ''' NAK to the clock set is handled like a reply timeout: Abnormal communication is shown and
    ''' the task parks in STATE_010 until a disconnect.
    ''' </summary>
    Private Sub Proc1205(ByVal iEventNo As Integer)
        '状態表示
        DispHIDStatus(3)

        '受信状態表示を初期化
        DispRecvStatus(0)

        '返事待ちのスレッドはアボート
        objParent.HIDCommCntr.ThreadAbort(intHIDNo)

        '通信のプロセスキューをクリア
        lRecvData.Clear()

        intTaskState = STATE_010

    End Sub

    ''' <summary>
    ''' R100 reply: the first four characters are the measurement count, e.g. 0012 gives 12; the
    ''' database is then asked for the meter location and read mode before any record is requested.
    ''' </summary>
    Private Sub Proc1303(ByVal iEventNo As Integer)

        '写されているデータ個数取得
        intMaxRecvData = Val(strByte2String(bRecvBuff, 1, 4))
        OutputLog(CLASS_NAME, "Proc1303", 3, "Number of blood glucose measurement:" + CStr(intMaxRecvData) + "(" + sFormCtlrTbl.lblSerialNo.Text + ")...")

        'DBアクサス開始（DB操作は別スレッドに移して処理）
        ReqDBGetMeterLocKbn()

        intTaskState = STATE_025

    End Sub
    ''' <summary>
    ''' R110 reply with the control count; the next step depends on strDataReadMode, which Proc2508
    ''' sets on every path that leads into STATE_014.
    ''' </summary>
    Private Sub Proc1403(ByVal iEventNo As Integer)


        '写されているデータ個数取得
        intMaxRecvData = Val(strByte2String(bRecvBuff, 1, 4))
        OutputLog(CLASS_NAME, "Proc1403", 3, "Number of control measurement:" + CStr(intMaxRecvData) + "(" + sFormCtlrTbl.lblSerialNo.Text + ")...")

        ' Modes 0 and 2 read control records; with a count of 0 an empty control list is written
        ' and the reading ends here.
        If strDataReadMode.Equals("0") Or strDataReadMode.Equals("2") Then 'コントロール測定データ取得可
            OutputLog(CLASS_NAME, "Proc1403", 2, "Control measurement data obtaining mode:ON(" + strDataReadMode + ")")

            If intMaxRecvData = 0 Then
                lRecvData.Clear()
                WriteContData(lRecvData, strHeaderInfo)

                'ログ出力
                OutputLog(CLASS_NAME, "Proc1403", 2, CStr(intMaxRecvData) + " control data is received. (" + sFormCtlrTbl.lblSerialNo.Text + ")...")

                If blDiffDataExistFlag Then
                    'DisplayStateControlのステートを全データ受信完了に設定
                    DispRecvStatus(2)
                Else
                    'DisplayStateControlのステートを全データ受信完了に設定
                    DispRecvStatus(3)
                End If

                intTimeCnt = 1
                'プログレスバー消去
                sFormCtlrTbl.pgbDataRcv.Visible = False

                'データ受信中をクリア
                objParent.MainMode.EndDataRecv()

                'DBのMIN_UPPER_ARRAYを参照し、操作者チェック、ペイシェントチェックのどちらが必要かを
                'FORMコントロールの変数にセットし後に画面描写に反映する処理
                ReqDBCheckMeterLocation()

                intTaskState = STATE_004 'イベント番号設定

            Else
                ' Starts the control loop at index 0; STATE_008 and STATE_009 then alternate A and
                ' B requests.
                SendReqContDataA(0)
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                intTimeCnt = TIME_LIMIT1
                lRecvData.Clear()
                intTaskState = STATE_008

            End If
        Else '取得しない場合
            OutputLog(CLASS_NAME, "Proc1403", 2, "Control measurement data obtaining mode:OFF(" + strDataReadMode + ")")

            lRecvData.Clear()

            intTimeCnt = 1
            'プログレスバー消去
            sFormCtlrTbl.pgbDataRcv.Visible = False

            'データ受信中をクリア
            objParent.MainMode.EndDataRecv()

            'DBのMIN_UPPER_ARRAYを参照し、操作者チェック、ペイシェントチェックのどちらが必要かを
            'FORMコントロールの変数にセットし後に画面描写に反映する処理
            ReqDBCheckMeterLocation()

            intTaskState = STATE_004 'イベント番号設定

        End If


    End Sub

    ''' <summary>
    ''' Disconnect from STATE_015 or STATE_022; also resets intBattelyInfoReadKbn so the next
    ''' connection reads R700 again.
    ''' </summary>
    Private Sub Proc1502(ByVal iEventNo As Integer)

        intBattelyInfoReadKbn = BATTELY_READ_KBN_INIT '残量情報取得状態

        'フォームのHID関連ステートをクリア
        initformHID()

        objParent.HIDCommCntr.ThreadAbort(intHIDNo) 'アボート処理
        objParent.HIDCommCntr.hid_close(intHIDNo) '通信を切断

        '受信データクリア（リトライ時に不要データを取り込まない）
        lRecvData.Clear()

        intTaskState = STATE_001

    End Sub

    ''' <summary>
    ''' Form-set notification in STATE_015: starts the reading when a data request is pending,
    ''' otherwise the task stays in STATE_015.
    ''' </summary>
    Private Sub Proc1507(ByVal iEventNo As Integer)
        'データ取得依頼が入っていれば

        If objParent.MainMode.blReqDataRecv = True Then

            ReqDBGetMeasRelInfo()

            'イベント番号設定
            intTaskState = STATE_023

        End If

    End Sub
    ''' <summary>
    ''' The patient list is requested from the database only after the meter acknowledged W131.
    ''' </summary>
    Private Sub Proc1604(ByVal iEventNo As Integer)

        OutputLog(CLASS_NAME, "Proc1604", 2, "All deletion of BG patient information is completed.(" + sFormCtlrTbl.lblSerialNo.Text + ")...")

        ReqDBGetSyncPatientList()

        intTaskState = STATE_026

    End Sub
    ''' <summary>
    ''' Each patient needs two commands: W132A was acknowledged, now W132B follows before the
    ''' database is told about the write.
    ''' </summary>
    Private Sub Proc1704(ByVal iEventNo As Integer)

        SendHIDCmd(strCmdPatientInf(2))

        '次イベントが来る時のために排他処理を抜ける
        objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)

        intTimeCnt = TIME_LIMIT3

        intTaskState = STATE_018
    End Sub
    ''' <summary>
    ''' Both halves acknowledged: ReqDBWriteMeterPatInfo is started for the entry picked by the
    ''' progress bar Value, which Proc2608 sets to 1 and Proc2708 raises by one per further patient.
    ''' </summary>
    Private Sub Proc1804(ByVal iEventNo As Integer)

        ReqDBWriteMeterPatInfo(sDBSPInfo.sDataByIndex(sFormCtlrTbl.pgbDataRcv.Value))
        intTaskState = STATE_027

    End Sub
    ''' <summary>
    ''' The HCP list is requested only after the meter acknowledged W121.
    ''' </summary>
    Private Sub Proc1904(ByVal iEventNo As Integer)

        OutputLog(CLASS_NAME, "Proc1904", 2, "All deletion of BG HCP information is completed.(" + sFormCtlrTbl.lblSerialNo.Text + ")...")

        ReqDBGetSyncNurseList()

        intTaskState = STATE_029
    End Sub
    ''' <summary>
    ''' HCP entries need one command each; after its ACK the entry picked by the progress bar Value
    ''' goes to ReqDBWriteMeterNureseInfo.
    ''' </summary>
    Private Sub Proc2004(ByVal iEventNo As Integer)

        ReqDBWriteMeterNureseInfo(sDBSNInfo.sDataByIndex(sFormCtlrTbl.pgbDataRcv.Value))

        intTaskState = STATE_030

    End Sub
    ''' <summary>
    ''' Disconnect during the start-up delay; nothing has been sent yet, so only the handle is
    ''' closed.
    ''' </summary>
    Private Sub Proc2102(ByVal iEventNo As Integer)

        DispHIDStatus(0)

        objParent.HIDCommCntr.hid_close(intHIDNo) '通信を切断

        intTaskState = STATE_001

    End Sub
    ''' <summary>
    ''' Start-up delay tick: when the count reaches 1 it clears mMachineReadFlg for the new
    ''' connection, sends ENQ and waits up to TIME_LIMIT1 timeouts for the header in STATE_002.
    ''' </summary>
    Private Sub Proc2106(ByVal iEventNo As Integer)

        If intTimeCnt = 1 Then

            Dim Cmd(MY_REPORT_LENGTH) As Byte

            mMachineReadFlg = False

            '***** ENQコマンドを送信
            FillByte(Cmd, 0)
            blString2Byte(strENQ, 1, strENQ.Length, Cmd, 1)

            objParent.HIDCommCntr.hid_puts(intHIDNo, Cmd, MY_REPORT_LENGTH)
            objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)

            intTimeCnt = TIME_LIMIT1

            intTaskState = STATE_002


        Else

            intTimeCnt = intTimeCnt - 1
        End If

    End Sub
    ''' <summary>
    ''' Timeout in STATE_022: nothing happens while IsBgShow is True; afterwards a pending request
    ''' starts the database read, otherwise the task moves to STATE_015 to wait for EVENT_SET_END.
    ''' </summary>
    Private Sub Proc2206(ByVal iEventNo As Integer)

        '******* データ無しならアイドル処理
        '状態表示

        If objParent.IsBgShow Then

        Else

            'ユーザーからのリクエストを取得****************************
            If objParent.MainMode.blReqDataRecv = True Then
                'データ取得依頼が入っていれば

                ReqDBGetMeasRelInfo()

                'イベント番号設定
                intTaskState = STATE_023

            Else
                intTaskState = STATE_015
            End If


        End If

    End Sub
    ''' <summary>
    ''' Database result for a reading: keeps the last sequence numbers and the all-data setting for
    ''' Proc0703 and Proc0903, then asks the meter for the measurement count with R100. A DB-OK
    ''' arriving before blEndFlag is set changes nothing and the state stays STATE_023.
    ''' </summary>
    Private Sub Proc2308(ByVal iEventNo As Integer)

        If sDBMeasRelInfo.blEndFlag Then
            lngMeasLastSeqNo = sDBMeasRelInfo.lngMeasLastSeqNo
            lngContLastSeqNo = sDBMeasRelInfo.lngContLastSeqNo
            blAllDataReadSetting = sDBMeasRelInfo.blAllDataReadSetting
            '管理情報取得(データ送信中)
            '状態表示
            DispHIDStatus(STATE_002)

            SendReadMeasDatNoState() 'データ総数は全件か差分かのフラグ設定せず
            objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
            'DisplayStateControlのステートをデータ受信中へ
            DispRecvStatus(1)
            ' Reset per reading so the final status reflects only the records of this reading.
            blDiffDataExistFlag = False
            intTimeCnt = TIME_LIMIT1
            intTaskState = STATE_013

        End If

    End Sub
    ''' <summary>
    ''' Sync flags choose the path: patients first (W131, STATE_016), else HCPs (W121, STATE_019),
    ''' else idle. When both flags are set, Proc2808 starts the HCP part after the patient part.
    ''' </summary>
    Private Sub Proc2408(ByVal iEventNo As Integer)

        If sDBSyncInfo.blEndFlag Then

            blDBSyncPatientUpdate = sDBSyncInfo.blDBSyncPatientUpdate
            blDBSyncNurseUpdate = sDBSyncInfo.blDBSyncNurseUpdate

            '反映確認
            If blDBSyncPatientUpdate Then

                OutputLog(CLASS_NAME, "Proc2408", 2, "All deletion of BG patient information is started.(" + sFormCtlrTbl.lblSerialNo.Text + ")...")

                SendDelPatientInf()
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                DispRecvStatus(7)
                intTimeCnt = TIME_LIMIT3
                intTaskState = STATE_016

            ElseIf blDBSyncNurseUpdate Then

                OutputLog(CLASS_NAME, "Proc2408", 2, "All deletion of BG HCP information is started.(" + sFormCtlrTbl.lblSerialNo.Text + ")...")

                SendDelNurseInf()
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                DispRecvStatus(8)
                intTimeCnt = TIME_LIMIT3
                intTaskState = STATE_019

            Else '反映なし
                intTimeCnt = TIME_LIMIT2
                'データ受信中をクリア
                objParent.MainMode.EndDataRecv()
                DispRecvStatus(0)
                intTaskState = STATE_004
            End If

        End If

    End Sub
    ''' <summary>
    ''' Location and read-mode result: modes 0 and 1 read measurements starting at index 0, or write
    ''' an empty measurement list when the R100 count was 0; other modes go straight to the control
    ''' count with R110.
    ''' </summary>
    Private Sub Proc2508(ByVal iEventNo As Integer)

        If sDBMeterLocKbn.blEndFlag Then

            strMeterLocationKbn = sDBMeterLocKbn.strRetMeterLocation

            strDataReadMode = sDataReadMode.strDataReadMode


            If strDataReadMode.Equals("0") Or strDataReadMode.Equals("1") Then 'データ取得モード可
                OutputLog(CLASS_NAME, "Proc2508", 2, "Blood glucose obtaining mode:ON(" + strDataReadMode + ")")

                If intMaxRecvData = 0 Then
                    lRecvData.Clear()
                    WriteMeasData(lRecvData, strHeaderInfo)

                    'ログ出力
                    OutputLog(CLASS_NAME, "Proc2508", 2, CStr(intMaxRecvData) + " blood glucose data is received.(" + sFormCtlrTbl.lblSerialNo.Text + ")...")


                    SendReadContDatNoState() '管理ブラケットは差分か全件かのフラグ設定せず
                    objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                    intTimeCnt = TIME_LIMIT1
                    intTaskState = STATE_014
                Else
                    lRecvData.Clear()
                    SendReqMeasDataA(0)
                    objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                    intTimeCnt = TIME_LIMIT1
                    blDiffDataExistFlag = False
                    intTaskState = STATE_006

                End If
            Else
                OutputLog(CLASS_NAME, "Proc2508", 2, "Blood glucose obtaining mode:OFF(" + strDataReadMode + ")")

                lRecvData.Clear()
                SendReadContDatNoState() '管理ブラケットは差分か全件かのフラグ設定せず
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                intTimeCnt = TIME_LIMIT1
                intTaskState = STATE_014
            End If
        End If

    End Sub
    ''' <summary>
    ''' Patient list ready: with entries, the first patient's W132A is sent and the progress bar
    ''' runs from 1 to intMax; with none, the renewal request of type 1 is made at once.
    ''' </summary>
    Private Sub Proc2608(ByVal iEventNo As Integer)

        If sDBGetSyncPatList.blEndFlag Then
            'データ戻し
            sDBSPInfo = sDBGetSyncPatList.sDBSyncPatient

            If sDBSPInfo.intMax > 0 Then

                'DBアクサス
                MainForm.ShowToolTicp("Information", "Updating meter patient information.…", ToolTipIcon.Info, 3000)

                'コマンド作成
                MakeCmdPatientInf(sDBSPInfo.sData, strCmdPatientInf)
                SendHIDCmd(strCmdPatientInf(1))
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                With sFormCtlrTbl.pgbDataRcv
                    .Visible = True
                    .Maximum = sDBSPInfo.intMax
                    .Minimum = 0
                    ' Value starts at 1 because the first patient is already being sent; Proc1804
                    ' uses Value to pick that entry.
                    .Value = 1
                End With
                intTimeCnt = TIME_LIMIT3
                intTaskState = STATE_017
            Else
                ' Even with no patients the renewal request runs, and STATE_028 then continues to
                ' the HCP check.
                ReqDBRenewIDInfoRenew(1)
                'データ受信中をクリア↓で実施
                intTaskState = STATE_028 'イベント番号設定
            End If
        End If
    End Sub
    ''' <summary>
    ''' After each database write sDBSPInfo.sData is read again; a value that is not Nothing is sent
    ''' as the next patient, Nothing ends the loop with the renewal request of type 1.
    ''' </summary>
    Private Sub Proc2708(ByVal iEventNo As Integer)

        Dim sData As ClsThdDBAccess.DBSyncPatientInfo.SPatient

        If sDBWriteMeterPatInfo.blEndFlag Then

            'データ作成
            sData = sDBSPInfo.sData

            '全件書込み完了クリア
            If Not IsNothing(sData) Then

                MakeCmdPatientInf(sData, strCmdPatientInf)
                SendHIDCmd(strCmdPatientInf(1))
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                With sFormCtlrTbl.pgbDataRcv
                    If .Value < .Maximum Then
                        .Value = .Value + 1
                    End If
                End With
                intTimeCnt = TIME_LIMIT3
                intTaskState = STATE_017

            Else

                MainForm.ShowToolTicp("Information", "Meter patient information is updated. ", ToolTipIcon.Info, 2000)

                OutputLog(CLASS_NAME, "Proc2708", 2, "Patient data " & sFormCtlrTbl.pgbDataRcv.Value & "件をBGに書込みました(" & sFormCtlrTbl.lblSerialNo.Text & ")...")

                ReqDBRenewIDInfoRenew(1)

                'データ受信中をクリア↓
                intTaskState = STATE_028 'イベント番号設定

            End If
        End If


    End Sub
    ''' <summary>
    ''' Patient part done: the HCP part follows if blDBSyncNurseUpdate asked for it, otherwise the
    ''' reading ends in STATE_004.
    ''' </summary>
    Private Sub Proc2808(ByVal iEventNo As Integer)

        If sDBRenewIDInfoRenew.blEndFlag Then

            'プログレスバー消去
            sFormCtlrTbl.pgbDataRcv.Visible = False

            sDBSPInfo = Nothing

            If blDBSyncNurseUpdate Then

                OutputLog(CLASS_NAME, "Proc2808", 2, "All deletion of BG HCP information is started.(" + sFormCtlrTbl.lblSerialNo.Text + ")...")

                SendDelNurseInf()
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                intTimeCnt = TIME_LIMIT3
                intTaskState = STATE_019

            Else

                'データ受信中をクリア
                objParent.MainMode.EndDataRecv()
                DispRecvStatus(0)

                intTimeCnt = TIME_LIMIT2

                intTaskState = STATE_004

            End If
        End If
    End Sub
    ''' <summary>
    ''' HCP counterpart of Proc2608 with a single W122A command per entry; the renewal request uses
    ''' type 0 and leads to STATE_031.
    ''' </summary>
    Private Sub Proc2908(ByVal iEventNo As Integer)
        Dim strCMD As String = ""

        If sDBGetSyncNurseInfo.blEndFlag Then
            'データ戻し
            sDBSNInfo = sDBGetSyncNurseInfo.sDBSyncNurse

            If sDBSNInfo.intMax > 0 Then

                'DBアクサス
                MainForm.ShowToolTicp("Information", "Updating meter HCP information…", ToolTipIcon.Info, 3000)

                'コマンド作成
                MakeCmdNurseInf(sDBSNInfo.sData, strCMD)
                SendHIDCmd(strCMD)
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                DispRecvStatus(8)
                With sFormCtlrTbl.pgbDataRcv
                    .Visible = True
                    .Maximum = sDBSNInfo.intMax
                    .Minimum = 0
                    .Value = 1
                End With
                intTimeCnt = TIME_LIMIT3
                intTaskState = STATE_020


            Else
                ' Even with no HCP entries the renewal request of type 0 runs before the reading
                ' ends in Proc3108.
                ReqDBRenewIDInfoRenew(0)
                intTaskState = STATE_031 'イベント番号設定
            End If


        End If

    End Sub
    ''' <summary>
    ''' HCP counterpart of Proc2708; the loop ends when the entry read back has a strNurseID of
    ''' Nothing.
    ''' </summary>
    Private Sub Proc3008(ByVal iEventNo As Integer)

        Dim strCMD As String = ""
        Dim sData As ClsThdDBAccess.DBSyncNurseInfo.SNurse

        If sDBWriteMeterNurseInfo.blEndFlag Then

            'データ作成
            sData = sDBSNInfo.sData

            '全件書込み完了クリア
            If Not IsNothing(sData.strNurseID) Then

                MakeCmdNurseInf(sData, strCMD)
                SendHIDCmd(strCMD)
                objParent.HIDCommCntr.hid_recv_thread_entry(intHIDNo)
                With sFormCtlrTbl.pgbDataRcv
                    If .Value < .Maximum Then
                        .Value = .Value + 1
                    End If
                End With
                intTimeCnt = TIME_LIMIT3
                intTaskState = STATE_020


            Else

                MainForm.ShowToolTicp("Information", "Meter HCP information is updated.", ToolTipIcon.Info, 2000)

                OutputLog(CLASS_NAME, "Proc2004", 2, "HCP data " & sFormCtlrTbl.pgbDataRcv.Value & "件をBGに書込みました(" & sFormCtlrTbl.lblSerialNo.Text & ")...")

                ReqDBRenewIDInfoRenew(0)

                'データ受信中をクリア↓
                intTaskState = STATE_031 'イベント番号設定
            End If
        End If
    End Sub
    ''' <summary>
    ''' Last step of the HCP part: once the renewal completes, the reading ends and the task idles
    ''' with the TIME_LIMIT2 countdown.
    ''' </summary>
    Private Sub Proc3108(ByVal iEventNo As Integer)

        If sDBRenewIDInfoRenew.blEndFlag Then

            intTimeCnt = TIME_LIMIT2

            'データ受信中をクリア
            objParent.MainMode.EndDataRecv()
            DispRecvStatus(0)

            'プログレスバー消去
            sFormCtlrTbl.pgbDataRcv.Visible = False

            intTaskState = STATE_004 'イベント番号設定

        End If
    End Sub
    '******************************************************************************************
    'その他処理*****************************************************************************
    ''' <summary>
    ''' フォームコントロールの内容を初期化
    ''' </summary>
    ''' <remarks></remarks> 
    Friend Sub initformHID()

        '状態表示
        DispHIDStatus(0)

        ' Called from the disconnect handlers; blanks the labels filled by DispMachineInfo and by
        ' the machine-name reads in Proc0303 and Proc1103.
        sFormCtlrTbl.lblProdName.Text = Nothing
        sFormCtlrTbl.lblSerialNo.Text = Nothing
        sFormCtlrTbl.lblSoftVer.Text = Nothing
        sFormCtlrTbl.lblMachineName.Text = Nothing

        '受信状態表示を初期化
        DispRecvStatus(0)

        '残量表示クリア
        DispChargeStatus(Common.pgbStatus.pbsBatEmpty)

        'プログレスバー消去
        sFormCtlrTbl.pgbDataRcv.Visible = False

    End Sub
    ''' <summary>
    ''' 書込可否情報を判定する
    ''' </summary>
    ''' <param name="iData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isMeterWritable(ByVal iData As Integer) As Boolean
        ' Only bit 0x10 decides; e.g. 0x13 gives True and 0x83 gives False.
        If (iData And &H10) = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' フォームに読み込んだデータを表示する
    ''' </summary>
    ''' <param name="bData">必要なデータが含まれているB配列</param>
    ''' <remarks></remarks>
    Friend Sub DispMachineInfo(ByVal bData() As Byte)
        ' Reads fixed fields of the header report: characters 1 to 7 product, 16 to 27 serial
        ' (trimmed), 28 to 31 version; the same 16 to 27 slice of strHeaderInfo identifies the
        ' meter in database requests.
        Dim wData As String


        wData = strByte2String(bData, 1, 7)
        sFormCtlrTbl.lblProdName.Text = wData


        wData = Trim(strByte2String(bData, 16, 12))
        sFormCtlrTbl.lblSerialNo.Text = wData

        wData = strByte2String(bData, 28, 4)
        sFormCtlrTbl.lblSoftVer.Text = wData

    End Sub
    ''' <summary>
    ''' 状態を表示する
    ''' </summary>
    ''' <param name="iMsgNo">状態を示すテーブル番号</param>
    ''' <remarks></remarks>
    Friend Sub DispHIDStatus(ByVal iMsgNo As Integer)

        ' Indexes 0 to 5 only; callers pass STATE_002, STATE_003 and STATE_005 for their values 2,
        ' 3 and 5, and any other number throws IndexOutOfRangeException.
        Dim strEstablish() As String = {"Not connected", "Abnormal communication establishment", "Connecting", "Abnormal communication", "Connection standby", "DB connection error "}

        sFormCtlrTbl.lblStateMach.Text = strEstablish(iMsgNo)

    End Sub
    ''' <summary>
    ''' 受信状況表示
    ''' </summary>
    ''' <param name="iMsgNo">状態を示すテーブル番号</param>
    ''' <remarks></remarks>
    Friend Sub DispRecvStatus(ByVal iMsgNo As Integer, Optional ByVal strOption As String = "")
        ' Index 0 clears the label; for index 6 with blMeterWriteEnable False the text becomes
        ' Setting in process(Unwritable) followed by strOption.
        Dim strRcv() As String = {"", "Communicating", "Reception is completed.", "No data", "Receiving (blood glucose) ", "Receiving (QC) ", "Setting in process", "Updating patient information", "Updating patient information"}

        sFormCtlrTbl.lblStateDataRcv.Text = strRcv(iMsgNo) + strOption

        If iMsgNo = 6 Then
            If blMeterWriteEnable = False Then
                sFormCtlrTbl.lblStateDataRcv.Text = strRcv(iMsgNo) + "(Unwritable)" + strOption
            End If
        End If

    End Sub
    Friend Sub DispChargeStatus(ByVal iMsgNo As Integer)
        ' Text and colour arrays share the index, so the pgbStatus value passed in must be 0, 1 or
        ' 2.
        Dim StrChargeMsg() As String = {"", "Charging", "Full"}
        Dim ClrChargeMsg() As Color = {Color.WhiteSmoke, Color.Orange, Color.LightBlue}

        sFormCtlrTbl.lblStateCharge.Text = StrChargeMsg(iMsgNo)
        sFormCtlrTbl.lblStateCharge.BackColor = ClrChargeMsg(iMsgNo)

    End Sub
    ''' <summary>
    ''' Sends a prepared command string with its full length; used for the patient and HCP write
    ''' commands built by MakeCmdPatientInf and MakeCmdNurseInf.
    ''' </summary>
    Private Sub SendHIDCmd(ByVal strCmd As String)
        Dim bCmd(MY_REPORT_LENGTH) As Byte

        '***** コマンドを送信
        FillByte(bCmd, 0)
        blString2Byte(strCmd, 1, Len(strCmd), bCmd, 1)
        objParent.HIDCommCntr.hid_puts(intHIDNo, bCmd, MY_REPORT_LENGTH)
    End Sub
    Friend Sub SendReqMeasDataA(ByVal intDataNo As Integer)

        Dim bCmd(MY_REPORT_LENGTH) As Byte
        FillByte(bCmd, 0)
        ' R102A, R102B, R112A or R112B plus the four-digit index and | make ten characters, the
        ' length passed as STATE_010 (value 10); e.g. index 7 gives R102A0007|.
        blString2Byte("R102A" & Format(intDataNo, "0000") & "|", 1, STATE_010, bCmd, 1)
        objParent.HIDCommCntr.hid_puts(intHIDNo, bCmd, MY_REPORT_LENGTH)


    End Sub
    Friend Sub SendReqMeasDataB(ByVal intDataNo As Integer)
        Dim bCmd(MY_REPORT_LENGTH) As Byte
        FillByte(bCmd, 0)
        blString2Byte("R102B" & Format(intDataNo, "0000") & "|", 1, STATE_010, bCmd, 1)
        objParent.HIDCommCntr.hid_puts(intHIDNo, bCmd, MY_REPORT_LENGTH)

    End Sub
    ''' <summary>
    ''' Control-record counterparts of the two measurement requests, used by Proc0903, Proc1403 and
    ''' Proc0803.
    ''' </summary>
    Friend Sub SendReqContDataA(ByVal intDataNo As Integer)
        Dim bCmd(MY_REPORT_LENGTH) As Byte
        FillByte(bCmd, 0)
        blString2Byte("R112A" & Format(intDataNo, "0000") & "|", 1, STATE_010, bCmd, 1)
        objParent.HIDCommCntr.hid_puts(intHIDNo, bCmd, MY_REPORT_LENGTH)
    End Sub
    Friend Sub SendReqContDataB(ByVal intDataNo As Integer)
        Dim bCmd(MY_REPORT_LENGTH) As Byte
        FillByte(bCmd, 0)
        blString2Byte("R112B" & Format(intDataNo, "0000") & "|", 1, STATE_010, bCmd, 1)
        objParent.HIDCommCntr.hid_puts(intHIDNo, bCmd, MY_REPORT_LENGTH)

    End Sub

    ''' <summary>
    ''' Builds the three status reads in the order Proc1103 expects: element 1 R700, element 2 R009,
    ''' element 3 R001, each five characters.
    ''' </summary>
    Private Sub MakeCMDReadState()
        Dim bCmd1(MY_REPORT_LENGTH) As Byte
        Dim bCmd2(MY_REPORT_LENGTH) As Byte
        Dim bCmd3(MY_REPORT_LENGTH) As Byte

        FillByte(bCmd1, 0)
        blString2Byte("R700" & "|", 1, 5, bCmd1, 1)
        FillByte(bCmd2, 0)
        blString2Byte("R009" & "|", 1, 5, bCmd2, 1)
        FillByte(bCmd3, 0)
        blString2Byte("R001" & "|", 1, 5, bCmd3, 1)

        bCMDReadMS(1) = bCmd1
        bCMDReadMS(2) = bCmd2
        bCMDReadMS(3) = bCmd3


    End Sub
    ''' <summary>
    ''' Writes the PC clock to the meter as W001 + yyMMddHHmmss + weekday + |, with Monday 1 through
    ''' Sunday 7; e.g. a Sunday at 09:05:07 ends in 0905077|.
    ''' </summary>
    Friend Sub SendSetTimeNow()

        Dim bCmd(MY_REPORT_LENGTH) As Byte
        Dim strCmd As String
        Dim strDaysWeek As String = "0"
        Dim dtNow As Date
        dtNow = Now

        Select Case dtNow.DayOfWeek
            Case System.DayOfWeek.Sunday
                strDaysWeek = "7"
            Case System.DayOfWeek.Monday
                strDaysWeek = "1"
            Case System.DayOfWeek.Tuesday
                strDaysWeek = "2"
            Case System.DayOfWeek.Wednesday
                strDaysWeek = "3"
            Case System.DayOfWeek.Thursday
                strDaysWeek = "4"
            Case System.DayOfWeek.Friday
                strDaysWeek = "5"
            Case System.DayOfWeek.Saturday
                strDaysWeek = "6"
        End Select

        strCmd = "W001"
        strCmd = strCmd & strRight(Format(dtNow.Year, "0000"), 2) '西暦年
        strCmd = strCmd & Format(dtNow.Month, "00") '月
        strCmd = strCmd & Format(dtNow.Day, "00") '日
        strCmd = strCmd & Format(dtNow.Hour, "00") '時間
        strCmd = strCmd & Format(dtNow.Minute, "00") '分
        strCmd = strCmd & Format(dtNow.Second, "00") '秒
        strCmd = strCmd & strDaysWeek '曜日
        strCmd = strCmd & "|"

        FillByte(bCmd, 0)
        blString2Byte(strCmd, 1, Len(strCmd), bCmd, 1)
        objParent.HIDCommCntr.hid_puts(intHIDNo, bCmd, MY_REPORT_LENGTH)

    End Sub
    ''' <summary>
    ''' True when the meter clock has the same date and is within 120 seconds of the PC clock; e.g.
    ''' PC 10:15:00 (36900 s) and meter 10:16:30 (36990 s) differ by 90 and pass, while 10:18:00
    ''' differs by 180 and fails.
    ''' </summary>
    Private Function blChkDateTime(ByVal strMDateTime As String) As Boolean

        Dim blRet As Boolean = False

        Dim iPocChem As Integer
        Dim iApp As Integer
        Dim sTemp As String

        '現在時刻の算出
        sTemp = strTranse14DateTime(Now)
        ' From 23:58 through 00:01 no comparison is made and True is returned, so a meter clock on
        ' the other side of midnight is not reset.
        Select Case Mid(sTemp, 9, 4)
            Case "2358", "2359", "0000", "0001"
                '０時直前,後は日付をまたぐから比較やめとく
                blRet = True
                Return blRet
            Case Else

        End Select
        'アプリ側時刻秒数算出（日付は無視）
        iPocChem = CInt(Val(Mid(sTemp, 9, 2)) * 3600 + Val(Mid(sTemp, 11, 2)) * 60 + Val(Mid(sTemp, 13, 2)))
        'メーター側時刻秒数算出（日付は無視）
        iApp = CInt(Val(Mid(strMDateTime, 9, 2)) * 3600 + Val(Mid(strMDateTime, 11, 2)) * 60 + Val(Mid(strMDateTime, 13, 2)))
        If Math.Abs(iPocChem - iApp) <= 120 And Mid(sTemp, 1, 8) = Mid(strMDateTime, 1, 8) Then
            blRet = True
        End If

        Return blRet

    End Function
    ''' <summary>
    ''' R100 asks for the measurement count read by Proc1303; R110 below does the same for control
    ''' records, read by Proc1403.
    ''' </summary>
    Friend Sub SendReadMeasDatNoState()

        Dim bCmd(MY_REPORT_LENGTH) As Byte
        FillByte(bCmd, 0)
        blString2Byte("R100|", 1, 5, bCmd, 1)
        objParent.HIDCommCntr.hid_puts(intHIDNo, bCmd, MY_REPORT_LENGTH)


    End Sub
    Friend Sub SendReadContDatNoState()
        Dim bCmd(MY_REPORT_LENGTH) As Byte
        FillByte(bCmd, 0)
        blString2Byte("R110|", 1, 5, bCmd, 1)
        objParent.HIDCommCntr.hid_puts(intHIDNo, bCmd, MY_REPORT_LENGTH)
    End Sub

    ''' <summary>
    ''' W131 and W121 below are the deletions whose ACKs start the patient (Proc1604) and HCP
    ''' (Proc1904) uploads.
    ''' </summary>
    Friend Sub SendDelPatientInf()
        Dim bCmd(MY_REPORT_LENGTH) As Byte
        FillByte(bCmd, 0)
        blString2Byte("W131|", 1, 5, bCmd, 1)
        objParent.HIDCommCntr.hid_puts(intHIDNo, bCmd, MY_REPORT_LENGTH)

    End Sub
    Friend Sub SendDelNurseInf()
        Dim bCmd(MY_REPORT_LENGTH) As Byte
        FillByte(bCmd, 0)
        blString2Byte("W121|", 1, 5, bCmd, 1)
        objParent.HIDCommCntr.hid_puts(intHIDNo, bCmd, MY_REPORT_LENGTH)

    End Sub
    ''' <summary>
    ''' Fills strCmd(1) and strCmd(2) of the caller's array; the array is passed ByVal but is a
    ''' reference type, so the element writes reach strCmdPatientInf.
    ''' </summary>
    Private Sub MakeCmdPatientInf(ByVal sPData As ClsThdDBAccess.DBSyncPatientInfo.SPatient, ByVal strCmd() As String)
        Dim bData(1) As Byte '書込み不要値他用（ワーク）
        Dim strTemp As String

        '***** 患者情報１をメーターに書き込む
        strCmd(1) = "W132A"

        '患者番号
        strTemp = Trim(sPData.strPatentIDMeter)

        ' IDs longer than 15 characters are cut, and the two-digit length describes the cut ID;
        ' e.g. 12345 gives W132A05 followed by 12345 and ten spaces.
        If Len(strTemp) > 15 Then
            strTemp = strLeft(strTemp, 15)
        End If

        '文字数追加
        strCmd(1) = strCmd(1) + Format(Len(strTemp), "00")

        '患者番号
        strCmd(1) = strCmd(1) + strLeft(strTemp + strRepeat(" ", 15), 15)

        '患者氏名（カナ）
        strCmd(1) = strCmd(1) + strLeft(Trim(sPData.strPNameK) + strRepeat(" ", 15), 15)

        'フラグ初期化
        bData(1) = 0
        '外国人登録ID（日本人）
        If Val(sPData.strPNameD) = 1 Then bData(1) = bData(1) Or &H1
        '外国人登録ID（外国人）
        If Val(sPData.strIDType) = 1 Then bData(1) = bData(1) Or &H80

        ' One flag byte: 0x01 when strPNameD is 1, 0x80 when strIDType is 1, both bits when both
        ' are 1, and 0 otherwise.
        strCmd(1) = strCmd(1) + strByte2String(bData, 1, 1)

        strCmd(1) = strCmd(1) + "|"

        '***** 患者情報２をメーターに書き込む
        strCmd(2) = "W132B"

        '患者下限値(7)
        strCmd(2) = strCmd(2) + sPData.strTBLK1
        '患者下限値(6)
        strCmd(2) = strCmd(2) + sPData.strTBLK2
        '患者下限値(5)
        strCmd(2) = strCmd(2) + sPData.strTBLK3
        '患者下限値(4)
        strCmd(2) = strCmd(2) + sPData.strTBLK4
        '患者下限値(3)
        strCmd(2) = strCmd(2) + sPData.strTBLK5
        '患者下限値(2)
        strCmd(2) = strCmd(2) + sPData.strTBLK6
        '患者下限値(1)
        strCmd(2) = strCmd(2) + sPData.strTBLK7
        '患者下限値(0)
        strCmd(2) = strCmd(2) + sPData.strTBLK8

        '患者下限値(3)
        strCmd(2) = strCmd(2) + Format(sPData.intLowLmt, "000")

        '患者上限値(4)
        strCmd(2) = strCmd(2) + Format(sPData.intUpLmt, "0000")

        ' W132B carries the eight strTBLK fields as they are, then the lower limit in three digits
        ' and the upper limit in four, e.g. 70 and 180 give 0700180 before the |.
        strCmd(2) = strCmd(2) + "|"


    End Sub
    ''' <summary>
    ''' Builds W122A + two-digit length + ID padded to 15 + strPNameK padded to 15 + | and returns
    ''' it through the ByRef strCmd.
    ''' </summary>
    Private Sub MakeCmdNurseInf(ByVal sNData As ClsThdDBAccess.DBSyncNurseInfo.SNurse, ByRef strCmd As String)
        Dim strTemp As String

        '***** 看護婦（士）情報をメーターに書き込む
        strCmd = "W122A"

        'ナース番号
        strTemp = Trim(sNData.strNurseIDMeter)

        If Len(strTemp) > 15 Then
            strTemp = strLeft(strTemp, 15)
        End If

        '文字数追加
        strCmd = strCmd + Format(Len(strTemp), "00")

        'ナース番号
        strCmd = strCmd + strLeft(strTemp + strRepeat(" ", 15), 15)

        '看護婦（士）ID
        strCmd = strCmd + strLeft(sNData.strPNameK + strRepeat(" ", 15), 15)

        strCmd = strCmd + "|"

    End Sub
    ''' <summary>
    ''' The R009 reply is taken by Proc0303 as the machine name.
    ''' </summary>
    Friend Sub SendReadMachineName()

        Dim bNameCmd(MY_REPORT_LENGTH) As Byte

        '機種名を読む
        FillByte(bNameCmd, 0)
        blString2Byte("R009" & "|", 1, 5, bNameCmd, 1)
        objParent.HIDCommCntr.hid_puts(intHIDNo, bNameCmd, MY_REPORT_LENGTH)

    End Sub
    ''' <summary>
    ''' The R700 reply carries the writable bit evaluated in Proc0303 and Proc1103.
    ''' </summary>
    Friend Sub SendReadBatteryInfo()

        Dim bNameCmd(MY_REPORT_LENGTH) As Byte

        FillByte(bNameCmd, 0)
        blString2Byte("R700" & "|", 1, 5, bNameCmd, 1)
        objParent.HIDCommCntr.hid_puts(intHIDNo, bNameCmd, MY_REPORT_LENGTH)

    End Sub
    ''' <summary>
    ''' Logs and shows the table, state and event in which a handler threw; the task state is not
    ''' changed.
    ''' </summary>
    Private Sub TaskException(ByVal strMessage As String, ByVal iTblNo As Integer, ByVal iStatNo As Integer, ByVal iEventNo As Integer)

        OutputLog(CLASS_NAME, "TaskException", 1, "Task01 HID=" + Format(iTblNo, "") + " State=" + Format(iStatNo, "") + " Event=" + Format(iEventNo, ""))
        MsgBox(strMessage + "Task01 HID=" + Format(iTblNo, "") + " State=" + Format(iStatNo, "") + " Event=" + Format(iEventNo, ""), MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "CALRITIX")
    End Sub
    ''' <summary>
    ''' Writes the header with strMeterLocationKbn appended, then the records in reverse order of
    ''' reception: [r1, r2, r3] becomes header, r3, r2, r1. An empty list passes a header-only list
    ''' to MakeDatFile.
    ''' </summary>
    Friend Sub WriteMeasData(ByVal lData As List(Of String), ByVal strHeaderInfo As String)

        Dim i As Integer
        Dim lDatatmp As New List(Of String)
        Dim fc As New FileCreater

        lDatatmp.Add(strHeaderInfo + strMeterLocationKbn)
        For i = 1 To lData.Count
            lDatatmp.Add(lData(lData.Count - i))
        Next
        fc.MakeDatFile(lDatatmp)

    End Sub
    ''' <summary>
    ''' Same reversal as WriteMeasData but without the location suffix, and MakeDatFile gets True as
    ''' its second argument.
    ''' </summary>
    Private Sub WriteContData(ByVal lData As List(Of String), ByVal strHeaderInfo As String)


        Dim i As Integer
        Dim lDatatmp As New List(Of String)
        Dim fc As New FileCreater

        lDatatmp.Add(strHeaderInfo)
        For i = 1 To lData.Count
            lDatatmp.Add(lData(lData.Count - i))
        Next

        fc.MakeDatFile(lDatatmp, True)

    End Sub
    ''' <summary>
    ''' 認証情報取得
    ''' </summary>
    ''' <param name="strCommLine">受信データ</param>
    ''' <returns>"OK" or "NG" or "NO"</returns>
    ''' <remarks></remarks>
    Private Function GetAuthInfo(ByVal strCommLine As String) As String


        ' Builds a four-character verdict for a measurement line: the HCP ID result then the
        ' patient ID result, each OK, NG or NO. IDs are cut from fixed positions, adjusted through
        ' IDConvertr with digit settings from INF_POCT_MASTER, and checked with MyPUSetting
        ' against the meter serial.
        Dim wk_hcp As String
        Dim wk_patient As String
        Dim wk_hcp_set As Integer
        Dim wk_patient_set As Integer
        Dim rtn_hcp As String
        Dim rtn_patient As String
        Dim rp As MyPUSetting
        rp = New MyPUSetting
        Dim dbc As Common.DBCommon
        Dim hcp As MyOtherSetting
        Dim opinfo As MyOtherSetting.OtherInfo
        Dim blAuthFlg As Boolean
        Dim clsIDConvertr As IDConvertr


        hcp = New MyOtherSetting

        Dim ret As Integer

        'HCP番号、長さ取得
        wk_hcp_set = CInt(strCommLine.Substring(51, 2))
        wk_hcp = Trim(strCommLine.Substring(53, 15))
        'Patient番号、長さ取得
        wk_patient_set = CInt(strCommLine.Substring(29, 2))
        wk_patient = Trim(strCommLine.Substring(31, 15))

        rtn_hcp = ""
        rtn_patient = ""
        clsIDConvertr = New IDConvertr

        '測定IDの桁数調整を行う
        dbc = New Common.DBCommon
        ' A new database connection is opened for every record; when the master table has no row
        ' or reading fails, the converter is used without setprm and only the error is logged.
        dbc.SetMdb("")
        dbc.ConnectNew()

        Try
            Dim dt As DataTable
            dt = dbc.GetDataTable("SELECT * FROM INF_POCT_MASTER ")
            If dt.Rows.Count > 0 Then
                'IDコンバータクラスにパラメータ設定
                clsIDConvertr.setprm( _
                dt.Rows(0)("WRITE_PATIENT_ID_DIGIT_USE"), _
                dt.Rows(0)("WRITE_PATIENT_ID_DIGIT"), _
                dt.Rows(0)("READ_PATIENT_ID_DIGIT_USE"), _
                dt.Rows(0)("READ_PATIENT_ID_DIGIT"), _
                dt.Rows(0)("WRITE_MEAS_ID_DIGIT_USE"), _
                dt.Rows(0)("WRITE_MEAS_ID_DIGIT"), _
                dt.Rows(0)("READ_MEAS_ID_DIGIT_USE"), _
                dt.Rows(0)("READ_MEAS_ID_DIGIT"))
            End If
        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "GetAuthInfo", 1, "Error occurred during ID digit number adjustment process." + ex.Message)
        Finally
            dbc.Disconnect()
        End Try

        ' Dashes, fifteen blanks, fifteen zeros or no characters mean no HCP ID and give NO
        ' without a database check.
        If wk_hcp = "---------------" Or wk_hcp = "               " Or wk_hcp = "000000000000000" Or wk_hcp = "" Then
            rtn_hcp = "NO"
        Else


            If wk_hcp.Length > 0 Then
                'IDを余分な0から変更
                wk_hcp = clsIDConvertr.ConvertReadMeasId(wk_hcp)
                If clsIDConvertr.IsMeasIdReadConv Then
                    '想定外長さになってたら修正
                    wk_hcp_set = wk_hcp.Length
                End If
            End If

            ' blAuthFlg decides between OK and NG; ret = -1 adds an error log line.
            ret = rp.CheckPoctUName( _
                    Trim(Mid(strHeaderInfo, 16, 12)), _
                    wk_hcp, _
                    blAuthFlg)
            If ret = -1 Then
                OutputLog(CLASS_NAME, "GetAuthInfo", 1, "Error occurred when checking HCP authorization." + rp.Message)
                rtn_hcp = "NG"
            End If

            If blAuthFlg = True Then
                rtn_hcp = "OK"
            Else
                rtn_hcp = "NG"
            End If

        End If

        If wk_patient = "---------------" Or wk_patient = "               " Or wk_patient = "000000000000000" Or wk_patient = "" Then
            rtn_patient = "NO"
        Else

            'PTのIDが余分な0かチェック
            If wk_patient.Length > 0 Then
                'IDを余分な0から変更
                wk_patient = clsIDConvertr.ConvertReadPatientId(wk_patient)
                If clsIDConvertr.IsPatientIdReadConv Then
                    '想定外長さになってたら修正
                    wk_patient_set = wk_patient.Length
                End If
            End If

            ret = rp.CheckPoctPName( _
                Trim(Mid(strHeaderInfo, 16, 12)), _
               wk_patient, _
               blAuthFlg)

            If ret = -1 Then
                OutputLog(CLASS_NAME, "GetAuthInfo", 1, "Error occurred when authorizing patient." + rp.Message)
                rtn_patient = "NG"
            End If

            If blAuthFlg = True Then
                rtn_patient = "OK"
            Else
                rtn_patient = "NG"
            End If

        End If
        Return rtn_hcp + rtn_patient

    End Function
    ''' <summary>
    ''' The delay comes from TimeBeforeStartingComm in CALRITIX.config. It is 50 when the setting is
    ''' absent or reading throws, and 1 when the value is zero, negative or non-numeric.
    ''' </summary>
    Private Function lGetTimePrevEstablishComm() As Long

        ' The value counts timeout events in Proc2106; e.g. 10 in the config makes ENQ go out on
        ' the tenth timeout after connecting.
        Dim ret As Long = 50
        Try

            Dim oXML As New myXML("CALRITIX.config")

            Dim str As String = oXML.GetValueBySettingConfig("Settings", "TimeBeforeStartingComm")

            If str <> Nothing Then

                ' Get value
                Dim l As Long = CLng(Val(oXML.GetValueBySettingConfig("Settings", "TimeBeforeStartingComm")))

                If l <= 0 Then

                    ' Default value
                    l = 1

                End If
                ret = l

            End If
        Catch ex As Exception


        End Try
        Return ret


    End Function
    ''' <summary>
    ''' Every ReqDB method follows one pattern: clear the result object's blEndFlag, pack HID
    ''' number, request kind, result object, serial and an optional extra into an Object array, and
    ''' start a new thread on DBAccess.ReqDB; the handler for the next EVENT_DB_OK reads the result.
    ''' </summary>
    Private Sub ReqDBGetMeasRelInfo()

        '【コメント】
        'ＤＢ接続に時間がかかる可能性あり、接続後の初期化やクリアは必ず戻り待ちで実施、中でも
        '処理が必要な場合は、DBアクセスクラスを通さずに直接別のスレッドを動作させメインフォーム
        'の制御をアクセスする方法もあり。また、アクセス順番が決められる場合は最後のメソッドから
        '呼び出しアクセスすると効率が良い。
        'また受付に時間がかかる場合がある。

        Dim sParam(3) As Object
        Dim objThread As New Thread(AddressOf objParent.DBAccess.ReqDB)

        ' Cleared before the thread starts so Proc2308 cannot take values from an earlier reading.
        sDBMeasRelInfo.blEndFlag = False


        sParam(0) = intHIDNo
        sParam(1) = 2 '要求種別
        sParam(2) = sDBMeasRelInfo
        ' 17 - 1 gives the same start position 16 as the other requests.
        sParam(3) = Trim(Mid(strHeaderInfo, 17 - 1, 12)) '処理対象データのシリアル番号取得

        objThread.Start(sParam) '処理のみを分離して取得

    End Sub
    Private Sub ReqDBGetSyncInfo()
        Dim sParam(4) As Object
        Dim objThread As New Thread(AddressOf objParent.DBAccess.ReqDB)

        sDBSyncInfo.blEndFlag = False

        'パラメータセット
        sParam(0) = intHIDNo  'HIDNo
        sParam(1) = 3 '要求種別
        sParam(2) = sDBSyncInfo 'データ格納用クラス
        sParam(3) = Trim(Mid(strHeaderInfo, 16, 12)) '情報取得元のシリアル番号
        ' The machine name comes from the label filled in Proc0303 or Proc1103.
        sParam(4) = Trim(sFormCtlrTbl.lblMachineName.Text) '情報取得元の機種名
        'スレッドスタートと処理開始
        objThread.Start(sParam)
    End Sub
    Private Sub ReqDBGetMeterLocKbn()
        Dim sParam(4) As Object
        Dim objThread As New Thread(AddressOf objParent.DBAccess.ReqDB)

        sDBMeterLocKbn.blEndFlag = False

        'パラメータセット
        sParam(0) = intHIDNo  'HIDNo
        sParam(1) = 4 '要求種別
        sParam(2) = sDBMeterLocKbn 'データ格納用クラス
        sParam(3) = Trim(Mid(strHeaderInfo, 16, 12)) '情報取得元のシリアル番号
        sParam(4) = sDataReadMode

        'スレッドスタートと処理開始
        objThread.Start(sParam)
    End Sub
    Private Sub ReqDBGetSyncPatientList()
        Dim sParam(3) As Object
        Dim objThread As New Thread(AddressOf objParent.DBAccess.ReqDB)

        sDBGetSyncPatList.blEndFlag = False
        sParam(0) = intHIDNo
        sParam(1) = 5
        sParam(2) = sDBGetSyncPatList
        sParam(3) = Trim(Mid(strHeaderInfo, 16, 12))
        objThread.Start(sParam)
    End Sub
    Private Sub ReqDBWriteMeterPatInfo(ByVal sData As ClsThdDBAccess.DBSyncPatientInfo.SPatient)
        Dim sParam(4) As Object
        Dim objThread As New Thread(AddressOf objParent.DBAccess.ReqDB)

        sDBWriteMeterPatInfo.blEndFlag = False
        sParam(0) = intHIDNo
        sParam(1) = 6
        sParam(2) = sDBWriteMeterPatInfo
        sParam(3) = Trim(Mid(strHeaderInfo, 16, 12))
        sParam(4) = sData
        objThread.Start(sParam)

    End Sub
    Private Sub ReqDBGetSyncNurseList()
        Dim sParam(3) As Object
        Dim objThread As New Thread(AddressOf objParent.DBAccess.ReqDB)

        sDBGetSyncNurseInfo.blEndFlag = False
        sParam(0) = intHIDNo
        sParam(1) = 7
        sParam(2) = sDBGetSyncNurseInfo
        sParam(3) = Trim(Mid(strHeaderInfo, 16, 12))
        objThread.Start(sParam)
    End Sub
    Private Sub ReqDBWriteMeterNureseInfo(ByVal sData As ClsThdDBAccess.DBSyncNurseInfo.SNurse)
        Dim sParam(4) As Object
        Dim objThread As New Thread(AddressOf objParent.DBAccess.ReqDB)

        sDBWriteMeterNurseInfo.blEndFlag = False
        sParam(0) = intHIDNo
        sParam(1) = 8
        sParam(2) = sDBWriteMeterNurseInfo
        sParam(3) = Trim(Mid(strHeaderInfo, 16, 12))
        sParam(4) = sData
        objThread.Start(sParam)

    End Sub
    Private Sub ReqDBRenewIDInfoRenew(ByVal intType As Integer)
        Dim sParam(4) As Object
        Dim objThread As New Thread(AddressOf objParent.DBAccess.ReqDB)

        sDBRenewIDInfoRenew.blEndFlag = False
        sParam(0) = intHIDNo
        sParam(1) = 10
        sParam(2) = sDBRenewIDInfoRenew
        sParam(3) = Trim(Mid(strHeaderInfo, 16, 12))
        sParam(4) = intType
        objThread.Start(sParam)

    End Sub
    ''' <summary>
    ''' No result object is passed (slot 2 is 0), and STATE_004, where every caller goes next,
    ''' ignores database events, so completion does not drive a transition.
    ''' </summary>
    Private Sub ReqDBCheckMeterLocation()

        Dim sParam(4) As Object
        Dim objThread As New Thread(AddressOf objParent.DBAccess.ReqDB)
        sDBCheckMeterLocation.blEndFlag = False
        sParam(0) = intHIDNo
        sParam(1) = 9
        sParam(2) = 0
        sParam(3) = Trim(Mid(strHeaderInfo, 16, 12))
        sParam(4) = strMachineName
        objThread.Start(sParam)

        ' Sleeps 1.5 seconds on the dispatching thread while TaskDispatch still holds objLock, so
        ' every other event for this meter waits behind it.
        Thread.Sleep(1500)

    End Sub

    ''' <summary>
    ''' False for states 1, 2, 3, 5, 10 and 21, where the link is down, being opened or parked after
    ''' an error; True for every other state, including all database waits.
    ''' </summary>
    Friend Function blCheckMeterComm() As Boolean

        'Command : ENQを使用する状態かどうかを返す
        'mMODEでENQ送信した時にはずす（AlarmFlgEvent）ENQを送信できる状態が連続した場合に対応

        Select Case intTaskState

            Case STATE_001, STATE_002, STATE_003, STATE_005, STATE_010, STATE_021
                Return False

            Case STATE_004, STATE_006, STATE_008
                Return True

            Case STATE_009, STATE_011, STATE_013, STATE_014, STATE_015
                Return True

            Case STATE_016, STATE_017, STATE_018, STATE_019, STATE_020
                Return True

            Case Else
                Return True

        End Select

    End Function
    Private Delegate Sub HandlInitFormHID()
    ''' <summary>
    ''' Signature of every table entry; the event number is passed through so shared handlers such
    ''' as Proc_Abnorm can report it.
    ''' </summary>
    Private Delegate Sub HandleTask(ByVal iEventNo As Integer)
    Private Delegate Function Proc() As Object

    ''' <summary>
    ''' Ring buffer of the last 100 state and event pairs; its fields are Shared, so all task
    ''' instances write into one buffer.
    ''' </summary>
    Private Class TaskStateLogging

        Private Class ClsLogData

            Friend intStateNo As Integer
            Friend intEventNo As Integer

        End Class

        Private Shared sLogData(99) As ClsLogData
        Private Shared intLogPnt As Integer
        Private Shared ReadOnly objLogLock As New Object()

        ''' <summary>
        ''' リセット
        ''' </summary>
        ''' <remarks></remarks>
        Friend Shared Sub Reset()
            Dim intCnt As Integer
            SyncLock objLogLock
                ' A pointer of -1 means empty; the first AddLog writes slot 0.
                intLogPnt = -1

                For intCnt = 0 To 99
                    sLogData(intCnt) = New ClsLogData
                Next intCnt
            End SyncLock

        End Sub
        ''' <summary>
        ''' イベント発生時にログを追加する
        ''' </summary>
        ''' <param name="intStatNo">状態番号</param>
        ''' <param name="intEventNo">イベント番号</param>
        ''' <remarks></remarks>
        Friend Shared Sub AddLog(ByVal intStatNo As Integer, ByVal intEventNo As Integer)

            SyncLock objLogLock
                ' Wraps after slot 99, so the 101st entry overwrites slot 0; TaskDispatch calls
                ' AddLog before taking objLock, and AddLog uses its own objLogLock.
                intLogPnt = intLogPnt + 1

                If intLogPnt > 99 Then
                    intLogPnt = 0
                End If

                sLogData(intLogPnt).intStateNo = intStatNo
                sLogData(intLogPnt).intEventNo = intEventNo
            End SyncLock

        End Sub
    End Class

End Class
