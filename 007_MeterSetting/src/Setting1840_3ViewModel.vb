' Bindable holder for a low value, a high value, a color-use flag, a ScreenSet and a
' display-seconds string. Each setter stores the value and raises PropertyChanged with the
' property's name so bound controls refresh. The constructor and SetData have empty bodies, so
' values arrive only through the property setters.
Imports PresetData


Public Class Setting1840_3ViewModel
    Inherits ViewModel

#Region "Private"
    Private _LoValue As String
    Private _HiValue As String
    Private _CalcColorUSe As Boolean
    Private _ScreenSetiing As ScreenSet
    Private _custmImgDispSec As String  '2.0.1 10/07 【カスタムフォーマットイメージ】_切替秒数を追加
#End Region
    ''' <summary>
    ''' Private nested shape holding four settings as strings.
    ''' </summary>
    Private Class prmeterClass
        Public Property LoValSetting As String
        Public Property HiValSetting As String

        Public Property Setting3 As String
        Public Property DispSec As String

    End Class
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The body is empty, so calling it changes no property whatever prm contains.
    ''' </summary>
    Public Sub SetData(prm As String)
    End Sub

#Region "Property"
    ''' <summary>
    ''' Held as text with no parsing or range check here, so any string, empty included, is stored
    ''' as given.
    ''' </summary>
    Public Property LoValue As String
        Get
            Return _LoValue
        End Get
        Set(value As String)
            _LoValue = value
            RaisePropertyChanged("LoValue")
        End Set
    End Property
    Public Property HiValue As String
        Get
            Return _HiValue
        End Get
        Set(value As String)
            _HiValue = value
            RaisePropertyChanged("HiValue")
        End Set
    End Property

    Public Property CalcColorUse As Boolean
        Get
            Return _CalcColorUSe
        End Get
        Set(value As Boolean)
            _CalcColorUSe = value
            ' The notification uses the property name CalcColorUse, not the differently cased
            ' backing field, so bindings on CalcColorUse refresh.
            RaisePropertyChanged("CalcColorUse")
        End Set
    End Property
    Public Property ScreenSetting As ScreenSet
        Get
            Return _ScreenSetiing
        End Get
        Set(value As ScreenSet)
            _ScreenSetiing = value
            RaisePropertyChanged("ScreenSetting")
        End Set
    End Property

    '2.0.1 10/07 【カスタムフォーマットイメージ】_切替秒数を追加
    Public Property custmImgDispSec As String
        Get
            Return _custmImgDispSec
        End Get
        Set(value As String)
            _custmImgDispSec = value
            ' The raised name must match the property's lowercase-first spelling exactly for
            ' bindings to react.
            RaisePropertyChanged("custmImgDispSec")
        End Set
    End Property
#End Region



End Class
