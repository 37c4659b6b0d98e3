' Lists the master meter setups and saves, adds or removes them. The constructor opens one
' DBCommon connection and builds the setup and master DAOs on it. It then loads both DAOs and
' copies every setup record into an observable collection for binding. Regist sends a record to
' insert or update depending on whether it already has an id. Every write runs in its own
' transaction on the shared connection and is rolled back on failure. SendSetId reads and writes a
' field of the first loaded master record.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports MeterSetting.Common

Public Class MstMeterSettingModel

    Inherits ViewModel

    Private _db As DBCommon
    Private _meterSetDao As DataMstMeterSetupDao
    Private _masterDao As DataMasterDao


    Private _settingLsit As ObservableCollection(Of DataMstMeterSetupDao.MeterSetup)

    ''' <summary>
    ''' Shared, so ids given by every instance in the process stay in increasing order.
    ''' </summary>
    Private Shared _lastSetId As String = ""

    Public Sub New()

        Try
            _db = New DBCommon()
            _db.Connect()

            _meterSetDao = New DataMstMeterSetupDao(_db)
            _masterDao = New DataMasterDao(_db)

            _settingLsit = New ObservableCollection(Of DataMstMeterSetupDao.MeterSetup)

            LoadData()
        Catch ex As Exception
            MessageBox.Show("New Error:" & ex.Message)
            ' Rethrown so construction fails. Errors inside LoadData are only shown and never
            ' reach here.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' メーター設定情報一覧
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SettingList() As ObservableCollection(Of DataMstMeterSetupDao.MeterSetup)
        Get
            Return _settingLsit
        End Get
        Set(value As ObservableCollection(Of DataMstMeterSetupDao.MeterSetup))
            _settingLsit = value
            RaisePropertyChanged("SettingList")
        End Set
    End Property

    ''' <summary>
    ''' AppSendSetId
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SendSetId() As String

        Get
            ' Needs the master DAO to hold at least one loaded record. The setter changes only the
            ' in-memory record and makes no database call itself.
            Return _masterDao.GetRecord(0).SendSetId
        End Get
        Set(value As String)
            _masterDao.GetRecord(0).SendSetId = value
            RaisePropertyChanged("SendSetId")

        End Set
    End Property

    ''' <summary>
    ''' 削除
    ''' </summary>
    ''' <param name="prmKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RemoveByKey(ByVal prmKey As String) As Boolean

        _db.BeginTransaction()
        Try

            ' The bound SettingList is not changed here. Call LoadData to show the result, and
            ' check the returned flag, since failures are not rethrown.
            _meterSetDao.DeleteByKey(prmKey)

            _db.CommitTransaction()
            Return True

        Catch ex As Exception
            _db.RollbackTransaction()
            Return False
        End Try

    End Function

    Public Sub LoadData()

        ' Cleared before the try, so a failed load leaves an empty list rather than stale rows.
        _settingLsit.Clear()

        Try

            _masterDao.Load()

            ' MasterMeterSettingList
            _meterSetDao.Load()

            ' Records are added one by one to the same collection instance, so bound views get an
            ' Add notification for each one.
            Dim cnt As Integer = _meterSetDao.GetRecordCount()

            For i As Integer = 0 To cnt - 1
                SettingList.Add(_meterSetDao.GetRecord(i))

            Next

        Catch ex As Exception
            MessageBox.Show("LoadData Error:" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    '''   データ登録
    ''' </summary>
    ''' <param name="prmRec"></param>
    ''' <remarks></remarks>
    Public Sub Regist(ByVal prmRec As DataMstMeterSetupDao.MeterSetup)

        '新規
        If prmRec.SetId = "" Then
            ' An empty SetId means the record has never been stored, so it gets a new id and is
            ' inserted.
            RecordInsert(prmRec)
            '更新
        Else
            RecordUpdate(prmRec)
        End If

    End Sub

    ''' <summary>
    ''' 登録
    ''' </summary>
    ''' <param name="prmRec"></param>
    ''' <remarks></remarks>
    Private Sub RecordInsert(ByVal prmRec As DataMstMeterSetupDao.MeterSetup)
        _db.BeginTransaction()
        Try
            ' Gives a 14-digit local time id to the second, later than any id given before in this process.
            ' It is written onto the caller's object and cleared after a rollback, so a later Regist with
            ' that object takes the insert path again.
            Dim newId As String = Now.ToString("yyyyMMddHHmmss")
            If String.CompareOrdinal(newId, _lastSetId) <= 0 Then
                ' Parsing and adding a second carries into minutes, hours and days. For example,
                ' two inserts in the same second give ids ending in 05 and 06, and an id ending in
                ' 59 seconds rolls to the next minute with 00.
                newId = DateTime.ParseExact(_lastSetId, "yyyyMMddHHmmss", Globalization.CultureInfo.InvariantCulture).AddSeconds(1).ToString("yyyyMMddHHmmss")
            End If
            _lastSetId = newId
            prmRec.SetId = newId

            _meterSetDao.insert(prmRec)

            _db.CommitTransaction()
        Catch ex As Exception
            _db.RollbackTransaction()
            prmRec.SetId = ""
            MessageBox.Show("RecordInsert Error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 更新
    ''' </summary>
    ''' <param name="prmRec"></param>
    ''' <remarks></remarks>
    Private Sub RecordUpdate(ByVal prmRec As DataMstMeterSetupDao.MeterSetup)

        _db.BeginTransaction()
        Try
            _meterSetDao.Update(prmRec)
            _db.CommitTransaction()

        Catch ex As Exception
            ' Rolled back and shown to the user only, so the caller of Regist returns normally
            ' after a failed update.
            _db.RollbackTransaction()
            MessageBox.Show("RecordUpdate Error:" & ex.Message)
        End Try

    End Sub




    Public Function GetInitData() As DataMstMeterSetupDao.MeterSetup

        ' The template comes from the DAO. Passing it to Regist inserts it only while its SetId is
        ' empty.
        Return _meterSetDao.GetNewData

    End Function

End Class
