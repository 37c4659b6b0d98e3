' Holds the fixed marker strings used to classify readings and returns each one through its
' getter. Only the before-meal and after-meal marks can change. SetMarkVAl copies the first row's
' non-empty AFTERMEAL_MARK_1 into both of them, so it has to run before GetMealBef or GetMealAft
' if the table's value is wanted.
Imports DorveTec.Common

Public Class MarkDivControl
    Private ControlDiv As String = "GT60CONT"
    Private TempErrorDiv As String = "TEMP"
    Private AfterMealDiv As String = "Control"
    Private DeleteDiv As String = "Delete"
    Private HiValDiv As String = ">"
    Private LoValDiv As String = "<"

    ''' <summary>
    ''' Both meal marks and the hypo mark start as the same symbol, and SetMarkVAl replaces only the
    ''' two meal marks.
    ''' </summary>
    Private MealAft As String = "〇"
    Private MealBef As String = "〇"
    Private HypoDiv As String = "〇"

    Private DeleteAndControl As String = "8"

    ''' <summary>
    ''' This returns DeleteDiv, the same value as GetDeleteDiv, and never reads the DeleteAndControl
    ''' field.
    ''' </summary>
    Public Function getDeleteAndControl() As String
        Return DeleteDiv
    End Function
    Public Function GetHypoDiv() As String
        Return HypoDiv
    End Function

    Public Function GetControlDiv() As String
        Return ControlDiv
    End Function
    Public Function GetTempErrorDiv() As String
        Return TempErrorDiv
    End Function

    ''' <summary>
    ''' Only row 0 is read. An empty table, a missing column, or a value that NullConvert turns into
    ''' an empty string leaves the current marks in place. Any exception is swallowed, so a failed
    ''' load also keeps the previous values.
    ''' </summary>
    Friend Sub SetMarkVAl(ByVal dt As DataTable)
        Try
            If dt.Rows.Count = 0 Then
                Exit Sub
            End If

            If dt.Columns.Contains("AFTERMEAL_MARK_1") AndAlso NullConvert(dt.Rows(0).Item("AFTERMEAL_MARK_1")) <> "" Then
                MealAft = NullConvert(dt.Rows(0).Item("AFTERMEAL_MARK_1"))
                MealBef = NullConvert(dt.Rows(0).Item("AFTERMEAL_MARK_1"))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function GetAfterMealDiv() As String
        Return AfterMealDiv
    End Function
    Public Function GetDeleteDiv() As String
        Return DeleteDiv
    End Function
    Public Function GetHivalDiv() As String
        Return HiValDiv
    End Function
    Public Function GetLoValDiv() As String
        Return LoValDiv
    End Function
    Public Function GetMealBef() As String
        Return MealBef
    End Function
    Public Function GetMealAft() As String
        Return MealAft
    End Function
End Class
