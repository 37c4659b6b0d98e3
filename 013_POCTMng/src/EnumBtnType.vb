''' <summary>
''' 検索ダイアログの決定ボタンの種類
''' </summary>
Public Enum EnumBtnType
    ''' <summary>一覧から1件を選んで決定する</summary>
    Chk
End Enum
