''' <summary>
''' Groups the integer codes for data kinds, send state, input sources and order search and storage
''' into nested enums. Several enums give one value more than one name (Send and Sended are both 1),
''' so Enum.ToString on such a value may return any of them. Min and Max in the order enums give the
''' numeric bounds and coincide with real members.
''' </summary>
Public Class Structures

#Region "区分"
    Public Enum MarkDiv
        Normal = 0              'データ区分：通常
        Control = 1             'データ区分：コントロール
        Delete = 2              'データ区分：再測定
        TmpErr = 3              'データ区分：仮エラー
        AfterMeal = 4           '食後データ
        SoftDel = 9             'データ区分：論理削除
    End Enum
#End Region

#Region "区分"
    Public Enum KarteSendDiv
        UnSend = 0              '未送信
        Sended = 1              '再送済
        Unsend_Sended = 8       '送信済
        UnTarget = 9            '対象外
        ''' <summary>
        ''' Skip is declared last but holds 2, so declaration order is not numeric order here.
        ''' </summary>
        Skip = 2                '処理対象外
        ''' <summary>
        ''' Names the resend checks use for the flag MeasExport leaves: sent (1), sent after an
        ''' earlier failure (8), or still unsent (0).
        ''' </summary>
        Send = Sended
        SendError = Unsend_Sended
        ''' <summary>
        ''' Error, Disable and UnSend all mean 0, so they cannot be told apart once stored.
        ''' </summary>
        [Error] = UnSend
        Disable = UnSend
    End Enum
#End Region

#Region "列挙子"
    '入力区分
    Public Enum InputFlgDiv
        Normal = 0
        Input = 1
        Csv = 2
        eSmbg = 3
        Smart = 4
    End Enum


#End Region

#Region "オーダー情報"

    ''' <summary>
    ''' Min and Max repeat the ends 0 and 9, so a Min-to-Max range check accepts the search-only
    ''' value 9 as well as the slots 1 to 8.
    ''' </summary>
    Public Enum TimeZoneDiv
        BeforeMorning = 1               '朝食前
        AfterMorning = 2                '朝食後
        BeforeDayTime = 3               '昼食前
        AfterDayTime = 4                '昼食後
        BeforeEvening = 5               '午食前
        AfterEvening = 6                '午食後
        BeforeSleep = 7                 '眠前
        LateNight = 8                   '深夜
        None = 0                        'なし
        All = 9
        Reserve9 = All                  '検索条件：すべて

        Min = 0
        Max = 9

    End Enum

    Public Enum OrderFlgDiv
        Insert = 1
        Update = 2
        Delete = 3

        Min = 1
        Max = 3
    End Enum

    Public Enum OrderStatusDiv
        Enabled = 1
        UnEnabled = 2
        All = 0
        Ordered = Enabled               'オーダー済(ORDER_STATUSの登録値)
        Delete = UnEnabled              '削除済

        Min = 0
        Max = 2
    End Enum

    Public Enum OrderUnreadDiv
        Read = 0
        Unread = 1
    End Enum

    Public Enum OrderEntryTypeDiv
        Auto = 0        '自動
        Hand = 1        '手動
        All = 2
        Manual = All    '検索条件の既定値：すべて

        Min = 0
        Max = 2
    End Enum

    Public Enum OrderCompleteStatusDiv
        Ng = 0
        Ok = 1
        All = 2
        CompleteStatusOff = Ng          'COMPLETE_STATUS：未完了
        CompleteStatusOn = Ok           'COMPLETE_STATUS：完了
        Wait = All                      '検索条件の既定値：すべて

        Min = 0
        Max = 2
    End Enum

    Public Enum OrderRegistDiv
        Regist = 0      '登録済
        UnRegist = 1    'まだ
        All = 2

        Min = 0
        Max = 2

    End Enum

    ''' <summary>
    ''' Positions run 0 to 8 with no gaps; MaxLen equals the last index (the same as
    ''' CompleteDatetime), so the number of positions is MaxLen + 1, which is 9.
    ''' </summary>
    Public Enum OrderReturnDiv
        OrderNo = 0
        OrderDate = 1
        PatientId = 2
        OrderStatus = 3
        OrderTz = 4
        CompleteStatus = 5
        LastAccessDatetime = 6
        RegistKbn = 7
        CompleteDatetime = 8

        MaxLen = 8
    End Enum

#End Region

End Class
