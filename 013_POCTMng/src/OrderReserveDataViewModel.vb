Imports System.Collections.ObjectModel
Imports POCTMng.Common

''' <summary>
''' 血糖測定保留データ一覧（オーダー）（OrderReserveDataView）のViewModel
''' </summary>
''' <remarks>
''' DataUnit holds this terminal's order readings held in DATA_POCT_UNREGIST. The list shows those measured
''' from StartDay to EndDay (Search; Clear goes back to all). Save (DataSave): deleted rows leave
''' DATA_POCT_UNREGIST (logged); rows still not settled stay held; the others are saved as OrderDataView's
''' rows and leave DATA_POCT_UNREGIST (logged).
''' </remarks>
Public Class OrderReserveDataViewModel
    Inherits ViewModel

    Private Const CLASS_NAME As String = "OrderReserveDataViewModel"

    ''' <summary>
    ''' Source unit of the held readings; DataSave takes ProductCode and SoftVer from it for every
    ''' row, and OnDataSave stays disabled while it is Nothing.
    ''' </summary>
    Private _DataUnit As POCTDataDao.BGDataUnit
    ''' <summary>
    ''' Every row built from DataUnit; Search copies a subset of these same row objects into
    ''' _CalcDataList, so flags ticked on a row stay with it when a later search hides and shows it
    ''' again.
    ''' </summary>
    Private _AllRows As New List(Of OrderReserveCalcData)
    Private _CalcDataList As New ObservableCollection(Of OrderReserveCalcData)
    Private _StartDay As Date?
    Private _EndDay As Date?
    ''' <summary>
    ''' Only the rows listed at the moment of setting are changed; rows outside the period keep
    ''' their own IsDelete.
    ''' </summary>
    Private _IsAllOrderDelete As Boolean
    Private _IsSameOrderDelete As Boolean
    ''' <summary>
    ''' Passed to RegistOrderRow and UpdatePatients during DataSave.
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
            ' Cleared first so a new unit replaces the old rows; a Nothing unit or DataList leaves
            ' the list empty.
            _AllRows.Clear()
            If value IsNot Nothing AndAlso value.DataList IsNot Nothing Then
                For Each detail In value.DataList
                    Dim row As New OrderReserveCalcData
                    ' Each row takes the serial number of its own reading, since held readings can
                    ' come from different meters.
                    CalcDataConvert.SetRow(row, detail, detail.SerialNo)
                    ' Fills the order fields; DataSave later passes row.OrderNo into the held
                    ' record.
                    OrderDataViewModel.SetOrder(row, detail)
                    row.RegistDateTime = detail.RegistDateTime
                    _AllRows.Add(row)
                Next
            End If
            RaisePropertyChanged("DataUnit")
            ' Resets the period and refills the list; the start day comes from the database, not
            ' from these rows.
            SearchClear()
        End Set
    End Property

    ''' <summary>一覧の行（期間内）</summary>
    Public ReadOnly Property CalcDataList As ObservableCollection(Of OrderReserveCalcData)
        Get
            Return _CalcDataList
        End Get
    End Property

    Public Property StartDay As Date?
        Get
            Return _StartDay
        End Get
        Set(value As Date?)
            _StartDay = value
            RaisePropertyChanged("StartDay")
        End Set
    End Property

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
    Public Property IsAllOrderDelete As Boolean
        Get
            Return _IsAllOrderDelete
        End Get
        Set(value As Boolean)
            _IsAllOrderDelete = value
            ' Only listed rows are touched, so rows filtered out by the period are left unchanged.
            For Each row In _CalcDataList
                row.IsDelete = value
            Next
            RaisePropertyChanged("IsAllOrderDelete")
        End Set
    End Property

    ''' <summary>同じオーダー番号が登録済みの行を削除にする</summary>
    Public Property IsSameOrderDelete As Boolean
        Get
            Return _IsSameOrderDelete
        End Get
        Set(value As Boolean)
            _IsSameOrderDelete = value
            ' Only rows flagged IsAlertSameOrder change; clearing the flag also clears IsDelete on
            ' those rows, even if it was ticked by hand.
            For Each row In _CalcDataList.Where(Function(r) r.IsAlertSameOrder)
                row.IsSameOrderDelete = value
                row.IsDelete = value
            Next
            RaisePropertyChanged("IsSameOrderDelete")
        End Set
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
            ' Save is blocked without a unit because DataSave reads ProductCode and SoftVer from
            ' it.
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
            ' EndDay is kept because only a later day is skipped.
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
            ' An empty result means nothing is held, so StartDay becomes Nothing and Search sets
            ' no lower bound.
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
            Dim orderUnRegist As New List(Of DataOrderUnRegistDao.Record)
            ' Holds only rows that RegistOrderRow accepted; UpdatePatients receives them after
            ' every write has succeeded.
            Dim savedRows As New List(Of Object)

            Using dao As New DataPoctUnRegistDao
                ' Only listed rows are saved, so held rows outside the period stay in
                ' DATA_POCT_UNREGIST untouched.
                For Each row As OrderReserveCalcData In _CalcDataList
                    ' Built before the branches because a delete uses its key fields and a held
                    ' row is written as this record.
                    Dim rec As DataPoctUnRegistDao.Record = CalcDataConvert.ToUnRegist(row, _DataUnit.ProductCode, _DataUnit.SoftVer, row.OrderNo)
                    If row.IsDelete Then
                        ' A failed delete returns False at once, so the remaining rows and both
                        ' Regist calls after the loop are skipped.
                        If Not dao.DeleteBy(rec.SerialNo, rec.MeasDay, rec.MeasTime, rec.Glucose) Then Return False
                        POCTCommon.Output_LocalWarnLogMsg_DelOrderReserveData(row)
                        Continue For
                    End If
                    ' Unsettled rows are only collected here and written together by the single
                    ' Regist after the loop.
                    If CalcDataConvert.IsReserveRow(row) Then
                        reserveList.Add(rec)
                        Continue For
                    End If
                    ' A False result here does not stop the save; the row is only kept out of
                    ' savedRows, and RegistOrderRow may add to orderUnRegist.
                    If CalcDataConvert.RegistOrderRow(POCTCom, row, _DataUnit.ProductCode, _DataUnit.SoftVer, orderUnRegist) Then
                        savedRows.Add(row)
                    End If
                    ' Runs for every row that is neither deleted nor held, whatever RegistOrderRow
                    ' returned; a warning is logged only when it reports True.
                    If dao.DeleteSameDatainDataHinkai(rec.SerialNo, rec.MeasDay, rec.MeasTime, rec.MeasSeq, CStr(rec.Glucose)) Then
                        POCTCommon.Output_LocalWarnLogMsg_DeleteSameDatainDataHinkaiOrder(rec.SerialNo, rec.MeasDay, rec.MeasTime, rec.MeasSeq, CStr(rec.Glucose), rec.OrderNo, rec.MeasUserid)
                    End If
                Next

                ' Held rows are written through the same dao, after all deletes and registrations
                ' in the loop.
                If reserveList.Count > 0 Then
                    If Not dao.Regist(reserveList) Then Return False
                End If
            End Using
            ' Order records gathered by RegistOrderRow are written with their own dao once the
            ' first one has been disposed.
            If orderUnRegist.Count > 0 Then
                Using dao As New DataOrderUnRegistDao
                    If Not dao.Regist(orderUnRegist) Then Return False
                End Using
            End If

            ' Reached only when no step returned False, so patients are updated from rows whose
            ' writes all went through.
            CalcDataConvert.UpdatePatients(POCTCom, savedRows)
            Return True

        Catch ex As Exception
            ' Any exception is written to the action log and shown, then False keeps the window
            ' open.
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.POCT_ACTION, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:", ex, True)
            Return False
        End Try
    End Function

End Class
