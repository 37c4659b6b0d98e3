' View model behind the pattern list window. It exposes the model's pattern collection for
' binding, tracks the selected row as SaveTarget and SelectedIndexTarget, and derives IsBtnEnabled
' from whether anything is selected. LoadList forwards to the model, which refreshes the
' collection the window reads its count from. IsDataSave turns the current selection into
' PatternId, which the window's caller reads after the dialog closes. Each setter notifies through
' the inherited RaisePropertyChanged, except PatternId, which raises no change notification.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Input
''' <summary>
''' ＶＭ
''' </summary>
''' <remarks></remarks>
Public Class TimezonePatternListViewModel
    Inherits TimezonePatternRegist.ViewModel '共通クラス継承
    'メッセージハンドラ
    Private Messager As New KeyMessage
    Private _IsEdit As Boolean
    ''' <summary>
    ''' Kept True exactly while SaveTarget is set, by SetIsBtnEnabled.
    ''' </summary>
    Private _IsBtnEnabled As Boolean

    ''' -------------------------------------------
    ''' プロパティ
    ''' -------------------------------------------

    'Model
    Private _model As New TimezonePatternListModel
    'パターンID
    Private _PatternId As String
    'セーブ対象
    Private _SaveTarget As TimezonePatternListModel.TimezonePatternResult
    '選択インデックス
    Private _SelectedIndexTarget As Integer

    Public Sub New()
        ' The values are set through the properties rather than the fields so that change
        ' notifications are raised; -1 is the index meaning no row is selected.
        IsBtnEnabled = False
        SelectedIndexTarget = -1
    End Sub

    ''' <summary>
    ''' IsEdit
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsEdit() As Boolean
        Get
            Return _IsEdit
        End Get
        Set(value As Boolean)
            _IsEdit = value
            RaisePropertyChanged("IsEdit")
        End Set
    End Property

    ''' <summary>
    ''' IsBtnEnabled
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsBtnEnabled() As Boolean
        Get
            Return _IsBtnEnabled
        End Get
        Set(value As Boolean)
            _IsBtnEnabled = value
            RaisePropertyChanged("IsBtnEnabled")
        End Set
    End Property

    ''' <summary>
    ''' Model
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Model() As TimezonePatternListModel
        Get
            Return _model
        End Get
        Set(value As TimezonePatternListModel)
            _model = value
            RaisePropertyChanged("Model")
        End Set
    End Property

    ''' <summary>
    '''  プロパティ
    '''  PatternId
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>パターンId</remarks>
    Public Property PatternId() As String
        Get
            Return _PatternId
        End Get
        Set(value As String)
            _PatternId = value
        End Set
    End Property

    ''' <summary>
    ''' プロパティ
    ''' Listプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TimezonePatternList() As ObservableCollection(Of TimezonePatternListModel.TimezonePatternResult)
        Get
            ' Reads through the current _model each time, so assigning Model changes which
            ' collection is returned.
            Return _model.TimezonePatternList
        End Get
    End Property

    ''' <summary>
    ''' セーブ対象
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SaveTarget() As TimezonePatternListModel.TimezonePatternResult
        Get
            Return _SaveTarget
        End Get
        Set(value As TimezonePatternListModel.TimezonePatternResult)
            _SaveTarget = value
            ' SetIsBtnEnabled runs before the SaveTarget notification, so IsBtnEnabled is already
            ' up to date when bindings see the new target.
            SetIsBtnEnabled()
            RaisePropertyChanged("SaveTarget")
        End Set
    End Property

    ''' <summary>
    ''' プロパティ選択
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectedIndexTarget() As Integer
        Get
            Return _SelectedIndexTarget
        End Get
        Set(value As Integer)
            ' No range check is made here; callers use -1 for no selection and restore saved
            ' indexes after LoadList.
            _SelectedIndexTarget = value
            RaisePropertyChanged("SelectedIndexTarget")
        End Set
    End Property
    ''' <summary>
    ''' ボタン活性可否制御
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetIsBtnEnabled()
        If _SaveTarget Is Nothing Then
            IsBtnEnabled = False
        Else
            IsBtnEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' リストロード
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadList()
        _model.LoadList()
    End Sub

    ''' <summary>
    ''' OKボタン押下：データ保存
    ''' </summary>
    ''' <returns>True:Save成功 / False:Save失敗</returns>
    ''' <remarks></remarks>
    Public Function IsDataSave() As Boolean
        Dim rtn As Boolean = False
        Try
            ' The wait cursor is set before the check, and the Finally resets it even when the
            ' early Return is taken.
            Mouse.OverrideCursor = Cursors.Wait

            ' With no selection, message E020 with argument "Data" is shown and False is returned,
            ' and PatternId stays as it was.
            If _SaveTarget Is Nothing Then
                Messager.Show("E020", "Data")
                Return rtn
            End If

            PatternId = _SaveTarget.PatternId
            rtn = True

        Finally
            Mouse.OverrideCursor = Nothing
        End Try

        Return rtn
    End Function

End Class
