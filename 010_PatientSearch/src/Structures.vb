''' <summary>
''' Gathers code enums and string constants, nested so that they are named as Structures.Name.
''' OrderEntryTypeDiv, OrderCompleteStatusDiv, OrderStatusDiv, OrderFlgDiv and TimeZoneDiv add Min
''' and Max aliases equal to their lowest and highest members. For OrderStatusDiv, Min is All (0)
''' and Max is UnEnabled (2), and TimeZoneDiv runs from None (0) to All (9). Declaration order is
''' not numeric order: in POCTAuthType, NO is 3 and NG_EXSMBG is 4. Several enums also skip values,
''' such as KarteSendDiv 8 and 9 and EventDiv Cannula at 101.
''' </summary>
Public Class Structures
#Region "Enum"
    Public Enum ValueDiv
        Str = 0
        Int = 1
        Bol = 2
    End Enum

    Public Enum Edition
        Standard = 0
        BgmOnly = 1
        Full = 2
    End Enum

    Public Enum DBTypeDiv
        Access = 0
        SQLServer = 1
    End Enum

    Public Enum POCTAuthType
        OK = 0
        NG_NOSV = 1
        NG_KARTE = 2
        NG_EXSMBG = 4
        NO = 3
    End Enum
    Public Structure POCTAuth
        Public Const OK As String = "OK"
        Public Const NG As String = "NG"
        Public Const NO As String = "NO"
    End Structure

    Public Enum OrderEntryTypeDiv
        Auto = 0
        Hand = 1
        All = 2
        Min = Auto
        Max = All
    End Enum

    Public Enum OrderCompleteStatusDiv
        Ng = 0
        Ok = 1
        All = 2
        Min = Ng
        Max = All
    End Enum

    Public Enum OrderStatusDiv
        Enabled = 1
        UnEnabled = 2
        All = 0
        Min = All
        Max = UnEnabled
    End Enum

    Public Enum OrderUnreadDiv
        Read = 0
        Unread = 1
    End Enum

    ''' <summary>
    ''' COMPLETE_STATUS of an order (OrderRegist compares it as text).
    ''' </summary>
    Public Enum OrderComplete
        未完了 = 0
        完了 = 1
    End Enum

    Public Enum OrderFlgDiv
        Insert = 1
        Update = 2
        Delete = 3
        Min = Insert
        Max = Delete
    End Enum

    Public Enum GraphTargetRenge
        Non = 0
        InTarget = 1
        OutTarget = 2
        All = 3
    End Enum

    Public Enum SystemMode
        Normal = 0
        Light = 1
    End Enum

    Public Enum UserType
        TypeNurse = 2
        TypeMe = 3
    End Enum

    Public Enum TimeZoneDiv
        BeforeMorning = 1
        AfterMorning = 2
        BeforeDayTime = 3
        AfterDayTime = 4
        BeforeEvening = 5
        AfterEvening = 6
        BeforeSleep = 7
        LateNight = 8
        None = 0
        All = 9
        Min = None
        Max = All
    End Enum

    ''' <summary>
    ''' Mode of the order registration dialog (OrderRegist.MainWindow.Display): 0 registers a new
    ''' order, Update changes the order of the given date, Add_Existing gives a date to an order
    ''' number that readings already carry.
    ''' </summary>
    Public Enum TransDiv
        Update = 1
        Add_Existing = 2
    End Enum

    Public Enum InputFlgDiv
        Normal = 0
        Input = 1
        Csv = 2
        eSmbg = 3
        Smart = 4
    End Enum

    Public Enum KarteSendDiv
        UnSend = 0
        Sended = 1
        Unsend_Sended = 8
        UnTarget = 9
    End Enum

    Public Enum EditBtnType
        None = 0
        OK = 1
        Reserve = 2
        Unread = 3
        NG = 4
        OrderNG = 5
        Comp = 9
    End Enum

#Region "2013.05.28"

    Public Enum MarkDiv
        Normal = 0
        Control = 1
        Delete = 2
        TmpErr = 3
        AfterMeal = 4
        SoftDel = 9
    End Enum

    Public Enum TermDiv
        Month = 0
        Day = 1
    End Enum

#End Region

    Public Enum EventDiv
        Food = 1
        Medical = 2
        GetUp = 3
        Exercise = 4
        Bathtime = 5
        Sleep = 6
        LowBloodSugar = 7
        Menstruating = 8
        sickDay = 9
        Are = 10
        Cannula = 101
    End Enum


#End Region

End Class
