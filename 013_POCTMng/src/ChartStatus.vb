''' <summary>
''' Records whether a chart is in comparison mode and which CompearType applies; both start off, as
''' False and Non.
''' </summary>
Public Class ChartStatus

    Public Enum CompearType
        Non = 0
        Exercise
        Term
        WeekDay
        Simulation1
        Simulation2

    End Enum
    Public IsCompear As Boolean = False
    Public CompearMode As CompearType = CompearType.Non
End Class
