' Declares the designer half of the main window, together with its constants, its per-device
' arrays and a table-driven state machine. Arrays indexed by device are declared with intMaxGBHID
' as their bound, so each one has eleven slots, indexes 0 through 10. The constructor mirrors the
' six state constants and the twelve event constants. It builds one handler row per state, with
' one handler per event in constant order, and gathers the rows into TaskTable before
' InitializeComponent runs. Dispose releases the designer container and then always passes on to
' the base form.
Imports System.Threading
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Security.Cryptography

Imports System.Net.Sockets
Imports System.Xml.Serialization
Imports VB = Microsoft.VisualBasic
Imports System.Net.Mail
Imports System.Data.SqlClient


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form is disposed even if releasing the component
        ' container throws. The container is only released on an explicit dispose, not when
        ' disposing is False.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FlowLayoutPanel3 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel4 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel5 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel6 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel7 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel8 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel9 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel10 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM01 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM02 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM03 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM04 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM05 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM06 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM07 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM08 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM09 As System.Windows.Forms.Label
    Friend WithEvents lblMachineNameM10 As System.Windows.Forms.Label
    Friend WithEvents lblBtnMeasMaster As System.Windows.Forms.Label
    Friend WithEvents lblBtnMeasResult As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblByotoName As System.Windows.Forms.Label
    Friend WithEvents lblByotoTitle As System.Windows.Forms.Label
    Friend WithEvents lblBtnMeterList As System.Windows.Forms.Label
    Friend WithEvents MyBtnGetMeterErrorLog As MyButton
    Friend WithEvents FlowLayoutPanel11 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents NotifyIcon_Dummy As System.Windows.Forms.NotifyIcon
    Friend WithEvents lblDisplay As System.Windows.Forms.Label
    Friend WithEvents lblBtnUnregist As System.Windows.Forms.Label
    Friend WithEvents lblBtnOrder As System.Windows.Forms.Label

#Region "定数定義"

    Private Const CLASS_NAME As String = "MainForm"

    ''' <summary>
    ''' Public, so code in other classes can match the same command text.
    ''' </summary>
    Public Const SOCKET_CMD_UNLOAD As String = "UNLOAD"
    Public Const SOCKET_CMD_SHOW As String = "BGShow"

    Public Const CALRITIX_CINFIG As String = "CALRITIX.config"

    Private Const MAX_SYNC_INFO As Integer = 100

    ''' <summary>
    ''' Each threshold comes as a default plus an allowed range. The high default 180 lies in 170 to
    ''' 800, and the low default 70 lies in 10 to 120. The two ranges never overlap, because the low
    ''' maximum of 120 is below the high minimum of 170.
    ''' </summary>
    Private Const Def_HIGH_VALUE As Integer = 180
    Private Const MAX_HIGH_VALUE As Integer = 800
    Private Const MIN_HIGH_VALUE As Integer = 170
    Private Const Def_LOW_VALUE As Integer = 70
    Private Const MAX_LOW_VALUE As Integer = 120
    Private Const MIN_LOW_VALUE As Integer = 10

#End Region

