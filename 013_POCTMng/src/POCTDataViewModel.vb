Imports System.Collections.ObjectModel
Imports POCTMng.Common

''' <summary>
''' 血糖測定記録（POCTDataView）のViewModel
''' </summary>
''' <remarks>
''' DataUnit (the readings of one meter file) is shown as CalcDataList. Save (DataSave): deleted rows are
''' dropped; rows whose patient or measurer is not settled (Reserve, Unread, NG) are held in
''' DATA_POCT_UNREGIST; the others go into DATA_HINKAI (HOSTSEND_FLG from the send box), then the patients'
''' last readings, the visit history and the auto-print.
''' </remarks>
Public Class POCTDataViewModel
    Inherits ViewModel

    Private Const CLASS_NAME As String = "POCTDataViewModel"

    ''' <summary>
    ''' Source of the rows; DataSave takes ProductCode and SoftVer from it, and Title shows its
    ''' serial number.
    ''' </summary>
    Private _DataUnit As POCTDataDao.BGDataUnit
    Private _CalcDataList As New ObservableCollection(Of POCTCalcData)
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
            _DataUnit = value
            Dim unitFlg As String
            ' The master is read on every set, and the first record's unit flag formats the
            ' glucose of every row.
            Using masterDao As New DataMasterDao
                masterDao.Load()
                unitFlg = masterDao.GetRecord(0).UnitFlg
            End Using
            _CalcDataList.Clear()
            If value IsNot Nothing AndAlso value.DataList IsNot Nothing Then
                For Each detail In value.DataList
                    Dim row As New POCTCalcData
                    ' Before SetRow: the delete flag it sets colours the date by IsDeleteEnabled.
                    row.IsDeleteEnabled = detail.IsDeleteEnabled
                    ' All rows take the unit's serial number, since one unit holds the readings of
                    ' a single meter.
                    CalcDataConvert.SetRow(row, detail, value.SerialNo)
                    ' The display value is derived from CalcGlucose and the unit flag read above.
                    row.CalcGlucose_Disp = CalcDataConvert.GetGlucoseDisp(row.CalcGlucose, unitFlg)
                    _CalcDataList.Add(row)
                Next
            End If
            RaisePropertyChanged("DataUnit")
            ' Title depends on the unit, so bindings must be told that it changed as well.
            RaisePropertyChanged("Title")
        End Set
    End Property

    ''' <summary>一覧の行</summary>
    Public ReadOnly Property CalcDataList As ObservableCollection(Of POCTCalcData)
        Get
            Return _CalcDataList
        End Get
    End Property

    ''' <summary>画面タイトル</summary>
    Public ReadOnly Property Title As String
        Get
            If _DataUnit Is Nothing Then
                Return "Blood glucose data"
            End If
            Return "Blood glucose data  S/N: " & _DataUnit.SerialNo
        End Get
    End Property

    ''' <summary>一覧の列見出し</summary>
    Public ReadOnly Property Header1 As String
        Get
            Return "Send  Patient ID  Patient name  HCP ID  HCP name  Date  Time  Time zone  Glucose  Edit  Delete"
        End Get
    End Property

    ''' <summary>保存コマンド</summary>
    Public ReadOnly Property OnDataSave As RelayCommand
        Get
            ' Blocked without a unit because DataSave reads ProductCode and SoftVer from it.
            Return New RelayCommand(Sub(p) SaveAndClose(), Function(p) _DataUnit IsNot Nothing)
        End Get
    End Property

    ''' <summary>閉じるコマンド（保存せずに閉じる: 画面側で確認する）</summary>
    Public ReadOnly Property OnClosed As RelayCommand
        Get
            Return New RelayCommand(Sub(p) POCTCommon.WindowClose(), Function(p) True)
        End Get
    End Property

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

            For Each row As POCTCalcData In _CalcDataList
                If row.IsDelete Then
                    ' Deleted rows are not written anywhere, so their readings are dropped.
                    Continue For
                End If
                If CalcDataConvert.IsReserveRow(row) Then
                    ' An empty order number is given because these readings are not tied to an
                    ' order.
                    reserveList.Add(CalcDataConvert.ToUnRegist(row, _DataUnit.ProductCode, _DataUnit.SoftVer, ""))
                    Continue For
                End If
                ' A failed registration returns False at once, so later rows, the held rows and
                ' patient updates are skipped.
                If Not CalcDataConvert.RegistHinkai(POCTCom, row, _DataUnit.ProductCode, "", "") Then
                    Return False
                End If
                savedRows.Add(row)
            Next

            ' Held rows are written only after every registration in the loop has succeeded.
            If reserveList.Count > 0 Then
                Using dao As New DataPoctUnRegistDao
                    If Not dao.Regist(reserveList) Then Return False
                End Using
            End If

            CalcDataConvert.UpdatePatients(POCTCom, savedRows)
            ' Auto-print receives only the rows registered into DATA_HINKAI, as a typed
            ' collection.
            POCTCom.AutoPrint(New ObservableCollection(Of POCTCalcData)(savedRows.Cast(Of POCTCalcData)()))
            Return True

        Catch ex As Exception
            ' Any exception is logged and shown, then False keeps the window open.
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.POCT_ACTION, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:", ex, True)
            Return False
        End Try
    End Function

End Class
