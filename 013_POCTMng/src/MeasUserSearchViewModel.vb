Imports System.Collections.ObjectModel
Imports POCTMng.Common

''' <summary>
''' 測定者検索ダイアログ（MeasUserSearchView）のViewModel
''' </summary>
''' <remarks>
''' The caller puts the current measurer in RetMeasUserId / RetMeasUserName before the dialog opens and
''' reads them after it closes: Decide puts the picked measurer there; closing otherwise leaves them.
''' The list starts with every measurer of INF_MEAS_USER; Search narrows it by ID and name (prefix).
''' </remarks>
Public Class MeasUserSearchViewModel
    Inherits ViewModel

    '-----選択結果（呼び出し元と受け渡し）-----
    Public Shared Property RetMeasUserId As String
    Public Shared Property RetMeasUserName As String

    Private _SearchUserId As String = String.Empty
    Private _SearchUserName As String = String.Empty
    Private _MeasUserList As New ObservableCollection(Of DataInfMeasUserDao.Record)
    Private _SelectedUser As DataInfMeasUserDao.Record

    Public Sub New()
        Search()
    End Sub

    ''' <summary>検索条件: 測定者ID</summary>
    Public Property SearchUserId As String
        Get
            Return _SearchUserId
        End Get
        Set(value As String)
            _SearchUserId = value
            RaisePropertyChanged("SearchUserId")
        End Set
    End Property

    ''' <summary>検索条件: 測定者名</summary>
    Public Property SearchUserName As String
        Get
            Return _SearchUserName
        End Get
        Set(value As String)
            _SearchUserName = value
            RaisePropertyChanged("SearchUserName")
        End Set
    End Property

    ''' <summary>検索結果</summary>
    Public ReadOnly Property MeasUserList As ObservableCollection(Of DataInfMeasUserDao.Record)
        Get
            Return _MeasUserList
        End Get
    End Property

    ''' <summary>選んだ測定者</summary>
    Public Property SelectedUser As DataInfMeasUserDao.Record
        Get
            Return _SelectedUser
        End Get
        Set(value As DataInfMeasUserDao.Record)
            _SelectedUser = value
            RaisePropertyChanged("SelectedUser")
        End Set
    End Property

    Public ReadOnly Property OnSearch As RelayCommand
        Get
            Return New RelayCommand(Sub(p) Search(), Function(p) True)
        End Get
    End Property

    ''' <summary>
    ''' 検索（条件が空なら全件）
    ''' </summary>
    Public Sub Search()
        _MeasUserList.Clear()
        Using dao As New DataInfMeasUserDao
            dao.LoadMeasUserby(Trim(_SearchUserId), Trim(_SearchUserName), String.Empty, String.Empty)
            For Each rec In dao.GetAll()
                _MeasUserList.Add(rec)
            Next
        End Using
        SelectedUser = Nothing
    End Sub

    ''' <summary>
    ''' 選んだ測定者を返す
    ''' </summary>
    ''' <returns>選んでいなければ False（返す値はそのまま）</returns>
    Public Function Decide() As Boolean
        If _SelectedUser Is Nothing Then
            Return False
        End If
        RetMeasUserId = _SelectedUser.UserId
        RetMeasUserName = _SelectedUser.UserName
        Return True
    End Function

End Class
