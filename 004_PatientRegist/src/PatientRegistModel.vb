' Backs a small patient-registration dialog: it holds the entered patient ID, name and sex, checks
' them, and writes a new patient with its default settings to the database in one transaction.
' DataSave is the entry point: it zero-pads the ID, runs InputCheck, then calls RegistPatientData,
' which builds patient, config and time-zone records from the form fields and the master record.
' Each check failure shows a keyed message and raises a focus flag for the view. Master settings
' are read once in the constructor, and read again when the config and time-zone records are
' built.
Imports System.Text.RegularExpressions
Imports PatientRegist.Common
Imports PatientRegist.Common.DataConfigDao
Imports PatientRegist.Common.DataPatientDao
Imports PatientRegist.Common.DataTimeZoneDao
Imports PatientRegist.Common.DataMasterDao

''' <summary>
''' 患者簡易登録データモデルクラス
''' </summary>
''' <remarks></remarks>
Public Class PatientRegistModel
    Inherits ViewModel


    ''メッセージ格納領域
    Private Messager As New KeyMessage
    ''' <summary>
    ''' Used for the duplicate-ID checks in InputCheck and IsExistsPatientId; saving goes through a
    ''' separate instance created in RegistPatientData.
    ''' </summary>
    Private DataPatientDao As Common.DataPatientDao
    ''' <summary>
    ''' The first master row, loaded once in the constructor; the zero-padding rules and the
    ''' patient-info link flag are read from it.
    ''' </summary>
    Dim MasterRec As DataMasterDao.DataMaster
    Private POCTCom As New POCTCommon

    ''' <summary>
    ''' Loads the master record before any field is set, so the padding and linking steps can rely
    ''' on MasterRec later; male is preselected so that a new form always passes the sex check.
    ''' </summary>
    Public Sub New()
        'データベース読込
        DataPatientDao = New Common.DataPatientDao
        Using da As New DataMasterDao()
            da.Load()
            MasterRec = da.GetRecord(0)
        End Using


        PatientId = String.Empty
        PatientName = String.Empty
        PatientNameKana = String.Empty
        MaleIsChecked = True
    End Sub

    ''' <summary>
    ''' 患者ID
    ''' </summary>
    Private _PatientId As String
    Public Property PatientId() As String
        Get
            Return _PatientId
        End Get
        Set(ByVal value As String)
            _PatientId = value
            RaisePropertyChanged("PatientId")
        End Set
    End Property
    ''' <summary>
    ''' 患者名
    ''' </summary>
    Private _PatientName As String
    Public Property PatientName() As String
        Get
            Return _PatientName
        End Get
        Set(ByVal value As String)
            _PatientName = value
            ' Recomputes the text colour index from the new name on each assignment.
            SetPatientForeColorIndex(_PatientName)
            RaisePropertyChanged("PatientName")
        End Set
    End Property
    ''' <summary>
    ''' 患者名(カナ)
    ''' </summary>
    Private _PatientNameKana As String
    Public Property PatientNameKana() As String
        Get
            Return _PatientNameKana
        End Get
        Set(ByVal value As String)
            _PatientNameKana = value
            ' Uses the same colour index as the name, so whichever of the two fields was set last
            ' decides the colour.
            SetPatientForeColorIndex(_PatientNameKana)
            RaisePropertyChanged("PatientNameKana")
        End Set
    End Property
    ''' <summary>
    ''' 男性
    ''' </summary>
    Private _MaleIsChecked As Boolean
    Public Property MaleIsChecked() As Boolean
        Get
            Return _MaleIsChecked
        End Get
        Set(ByVal value As Boolean)
            _MaleIsChecked = value
            RaisePropertyChanged("MaleIsChecked")
        End Set
    End Property
    ''' <summary>
    ''' 女性
    ''' </summary>
    Private _FemaleIsChecked As Boolean
    Public Property FemaleIsChecked() As Boolean
        Get
            Return _FemaleIsChecked
        End Get
        Set(ByVal value As Boolean)
            _FemaleIsChecked = value
            RaisePropertyChanged("FemaleIsChecked")
        End Set
    End Property
    ''' <summary>
    ''' ユーザ氏名入力判定
    ''' </summary>
    Private _PatientForeColorIndex As Integer
    ''' <summary>
    ''' 文字色が黒かを返す、変更時にPropertyChanged
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PatientForeColorIndex() As Integer
        Get
            Return _PatientForeColorIndex
        End Get
        Set(ByVal value As Integer)
            _PatientForeColorIndex = value
            RaisePropertyChanged("PatientForeColorIndex")
        End Set
    End Property


    ''' <summary>
    ''' フォーカス（一つのtrue1回をセットできるように変更）
    ''' </summary>
    Private _IsFocusedPatientId As Boolean
    Public Property IsFocusedPatientId() As Boolean
        Get
            Return _IsFocusedPatientId
        End Get
        Set(ByVal value As Boolean)
            ' When the flag is already true, it is dropped to false and announced first, so
            ' setting true a second time still gives listeners a false-to-true change.
            If _IsFocusedPatientId Then
                _IsFocusedPatientId = False
                RaisePropertyChanged("IsFocusedPatientId")
            End If
            _IsFocusedPatientId = value
            RaisePropertyChanged("IsFocusedPatientId")
        End Set
    End Property
    Private _IsFocusedPatientNameKana As Boolean
    Public Property IsFocusedPatientNameKana() As Boolean
        Get
            Return _IsFocusedPatientNameKana
        End Get
        Set(ByVal value As Boolean)
            If _IsFocusedPatientNameKana Then
                _IsFocusedPatientNameKana = False
                RaisePropertyChanged("IsFocusedPatientNameKana")
            End If
            _IsFocusedPatientNameKana = value
            RaisePropertyChanged("IsFocusedPatientNameKana")
        End Set
    End Property

    Private _IsFocusedPatientName As Boolean
    Public Property IsFocusedPatientName() As Boolean
        Get
            Return _IsFocusedPatientName
        End Get
        Set(ByVal value As Boolean)
            If _IsFocusedPatientName Then
                _IsFocusedPatientName = False
                RaisePropertyChanged("IsFocusedPatientName")
            End If
            _IsFocusedPatientName = value
            RaisePropertyChanged("IsFocusedPatientName")
        End Set
    End Property
    ''' <summary>
    ''' 患者名入力判定（文字色等の設定）
    ''' </summary>
    Private Sub SetPatientForeColorIndex(ByVal prmName As String)
        ' The second argument is always False here.
        PatientForeColorIndex = POCTCommon.GetForeColorIndex(prmName, False)
    End Sub

    ''' <summary>
    ''' 患者名を取得する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetPatientName()
        ' An ID with no matching patient gives an empty name, which is replaced by a visible
        ' notice text.
        Dim wName As String = POCTCom.GetPatientName(Trim(_PatientId))
        If wName = String.Empty Then
            wName = "Entered patient ID does not exist."
        End If
        PatientName = wName
    End Sub
    ''' <summary>
    ''' ゼロ詰め処理
    ''' </summary>
    Public Sub SetPadZeroPatientId()
        Try
            ' Null or empty IDs are left alone, so InputCheck can still report them as missing.
            If _PatientId IsNot Nothing _
                AndAlso _PatientId <> String.Empty Then
                If Me.IsZeroEntrySetting Then
                    ' Pads on the left to the configured length, for example "123" with length 8
                    ' becomes "00000123"; an ID that is already longer is not cut. This writes the
                    ' backing field directly and raises no PropertyChanged.
                    _PatientId = Trim(_PatientId).PadLeft(MasterRec.IdMaxLength, "0")
                End If
            End If
        Catch ex As Exception
            Call MainWindow.ErrLog("SetPadZeroPatientId Error:" & ex.Message)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' ゼロ詰め設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsZeroEntrySetting() As Boolean
        Try
            Dim wRtnFlg As Boolean = False
            ' Padding needs both a positive maximum length and the entry flag set to "1".
            If MasterRec.IdMaxLength > 0 And MasterRec.IdZeroPaddingEntry = "1" Then
                wRtnFlg = True
            End If
            Return wRtnFlg
        Catch ex As Exception
            Call MainWindow.ErrLog("IsZeroEntrySetting Error:" & ex.Message)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' データ登録処理
    ''' </summary>
    Public Function DataSave() As Boolean
        Dim returnValue As Boolean = False

        Try
            ' Padding runs before the checks, so the length and duplicate checks see the padded
            ' ID.
            SetPadZeroPatientId()
            If InputCheck() = False Then
                Return returnValue
            End If

            returnValue = RegistPatientData()

            If returnValue = True Then
                ' The pauses before and after the success message only add delay; they do not
                ' change the result.
                Threading.Thread.Sleep(700)
                Me.Messager.Show("I001")
                Threading.Thread.Sleep(300)
            Else
                Me.Messager.Show("E021", "患者簡易登録")
            End If
            Return returnValue

        Catch ex As Exception
            ' Any unexpected exception is logged and reported as a failed save.
            Call MainWindow.OutPutErr(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error", ex)
            Return returnValue
        End Try

    End Function
    ''' <summary>
    ''' 患者ID存在チェック
    ''' </summary>
    ''' <param name="prmOrderId">患者ID</param>
    Public Function IsExistsPatientId(ByVal prmOrderId As String) As Boolean

        Try
            ' Any exception from the lookup is swallowed and treated as "does not exist".
            If DataPatientDao.IsExsitsPatient(prmOrderId) Then
                Return True
            End If
            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InputCheck() As Boolean
        ' Checks run in a fixed order and stop at the first failure, which shows its message and
        ' focuses the matching field; the sex check moves no focus.
        Try

            If _PatientId Is Nothing OrElse _
                Trim(_PatientId) = String.Empty Then
                Me.Messager.Show("E001", "Patient ID")
                IsFocusedPatientId = True

                Return False
            End If


            ' Accepts only ASCII letters and digits, at least one, so spaces and symbols are
            ' rejected.
            Dim strAuth As String = "^[A-Za-z0-9]+$"

            If Not Regex.IsMatch(_PatientId, strAuth) Then
                Me.Messager.Show("E037", "Patient ID")
                IsFocusedPatientId = True
                Return False
            End If


            If Len(_PatientId) > POCTCommon.PATIENT_ID_MAX_LEN Then
                Me.Messager.Show("E036", "Patient ID", POCTCommon.PATIENT_ID_MAX_LEN)
                IsFocusedPatientId = True
                Return False
            End If

            ' A patient that already exists is refused, so the save can only add new patients.
            If DataPatientDao.IsExsitsPatient(_PatientId) Then
                Me.Messager.Show("E007", "Patient ID")
                IsFocusedPatientId = True
                Return False
            End If

            ' VB Trim and Len treat Nothing as an empty string, so a null name fails here instead
            ' of throwing.
            If Trim(_PatientName) = String.Empty Then
                Me.Messager.Show("E001", "Patient name")
                IsFocusedPatientName = True
                Return False
            End If
            If Len(_PatientName) > POCTCommon.PATIENT_NAME_MAX_LEN Then
                Me.Messager.Show("E036", "Patient name", POCTCommon.PATIENT_NAME_MAX_LEN)
                IsFocusedPatientName = True
                Return False
            End If

            ' Fails only when neither sex option is checked.
            If _MaleIsChecked = False And _FemaleIsChecked = False Then
                Me.Messager.Show("E020", "Sex")
                Return False
            End If


            Return True

        Catch ex As Exception
            MainWindow.ErrLog("InputCheck Error:" & ex.Message)
            Return False
        End Try
    End Function

    Private Function RegistPatientData() As Boolean

        Try
            'RegistPatientInfo
            Dim flgRegist As Boolean = False
            Dim PatientData As New PatientRegist.Common.DataPatientDao
            Dim ConfigData As New PatientRegist.Common.DataConfigDao
            Dim TimeZoneData As New PatientRegist.Common.DataTimeZoneDao
            ' The patient list is built before the transaction begins, so the lookup in the linked
            ' database is not part of it.
            Dim PatientList As List(Of DataPatientDao.DataPatient) = GetPatientInfo()
            Dim ConfigList As List(Of DataConfigDao.DataConfig) = Nothing
            Dim TimeZoneList As List(Of DataTimeZoneDao.TimeZone) = Nothing

            ' The four writes (patient, access time, config, time zone) share one transaction; any
            ' step returning False rolls back everything and returns False, and only full success
            ' commits.
            MainWindow.DB.BeginTransaction()

            'すべてのレコードに入院フラグを入れないに設定
            For i As Integer = 0 To PatientList.Count - 1
                ' The same flag value is written on each record before saving.
                PatientList(i).NyugaiFlg = "2"
            Next
            'ユーザー情報セット
            PatientData.SetRecord(PatientList)
            '登録処理
            flgRegist = PatientData.Regist()
            '失敗時
            If flgRegist = False Then
                MainWindow.DB.RollbackTransaction()
                Return flgRegist
            End If

            ' The access time uses the same yyyyMMddHHmmss format as the save time in
            ' GetPatientInfo.
            flgRegist = PatientData.updateLastAccessTime(_PatientId, Now.ToString("yyyyMMddHHmmss"))
            '失敗時
            If flgRegist = False Then
                MainWindow.DB.RollbackTransaction()
                Return flgRegist
            End If

            'データリスト取得
            ConfigList = GetConfigInfo()
            'データリストセット
            ConfigData.SetRecord(ConfigList)
            '登録処理
            flgRegist = ConfigData.Regist()
            '失敗時
            If flgRegist = False Then
                MainWindow.DB.RollbackTransaction()
                Return flgRegist
            End If

            'データリスト取得
            TimeZoneList = GetTimezoneInfo()
            'データリストセット
            TimeZoneData.SetRecord(TimeZoneList)
            '登録処理
            flgRegist = TimeZoneData.Regist()

            '失敗時
            If flgRegist = False Then
                MainWindow.DB.RollbackTransaction()
                Return flgRegist
            End If

            MainWindow.DB.CommitTransaction()
            Return flgRegist

        Catch ex As Exception
            ' An exception at any step also rolls back and is logged, and the save returns False.
            MainWindow.DB.RollbackTransaction()
            Call MainWindow.ErrLog("RegistMeasUserData Error:" & ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Builds a one-element list holding the new patient record.
    ''' </summary>
    Private Function GetPatientInfo() As List(Of DataPatientDao.DataPatient)
        Try
            Dim ListPatientData As New List(Of DataPatientDao.DataPatient)
            Dim PatientRec As New DataPatientDao.DataPatient()
            PatientRec.PatientID = _PatientId
            PatientRec.PatientNm = _PatientName
            ' Both name variants are filled from PatientName; PatientNameKana is not read.
            PatientRec.NameKana = _PatientName
            PatientRec.NameKanji = _PatientName
            PatientRec.CardSerial = "0"
            ' Sex comes from the male flag alone: unchecked means "2", whatever FemaleIsChecked
            ' holds.
            If _MaleIsChecked = True Then
                PatientRec.Seibetu = "1"
            Else
                PatientRec.Seibetu = "2"
            End If
            PatientRec.SaveDateTime = Now.ToString("yyyyMMddHHmmss")
            ' Save time and last access time get the same timestamp string.
            PatientRec.LastAccessDateTime = PatientRec.SaveDateTime

            ' With linking on ("1"), the connection settings are found by this machine's name and
            ' the patient's dates, ward and room are copied from the first matching row; if there
            ' is no row, those fields keep their defaults.
            If MasterRec.PatientInfoLink = "1" Then
                'INFデータベースからカルテを取得
                Using infCm As New DataInfKarteOptionDao()
                    infCm.LoadByTemId(System.Environment.MachineName)
                    Dim cm As New DBCommonKarte()
                    cm.Connect(infCm.GetRecord)
                    Try

                    Using knj As New DataKartePatientDao(cm, infCm.GetRecord.KnjTblName)
                        knj.LoadByPatientId(_PatientId)
                        If knj.GetRecordCount <> 0 Then
                            PatientRec.Birthday = knj.GetRecord(0).Birthday
                            PatientRec.NyuinDate = knj.GetRecord(0).NyuinDate
                            PatientRec.TaiinDate = knj.GetRecord(0).TaiinDate
                            PatientRec.ByotoCode = knj.GetRecord(0).ByotoCode
                            PatientRec.RoomNo = knj.GetRecord(0).RoomNo
                        End If
                    End Using
                    Finally
                    ' Disconnect sits in Finally, so the connection closes even if the lookup
                    ' throws.
                    cm.Disconnect()
                    End Try
                End Using

            End If


            ListPatientData.Add(PatientRec)
            Return ListPatientData

        Catch ex As Exception
            MainWindow.ErrLog("GetPatientInfo Error:" & ex.Message)
            ' Rethrows after logging so that RegistPatientData's handler rolls back and fails the
            ' save.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds a one-element config list for the new patient, taking defaults from a freshly loaded
    ''' master record.
    ''' </summary>
    Private Function GetConfigInfo() As List(Of DataConfigDao.DataConfig)
        Try
            Dim ListConfigData As New List(Of DataConfigDao.DataConfig)
            Dim ConfigRec As New DataConfigDao.DataConfig()
            Dim MasterDao As New DataMasterDao()
            MasterDao.Load()
            ConfigRec.PatientID = _PatientId
            ' Fixed seven-character default strings for the two display groups.
            ConfigRec.DispYoubiGr1 = "1111100"
            ConfigRec.DispYoubiGr2 = "0000011"
            Dim Master As DataMasterDao.DataMaster = MasterDao.GetRecord(0)
            ' The DAO is disposed once the row has been taken; the row itself is still used after
            ' this.
            MasterDao.Dispose()

            ConfigRec.NormalMax1 = Master.NormalMax1
            ConfigRec.NormalMax2 = Master.NormalMax1

            ConfigRec.NormalMax3 = Master.NormalMax1

            ConfigRec.NormalMin1 = Master.NormalMin1

            ConfigRec.NormalMin2 = Master.NormalMin1

            ConfigRec.NormalMin3 = Master.NormalMin1

            ConfigRec.NormalSyokugo = "0"

            ' The time-zone type and the graph start time are copied from the master defaults.
            ConfigRec.TzType = Master.TzTypeDefault
            ConfigRec.DailyGraphStartTime = Master.DailyGraphStartTimeDeault


            ConfigRec.UltraMin1 = Master.UltraMin1
            ConfigRec.UltraMin2 = Master.UltraMin2
            ConfigRec.UltraMin3 = Master.UltraMin3

            ListConfigData.Add(ConfigRec)
            Return ListConfigData

        Catch ex As Exception
            MainWindow.ErrLog("GetConfigInfo Error:" & ex.Message)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Builds a one-element time-zone list for the new patient, filling Zone01 to Zone08 from a
    ''' freshly loaded master record.
    ''' </summary>
    Private Function GetTimezoneInfo() As List(Of DataTimeZoneDao.TimeZone)
        Try
            Dim ListTimeZoneData As New List(Of DataTimeZoneDao.TimeZone)
            Dim TimeZoneRec As New DataTimeZoneDao.TimeZone()
            Dim MasterDao As New DataMasterDao()
            MasterDao.Load()
            TimeZoneRec.PatientID = _PatientId

            Dim Master As DataMasterDao.DataMaster = MasterDao.GetRecord(0)
            MasterDao.Dispose()
            TimeZoneRec.Zone01 = Master.TzTime1_0
            TimeZoneRec.Zone02 = Master.TzTime2_0
            TimeZoneRec.Zone03 = Master.TzTime1_1
            TimeZoneRec.Zone04 = Master.TzTime2_1
            TimeZoneRec.Zone05 = Master.TzTime1_2
            TimeZoneRec.Zone06 = Master.TzTime2_2
            TimeZoneRec.Zone07 = Master.TzTime1_3

            TimeZoneRec.Zone08 = Master.TzTime1_4

            ListTimeZoneData.Add(TimeZoneRec)
            Return ListTimeZoneData

        Catch ex As Exception
            MainWindow.ErrLog("GetTimezoneInfo Error:" & ex.Message)
            Throw ex
        End Try
    End Function

End Class
