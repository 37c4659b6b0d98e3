''' <summary>
''' One QC measurement row for display, filled property by property by its caller. The id, name,
''' error flag, NG flag and decision color index keep backing fields and raise PropertyChanged
''' through the ViewModel base, so bound cells refresh when these change after display. Every other
''' property is a plain auto-property that raises nothing.
''' </summary>
Public Class QCCalcData : Inherits ViewModel
    Private _CalcId As String
    Private _CalcName As String
    Private _IsErrData As Boolean
    Private _IsNGData As Boolean
    Private _DecisionForeColorIndex As Integer

    Property CalcId As String
        Get
            Return _CalcId
        End Get
        Set(value As String)
            _CalcId = value
            ' The string passed must match the property name exactly, or bindings on CalcId will
            ' not refresh; the same holds for each setter below.
            Me.RaisePropertyChanged("CalcId")
        End Set
    End Property

    Property CalcName As String

        Get
            Return _CalcName
        End Get
        Set(value As String)
            _CalcName = value
            Me.RaisePropertyChanged("CalcName")
        End Set
    End Property
    ''' <summary>測定データがエラーかどうかを示します</summary>
    Public Property IsErrData() As Boolean

        Get
            Return _IsErrData
        End Get
        Set(ByVal value As Boolean)
            _IsErrData = value
            MyBase.RaisePropertyChanged("IsErrData")
        End Set
    End Property
    ''' <summary>測定データがNGかを示します</summary>
    ''' <remarks>True:NG False:正常</remarks>
    Public Property IsNGData() As Boolean

        Get
            Return _IsNGData
        End Get
        Set(ByVal value As Boolean)
            _IsNGData = value
            MyBase.RaisePropertyChanged("IsNGData")
        End Set
    End Property

    Public Property DecisionForeColorIndex As Integer

        Get
            Return _DecisionForeColorIndex
        End Get
        Set(value As Integer)
            _DecisionForeColorIndex = value
            MyBase.RaisePropertyChanged("DecisionForeColorIndex")
        End Set
    End Property

    ''' <summary>品番</summary>
    Public Property ByotoCode As String

    Public Property MachineName As String

    ''' <summary>シリアルナンバー</summary>
    ''' <remarks>品番と連結して一意に識別できる</remarks>
    Public Property SerialNo As String
    Public Property CalcDate As String

    Public Property CalcTime As String
    Public Property CalcGlucose As Integer

    Public Property CalcGlucose_Disp As String
    ''' <summary>
    ''' Holds a Structures.MarkDiv value such as Normal 0 or SoftDel 9; MarkDivName is a separate
    ''' string that this class does not keep in step with it.
    ''' </summary>
    Public Property Mark As Structures.MarkDiv

    Public Property MarkDivName As String
    Public Property HLDiv As String
    Public Property LotNo As String
    Public Property Decision As String
    Public Property Concentration As String

End Class
