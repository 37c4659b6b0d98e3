''' <summary>
''' ＶＭ(食事条件パターン登録)
''' </summary>
''' <remarks>
''' Hands the list view's choices on to TimezonePatternRegistModel. RegistModeIns must be set before
''' PatternId, as the model reads it when PatternId is set.
''' </remarks>
Public Class TimezonePatternRegistViewModel
    Inherits TimezonePatternRegist.ViewModel '共通クラス継承

    'Model
    Private _model As New TimezonePatternRegistModel

    ''' <summary>
    ''' Model
    ''' </summary>
    Public Property Model() As TimezonePatternRegistModel
        Get
            Return _model
        End Get
        Set(value As TimezonePatternRegistModel)
            _model = value
            RaisePropertyChanged("Model")
        End Set
    End Property

    ''' <summary>
    ''' 新規登録モード
    ''' </summary>
    Public Property RegistModeIns() As Boolean
        Get
            Return _model.RegistModeIns
        End Get
        Set(value As Boolean)
            _model.RegistModeIns = value
            RaisePropertyChanged("RegistModeIns")
        End Set
    End Property

    ''' <summary>
    ''' パターンID
    ''' </summary>
    Public Property PatternId() As String
        Get
            Return _model.PatternId
        End Get
        Set(value As String)
            _model.PatternId = value
        End Set
    End Property

    ''' <summary>
    ''' 登録ボタン押下：データ保存
    ''' </summary>
    ''' <returns>True:Save成功 / False:Save失敗</returns>
    Public Function IsDataSave() As Boolean
        Return _model.DataSave()
    End Function

    ''' <summary>
    ''' 削除
    ''' </summary>
    ''' <returns>True:削除成功 / False:削除失敗</returns>
    Public Function IsDelete() As Boolean
        Return _model.DataDelete()
    End Function

End Class
