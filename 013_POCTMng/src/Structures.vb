' Collects the enums and string constants used across the program as codes. Several members carry
' explicit values, and the rest count up from the one before, so inserting a member shifts every
' value after it. Some enums add Min and Max aliases that repeat an existing value, for range
' checks.
Imports POCTMng.POCTQCDao

''' <summary>構造体・列挙体定義一覧
''' </summary>
Public Class Structures

    ''' <summary>食事時間帯区分列挙体</summary>
    Public Enum TimeZoneDiv
        ''' <summary>
        ''' The meal slots run from 1 to 8 in order, while None 0 and All 9 sit outside that run.
        ''' Min and Max alias those two values, so ToString on 0 or 9 may return either name.
        ''' </summary>
        BeforeMorning = 1   ' 朝食前
        AfterMorning          ' 朝食後
        BeforeDayTime         ' 昼食前
        AfterDayTime          ' 昼食後
        BeforeEvening         ' 夕食前
        AfterEvening          ' 夕食後
        BeforeSleep           ' 就寝
        LateNight             ' 間食
        None = 0
        All = 9
        [Min] = None
        [Max] = All
    End Enum
    ''' <summary>マーク区分種別列挙体</summary>
    Public Enum MarkDiv
        Normal = 0
        Control = 1
        Delete = 2
        TmpErr = 3
        AfterMeal = 4
        SoftDel = 9
    End Enum
    ''' <summary>イベント区分種別列挙体</summary>
    Public Enum EventDiv
        ''' <summary>
        ''' Food is 1 and the members after it count up to Are at 10; Cannula jumps to 101.
        ''' </summary>
        Food = 1        '　食事(食前追加)
        Medical         '　服薬
        GetUp           '　起床
        Exercise        '　運動
        Bathtime        '　入浴
        Sleep           '　就寝
        LowBloodSugar   '　低血糖
        Menstruating    '　生理中
        sickDay         '　シックデイ
        Are             '　アレ
        Cannula = 101   'カニューラ交換日設定
    End Enum
    ''' <summary>アプリケーションの種類</summary>
    Public Enum Edition
        Standard = 0
        BgmOnly
        Full
    End Enum

    Public Enum UserType
        TypeNurse = 2
        TypeMe = 3
    End Enum
    Public Enum SystemMode
        Normal = 0      '通常
        Light           '簡易
    End Enum

    ''' <summary>
    ''' Skip takes 2 after Sended 1, while UnTarget 9 and Unsend_Sended 8 are fixed outside that
    ''' run.
    ''' </summary>
    Public Enum KarteSendDiv
        UnSend = 0       '未操作
        Sended           'カルテ送信済
        Skip            'カルテ送信しない
        UnTarget = 9    '送信対象外
        Unsend_Sended = 8
    End Enum

    ''' <summary>Listにセットする値の種別</summary>
    Public Enum ValueDiv
        Str = 0     'String型
        Int         'Int型
        Bol         'Bool型
    End Enum

    ''' <summary> ボタン状態列挙体</summary>
    Public Enum EditBtnType
        ''' <summary>
        ''' After OK 1 the unnumbered members count on: Reserve 2, Unread 3, NG 4, OrderNG 5 and
        ''' UnreadOK 6, with Comp at 9.
        ''' </summary>
        None = 0
        OK = 1
        Reserve
        Unread
        NG
        OrderNG
        UnreadOK
        Comp = 9
    End Enum

#Region "内部データベース用"
    ''' <summary>0:access 1:SQL Server</summary>
    Public Enum DBTypeDiv
        Access
        SQLServer
    End Enum
#End Region


    ''' <summary>入力区分</summary>
    Public Enum InputFlgDiv
        ''' <summary>
        ''' Csv, eSmbg and Smart take 2, 3 and 4.
        ''' </summary>
        Normal = 0      '通常入力
        Input           ' 手入力
        Csv
        eSmbg     '測定器    
        Smart
    End Enum

#Region "Order関連"

    ''' <summary>開始終了区分</summary>
    Public Enum TermDiv
        Month = 0
        Day
    End Enum

    ''' <summary>Order受付モード判定用区分
    ''' </summary>
    Enum POCTAuthType
        ''' <summary>
        ''' The values do not follow declaration order. NO follows NG_OK 2 and so is 3, which
        ''' completes the run 0 to 4 together with OK_NG 4, before the server states 5 and 6.
        ''' </summary>
        OK = 0
        OK_NG = 4
        NG = 1
        NG_OK = 2
        NO
        ''' <summary>
        ''' SV側の状態。GetAuthType(測定器の認証結果)からは返らない。
        ''' </summary>
        SVNoLock = 5
        SVLock = 6
    End Enum
    Structure POCTAuth
        Const NG As String = "NG"
        Const NO As String = "NO"
        Const OK As String = "OK"
    End Structure
    ''' <summary>処理状態区分 </summary>
    Public Enum OrderStatusDiv
        All = 0
        Enabled = 1
        UnEnabled = 2
        [Min] = 0
        [Max] = 2
    End Enum


    ''' <summary>未確認区分</summary>
    Public Enum OrderUnreadDiv
        Read = 0
        Unread = 1
    End Enum


    ''' <summary>完了区分</summary>
    Public Enum OrderCompleteStatusDiv
        Ng = 0
        Ok = 1
        All = 2
        [Min] = 0
        [Max] = 2
    End Enum


    ''' <summary>Order登録区分</summary>
    Public Enum OrderEntryTypeDiv
        Auto = 0
        Hand = 1
        All = 2
        [Min] = 0
        [Max] = 2
    End Enum

    Public Enum OrderFlgDiv
        Insert = 1
        Update = 2
        Delete = 3
        [Min] = 1
        [Max] = 3
    End Enum


    ''' <summary>グラフ登録区分(タブとしては削除)</summary>
    Public Enum GraphTargetRenge
        Non = 0
        InTarget = 1  '範囲内
        OutTarget = 2   '範囲外
        All = 3
    End Enum

#End Region

End Class
