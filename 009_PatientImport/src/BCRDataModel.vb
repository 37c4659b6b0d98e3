' Builds the default database rows for a new patient from the one loaded master record, and writes
' them. The constructor keeps one DBCommon and loads a DataMasterDao once. GetMasterRecord and the
' time-zone builders read that master record's first row. DataRegistInit inserts the Patient row
' first, then one Config row, then one TimeZone row. DataRegistConfigTimeZoneInit writes only the
' last two. Each write stops at the first DAO that returns False and copies that DAO's ErrorMsg.
Imports System.Data.OleDb
Imports PatientImport.Common


'#####################################################################################################
''' <summary>
''' BCR連携データ格納
''' </summary>
''' <remarks></remarks>
'#####################################################################################################
Public Class BCRDataModel

    '#####################################################################################################
    ''' <summary>
    ''' 計測データ格納クラス
    ''' </summary>
    ''' <remarks></remarks>
    '#####################################################################################################
    Public Class BGMCalcData
        ''' <summary>
        ''' Plain value holder; IsLow, IsHi, IsDummy and IsSameDateTime start False, and the rest
        ''' start as Nothing or 0.
        ''' </summary>
        Public Property PatientId As String             ' 患者ID
        Public Property PatientName As String           ' 患者名
        Public Property CalcId As String                ' 計測ID
        Public Property CalcDate As String              ' 計測年月日
        Public Property CalcTime As String              ' 計測時刻
        Public Property CalcGlucose As Integer          ' 計測値
        Public Property IsLow As Boolean = False        ' Low
        Public Property IsHi As Boolean = False         ' Hi
        Public Property Mark As Structures.MarkDiv      ' 測定マーク
        Public Property MarkDivName As String           ' 測定マーク名
        Public Property TimeZoneId As String            ' 時間帯ID
        Public Property TimeZoneName As String          ' 時間帯名
        Public Property AfterMeal As String             ' 食後経過時間（分）
        Public Property MeterSerial As String           ' 機器シリアル番号
        Public Property IsDummy As Boolean = False      ' ダミーフラグ
        Public Property IsSameDateTime As Boolean = False ' 同時間データであるか
    End Class

#Region "Private"
    ''' <summary>
    ''' Both DAOs are created once in the constructor over the same DBCommon and live as long as
    ''' this object.
    ''' </summary>
    Private _PatientDao As DataPatientDao   ' Patientテーブル
    Private _MasterDao As DataMasterDao     ' MASTERテーブル
#End Region

#Region "Constructor"
    ''' <summary>
    ''' _Db must be assigned before the DAOs are built, since each takes it; Load must run here so
    ''' later GetRecord(0) calls find a row.
    ''' </summary>
    Public Sub New(ByVal prmDb As DBCommon)
        _Db = prmDb

        _PatientDao = New DataPatientDao(_Db)
        _MasterDao = New DataMasterDao(_Db)
        _MasterDao.Load()
    End Sub
#End Region

