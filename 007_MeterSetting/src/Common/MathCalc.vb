' Shared numeric helpers. The three rounding functions scale the value by ten to the power
' iDigits, pick Ceiling or Floor by the value's sign, and scale back. Two further helpers read
' strings of binary digits.
Namespace Common
''' <summary>
''' 数学関連の計算メソッドクラス
''' </summary>
Public Class MathCalc

#Region "数学的処理"

  ''' <summary>
  ''' 小数点以下桁数指定の切り上げ
  ''' </summary>
  ''' <param name="dValue">切り上げ対象値</param>
  ''' <param name="iDigits">桁数(-1はマイナスの場合１の位以下が切り上げになり、プラスの場合小数点以下の桁指定になる)</param>
  ''' <returns>切り上げされた数値</returns>
  ''' <remarks>例)12.545→小数点以下２桁で切り上げ場合12.55となる</remarks>
  Public Shared Function ToRoundUp(ByVal dValue As Double, ByVal iDigits As Int32) As Double
    ' Rounds away from zero. With iDigits 2, 12.541 scales to 1254.1, ceils to 1255 and returns
    ' 12.55, while -12.541 floors to -1255 and gives -12.55. A negative iDigits rounds left of the
    ' point, so -1 turns 123 into 130.
    Dim dCoef As Double = System.Math.Pow(10, iDigits)
    ' 表示桁数を示す１０のi乗を求める
    If dValue > 0 Then
      ' 正の場合
      Return System.Math.Ceiling(dValue * dCoef) / dCoef
    Else
      ' 負（それ以外）の場合
      Return System.Math.Floor(dValue * dCoef) / dCoef
    End If
  End Function

  '2bit変換
  Public Shared Function Convert16(ByVal prmBitData As String) As String

    Dim Num As Integer
    Dim RTN2 As String

    ' Throws FormatException for characters other than 0 and 1. The hex result is lower case and
    ' unpadded, so "1010" gives "a".
    Num = Convert.ToInt32(prmBitData, 2)
    RTN2 = Convert.ToString(Num, 16)

    Return RTN2

  End Function

  ''' <summary>
  ''' 小数点以下桁数指定の切り捨て 
  ''' </summary>
  ''' <param name="dValue">切り捨て対象値</param>
  ''' <param name="iDigits">桁数(-1はマイナスの場合１の位以下が切り捨てになり、プラスの場合小数点以下の桁指定になる) </param>
  ''' <returns>切り捨てされた数値</returns>
  ''' <remarks>例)12.545→小数点以下２桁で切り捨て場合12.54となる</remarks>
  Public Shared Function ToRoundDown(ByVal dValue As Double, ByVal iDigits As Int32) As Double
    ' Truncates toward zero: with iDigits 2, 12.549 becomes 12.54 and -12.549 becomes -12.54.
    Dim dCoef As Double = System.Math.Pow(10, iDigits)
    ' 表示桁数を示す１０のi乗を求める
    If dValue > 0 Then
      ' 正の場合
      Return System.Math.Floor(dValue * dCoef) / dCoef
    Else
      ' 負（それ以外）の場合
      Return System.Math.Ceiling(dValue * dCoef) / dCoef
    End If
  End Function

  ''' <summary>
  ''' 小数点以下桁数指定の四捨五入
  ''' </summary>
  ''' <param name="dValue">四捨五入対象値</param>
  ''' <param name="iDigits">桁数(-1はマイナスの場合１の位以下が四捨五入になり、プラスの場合小数点以下の桁指定になる)</param>
  ''' <returns>四捨五入された数値</returns>
  ''' <remarks>例)12.545→小数点以下２桁で四捨五入の場合12.55となる
  ''' </remarks>
  Public Shared Function ToHalfAdjust(ByVal dValue As Double, ByVal iDigits As Integer) As Double
    ' Halves move away from zero: with iDigits 0, 2.5 gives 3 and -2.5 gives -3.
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

  ''' <summary>
  ''' Returns True when every 1 bit of prmBit is also set in prmTargetBit. For example, "1101" AND
  ''' "0101" is 5, padded to "0101", which equals prmBit. The match is textual, so prmBit must be
  ''' written with exactly four digits.
  ''' </summary>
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

End Class
End Namespace
