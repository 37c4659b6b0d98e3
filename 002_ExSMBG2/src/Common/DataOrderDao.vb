' Creates DATA_ORDER through the DBCommonVer2 given to the constructor. It is keyed on ORDER_NO
' alone, so one PATIENT_ID may appear on many orders.
Imports ExSMBG2.Common


Namespace Common
    Public Class DataOrderDao
        Inherits BaseDao
        Private DB As DBCommonVer2
        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
            _TableName = "DATA_ORDER"
        End Sub

        ''' <summary>
        ''' テーブルの新規作成
        ''' </summary>
        Public Sub CreateTable()
            Dim sql As String

            ' The table name is written literally here, while the constructor also stores it in
            ' _TableName; the two must change together.
            sql = "CREATE TABLE DATA_ORDER (" _
                & "   ORDER_NO TEXT(15)  " _
                & "  ,ORDER_DATE   TEXT(8)  " _
                & "  ,PATIENT_ID   TEXT(15) " _
                & " ,CONSTRAINT PrimaryKey PRIMARY KEY (ORDER_NO)" _
                & " )"

            DB.ExecuteSQL(sql, False)

        End Sub

    End Class
End Namespace
