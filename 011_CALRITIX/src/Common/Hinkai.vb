Namespace Common
    ''' <summary>
    ''' 比較に関する共通処理(ExSMBG.Hinkai)をCommon.Hinkaiの名前で呼ぶためのクラス
    ''' </summary>
    ''' <remarks>
    ''' CALRITIX calls these helpers as Common.Hinkai; they stand in ExSMBG.Hinkai (PrintMng's
    ''' ExSMBG/Hinkai.vb, linked here), whose shared members this class inherits.
    ''' </remarks>
    Friend Class Hinkai
        Inherits ExSMBG.Hinkai
    End Class
End Namespace
