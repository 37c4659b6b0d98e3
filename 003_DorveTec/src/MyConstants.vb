''' <summary>
''' Names the nine alignment positions of an image as string constants, a three by three grid
''' numbered in reading order from top left to bottom right; each value is readable text for that
''' position.
''' </summary>
Public Class MyConstants

    Public Const IMG_POSITION_01_LEFT_TOP As String = "Align top left"
    Public Const IMG_POSITION_02_CENTER_TOP As String = "Align top center"
    Public Const IMG_POSITION_03_RIGHT_TOP As String = "Align top right"

    Public Const IMG_POSITION_04_LEFT_CENTER As String = "Align middle left"
    Public Const IMG_POSITION_05_CENTER As String = "Align middle center"
    Public Const IMG_POSITION_06_RIGHT_CENTER As String = "Align middle right"

    Public Const IMG_POSITION_07_LEFT_BOTTOM As String = "Align bottom left"
    Public Const IMG_POSITION_08_CENTER_BOTTOM As String = "Align bottom center"
    Public Const IMG_POSITION_09_RIGHT_BOTTOM As String = "Align bottom right"

End Class
