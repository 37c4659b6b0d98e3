' Creates the starting database rows for a patient first registered through BCR: a placeholder
' patient record, one config record and one time-zone record, with the config and time-zone values
' copied from the first master record. The constructor loads the master table once into
' _MasterDao, and the time-zone builders read that cached record, while GetConfigInfo loads its
' own copy. DataRegistInit writes the patient, config and time-zone rows in that order through
' DAOs that share the caller's DBCommon. DataRegistConfigTimeZoneInit writes only the last two
' rows. Both stop at the first Regist that returns False and copy that DAO's message into
' ErrorMsg.
Imports CALRITIX.Common

Public Class BCRDataModel

    Private _PatientDao As DataPatientDao
    Private _MasterDao As DataMasterDao

    Private _ErrorMsg As String
    Private _Db As DBCommon
    ''' <summary>
    ''' Holds the message from the last failed registration, either the failing DAO's ErrorMsg or an
    ''' exception message; it is never cleared, so after a True result it may still hold an older
    ''' message.
    ''' </summary>
    Public Property ErrorMsg() As String
        Get
            Return Me._ErrorMsg
        End Get
        Set(ByVal value As String)
            Me._ErrorMsg = value
        End Set
    End Property

    ''' <summary>
    ''' All DAOs share the caller's DBCommon. The master table is loaded only here, so
    ''' GetMasterRecord and GetTimezoneInfo see the master data as it stood when this object was
    ''' built.
    ''' </summary>
    Public Sub New(ByVal prmDb As DBCommon)
        _Db = prmDb
        Me._PatientDao = New DataPatientDao(_Db)
        Me._MasterDao = New DataMasterDao(_Db)
        Me._MasterDao.Load()
    End Sub

    Public Function GetMasterRecord() As DataMasterDao.DataMaster
        ' Index 0 is the first loaded master record, and the time-zone defaults below all come
        ' from it.
        Return Me._MasterDao.GetRecord(0)
    End Function

    ''' <summary>
    ''' 上書き用TimeZoneオブジェクト生成
    ''' </summary>
    ''' <param name="prmPatientId">患者番号</param>
    ''' <returns>上書き用TimeZoneDao</returns>
    ''' <remarks></remarks>
    Private Function GetInitTimeZone(ByVal prmPatientId As String) As DataTimeZoneDao.TimeZone

        ' Uses the same zone mapping as GetTimezoneInfo, but PatientID is left unset on the
        ' returned record.
        Dim Rec As New DataTimeZoneDao.TimeZone


        Rec.Zone01 = _MasterDao.GetRecord(0).TzTime1_0
        Rec.Zone02 = _MasterDao.GetRecord(0).TzTime2_0
        Rec.Zone03 = _MasterDao.GetRecord(0).TzTime1_1
        Rec.Zone04 = _MasterDao.GetRecord(0).TzTime2_1
        Rec.Zone05 = _MasterDao.GetRecord(0).TzTime1_2
        Rec.Zone06 = _MasterDao.GetRecord(0).TzTime2_2
        Rec.Zone07 = _MasterDao.GetRecord(0).TzTime1_3
        Rec.Zone08 = _MasterDao.GetRecord(0).TzTime1_4

        Return Rec

    End Function

    ''' <summary>
    ''' BCR登録後の初期データを登録する（新規患者情報として登録）
    ''' </summary>
    ''' <param name="PatientId">初期設定を登録する対象の患者ID</param>
    ''' <returns>True:登録成功 False:登録失敗</returns>
    ''' <remarks></remarks>
    Public Function DataRegistInit(ByVal PatientId As String, ByVal prmLastAccessDateTime As String) As Boolean
        ' The order is patient row, then config, then time zone; a False from any Regist returns
        ' at once, so the later rows are not written and nothing written earlier is undone here.
        Dim RetValue As Boolean = False
        Try

            Dim ConfigDao As New DataConfigDao(Me._Db)
            Dim TimeZoneDao As New DataTimeZoneDao(_Db)

            '患者情報
            Dim PatienteList As New List(Of DataPatientDao.DataPatient)
            ' The patient list always holds exactly one placeholder record built from the id and
            ' the last-access string.
            PatienteList.Add(GetPatientInfo(PatientId, prmLastAccessDateTime))
            Me._PatientDao.SetRecord(PatienteList)
            RetValue = Me._PatientDao.Regist()
            If RetValue = False Then
                Me.ErrorMsg = _PatientDao.ErrorMsg
                Return RetValue
            End If

            'コンフィグ情報
            Dim ConfigList As List(Of DataConfigDao.DataConfig) = GetConfigInfo(PatientId)
            ConfigDao.SetRecord(ConfigList)
            RetValue = ConfigDao.Regist()
            If RetValue = False Then
                Me.ErrorMsg = ConfigDao.ErrorMsg
                Return RetValue
            End If

            'タイムゾーン情報
            Dim TimeZoneList As List(Of DataTimeZoneDao.TimeZone) = GetTimezoneInfo(PatientId)
            TimeZoneDao.SetRecord(TimeZoneList)
            RetValue = TimeZoneDao.Regist()
            If RetValue = False Then
                Me.ErrorMsg = TimeZoneDao.ErrorMsg
                Return RetValue
            End If

        Catch ex As Exception
            ' Unlike DataRegistConfigTimeZoneInit, this method records the exception in ErrorMsg
            ' and then rethrows it, so callers must handle both a False result and an exception.
            Me.ErrorMsg = ex.Message
            Throw (ex)
        End Try

        ' Reached only when all three Regist calls returned True, so the value here is always
        ' True.
        Return RetValue

    End Function

    ''' <summary>関連するテーブルにデータを書き込む(DB登録処理)
    ''' </summary>
    ''' <returns>True:登録成功 False:登録失敗</returns>
    ''' <remarks>Configテーブル,タイムゾーンテーブル</remarks>
    Public Function DataRegistConfigTimeZoneInit(ByVal PatientId As String) As Boolean
        ' Runs the same config and time-zone steps as DataRegistInit without the patient row;
        ' exceptions are not rethrown but become False, with the message in ErrorMsg.
        Dim RetValue As Boolean = False
        Try

            Dim ConfigDao As New DataConfigDao(Me._Db)
            Dim TimeZoneDao As New DataTimeZoneDao(_Db)


            'コンフィグ情報
            Dim ConfigList As List(Of DataConfigDao.DataConfig) = GetConfigInfo(PatientId)
            ConfigDao.SetRecord(ConfigList)
            RetValue = ConfigDao.Regist()
            If RetValue = False Then
                Me.ErrorMsg = ConfigDao.ErrorMsg
                Return RetValue
            End If

            'タイムゾーン情報
            Dim TimeZoneList As List(Of DataTimeZoneDao.TimeZone) = GetTimezoneInfo(PatientId)
            TimeZoneDao.SetRecord(TimeZoneList)
            RetValue = TimeZoneDao.Regist()
            If RetValue = False Then
                Me.ErrorMsg = TimeZoneDao.ErrorMsg
                Return RetValue
            End If

            Return RetValue
        Catch ex As Exception
            Me.ErrorMsg = ex.Message
            Return RetValue
        End Try
    End Function

    ''' <summary>
    ''' 患者情報テーブルデータ生成
    ''' </summary>
    ''' <param name="PatientId">患者番号</param>
    ''' <returns>患者情報テーブルオブジェクト</returns>
    ''' <remarks></remarks>
    Private Function GetPatientInfo(ByVal PatientId As String, ByVal prmLastAccessDateTime As String) As DataPatientDao.DataPatient
        ' Builds a placeholder: both name fields read "Not registered", the kana is empty, the
        ' card serial is "0" and NyugaiFlg is "2".
        Dim PatientData As New DataPatientDao.DataPatient
        PatientData.PatientID = PatientId
        PatientData.PatientNm = "Not registered"
        PatientData.NameKana = ""
        PatientData.NameKanji = "Not registered"
        ' SaveDateTime is local time as 14 digits, so a save at 14:05:09 ends in "140509"; the
        ' last-access value is stored exactly as passed, with no reformatting.
        PatientData.SaveDateTime = Now().ToString("yyyyMMddHHmmss")
        PatientData.CardSerial = "0"
        PatientData.NyugaiFlg = CStr(2)
        PatientData.LastAccessDateTime = prmLastAccessDateTime
        Return PatientData
    End Function

    ''' <summary>
    ''' コンフィグテーブルデータ生成
    ''' </summary>
    ''' <param name="PatientId">患者番号</param>
    ''' <returns>コンフィグテーブルオブジェクト</returns>
    ''' <remarks></remarks>
    Private Function GetConfigInfo(ByVal PatientId As String) As List(Of DataConfigDao.DataConfig)
        Dim ConfigList As New List(Of DataConfigDao.DataConfig)
        ''コンフィグ
        Dim ConfigData As DataConfigDao.DataConfig
        ConfigData = New DataConfigDao.DataConfig


        ' A separate master DAO is loaded and disposed here, so the config defaults reflect the
        ' master table as it is now, unlike the time-zone values taken from the constructor's
        ' load.
        Using masterDao As New DataMasterDao(_Db)
            masterDao.Load()
            ConfigData.PatientID = PatientId
            ' Two fixed seven-character strings of 0s and 1s, which are not taken from the master
            ' record.
            ConfigData.DispYoubiGr1 = "1111100"
            ConfigData.DispYoubiGr2 = "0000011"

            Dim MasterRec As DataMasterDao.DataMaster = masterDao.GetRecord(0)
            ' All three max slots take NormalMax1 and all three min slots take NormalMin1, so the
            ' three ranges start out identical.
            ConfigData.NormalMax1 = MasterRec.NormalMax1
            ConfigData.NormalMax2 = MasterRec.NormalMax1
            ConfigData.NormalMax3 = MasterRec.NormalMax1
            ConfigData.NormalMin1 = MasterRec.NormalMin1
            ConfigData.NormalMin2 = MasterRec.NormalMin1
            ConfigData.NormalMin3 = MasterRec.NormalMin1
            ' NormalSyokugo starts at "0" rather than coming from the master record.
            ConfigData.NormalSyokugo = "0"

            ConfigList.Add(ConfigData)
        End Using

        Return ConfigList
    End Function

    ''' <summary>
    ''' タイムゾーンテーブルデータ生成
    ''' </summary>
    ''' <param name="PatientId">患者番号</param>
    ''' <returns>タイムゾーンテーブルオブジェクト</returns>
    ''' <remarks></remarks>
    Private Function GetTimezoneInfo(ByVal PatientId As String) As List(Of DataTimeZoneDao.TimeZone)
        Dim TimeZoneList As New List(Of DataTimeZoneDao.TimeZone)

        Dim MasterRec As DataMasterDao.DataMaster
        Dim TimeZoneRec As DataTimeZoneDao.TimeZone
        ''タイムゾーン
        TimeZoneRec = New DataTimeZoneDao.TimeZone
        ' Reads the record cached by the constructor, not a fresh load.
        MasterRec = GetMasterRecord()

        TimeZoneRec.PatientID = PatientId
        ' Odd zones take TzTime1_0 to TzTime1_3 and even zones take TzTime2_0 to TzTime2_2, except
        ' Zone08, which takes TzTime1_4.
        TimeZoneRec.Zone01 = MasterRec.TzTime1_0
        TimeZoneRec.Zone02 = MasterRec.TzTime2_0
        TimeZoneRec.Zone03 = MasterRec.TzTime1_1
        TimeZoneRec.Zone04 = MasterRec.TzTime2_1
        TimeZoneRec.Zone05 = MasterRec.TzTime1_2
        TimeZoneRec.Zone06 = MasterRec.TzTime2_2
        TimeZoneRec.Zone07 = MasterRec.TzTime1_3
        TimeZoneRec.Zone08 = MasterRec.TzTime1_4

        ' The list always holds exactly one record for the patient.
        TimeZoneList.Add(TimeZoneRec)

        Return TimeZoneList
    End Function

    ''' <summary>
    ''' インランセットから計測したグルコースの結果
    ''' </summary>
    ''' <remarks></remarks>
    Public Class BGMCalcData

        ''' <summary>患者ID</summary>
        Public Property PatientId As String
        ''' <summary>患者名</summary>
        Public Property PatientName As String
        ''' <summary>計測連番</summary>
        Public Property CalcId As String
        ''' <summary>※formatYYMMdd</summary>
        Public Property CalcDate As String
        ''' <summary>※formatHHmmss</summary>
        Public Property CalcTime As String
        ''' <summary>数値 mg/dL</summary>
        Public Property CalcGlucose As Integer
        ''' <summary>Low Glucose</summary>
        Public Property IsLow As Boolean = False
        ''' <summary>High Glucose</summary>
        Public Property IsHi As Boolean = False
        ''' <summary>マーク区分</summary>
        Public Property Mark As Structures.MarkDiv
        ''' <summary>マーク区分名</summary>
        Public Property MarkDivName As String
        ''' <summary>TZ</summary>
        Public Property TimeZoneId As String
        Public Property TimeZoneName As String
        ''' <summary>食後区分</summary>
        Public Property AfterMeal As String
        ''' <summary>測定に使用されたシリアルナンバー</summary>
        Public Property MeterSerial As String
        ''' <summary>測定データ削除時に返値=Trueとする</summary>
        Public Property IsDummy As Boolean = False
        ''' <summary>計測日時が同じ場合 古い方 Trueとする [解析]項目先頭文字*印を表示</summary>
        Public Property IsSameDateTime As Boolean = False

    End Class

End Class
