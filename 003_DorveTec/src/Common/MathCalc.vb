' Rounds a Double to iDigits decimal places by scaling with 10^iDigits, rounding the scaled value
' to a whole number and scaling back. The sign test in each method picks Ceiling or Floor:
' round-up moves away from zero, round-down moves toward zero, and half-adjust rounds halves away
' from zero. BitCalculate tests whether every set bit of one binary-digit string is also set in
' another.
Namespace Common
  ''' <summary>
  ''' 共通　計算処理クラス
  ''' </summary>
  ''' <remarks></remarks>
  Public Class MathCalc

    ''' <summary>
    ''' 端数切り上
    ''' </summary>
    ''' <param name="dValue">対象値</param>
    ''' <param name="iDigits">有効数字</param>
    ''' <returns>切り上後値</returns>
    ''' <remarks></remarks>
    Public Shared Function ToRoundUp(ByVal dValue As Double, ByVal iDigits As Integer) As Double

      ' A negative iDigits rounds to tens, hundreds and so on. For example, ToRoundUp(1234, -2)
      ' gives Ceiling(12.34) / 0.01 = 1300.
      Dim dCoef As Double = System.Math.Pow(10, iDigits)

      If dValue > 0 Then
        ' For 1.234 at 2 digits: Ceiling(123.4) = 124, giving 1.24. For -1.234, Floor(-123.4) =
        ' -124, giving -1.24.
        Return System.Math.Ceiling(dValue * dCoef) / dCoef
      Else
        Return System.Math.Floor(dValue * dCoef) / dCoef
      End If
    End Function

    ''' <summary>
    ''' 端数切り捨て
    ''' </summary>
    ''' <param name="dValue">対象値</param>
    ''' <param name="iDigits">有効数字</param>
    ''' <returns>切り捨て後値</returns>
    ''' <remarks></remarks>
    Public Shared Function ToRoundDown(ByVal dValue As Double, ByVal iDigits As Integer) As Double

      ' Results are Doubles, so a scaled value can carry binary error; zero takes the Else branch
      ' and stays 0.
      Dim dCoef As Double = System.Math.Pow(10, iDigits)

      If dValue > 0 Then
        ' For 1.239 at 2 digits: Floor(123.9) = 123, giving 1.23. For -1.239, Ceiling(-123.9) =
        ' -123, giving -1.23.
        Return System.Math.Floor(dValue * dCoef) / dCoef
      Else
        Return System.Math.Ceiling(dValue * dCoef) / dCoef
      End If
    End Function

    ''' <summary>
    ''' 四捨五入
    ''' </summary>
    ''' <param name="dValue">対象値</param>
    ''' <param name="iDigits">有効数字</param>
    ''' <returns>四捨五入後値</returns>
    ''' <remarks></remarks>
    Public Shared Function ToHalfAdjust(ByVal dValue As Double, ByVal iDigits As Integer) As Double

      Dim dCoef As Double = System.Math.Pow(10, iDigits)

      If dValue > 0 Then
        ' For 1.25 at 1 digit: Floor(12.5 + 0.5) = 13, giving 1.3. For -1.25: Ceiling(-12.5 - 0.5)
        ' = -13, giving -1.3.
        Return System.Math.Floor(dValue * dCoef + 0.5) / dCoef
      Else
        Return System.Math.Ceiling(dValue * dCoef - 0.5) / dCoef
      End If
    End Function

    ''' <summary>
    '''   論理演算
    ''' </summary>
    ''' <param name="prmTargetBit">比較するビットコード</param>
    ''' <param name="prmBit">比較ビットコード</param>
    ''' <returns>[True]=含める,[False]=含まない</returns>
    ''' <remarks></remarks>
    Public Shared Function BitCalculate(ByVal prmTargetBit As String, ByVal prmBit As String) As Boolean

      Dim result As Boolean = False
      ' Both strings are read as base-2, ANDed, and written back padded to at least four digits.
      ' "0110" with "0100" gives 4, which becomes "0100" and equals prmBit, so the result is True.
      ' "0110" with "0011" gives "0010", so False.
      Dim bit As String = System.Convert.ToString(System.Convert.ToInt32(prmTargetBit, 2) And System.Convert.ToInt32(prmBit, 2), 2).PadLeft(4, "0"c)

      ' This is a string comparison, so prmBit must be written with the same width as the padded
      ' result; "100" never matches "0100".
      If bit = prmBit Then
        result = True
      End If

      BitCalculate = result

    End Function

  End Class
End Namespace
