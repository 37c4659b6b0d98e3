Public Class Structures

    ''' <summary>
    ''' フラグ定義 (INPUTFLG)
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum InputFlgDiv
        ''' <summary>
        ''' Values are stored as INPUTFLG and numbered implicitly from 0 to 4. Inserting a member
        ''' would shift the stored codes.
        ''' </summary>
        Normal = 0      '画面(機器含む)入力
        Input           '一括登録入力
        Csv             'CSV・LINK
        eSmbg           '自己測定
        Smart           'SMART(ソフトウェア)
    End Enum

    ''' <summary>
    ''' マークフラグ定義(MARK_FLG)
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum MarkDiv
        ''' <summary>
        ''' These codes are stored in MARK_FLG, so existing values must keep their numbers.
        ''' </summary>
        Normal = 0        '通常
        Control = 1       'コントロール
        Delete = 2        '削除(機能なし)
        TmpErr = 3        'CSV・LINK入力エラー
        AfterMeal = 4     '食後
        SoftDel = 9       'ソフトデリート削除
    End Enum

End Class
