Namespace Common
  ''' <summary>
  ''' ログ出力クラス
  ''' </summary>
  ''' <remarks></remarks>
  Public Class Log

    ''' <summary>
    ''' テストログを追加します
    ''' </summary>
    ''' <param name="Msg"></param>
    ''' <remarks></remarks>
    Public Shared Sub AddTestLog(ByVal Msg As String)

    End Sub

  End Class
End Namespace