#Region "フィールド変数定義"

    ''>>> クラスインスタンス
    Friend WithEvents HIDCommCntr As ClassHIDForBG
    Friend DBAccess As ClsThdDBAccess

    ''' <summary>
    ''' This value is used as the upper bound, not the count, when arrays are declared. In Visual
    ''' Basic an array declared with bound 10 has 11 elements, 0 through 10.
    ''' </summary>
    Friend Const intMaxGBHID As Integer = 10
    ''' <summary>
    ''' The vendor and product identifiers are held as text, not as numbers.
    ''' </summary>
    Private MeterVID As String = "3835"
    Private MeterPID As String = "23"


    '>>> ユーザコントロールの定義テーブル
    Friend sFormControlTable(intMaxGBHID) As MyFormCtrl

    ''' <summary>
    ''' There is one task object per device slot. Like sFormControlTable it has 11 entries, and each
    ''' starts as Nothing until it is assigned.
    ''' </summary>
    Friend sMainTask(intMaxGBHID) As ClassMainFormTask
    Private blStandAlone As Boolean

    Private client As Socket = Nothing
    Private Cmds As String() = Nothing
    ''>>> BG起動用ポート番号
    Private _serverPort As String = ""

    Private mThreadExecFlgSyncPUUpdate As Boolean = False

    Friend IsBgShow As Boolean = False
    Private mGetDeviceFlg As Boolean = False

    Private NotifyIcon1 As NotifyIcon
    Private mclsInfPoctEnvRec As CALRITIX.Common.InfPoctEnvironmentDao.DataInfPoctEnv
    Private mclsDataMasterRec As CALRITIX.Common.DataMasterDao.DataMaster

#End Region

#Region "定数定義"

    Private Const TimeOutCnt As Integer = 100         '<イベントタイマーカウンタ>

    ''' <summary>
    ''' State values begin at 1, but TaskTable is zero-based, so the row for a state sits at the
    ''' state value minus one. For example, MStatSetting (3) is TaskTbl03 at index 2.
    ''' </summary>
    Private Const MStatIdle As Integer = 1
    Private Const MStatMFDisp As Integer = 2
    Private Const MStatSetting As Integer = 3
    Private Const MStatWaitDS As Integer = 4
    Private Const MStatGetErrLog As Integer = 5
    Private Const MStatWaitErrL As Integer = 6
    ''' <summary>
    ''' Event values run from 1 to 12, which matches the twelve entries in every handler row. Event
    ''' 7 (MEvtTimeOut) sits at index 6 of each row.
    ''' </summary>
    Private Const MEvtDispMain As Integer = 1
    Private Const MEvtClickEnd As Integer = 2
    Private Const MEvtUSBOnComm As Integer = 3
    Private Const MEvtUSBOffComm As Integer = 4
    Private Const MEvtHIDRecv As Integer = 5
    Private Const MEvtClickSet As Integer = 6
    Private Const MEvtTimeOut As Integer = 7
    Private Const MEvtEndSet As Integer = 8
    Private Const MEvtClickkErrLog As Integer = 9
    Private Const MEvtEndErrLog As Integer = 10
    Private Const MEvtEndDBAccOK As Integer = 11
    Private Const MEvtEndDBAccNG As Integer = 12

#End Region


#Region "フィールド変数定義"

    ''' <summary>
    ''' Declared without an initializer, so it starts at 0, which is none of the MStat values 1 to
    ''' 6.
    ''' </summary>
    Private intMainStat As Integer                    ' 状態

    ''' <summary>
    ''' A jagged array with 11 slots. Each inner byte array starts as Nothing, so its length is
    ''' fixed by whatever array is later assigned to that slot.
    ''' </summary>
    Private bHIDRecvData(intMaxGBHID)() As Byte     ' HIDリクエストデータ
    ''' <summary>
    ''' Paired by index with bHIDRecvData, and every entry starts False.
    ''' </summary>
    Private blHIDRecvResult(intMaxGBHID) As Boolean ' HIDレスポンスフラグ

    Private intTimer As Integer                        ' イベントタイマ
    ''' <summary>
    ''' This and objLock are two separate lock objects, each created per form instance. Code holding
    ''' one lock does not exclude code holding the other.
    ''' </summary>
    Private sUSBGetLock As Object = New Object()

    '>>> 状態遷移テーブル
    Private TaskTbl01, TaskTbl02, TaskTbl03, TaskTbl04, TaskTbl05, TaskTbl06 As TaskProc()

    ''>>> DIP状態管理
    Private TaskTable()() As TaskProc

    Private objLock As Object = New Object()

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' <para>機能:コンストラクタ</para>
    ''' <para>備考:</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Row for MStatIdle. Each entry's position is the event value minus one, so entry 0 lines
        ' up with MEvtDispMain and entry 10 lines up with MEvtEndDBAccOK, which is TaskProc0211
        ' here. TaskProcIdle fills the positions that have no dedicated handler.
        TaskTbl01 = New TaskProc() {AddressOf TaskProc0101, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0103, _
                                    AddressOf TaskProc0104, _
                                    AddressOf TaskProc0105, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0107, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0211, _
                                    AddressOf TaskProc0212}

        ' Row for MStatMFDisp. Handlers are shared across rows. TaskProc0103 sits at position 2 in
        ' all six rows, and the TaskProc0211/TaskProc0212 pair in this row is also used in rows 1,
        ' 4 and 6.
        TaskTbl02 = New TaskProc() {AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0202, _
                                    AddressOf TaskProc0103, _
                                    AddressOf TaskProc0104, _
                                    AddressOf TaskProc0105, _
                                    AddressOf TaskProc0206, _
                                    AddressOf TaskProc0107, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0209, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0211, _
                                    AddressOf TaskProc0212}

        ' Row for MStatSetting. It is the only row with a handler at position 7 (MEvtEndSet,
        ' TaskProc0308), and it has TaskProcIdle for both database-result events at positions 10
        ' and 11.
        TaskTbl03 = New TaskProc() {AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0103, _
                                    AddressOf TaskProc0304, _
                                    AddressOf TaskProc0305, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0307, _
                                    AddressOf TaskProc0308, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle}

        TaskTbl04 = New TaskProc() {AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0103, _
                                    AddressOf TaskProc0104, _
                                    AddressOf TaskProc0105, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0407, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0211, _
                                    AddressOf TaskProc0212}

        ' Row for MStatGetErrLog. It is the only row with a handler at position 9 (MEvtEndErrLog,
        ' TaskProc0510), and like the MStatSetting row it has TaskProcIdle at the two
        ' database-result positions.
        TaskTbl05 = New TaskProc() {AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0103, _
                                    AddressOf TaskProc0504, _
                                    AddressOf TaskProc0505, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0507, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0510, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle}

        ' Row for MStatWaitErrL. It matches the MStatWaitDS row entry for entry except at position
        ' 6 (MEvtTimeOut), where each of the two rows has its own handler.
        TaskTbl06 = New TaskProc() {AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0103, _
                                    AddressOf TaskProc0104, _
                                    AddressOf TaskProc0105, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0607, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProcIdle, _
                                    AddressOf TaskProc0211, _
                                    AddressOf TaskProc0212}

        ' Row order must follow the MStat values 1 to 6. Inserting or moving a row, or an entry
        ' within a row, would pair states and events with the wrong handlers. InitializeComponent
        ' is called only after all the tables exist.
        TaskTable = New TaskProc()() {TaskTbl01, _
                                      TaskTbl02, _
                                      TaskTbl03, _
                                      TaskTbl04, _
                                      TaskTbl05, _
                                      TaskTbl06}

        InitializeComponent()

    End Sub

#End Region

End Class
