Namespace Common
''' <summary>
''' 数学関連の計算メソッドクラス
''' </summary>
''' <remarks>
''' The one copy for the parts that hold none of their own (QC, PrintMng, CALRITIX, POCTMng); each
''' links this file.
''' </remarks>
Public Class MathCalc

    ''' <summary>
    ''' 血糖値の単位換算係数(mg/dL = mmol/L × 18)
    ''' </summary>
    Private Const MG_PER_MMOL As Double = 18

#Region "数学的処理"

    ''' <summary>
    ''' 小数点以下桁数指定の四捨五入
    ''' </summary>
    ''' <param name="dValue">四捨五入対象値</param>
    ''' <param name="iDigits">桁数(-1はマイナスの場合１の位以下が四捨五入になり、プラスの場合小数点以下の桁指定になる)</param>
    ''' <returns>四捨五入された数値</returns>
    ''' <remarks>例)12.545→小数点以下２桁で四捨五入の場合12.55となる
    ''' </remarks>
    Public Shared Function ToHalfAdjust(ByVal dValue As Double, ByVal iDigits As Integer) As Double
        ' Halves round away from zero: 2.5 with 0 digits gives 3, and -2.5 gives -3.
        Dim dCoef As Double = System.Math.Pow(10, iDigits)
        ' 表示桁数を示す１０のi乗を求める
        If dValue > 0 Then
            ' 正の場合
            Return System.Math.Floor(dValue * dCoef + 0.5) / dCoef
        Else
            ' 負（それ以外）の場合
            Return System.Math.Ceiling(dValue * dCoef - 0.5) / dCoef
        End If
    End Function

    Public Shared Function BitCalculate(ByVal prmTargetBit As String, ByVal prmBit As String) As Boolean
        Dim CalcBit As String
        Dim RtnFlg As Boolean

        RtnFlg = False

        '論理積計算
        CalcBit = Convert.ToString(Convert.ToInt32(prmTargetBit, 2) And Convert.ToInt32(prmBit, 2), 2).PadLeft(4, "0"c)
        'bitチェック(同一であればTrue)
        If CalcBit = prmBit Then
            RtnFlg = True
        End If

        Return RtnFlg

    End Function

#End Region

#Region "単位換算"

    ''' <summary>
    ''' 血糖値をmg/dLからmmol/Lに換算する
    ''' </summary>
    ''' <param name="value">mg/dLの値(数値、または数値の文字列)</param>
    ''' <returns>mmol/Lの値(小数点以下1桁で四捨五入)</returns>
    Public Shared Function GetTransValuemmol(ByVal value As Object) As Double
        ' 100 mg/dL gives 5.6 and 90 gives 5.0. A value that is not numeric throws.
        Return ToHalfAdjust(CDbl(value) / MG_PER_MMOL, 1)
    End Function

    ''' <summary>
    ''' 血糖値をmg/dLからmmol/Lに換算し、表示用の文字列にする
    ''' </summary>
    ''' <param name="value">mg/dLの値(数値、または数値の文字列)</param>
    ''' <returns>小数点以下1桁の文字列(数値でない場合は空文字)</returns>
    Public Shared Function GetTransValuemmolDisp(ByVal value As Object) As String
        If Not IsNumeric(value) Then
            Return ""
        End If
        ' Always one decimal, so 90 mg/dL shows as "5.0".
        Return GetTransValuemmol(value).ToString("0.0")
    End Function

#End Region

#Region "統計"

    ''' <summary>
    ''' 平均値
    ''' </summary>
    ''' <returns>値が無い場合は0</returns>
    Public Shared Function GetAvgValue(ByVal prmValues As List(Of Double)) As Double
        If prmValues Is Nothing OrElse prmValues.Count = 0 Then
            Return 0
        End If
        Return prmValues.Average()
    End Function

    ''' <summary>
    ''' 標準偏差(標本、n-1で割る)
    ''' </summary>
    ''' <param name="prmCount">値の件数</param>
    ''' <param name="prmValues">値</param>
    ''' <returns>件数が2未満の場合は0</returns>
    Public Shared Function GetSDValue(ByVal prmCount As Integer, ByVal prmValues As List(Of Double)) As Double
        If prmCount < 2 Then
            Return 0
        End If
        Dim avg As Double = GetAvgValue(prmValues)
        Dim sum As Double = 0
        For Each v As Double In prmValues
            sum += (v - avg) * (v - avg)
        Next
        Return System.Math.Sqrt(sum / (prmCount - 1))
    End Function

    ''' <summary>
    ''' 変動係数(%)
    ''' </summary>
    ''' <returns>平均が0の場合は0</returns>
    Public Shared Function GetCVValue(ByVal prmSD As Double, ByVal prmAvg As Double) As Double
        If prmAvg = 0 Then
            Return 0
        End If
        Return prmSD / prmAvg * 100
    End Function

#End Region

End Class
End Namespace
