Imports ExSMBG2.Common

Namespace Common
    ''' <summary>
    ''' INF_HISTOGRAM_RANGE(ヒストグラムの血糖値の区分：mg/dL)のテーブル作成
    ''' </summary>
    Public Class DataInfHistogramRangeDao
        Inherits BaseDao

        ''' <summary>
        ''' Connection passed in by the constructor.
        ''' </summary>
        Private DB As DBCommonVer2

        ''' <summary>初期の区分の下限値(上限は次の区分の下限-1、最後の区分は上限なし)</summary>
        Private ReadOnly DEF_RANGE_FROM As Integer() = {0, 70, 140, 180, 250}

        Public Sub New(ByVal prmDB As DBCommonVer2)
            DB = prmDB
        End Sub

        ''' <summary>
        ''' テーブル作成
        ''' </summary>
        ''' <param name="prmIsInitData">Trueなら初期の区分も登録する</param>
        Public Sub CreateTable(ByVal prmIsInitData As Boolean)
            ' RANGE_NO is the key. RANGE_FROM and RANGE_TO are whole numbers.
            DB.ExecuteSQL("CREATE TABLE INF_HISTOGRAM_RANGE (" _
                & "   RANGE_NO   LONG " _
                & "  ,RANGE_FROM LONG " _
                & "  ,RANGE_TO   LONG " _
                & "  ,CONSTRAINT PrimaryKey PRIMARY KEY (RANGE_NO)" _
                & " )", False)
            ' With False, only the empty table is created.
            If Not prmIsInitData Then Return
            For i As Integer = 0 To DEF_RANGE_FROM.Length - 1
                ' The upper bound is the next lower bound minus 1, and the last range gets DBNull.
                ' The result is 0–69, 70–139, 140–179, 180–249 and 250 with no upper bound. CObj
                ' gives both branches of If the type Object.
                Dim rangeTo As Object = If(i < DEF_RANGE_FROM.Length - 1, CObj(DEF_RANGE_FROM(i + 1) - 1), DBNull.Value)
                ' RANGE_NO is i + 1, so the five ranges are numbered 1 to 5.
                DB.ExecuteSQL("INSERT INTO INF_HISTOGRAM_RANGE (RANGE_NO, RANGE_FROM, RANGE_TO) VALUES (?, ?, ?)",
                              New Object() {i + 1, DEF_RANGE_FROM(i), rangeTo})
            Next
        End Sub
    End Class
End Namespace
