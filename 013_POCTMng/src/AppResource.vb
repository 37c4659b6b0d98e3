''' <summary>
''' アプリケーションの文字列リソース
''' </summary>
''' <remarks>
''' The texts the code and the windows read by key (My.Application.Resources("Date8"),
''' {DynamicResource lblOrderId}, ...). Application.xaml.vb adds them to the application's resources at
''' start; where no WPF application runs, My.Application.Resources answers from this table.
''' </remarks>
Public Class AppResource
    Inherits Dictionary(Of String, Object)

    Public Sub New()
        Add("POCTMngTitle", POCTCommon.POCTMng_Title)            'メッセージのタイトル
        Add("TitleCalcUserRegist", "HCP registration")           '測定者登録画面のタイトル
        Add("TitleConfirmNGData", "Confirmation of data")        '要確認データ画面のタイトル
        Add("Date8", "yyyyMMdd")                                 '8桁の日付の書式
        Add("Tz0Name", "None")                                   'タイムゾーン 0 の名前
        Add("MarkDivControl", "Control mark")                    '変換エラーの項目名（コントロールマーク）
        Add("HighLowSetting", "High/Low setting")                '印刷の見出し（High/Low 設定）
        Add("lblOrderId", "Request No.")                         'オーダー番号
        Add("lblPatientId", "Patient ID")                        '患者ID
        Add("lblMeasUserId", "HCP ID")                           '測定者ID
        Add("lblMatching", "Match")                              '照合ボタン
        Add("lblRegist", "Register")                             '登録ボタン
    End Sub

End Class
