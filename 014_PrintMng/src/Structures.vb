''' <summary>
''' 各種画面間で共通する構造体を定義する
''' </summary>
''' <remarks></remarks>
Public Class Structures
    ''' <summary>
    ''' 入力フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum InputFlgDiv
        ''' <summary>
        ''' These values are stored in DataHinkai.InputFlg, so the existing numbers must not be
        ''' changed.
        ''' </summary>
        Normal = 0
        Input = 1
        Csv = 2
        eSmbg = 3

        Smart = 4
    End Enum

    ''' <summary>
    ''' eSMBG取り込み用オーダー登録状態フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum OrderFlgDiv
        ''' <summary>オーダー登録済み</summary>
        Insert = 1
        ''' <summary>オーダー変更済み</summary>
        Update = 2
        '' <summary>オーダー削除済み</summary>
        Delete = 3
        ''' <summary>
        ''' Min and Max are aliases of Insert and Delete. Because they share values, ToString on 1
        ''' or 3 may return either name, and Enum.GetNames also lists the aliases.
        ''' </summary>
        Min = 1
        Max = 3
    End Enum

    ''' <summary>
    ''' eSMBGオーダー完了状態フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum OrderCompleteStatusDiv
        ''' <summary>オーダー未完了</summary>
        Ng
        ''' <summary>オーダー完了</summary>
        Ok
        ''' <summary>すべてのデータ</summary>
        All
        ''' <summary>
        ''' The members have implicit values Ng = 0, Ok = 1 and All = 2, so Min and Max cover
        ''' exactly these three. Inserting a new member before All would shift All out of that
        ''' range.
        ''' </summary>
        Min = 0
        Max = 2
    End Enum

    ''' <summary>
    ''' eSMBGオーダー手動設定フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum OrderEntryTypeDiv
        ''' <summary>通常オーダー</summary>
        Auto
        ''' <summary>手動設定オーダー</summary>
        Hand
        ''' <summary>すべてのデータ</summary>
        All
        ''' <summary>
        ''' The members are implicitly Auto = 0, Hand = 1 and All = 2, and Min and Max bound exactly
        ''' these.
        ''' </summary>
        Min = 0
        Max = 2
    End Enum


    ''' <summary>
    '''　データ選択設定でのオーダーステータス
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum OrderStatusDiv
        ''' <summary>適用中</summary>
        Enabled = 1
        ''' <summary>適用前</summary>
        UnEnabled = 2
        ''' <summary>適用中・適用前</summary>
        All = 0
        ''' <summary>
        ''' All is 0 here, not the highest value, so the range 0 to 2 covers All, Enabled and
        ''' UnEnabled.
        ''' </summary>
        Min = 0
        Max = 2
    End Enum

    ''' <summary>
    '''　検索条件でのオーダーの使用状況
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum OrderRegistDiv
        ''' <summary>
        ''' The values are implicit in declaration order, so Regist is 0, UnRegist is 1 and All is
        ''' 2.
        ''' </summary>
        Regist
        UnRegist
        All
        Min = 0
        Max = 2
    End Enum

    ''' <summary>
    '''　判定区分
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum MarkDiv
        ''' <summary>通常</summary>
        Normal = 0
        ''' <summary>コントロール</summary>
        Control = 1
        ''' <summary>削除</summary>
        Delete = 2
        ''' <summary>一時誤差</summary>
        TmpErr = 3
        ''' <summary>食後2時間</summary>
        AfterMeal = 4
        ''' <summary>データソース時間変更有り</summary>
        TzChanged = 6

        ' ⇓集約版新規追加 20140709追加
        ''' <summary>削除ソフト 履歴で取り込んだデータを参照用として表示する(Smartレグレ対応)</summary>
        SoftDel = 9

        ''' <summary>
        ''' Names the report rows use for the rows they shade as deleted: Delete and SoftDel.
        ''' </summary>
        data_del = Delete
        UC_SKIP_DELETE = SoftDel
        selected = SoftDel

    End Enum


    ''' <summary>
    '''　カルテ送信フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum KarteSendDiv
        ''' <summary>未送信</summary>
        UnSend = 0
        ''' <summary>送信済み</summary>
        Sended = 1
        ''' <summary>処理対象外</summary>
        Skip = 2
        ''' <summary>未送信→送信済み</summary>
        Unsend_Sended = 8
        ''' <summary>送信対象外</summary>
        UnTarget = 9
    End Enum


    ''' <summary>
    ''' タイムゾーン
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum TimeZoneDiv
        ''' <summary>早朝</summary>
        BeforeMorning = 1
        ''' <summary>朝</summary>
        AfterMorning = 2
        ''' <summary>午前</summary>
        BeforeDayTime = 3
        ''' <summary>午後</summary>
        AfterDayTime = 4
        ''' <summary>夕</summary>
        BeforeEvening = 5
        ''' <summary>夜</summary>
        AfterEvening = 6
        ''' <summary>就寝前</summary>
        BeforeSleep = 7
        ''' <summary>深夜</summary>
        LateNight = 8
        ''' <summary>その他の時間帯</summary>
        None = 0
        ''' <summary>すべての時間帯</summary>
        All = 9
        ''' <summary>
        ''' Min = None (0) and Max = All (9), and the eight named time zones lie between them.
        ''' </summary>
        Min = 0
        Max = 9
    End Enum

    ''' <summary>
    ''' The members take implicit values 0 to 6 in declaration order. Adding a member in the middle
    ''' renumbers every member after it.
    ''' </summary>
    Public Enum QCPrintSortDiv
        DayTime
        DayTime_Value
        Value_DayTime
        SerialNo   ' 20151118
        SerialNoDesc ' 20160402
        SerialNo_Value ' 20160620
        Byoto_SerialNo_Value ' 20160804
        Min = 0
        Max = 2
    End Enum

    ''' <summary>
    ''' 既読状態の定数
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum OrderUnreadDiv
        ''' <summary>
        ''' The values are implicit, so Read is 0 and Unread is 1.
        ''' </summary>
        Read    ' 既読状態
        Unread  ' 未読状態
    End Enum

End Class
