Imports System.Collections.ObjectModel
Imports POCTMng.Common

''' <summary>
''' オーダー検索ダイアログ（OrderSearchView）のViewModel
''' </summary>
''' <remarks>
''' Lists the orders of DATA_ORDER that are valid and not complete, narrowed by order number and patient ID
''' (prefix). Decide puts the picked order in SaveTarget (order date as yyyy/MM/dd, with the patient name);
''' SaveTarget stays Nothing when none was picked.
''' </remarks>
Public Class OrderSearchViewModel
    Inherits ViewModel

    ''' <summary>
    ''' Stored from the constructor and exposed only through BtnType; Search and Decide do not read
    ''' it.
    ''' </summary>
    Private _BtnType As EnumBtnType
    Private _SearchOrderNo As String = String.Empty
    Private _SearchPatientId As String = String.Empty
    ''' <summary>
    ''' Refilled by every Search; SelectedOrder is expected to be one of its records.
    ''' </summary>
    Private _OrderList As New ObservableCollection(Of DataOrderDao.Record)
    Private _SelectedOrder As DataOrderDao.Record

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prmBtnType">決定ボタンの種類</param>
    Public Sub New(ByVal prmBtnType As EnumBtnType)
        _BtnType = prmBtnType
        ' Runs once with both conditions empty, so the dialog opens with the unfiltered valid,
        ' incomplete orders.
        Search()
    End Sub

    ''' <summary>選んだオーダー（決定しなければ Nothing）</summary>
    Public Property SaveTarget As DataOrderDao.Record

    Public ReadOnly Property BtnType As EnumBtnType
        Get
            Return _BtnType
        End Get
    End Property

    Public Property SearchOrderNo As String
        Get
            Return _SearchOrderNo
        End Get
        Set(value As String)
            _SearchOrderNo = value
            RaisePropertyChanged("SearchOrderNo")
        End Set
    End Property

    Public Property SearchPatientId As String
        Get
            Return _SearchPatientId
        End Get
        Set(value As String)
            _SearchPatientId = value
            RaisePropertyChanged("SearchPatientId")
        End Set
    End Property

    Public ReadOnly Property OrderList As ObservableCollection(Of DataOrderDao.Record)
        Get
            Return _OrderList
        End Get
    End Property

    Public Property SelectedOrder As DataOrderDao.Record
        Get
            Return _SelectedOrder
        End Get
        Set(value As DataOrderDao.Record)
            _SelectedOrder = value
            RaisePropertyChanged("SelectedOrder")
        End Set
    End Property

    Public ReadOnly Property OnSearch As RelayCommand
        Get
            Return New RelayCommand(Sub(p) Search(), Function(p) True)
        End Get
    End Property

    ''' <summary>
    ''' 検索（有効・未完了のオーダー）
    ''' </summary>
    Public Sub Search()
        _OrderList.Clear()
        Using dao As New DataOrderDao
            Dim cond As New DataOrderDao.Record
            ' Trimmed so spaces typed around a value do not change the match.
            cond.OrderNo = Trim(_SearchOrderNo)
            cond.PatientId = Trim(_SearchPatientId)
            ' Status values go from enum to integer to string to match the condition record's
            ' string fields.
            cond.OrderStatus = CStr(CInt(Structures.OrderStatusDiv.Enabled))
            cond.CompleteStatus = CStr(CInt(Structures.OrderCompleteStatusDiv.Ng))
            dao.LoadByOrderSearchCondition(cond)
            ' Records are copied by index from the dao's loaded result, in the order it returns
            ' them.
            For i As Integer = 0 To dao.GetRecordCount() - 1
                _OrderList.Add(dao.GetRecord(i))
            Next
        End Using
        ' Clearing the selection keeps Decide from returning an order that belongs to an earlier
        ' result.
        SelectedOrder = Nothing
    End Sub

    ''' <summary>
    ''' 選んだオーダーを SaveTarget にする
    ''' </summary>
    ''' <returns>選んでいなければ False</returns>
    Public Function Decide() As Boolean
        ' Without a selection SaveTarget keeps its previous value and the caller shows an error.
        If _SelectedOrder Is Nothing Then
            Return False
        End If
        ' A fresh record copying just four fields, so the list record itself is never changed.
        Dim target As New DataOrderDao.Record
        target.OrderNo = _SelectedOrder.OrderNo
        ' The 8-digit order date is converted to the slash form.
        target.OrderDate = Common.Text.GetDateByDigit8(_SelectedOrder.OrderDate)
        target.PatientId = _SelectedOrder.PatientId
        target.PatientName = _SelectedOrder.PatientName
        SaveTarget = target
        Return True
    End Function

End Class
