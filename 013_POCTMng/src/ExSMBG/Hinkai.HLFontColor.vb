Namespace ExSMBG
''' <summary>
''' 比較に関する共通処理等を提供するクラス(POCTMngの画面表示で使う部分)
''' </summary>
''' <remarks>The rest of the class is PrintMng's ExSMBG/Hinkai.vb, which POCTMng links.</remarks>
Partial Friend Class Hinkai

    ''' <summary>
    ''' 判定区分(H/L)の文字色
    ''' </summary>
    ''' <returns>Hは赤、Lは青、それ以外は黒</returns>
    Public Shared Function GetHLFlgFontColor(ByVal prmHlFlg As String) As System.Windows.Media.Brush
        Select Case prmHlFlg
            Case "H"
                Return System.Windows.Media.Brushes.Red
            Case "L"
                Return System.Windows.Media.Brushes.Blue
        End Select
        Return System.Windows.Media.Brushes.Black
    End Function

End Class
End Namespace
