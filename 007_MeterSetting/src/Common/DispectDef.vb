' Declares enumerations for how a period is set, which report page part to show, and numbered
' report kinds.
Namespace Common


#Region "輸入部品種別　列挙子"
    '''	<summary>
    ''' 期間設定方法
    '''	</summary>
    Public Enum DispMode
        Meal
        Time
    End Enum

    ''' <summary>
    ''' レポート対象ページ
    ''' </summary>
    Public Enum ReportDisp
        Plot
        Chart
        All
    End Enum


    ''' <summary>
    ''' レポート対象ページ
    ''' </summary>
    Public Enum ReportDiv
        ''' <summary>
        ''' Explicit values start at 1, so zero matches no member.
        ''' </summary>
        Trend = 1
        DailyTrend = 2
        WeeklyTrend = 3
        HistGram = 4

        PieChart = 5

        CalcResult = 6
    End Enum


#End Region

End Namespace
