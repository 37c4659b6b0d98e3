' Tracks a patient's downloads. RegistVisit stamps the patient's last-download time and, when the
' previous download fell on another day, copies that earlier date and time into a download log
' capped at five entries. CanLoadVistIntervalHist and SetIntervalDate use the patient record and
' that log to derive the current and previous intervals between downloads. All methods share
' _PatientId and the DAOs filled by LoadData, so SetIntervalDate depends on an earlier call that
' loaded the same patient.
Imports System.Windows.Controls
Imports POCTMng.Common


Public Class VisitHistMng
    Implements IDisposable

#Region "[ 定数 ]"
    Private _PatientId As String
    Dim PatientDao As Common.DataPatientDao = New Common.DataPatientDao()
    Dim DLLogDao As Common.DataDownloadLogDao = New Common.DataDownloadLogDao()
    Dim MasterDao As Common.DataMasterDao = New Common.DataMasterDao()

    Private Const MAX_HISTRY_COUNT As Integer = 5
#End Region


    ''' <summary>
    ''' 測定日時を登録
    ''' </summary>
    ''' <remarks>新しいデータがあった場合、履歴領域にデータを移す</remarks>
    Public Sub RegistVisit(ByVal prmPatientId As String)


        _PatientId = prmPatientId
        Dim newDate As String = Common.Text.GetNow_yyyyMMddHHmmss() '今回の日時
        Dim datDate As String = ""  '一つ前の日付

        Dim DLTime As String = ""  '一つ前の時刻


        '患者の検索
        LoadData()

        '前回ダウンロード日時（１つ前の測定日時）を取得する
        PatientDao.GetRecord(0)
        '初回ダウンロード以外（プログラムの運用開始後）
        If Not PatientDao.GetRecord(0).LastDownLoad = "" Then
            ' Only the first eight characters, the day part, are compared. A second download on
            ' the same day leaves datDate empty and so adds no history entry.
            If Not PatientDao.GetRecord(0).LastDownLoad.Substring(0, 8) = newDate.Substring(0, 8) Then

                datDate = PatientDao.GetRecord(0).LastDownLoad.Substring(0, 8)

                ' Characters 8 to 11 follow the day part and are kept as the previous download
                ' time.
                DLTime = PatientDao.GetRecord(0).LastDownLoad.Substring(8, 4)

            End If
        End If

        'データダウンロード日の更新
        PatientDao.GetRecord(0).LastDownLoad = newDate
        ' The new stamp is saved before the history entry, so the old value survives only in
        ' datDate and DLTime.
        PatientDao.Update()

        '一つ前のデータがない場合は履歴を作成する必要はない
        If datDate = "" Then
            Exit Sub
        End If

        RegistVisitHist(datDate, DLTime)

    End Sub

    Private Sub RegistVisitHist(ByVal prmDate As String, ByVal prmTime As String)
        Dim DLLog As Common.DataDownloadLogDao.DataDownloadLog = New Common.DataDownloadLogDao.DataDownloadLog

        DLLog.PatientId = _PatientId
        DLLog.DownLoadDate = prmDate
        DLLog.DownloadTime = prmTime
        '５件溜まっていれば１件古いデータを削除
        If DLLogDao.ReCordCount = MAX_HISTRY_COUNT Then
            DLLogDao.RemoveOldData()
        End If
        DLLogDao.Regist(DLLog)
    End Sub


    Private Sub LoadData()
        DLLogDao.LoadByPatientId(_PatientId)
        PatientDao.LoadByPatientId(_PatientId)
    End Sub


    Public Function CanLoadVistIntervalHist(ByVal prmPatientId As String) As Boolean
        Dim Ret As Boolean = False

        _PatientId = prmPatientId


        LoadData()

        '初回ダウンロードの時一つ前のデータがない為履歴を作成する必要はない
        If PatientDao.GetRecord(0).LastDownLoad = "" Then
            Return Ret
        End If
        '２日分のデータが存在すれば間隔のデータは存在する
        If DLLogDao.ReCordCount < 2 Then
            Return Ret
        End If

        Return True
    End Function


    Public Sub SetIntervalDate(ByRef NowStDate As Date, ByRef NowEdDate As Date, ByRef BefStDate As Date, ByRef BefEdDate As Date)
        ' Example: if the last download is on day 15 and GetDesc gives log dates day 10 then day
        ' 5, the current interval is days 11 to 15 and the previous one is days 6 to 10. The
        ' method expects CanLoadVistIntervalHist to have returned True for this patient first.
        NowEdDate = CDate(Common.Text.GetDateByDigit8(PatientDao.GetRecord(0).LastDownLoad.Substring(0, 8)))
        NowStDate = CDate(Common.Text.GetDateByDigit8(DLLogDao.GetDesc(0).DownLoadDate)).AddDays(1)
        BefEdDate = CDate(Common.Text.GetDateByDigit8(DLLogDao.GetDesc(0).DownLoadDate))
        BefStDate = CDate(Common.Text.GetDateByDigit8(DLLogDao.GetDesc(1).DownLoadDate)).AddDays(1)

    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose

    End Sub
End Class
