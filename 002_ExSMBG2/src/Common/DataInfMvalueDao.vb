' Rebuilds the INF_MVALUE table so that CLINIC_NAME becomes TEXT(100) and the primary key.
' AlterClinicColumn reads the whole table into memory, drops it, recreates it, and then writes
' back one record through the private Insert. The nested DataInfMvalue class carries the values
' between those steps. The steps must run in that order, because once the DROP runs the saved
' DataTable is the only copy of the old data.
Namespace Common
''' <summary>
''' INF_MVALUEテーブルへのアクセス処理クラス
''' </summary>
''' <remarks></remarks>
Public Class DataInfMvalueDao : Inherits BaseDao
    Private DataInfMvalues As List(Of DataInfMvalue)
    Private DB As DBCommonVer2
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prmDB"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmDB As DBCommonVer2)
        DB = prmDB
    End Sub

    ''' <summary>
    ''' Writes one DataInfMvalue as a row. ClinicName has each single quote doubled, so a name such
    ''' as Dr's is stored as Dr''s. The other fields are placed between quotes exactly as given.
    ''' </summary>
    Private Sub Insert(ByVal prmRec As DataInfMvalue)
        Dim strSQL As String = ""
        strSQL = "INSERT INTO INF_MVALUE(" & _
                                    "  CLINIC_NAME" & _
                                    "  ,FORMULA" & _
                                    "  ,FORMULA_ADD" & _
                                    "  ,CAL_METHOD" & _
                                    "  ,VAL_STD" & _
                                    "  ,VAL_ABNORMAL" & _
                                    "  ,VAL_NORMAL" & _
                                    "  ,DISP_TZ" & _
                                    "  ,CAL_METHOD_TRAIAL" & _
                                    " )" & _
                 "  VALUES(" & _
                                    "  '" & Replace(prmRec.ClinicName, "'", "''") & "'" & _
                                    ", '" & prmRec.Formula & "'" & _
                                    ", '" & prmRec.FormulaAdd & "'" & _
                                    ", '" & prmRec.CalMethod & "'" & _
                                    ", '" & prmRec.ValStd & "'" & _
                                    ", '" & prmRec.ValAbnormal & "'" & _
                                    ", '" & prmRec.ValNormal & "'" & _
                                    ", '" & prmRec.DispTz & "'" & _
                                    ", '" & prmRec.CalMethodTraial & "'" & _
                                    " ) "
        DB.ExecuteSQL(strSQL, False)
    End Sub

    Public Sub AlterClinicColumn(ByVal prmClinicName As String)
        ' データを一時退避
        Dim dtbRet As DataTable
        ' This read must happen before the DROP below. Afterwards this DataTable is the only place
        ' the old values exist, so a failure between the drop and the Insert leaves them only in
        ' memory.
        Dim strSQL As String = "SELECT * FROM INF_MVALUE"
        dtbRet = DB.GetDataTable(strSQL, False)

        ' 旧テーブルを削除
        strSQL = "DROP TABLE INF_MVALUE"
        DB.ExecuteSQL(strSQL, False)

        ' 新テーブルを定義 (CLINIC_NAME列の長さを変更)
        strSQL = "CREATE TABLE INF_MVALUE" & _
                               " (  CLINIC_NAME TEXT(100)  " & _
                               " ,FORMULA TEXT(50) " & _
                               " , FORMULA_ADD TEXT(1) " & _
                               " ,CAL_METHOD TEXT(1) " & _
                               " ,VAL_STD    TEXT(3) " & _
                               " ,VAL_ABNORMAL TEXT(3) " & _
                               " ,VAL_NORMAL TEXT(3) " & _
                               " ,DISP_TZ TEXT(8) " & _
                               " ,CAL_METHOD_TRAIAL TEXT(1) " & _
                               " ,CONSTRAINT PrimaryKey PRIMARY KEY (CLINIC_NAME )" & _
                               " )"
        DB.ExecuteSQL(strSQL, False)

        ' An empty table produces no Insert, which leaves the rebuilt table empty. Otherwise only
        ' row 0 is restored, and its CLINIC_NAME is replaced by prmClinicName rather than copied.
        ' Rows after the first are not written back.
        If dtbRet.Rows.Count > 0 Then
            ' データを書き戻し
            Dim data As New DataInfMvalue
            data.ClinicName = prmClinicName
            ' Values come from the saved DataTable, because the original table no longer exists at
            ' this point.
            data.Formula = Text.NullConvert(dtbRet.Rows(0)("FORMULA"))
            data.FormulaAdd = Text.NullConvert(dtbRet.Rows(0)("FORMULA_ADD"))
            data.CalMethod = Text.NullConvert(dtbRet.Rows(0)("CAL_METHOD"))
            data.ValStd = Text.NullConvert(dtbRet.Rows(0)("VAL_STD"))
            data.ValAbnormal = Text.NullConvert(dtbRet.Rows(0)("VAL_ABNORMAL"))
            data.ValNormal = Text.NullConvert(dtbRet.Rows(0)("VAL_NORMAL"))
            data.DispTz = Text.NullConvert(dtbRet.Rows(0)("DISP_TZ"))
            data.CalMethodTraial = Text.NullConvert(dtbRet.Rows(0)("CAL_METHOD_TRAIAL"))

            Insert(data)
        End If
    End Sub

    ''' <summary>
    ''' INF_MVALUE保持クラス
    ''' </summary>
    ''' <remarks></remarks>
	Public Class DataInfMvalue
		''' <summary>
		''' Each field fills the like-named column in Insert. All fields are strings and are written
		''' as quoted text.
		''' </summary>
		Public ClinicName As String
		Public Formula As String
		Public FormulaAdd As String
		Public CalMethod As String
		Public ValStd As String
		Public ValAbnormal As String
		Public ValNormal As String
		Public DispTz As String
		Public CalMethodTraial As String
	End Class

End Class
End Namespace