#Region "Property"
    Public Property ErrorMsg As String
    ''' <summary>
    ''' Shared by the long-lived DAOs and by every DAO created inside the methods below.
    ''' </summary>
    Private _Db As DBCommon
#End Region

#Region "Method"
    ''' <summary>MaterDao取得レコード取得関数</summary>
    Public Function GetMasterRecord() As DataMasterDao.DataMaster
        ' Reads the first row of the master data loaded in the constructor; nothing reloads it
        ' afterwards.
        Return _MasterDao.GetRecord(0)
    End Function

    ''' <summary>
    ''' 時間帯決定情報を新規患者用デフォルト値で取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetInitTimeZone(ByVal prmPatientId As String) As DataTimeZoneDao.TimeZone
        ' PatientID is left unset; the zone mapping matches GetTimezoneInfo: three TzTime1/TzTime2
        ' pairs (indexes 0 to 2) fill Zone01 to Zone06, then TzTime1_3 and TzTime1_4 fill Zone07
        ' and Zone08.
        Dim ret As New DataTimeZoneDao.TimeZone

        '時間帯決定情報から設定を取得 
        ret.Zone01 = (_MasterDao.GetRecord(0).TzTime1_0)
        ret.Zone02 = (_MasterDao.GetRecord(0).TzTime2_0)
        ret.Zone03 = (_MasterDao.GetRecord(0).TzTime1_1)
        ret.Zone04 = (_MasterDao.GetRecord(0).TzTime2_1)
        ret.Zone05 = (_MasterDao.GetRecord(0).TzTime1_2)
        ret.Zone06 = (_MasterDao.GetRecord(0).TzTime2_2)
        ret.Zone07 = (_MasterDao.GetRecord(0).TzTime1_3)
        ret.Zone08 = (_MasterDao.GetRecord(0).TzTime1_4)

        Return ret
    End Function

    ''' <summary>
    ''' 患者データ・運用設定データ・時間帯設定データ登録
    ''' </summary>
    ''' <param name="PatientId">登録対象患者ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DataRegistInit(ByVal PatientId As String, ByVal prmSetPatientRec As DataPatientDao.DataPatient) As Boolean

        Dim ret As Boolean = False

        Try

            Dim _ConfigDao As New DataConfigDao(_Db)
            Dim _TimeZoneDao As New DataTimeZoneDao(_Db)

            ' The patient row is inserted exactly as the caller built it; the PatientId argument
            ' only keys the Config and TimeZone rows.
            ret = _PatientDao.Insert(prmSetPatientRec)

            ' A failed insert returns before any Config or TimeZone write is attempted.
            If ret = False Then
                ErrorMsg = _PatientDao.ErrorMsg
                Return ret
            End If

            'Configテーブル登録
            Dim configList As List(Of DataConfigDao.DataConfig) = GetConfigInfo(PatientId)
            ' SetRecord must come before Regist, which writes the records handed over here.
            _ConfigDao.SetRecord(configList)

            ret = _ConfigDao.Regist()

            If ret = False Then
                ErrorMsg = _ConfigDao.ErrorMsg
                Return ret ' 更新エラー時、登録失敗
            End If

            'TimeZoneテーブル登録
            Dim TimeZoneList As List(Of DataTimeZoneDao.TimeZone) = GetTimezoneInfo(PatientId)
            _TimeZoneDao.SetRecord(TimeZoneList)
            ret = _TimeZoneDao.Regist()
            If ret = False Then
                ErrorMsg = _TimeZoneDao.ErrorMsg
                Return ret ' 更新エラー時、登録失敗
            End If

        Catch ex As Exception
            ' ErrorMsg is set before rethrowing so the caller can still read it after catching.
            ErrorMsg = ex.Message

            ' 患者情報データは登録済みであるため、「Patientテーブル登録エラー」とならないよう
            ' 例外自体をcatch->throwし、このClass呼び出し元にて握りつぶしてもらう
            Throw ex
        End Try

        ' Reaching this line means all three writes returned True.
        Return ret

    End Function

    ''' <summary>
    ''' 運用設定データ・時間帯設定データ登録
    ''' </summary>
    ''' <param name="PatientId">登録対象患者ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DataRegistConfigTimeZoneInit(ByVal PatientId As String) As Boolean

        ' Same Config then TimeZone sequence as DataRegistInit, minus the Patient insert; unlike
        ' there, exceptions are caught, logged into ErrorMsg and turned into a return value.
        Dim ret As Boolean = False

        Try

            Dim _ConfigDao As New DataConfigDao(_Db)
            Dim _TimeZoneDao As New DataTimeZoneDao(_Db)

            'Configテーブル登録
            Dim configList As List(Of DataConfigDao.DataConfig) = GetConfigInfo(PatientId)
            _ConfigDao.SetRecord(configList)

            ret = _ConfigDao.Regist()

            If ret = False Then
                ErrorMsg = _ConfigDao.ErrorMsg
                Return ret ' 更新エラー時、登録失敗
            End If

            'TimeZoneテーブル登録
            Dim TimeZoneList As List(Of DataTimeZoneDao.TimeZone) = GetTimezoneInfo(PatientId)
            _TimeZoneDao.SetRecord(TimeZoneList)
            ret = _TimeZoneDao.Regist()
            If ret = False Then
                ErrorMsg = _TimeZoneDao.ErrorMsg
                Return ret ' 更新エラー時、登録失敗
            End If
            Return ret
        Catch ex As Exception
            ErrorMsg = ex.Message

            Return ret
        End Try

    End Function

    ''' <summary>
    ''' 患者情報データ取得（新規登録）
    ''' </summary>
    ''' <param name="PatientId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPatientInfo(ByVal PatientId As String, ByVal prmLastAccessDateTime As String) As DataPatientDao.DataPatient
        ' Builds a placeholder patient: name fields come from the form's default constants, and
        ' SaveDateTime is the current local time in the form's 14-digit format.
        Dim Data As New DataPatientDao.DataPatient
        Data.PatientID = PatientId
        Data.PatientNm = Frm_PatientImport.MC_NAME_DEFAULT
        Data.NameKana = Frm_PatientImport.MC_KANA_DEFAULT
        Data.NameKanji = Frm_PatientImport.MC_NAME_DEFAULT
        Data.SaveDateTime = Now.ToString(Frm_PatientImport.MC_YYYYMMDDHHMMSS14)
        Data.CardSerial = "0"
        Data.NyugaiFlg = "2"
        Data.LastAccessDateTime = prmLastAccessDateTime
        Return Data
    End Function

    ''' <summary>
    ''' 運用設定データ取得（新規登録）
    ''' </summary>
    ''' <param name="PatientId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetConfigInfo(ByVal PatientId As String) As List(Of DataConfigDao.DataConfig)
        Dim Data As New List(Of DataConfigDao.DataConfig)
        Dim row As DataConfigDao.DataConfig = New DataConfigDao.DataConfig

        ' A separate master DAO is loaded and disposed here rather than reusing _MasterDao, so
        ' this reads the table as it is at call time.
        Using dao As New DataMasterDao(_Db)
            dao.Load()
            row.PatientID = PatientId
            ' The two seven-character flag strings are complementary: each position is 1 in
            ' exactly one group.
            row.DispYoubiGr1 = "1111100"
            row.DispYoubiGr2 = "0000011"

            '表示上限・目標範囲（上）１
            Dim masterRec = dao.GetRecord(0)
            row.NormalMax1 = masterRec.NormalMax1
            ' All three upper limits take NormalMax1; for example, a master NormalMax1 of 180
            ' gives 180 in NormalMax1, NormalMax2 and NormalMax3. The lower limits below follow
            ' the same rule.
            row.NormalMax2 = masterRec.NormalMax1
            row.NormalMax3 = masterRec.NormalMax1

            '表示下限・目標範囲（下）１
            row.NormalMin1 = masterRec.NormalMin1
            row.NormalMin2 = masterRec.NormalMin1
            row.NormalMin3 = masterRec.NormalMin1

            row.NormalSyokugo = "0"
            row.DailyGraphStartTime = masterRec.DailyGraphStartTimeDeault


            ' On a freshly created row this sets TzType to "1" unless the DataConfig constructor
            ' already filled it.
            If row.TzType = "" Then
                row.TzType = "1"
            End If
            Data.Add(row)

        End Using

        ' The list always holds exactly one row.
        Return Data
    End Function

    ''' <summary>
    ''' 時刻帯設定データ
    ''' </summary>
    ''' <param name="PatientId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTimezoneInfo(ByVal PatientId As String) As List(Of DataTimeZoneDao.TimeZone)

        Dim Data As New List(Of DataTimeZoneDao.TimeZone)
        Dim row As DataTimeZoneDao.TimeZone = New DataTimeZoneDao.TimeZone
        ' Uses the constructor-loaded master record, unlike GetConfigInfo.
        Dim masterRec = GetMasterRecord() ' 時間帯設定データ
        row.PatientID = PatientId
        row.Zone01 = masterRec.TzTime1_0
        row.Zone02 = masterRec.TzTime2_0
        row.Zone03 = masterRec.TzTime1_1
        row.Zone04 = masterRec.TzTime2_1
        row.Zone05 = masterRec.TzTime1_2
        row.Zone06 = masterRec.TzTime2_2
        row.Zone07 = masterRec.TzTime1_3
        row.Zone08 = masterRec.TzTime1_4
        Data.Add(row)

        Return Data
    End Function

#End Region


End Class 'BCRDataModel
