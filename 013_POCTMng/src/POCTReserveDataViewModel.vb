Imports System.Collections.ObjectModel
Imports POCTMng.Common

''' <summary>
''' 血糖測定保留データ一覧（POCTReserveDataView）のViewModel
''' </summary>
''' <remarks>
''' DataUnit holds this terminal's readings held in DATA_POCT_UNREGIST. The list shows those measured from
''' StartDay to EndDay (Search; Clear goes back to all). Save (DataSave) over the listed rows: deleted rows
''' leave DATA_POCT_UNREGIST; rows still not settled stay held (their edits written back); the others go
''' into DATA_HINKAI and leave DATA_POCT_UNREGIST (logged in PoctLog).
''' </remarks>
Public Class POCTReserveDataViewModel
    Inherits ViewModel

    Private Const CLASS_NAME As String = "POCTReserveDataViewModel"

    ''' <summary>
    ''' Source unit; DataSave takes ProductCode and SoftVer from it, and OnDataSave stays disabled
    ''' while it is Nothing.
    ''' </summary>
    Private _DataUnit As POCTDataDao.BGDataUnit
    ''' <summary>
    ''' All rows built from DataUnit; Search lists a subset of these same objects, so a row's edits
    ''' and flags survive a change of period.
    ''' </summary>
    Private _AllRows As New List(Of POCTReserveCalcData)
    Private _CalcDataList As New ObservableCollection(Of POCTReserveCalcData)
    Private _StartDay As Date?
    Private _EndDay As Date?
    ''' <summary>
    ''' The bulk flags act only on the rows listed when they are set; a later search does not
    ''' reapply them.
    ''' </summary>
    Private _IsAllReserveDelete As Boolean
    Private _IsAllAlertDelete As Boolean
    ''' <summary>
    ''' Passed to RegistHinkai and UpdatePatients during DataSave.
    ''' </summary>
    Private POCTCom As New POCTCommon

    ''' <summary>保存ボタンで閉じたか</summary>
    Public Property IsSaveBtn As Boolean

    ''' <summary>
    ''' 保留データ（設定すると一覧を作り直し、期間を全件にする）
    ''' </summary>
    Public Property DataUnit As POCTDataDao.BGDataUnit
        Get
            Return _DataUnit
        End Get
        Set(value As POCTDataDao.BGDataUnit)
            _DataUnit = value
            Dim unitFlg As String
            ' The master is read on every set, and the first record's unit flag formats the
            ' glucose of every row.
            Using masterDao As New DataMasterDao
                masterDao.Load()
                unitFlg = masterDao.GetRecord(0).UnitFlg
            End Using
            ' Cleared first so a new unit replaces the old rows; a Nothing unit or DataList leaves
            ' the list empty.
            _AllRows.Clear()
            If value IsNot Nothing AndAlso value.DataList IsNot Nothing Then
                For Each detail In value.DataList
                    Dim row As New POCTReserveCalcData
                    ' Each row keeps the serial number of its own reading, since held readings can
                    ' come from different meters.
                    CalcDataConvert.SetRow(row, detail, detail.SerialNo)
                    row.CalcGlucose_Disp = CalcDataConvert.GetGlucoseDisp(row.CalcGlucose, unitFlg)
                    row.RegistDateTime = detail.RegistDateTime
                    _AllRows.Add(row)
                Next
            End If
            RaisePropertyChanged("DataUnit")
            ' Resets the period and refills the list; the start day is taken from the database,
            ' not from these rows.
            SearchClear()
        End Set
    End Property

    ''' <summary>一覧の行（期間内）</summary>
    Public ReadOnly Property CalcDataList As ObservableCollection(Of POCTReserveCalcData)
        Get
            Return _CalcDataList
        End Get
    End Property

    ''' <summary>検索期間（開始）</summary>
    Public Property StartDay As Date?
        Get
            Return _StartDay
        End Get
        Set(value As Date?)
            _StartDay = value
            RaisePropertyChanged("StartDay")
        End Set
    End Property

    ''' <summary>検索期間（終了）</summary>
    Public Property EndDay As Date?
        Get
            Return _EndDay
        End Get
        Set(value As Date?)
            _EndDay = value
            RaisePropertyChanged("EndDay")
        End Set
    End Property

    ''' <summary>一覧の全行を削除にする</summary>
    Public Property IsAllReserveDelete As Boolean
        Get
            Return _IsAllReserveDelete
        End Get
        Set(value As Boolean)
            _IsAllReserveDelete = value
            ' Only listed rows are touched, so rows filtered out by the period are left unchanged.
            For Each row In _CalcDataList
                row.IsDelete = value
            Next
            RaisePropertyChanged("IsAllReserveDelete")
        End Set
    End Property

    ''' <summary>一覧のアラートの行を削除にする</summary>
    Public Property IsAllAlertDelete As Boolean
        Get
            Return _IsAllAlertDelete
        End Get
        Set(value As Boolean)
            _IsAllAlertDelete = value
            ' Only rows with IsAlert change; clearing the flag also clears IsDelete on those rows,
            ' even if it was ticked by hand.
            For Each row In _CalcDataList.Where(Function(r) r.IsAlert)
                row.IsDelete = value
            Next
            RaisePropertyChanged("IsAllAlertDelete")
        End Set
    End Property

    ''' <summary>画面タイトル</summary>
    Public ReadOnly Property Title As String
        Get
            Return "Pending blood glucose data"
        End Get
    End Property

    Public ReadOnly Property OnSearch As RelayCommand
        Get
            Return New RelayCommand(Sub(p) Search(), Function(p) True)
        End Get
    End Property

    Public ReadOnly Property OnClear As RelayCommand
        Get
            Return New RelayCommand(Sub(p) SearchClear(), Function(p) True)
        End Get
    End Property

    Public ReadOnly Property OnDataSave As RelayCommand
        Get
            ' Blocked without a unit because DataSave reads ProductCode and SoftVer from it.
            Return New RelayCommand(Sub(p) SaveAndClose(), Function(p) _DataUnit IsNot Nothing)
        End Get
    End Property

    Public ReadOnly Property OnClosed As RelayCommand
        Get
            Return New RelayCommand(Sub(p) POCTCommon.WindowClose(), Function(p) True)
        End Get
    End Property

    ''' <summary>
    ''' 期間の行だけを一覧にする（未指定の側は制限しない）
    ''' </summary>
    Public Sub Search()
        _CalcDataList.Clear()
        For Each row In _AllRows
            ' Bounds are compared by calendar day and are inclusive: a row on the same day as
            ' StartDay passes because only an earlier day is skipped.
            Dim day As Date = CDate(row.CalcDate)
            If _StartDay.HasValue AndAlso day < _StartDay.Value.Date Then Continue For
            If _EndDay.HasValue AndAlso day > _EndDay.Value.Date Then Continue For
            _CalcDataList.Add(row)
        Next
    End Sub

    ''' <summary>
    ''' 期間を保留データの最初の日から今日にして全件を一覧にする
    ''' </summary>
    Public Sub SearchClear()
        Using dao As New DataPoctUnRegistDao
            ' An empty result means nothing is held, so StartDay becomes Nothing and no lower
            ' bound is applied.
            Dim minDay As String = dao.GetByMinMeasDay()
            StartDay = If(minDay = "", CType(Nothing, Date?), CDate(Common.Text.GetDateByDigit8(minDay)))
        End Using
        EndDay = Today
        Search()
    End Sub

    Private Sub SaveAndClose()
        ' The window closes only on success; after a failure it stays open with the user's edits.
        If DataSave() Then
            IsSaveBtn = True
            POCTCommon.WindowClose()
        End If
    End Sub

    ''' <summary>
    ''' 一覧の保存
    ''' </summary>
    ''' <returns>保存できたか</returns>
    Public Function DataSave() As Boolean
        Try
            Dim reserveList As New List(Of DataPoctUnRegistDao.Record)
            Dim savedRows As New List(Of Object)

            Using dao As New DataPoctUnRegistDao
                ' Only listed rows are saved, so held rows outside the period stay in
                ' DATA_POCT_UNREGIST.
                For Each row As POCTReserveCalcData In _CalcDataList
                    ' Built before the branches because a delete uses its key fields and a held
                    ' row is written back as this record.
                    Dim rec As DataPoctUnRegistDao.Record = CalcDataConvert.ToUnRegist(row, _DataUnit.ProductCode, _DataUnit.SoftVer, "")
                    If row.IsDelete Then
                        ' A failed delete returns False at once; the remaining rows and the Regist
                        ' after the loop are skipped.
                        If Not dao.DeleteBy(rec.SerialNo, rec.MeasDay, rec.MeasTime, rec.Glucose) Then Return False
                        Continue For
                    End If
                    If CalcDataConvert.IsReserveRow(row) Then
                        ' Collected and written together after the loop, which writes the row's
                        ' current edits back.
                        reserveList.Add(rec)
                        Continue For
                    End If
                    ' A failed registration returns False at once, so this row is not removed from
                    ' the held data and later rows are not processed.
                    If Not CalcDataConvert.RegistHinkai(POCTCom, row, _DataUnit.ProductCode, "", "") Then
                        Return False
                    End If
                    ' The reading now lies in DATA_HINKAI, so its held copy is removed; the
                    ' warning log is written only when the call reports True.
                    If dao.DeleteSameDatainDataHinkai(rec.SerialNo, rec.MeasDay, rec.MeasTime, rec.MeasSeq, CStr(rec.Glucose)) Then
                        POCTCommon.Output_LocalWarnLogMsg_DeleteSameDatainDataHinkai(rec.SerialNo, rec.MeasDay, rec.MeasTime, rec.MeasSeq, CStr(rec.Glucose), rec.PatientId, rec.MeasUserid)
                    End If
                    ' Added only after both the registration and the removal call, so
                    ' UpdatePatients sees rows that reached DATA_HINKAI.
                    savedRows.Add(row)
                Next

                ' Held rows are written through the same dao, after every delete and registration
                ' in the loop.
                If reserveList.Count > 0 Then
                    If Not dao.Regist(reserveList) Then Return False
                End If
            End Using

            ' Reached only when no step returned False.
            CalcDataConvert.UpdatePatients(POCTCom, savedRows)
            Return True

        Catch ex As Exception
            ' Any exception is logged and shown, then False keeps the window open.
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.POCT_ACTION, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:", ex, True)
            Return False
        End Try
    End Function

End Class
