' Presents a QCDataModel to the QC data window. Each data property reads or writes straight
' through to the model, so the model holds the state and this class adds change notification and
' the close command. The view sets DataUnit once a BGQCUnit arrives. The read-only identifiers and
' counts raise no notification of their own.
Imports System.Collections.ObjectModel
Imports System.Windows

Public Class QCDataViewModel : Inherits ViewModel

    Private _Model As QCDataModel
    Sub New()
        Me._Model = New QCDataModel
        AddHandler Me._Model.PropertyChanged, AddressOf Me.NofityModel
    End Sub

    Private Sub NofityModel(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)

    End Sub


    Public Property Model As QCDataModel
        Get
            Return _Model
        End Get
        Set(ByVal value As QCDataModel)
            _Model = value
            MyBase.RaisePropertyChanged("Model")
        End Set
    End Property

    Public Property DataUnit() As POCTQCDao.BGQCUnit
        Get
            Return _Model.DataUnit
        End Get
        Set(value As POCTQCDao.BGQCUnit)
            ' The unit is stored on the model before DataUnit is announced, so a binding that
            ' rereads the property gets the new value.
            _Model.DataUnit = value
            MyBase.RaisePropertyChanged("DataUnit")
        End Set
    End Property
    Public Property QcDataList As ObservableCollection(Of QCCalcData)
        Set(value As ObservableCollection(Of QCCalcData))
            _Model.QcDataList = value
            MyBase.RaisePropertyChanged("QcDataList")
        End Set
        Get
            Return _Model.QcDataList
        End Get
    End Property

    ''' <summary>サンプル品番</summary>
    Public ReadOnly Property ProductCode As String
        Get
            Return _Model.ProductCode
        End Get
    End Property

    ''' <summary>シリアルNo.</summary>
    Public ReadOnly Property SerialNo As String
        Get
            Return _Model.SerialNo
        End Get
    End Property

    ''' <summary>ソフトバージョン</summary>
    Public ReadOnly Property SoftVersion As String
        Get
            Return _Model.SoftVersion
        End Get
    End Property

    ''' <summary>合計件数</summary>
    Public ReadOnly Property TotalCount As Integer
        Get
            Return _Model.TotalCount
        End Get
    End Property

    ''' <summary>合格件数</summary>
    Public ReadOnly Property PassCount As Integer
        Get
            Return _Model.PassCount
        End Get
    End Property
    ''' <summary>規格外れ件数</summary>
    Public ReadOnly Property NGCount As Integer
        Get
            Return _Model.NGCount
        End Get
    End Property
    '閉じるコマンド
    Private _OnClose As RelayCommand
    Property OnClose As RelayCommand
        Set(value As RelayCommand)
            _OnClose = value
            MyBase.RaisePropertyChanged("OnClose")
        End Set
        Get
            If _OnClose Is Nothing Then
                ' The command is built on first read and reused after that. WindowClose takes no
                ' parameter; Visual Basic's relaxed delegate conversion lets it stand in for
                ' Action(Of Object), and the command parameter is ignored.
                _OnClose = New RelayCommand(New Action(Of Object)(AddressOf WindowClose),
                                            AddressOf CanClose)

            End If
            Return _OnClose
        End Get
    End Property

    ''' <summary>
    ''' 閉じる
    ''' </summary>
    Private Function CanClose(parameter As Object) As Boolean

        ' Always True, so the close command is never disabled.
        Return True
    End Function

    Private Sub WindowClose()
        ' The window closed is whichever one is active at that moment among the application's
        ' windows, not a window held by this view model.
        Dim window As Window = (From w In Application.Current.Windows.OfType(Of Window)()
                       Where w.IsActive = True).SingleOrDefault()

        window.Close()
    End Sub

End Class
