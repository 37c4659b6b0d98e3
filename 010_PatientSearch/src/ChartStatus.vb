''' <summary>
''' Holds whether a chart comparison is on and which comparison kind applies; it starts off, with
''' kind Non.
''' </summary>
Public Class ChartStatus

    Public IsCompear As Boolean = False
    Public CompearMode As CompearType = CompearType.Non

    Public Enum CompearType
        Non = 0
        Exercise = 1
        Term = 2
        WeekDay = 3
        Simulation1 = 4
        Simulation2 = 5
    End Enum

End Class
