Imports System.Collections.ObjectModel
Imports POCTMng.Common

''' <summary>
''' 血糖測定記録（オーダー）（OrderDataView）のViewModel
''' </summary>
''' <remarks>
''' DataUnit (the readings of one meter file read in order-barcode mode) is shown as CalcDataList; the send
''' boxes start as POCTCommon.GetReSaveCount sets them. Save (DataSave): deleted rows are dropped (logged);
''' rows whose measurer is not settled are held in DATA_POCT_UNREGIST with their order number; readings of
''' an order number not in DATA_ORDER go to DATA_ORDER_UNREGIST; the others into DATA_HINKAI under their
''' order, which is then complete.
''' </remarks>
Public Class OrderDataViewModel
    Inherits ViewModel

    ''' <summary>
    ''' This name prefixes the log entries and the error text written by DataSave.
    ''' </summary>
    Private Const CLASS_NAME As String = "OrderDataViewModel"

    Private _DataUnit As POCTDataDao.BGDataUnit
    Private _CalcDataList As New ObservableCollection(Of OrderCalcData)
    ''' <summary>
    ''' This count is computed only in the DataUnit setter. Later changes to the rows, such as
    ''' ticking delete, do not refresh it.
    ''' </summary>
    Private _ReSaveCount As Integer
    ''' <summary>
    ''' One POCTCommon instance is shared by the count in the DataUnit setter and by the save
    ''' helpers in DataSave.
    ''' </summary>
    Private POCTCom As New POCTCommon

    ''' <summary>保存ボタンで閉じたか</summary>
    Public Property IsSaveBtn As Boolean

    ''' <summary>
    ''' 表示する測定データ（設定すると一覧を作り直す）
    ''' </summary>
    Public Property DataUnit As POCTDataDao.BGDataUnit
        Get
            Return _DataUnit
        End Get
        Set(value As POCTDataDao.BGDataUnit)
            ' The list is rebuilt from scratch. Setting Nothing leaves it empty, but the master
            ' query and count still run.
            _DataUnit = value
            _CalcDataList.Clear()
            If value IsNot Nothing AndAlso value.DataList IsNot Nothing Then
                For Each detail In value.DataList
                    ' Each row takes its delete-enabled flag from the detail. SetRow fills the
                    ' reading with the unit's serial number, then SetOrder adds the order fields
                    ' and alerts.
                    Dim row As New OrderCalcData
                    row.IsDeleteEnabled = detail.IsDeleteEnabled
                    CalcDataConvert.SetRow(row, detail, value.SerialNo)
                    SetOrder(row, detail)
                    _CalcDataList.Add(row)
                Next
            End If
            Dim isUsePoctDeleteKbn As Boolean
            Using dao As New DataInfPOCTMasterDao
                dao.load()
                ' The flag comes from the first POCT master record; only "1" enables the delete
                ' flag for the count.
                isUsePoctDeleteKbn = dao.GetRecord(0).UsePoctDeleteKbn = "1"
            End Using
            _ReSaveCount = POCTCom.GetReSaveCount(_CalcDataList, isUsePoctDeleteKbn)
            ' Both names are raised because ReSaveCount changes with the list and has no setter of
            ' its own.
            RaisePropertyChanged("DataUnit")
            RaisePropertyChanged("ReSaveCount")
        End Set
    End Property

    ''' <summary>
    ''' オーダーの項目を行に移す
    ''' </summary>
    Friend Shared Sub SetOrder(ByVal row As Object, ByVal prmDetail As POCTDataDao.BGDataUnit.BGDataDetail)
        ' row is Object, so member access is late bound; any row type with these properties works,
        ' and others fail at run time.
        With prmDetail
            row.OrderNo = .OrderNo
            row.OrderDate = .OrderDate
            row.OrderUnreadFlg = .OrderUnreadFlg
            row.IsExistsOrderNo = .IsExistsOrderNo
            row.IsAlertSameOrder = .IsAlertSameOrder
            ' Alert texts are appended after whatever AlertMessage already holds, in this order:
            ' same order, completed order, other measurement date.
            If .IsAlertSameOrder Then row.AlertMessage = Trim(row.AlertMessage & vbCrLf & .AlertSameOrder)
            If .IsAlertComplateOrder Then row.AlertMessage = Trim(row.AlertMessage & vbCrLf & .AlertComplateOrder)
            If .IsAlertOtherMeasDate Then row.AlertMessage = Trim(row.AlertMessage & vbCrLf & .AlertOtherMeasDate)
            ' IsAlert follows the final message; an empty message or Nothing leaves it False.
            row.IsAlert = row.AlertMessage <> ""
        End With
    End Sub

    ''' <summary>一覧の行</summary>
    Public ReadOnly Property CalcDataList As ObservableCollection(Of OrderCalcData)
        Get
            Return _CalcDataList
        End Get
    End Property

    ''' <summary>そのまま保存できる行の数（POCTCommon.GetReSaveCount）</summary>
    Public ReadOnly Property ReSaveCount As Integer
        Get
            Return _ReSaveCount
        End Get
    End Property

    Public ReadOnly Property OnDataSave As RelayCommand
        Get
            ' Save is enabled only once a DataUnit has been set.
            Return New RelayCommand(Sub(p) SaveAndClose(), Function(p) _DataUnit IsNot Nothing)
        End Get
    End Property

    Public ReadOnly Property OnClosed As RelayCommand
        Get
            Return New RelayCommand(Sub(p) POCTCommon.WindowClose(), Function(p) True)
        End Get
    End Property

    Private Sub SaveAndClose()
        ' The window closes only on a successful save. On failure it stays open and IsSaveBtn is
        ' not set.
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
            Dim savedRows As New List(Of Object)

            ' Each row takes one path. Deleted rows are only logged, reserve rows are collected,
            ' and the rest go to RegistOrderRow, which may add to orderUnRegist and returns True
            ' for rows it saved.
            For Each row As OrderCalcData In _CalcDataList
                If row.IsDelete Then
                    POCTCommon.Output_LocalWarnLogMsg_DelOrderData(row)
                    Continue For
                End If
                If CalcDataConvert.IsReserveRow(row) Then
                    reserveList.Add(CalcDataConvert.ToUnRegist(row, _DataUnit.ProductCode, _DataUnit.SoftVer, row.OrderNo))
                    Continue For
                End If
                If CalcDataConvert.RegistOrderRow(POCTCom, row, _DataUnit.ProductCode, _DataUnit.SoftVer, orderUnRegist) Then
                    savedRows.Add(row)
                End If
            Next

            ' Empty lists skip the DAO entirely. A False from either Regist returns False at once,
            ' before UpdatePatients runs.
            If reserveList.Count > 0 Then
                Using dao As New DataPoctUnRegistDao
                    If Not dao.Regist(reserveList) Then Return False
                End Using
            End If
            If orderUnRegist.Count > 0 Then
                Using dao As New DataOrderUnRegistDao
                    If Not dao.Regist(orderUnRegist) Then Return False
                End Using
            End If

            ' Patients are updated only for rows RegistOrderRow reported saved, and only after
            ' both lists were written.
            CalcDataConvert.UpdatePatients(POCTCom, savedRows)
            Return True

        Catch ex As Exception
            ' Any exception is logged and shown as a DB error with DBCommon.DBErrMsg. The save
            ' then counts as failed, so the window stays open.
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.POCT_ACTION, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:", ex, True)
            Return False
        End Try
    End Function

End Class
