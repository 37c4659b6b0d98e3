Namespace Common
''' <summary>
''' INF_CONFIG（患者別の運用設定）テーブル用Daoクラス
''' </summary>
''' <remarks>
''' One row per patient. The three high/low pairs are by meal time zone: pair 1 before meals, pair 2
''' before bed and nighttime, pair 3 after meals (the captions Print.GetGlucoseRangeList prints).
''' </remarks>
Public Class DataConfigDao
    Inherits BaseDao

    ''' <summary>データレコード</summary>
    Public Class DataConfig
        ''' <summary>
        ''' Key of the row. Regist adds it after the fourteen column values, so it binds to the last
        ''' "?", which is either the WHERE PATIENT_ID = ? of the UPDATE or the PATIENT_ID column
        ''' listed last in the INSERT.
        ''' </summary>
        Public PatientID As String
        Public DispYoubiGr1 As String
        Public DispYoubiGr2 As String
        ''' <summary>
        ''' Every field holds the column text as read, and LoadByPatientId turns DB nulls into "".
        ''' The Max and Min fields ending in 1, 2 and 3 are the pairs that SelectByTimeZone chooses
        ''' from.
        ''' </summary>
        Public NormalMax1 As String
        Public NormalMax2 As String
        Public NormalMax3 As String
        Public NormalMin1 As String
        Public NormalMin2 As String
        Public NormalMin3 As String
        Public NormalSyokugo As String
        Public TzType As String
        Public DailyGraphStartTime As String
        Public UltraMin1 As String
        Public UltraMin2 As String
        Public UltraMin3 As String
    End Class

    ''' <summary> 運用設定レコードのリスト </summary>
    Private DataConfigs As New List(Of DataConfig)

    ''' <summary>Regist が失敗したときのメッセージ</summary>
    Public Property ErrorMsg As String = ""

    ''' <summary>
    ''' コンストラクタ（接続は BaseDao の既定のもの）
    ''' </summary>
    Public Sub New()
        _TableName = "INF_CONFIG"
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prmDB">Dbオブジェクト</param>
    Public Sub New(ByVal prmDB As DBCommon)
        ' Work done through this instance uses the caller's connection instead of the BaseDao
        ' default.
        DB = prmDB
        _TableName = "INF_CONFIG"
    End Sub

    ''' <summary>
    ''' レコード件数取得
    ''' </summary>
    Public Function GetRecordCount() As Integer
        Return DataConfigs.Count
    End Function

    ''' <summary>
    ''' レコードセット
    ''' </summary>
    Public Sub SetRecord(ByVal prmDataConfigs As List(Of DataConfig))
        ' The caller's list itself is kept, not a copy, so Regist writes whatever that list holds
        ' when it is called.
        DataConfigs = prmDataConfigs
    End Sub

    ''' <summary>
    ''' 患者IDで読み込む
    ''' </summary>
    Public Sub LoadByPatientId(ByVal prmPatientId As String)
        Dim sql As String = "SELECT * FROM " & _TableName & " WHERE PATIENT_ID = ?"
        Dim dt As DataTable = DB.GetDataTable(sql, New Object() {prmPatientId})

        ' Each load replaces the previous records. A patient with no row leaves the list empty,
        ' and GetTimeZoneHightValue and GetTimeZoneLowValue then fail on index 0.
        DataConfigs = New List(Of DataConfig)
        For i As Integer = 0 To dt.Rows.Count - 1
            ' The values are filled in Columns order, which is the index order SetValues reads
            ' them in.
            Dim values As String() = New String(Columns.Length - 1) {}
            For j As Integer = 0 To Columns.Length - 1
                values(j) = CStr(Text.NullConvert(dt.Rows(i).Item(Columns(j))))
            Next
            Dim rec As New DataConfig
            rec.PatientID = CStr(Text.NullConvert(dt.Rows(i).Item("PATIENT_ID")))
            SetValues(rec, values)
            DataConfigs.Add(rec)
        Next
    End Sub

    ''' <summary>
    ''' 登録処理（患者IDの行があれば更新、なければ追加）
    ''' </summary>
    ''' <returns>True:登録成功 False:登録失敗（ErrorMsg にメッセージ）</returns>
    Public Function Regist() As Boolean
        Try
            ' Records are written one at a time. The loop stops at the first ExecuteSQL that
            ' returns False, sets ErrorMsg, and leaves the remaining records unwritten.
            For Each rec As DataConfig In DataConfigs
                Dim values As New List(Of Object)
                For Each value As String In GetValues(rec)
                    values.Add(Text.NullConvert(value))
                Next
                values.Add(Text.NullConvert(rec.PatientID))

                Dim sql As String
                ' Existence is checked in the DB for each record, so a patient that already has a
                ' row is updated rather than inserted a second time.
                If IsExists(rec.PatientID) Then
                    ' For example, the join gives "DISP_YOUBI_GR1 = ?, DISP_YOUBI_GR2 = ?, …
                    ' ULTRA_MIN3", and the appended " = ?" completes the last pair. That makes 14
                    ' SET placeholders plus the one in WHERE.
                    sql = "UPDATE " & _TableName & " SET " & String.Join(" = ?, ", Columns) & " = ? WHERE PATIENT_ID = ?"
                Else
                    sql = "INSERT INTO " & _TableName & " (" & String.Join(", ", Columns) & ", PATIENT_ID)"
                    ' values.Count is 15 (14 columns plus PATIENT_ID), so the number of
                    ' placeholders matches the column list.
                    sql &= " VALUES (" & String.Join(", ", Enumerable.Repeat("?", values.Count)) & ")"
                End If
                If Not DB.ExecuteSQL(sql, values.ToArray()) Then
                    ErrorMsg = "Unable to register " & _TableName & "."
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            ' An exception from the DB or from building the values becomes a False result, with
            ' the exception text in ErrorMsg.
            ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' INF_PATIENT にない患者IDの行を削除する
    ''' </summary>
    Public Function DeletePatientIdNoInfPatient() As Boolean
        Dim sql As String = "DELETE FROM " & _TableName
        ' The correlated subquery deletes only rows whose PATIENT_ID has no matching INF_PATIENT
        ' row.
        sql &= " WHERE NOT EXISTS (SELECT * FROM INF_PATIENT WHERE INF_PATIENT.PATIENT_ID = " & _TableName & ".PATIENT_ID)"
        Try
            ' If ExecuteSQL returns False, ErrorMsg keeps its previous value; only an exception
            ' sets it here.
            Return DB.ExecuteSQL(sql)
        Catch ex As Exception
            ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 時間帯の高値（読み込んだ患者の設定）
    ''' </summary>
    ''' <param name="prmTimeZoneId">時間帯ID（1～8）</param>
    Public Function GetTimeZoneHightValue(ByVal prmTimeZoneId As Integer) As String
        ' Only the first loaded record is read. LoadByPatientId or SetRecord must have supplied at
        ' least one, or the List indexer throws ArgumentOutOfRangeException.
        With DataConfigs(0)
            Return SelectByTimeZone(prmTimeZoneId, .NormalMax1, .NormalMax2, .NormalMax3)
        End With
    End Function

    ''' <summary>
    ''' 時間帯の低値（読み込んだ患者の設定）
    ''' </summary>
    ''' <param name="prmTimeZoneId">時間帯ID（1～8）</param>
    Public Function GetTimeZoneLowValue(ByVal prmTimeZoneId As Integer) As String
        ' The same rule as the high value applies: the first record, with the same grouping of
        ' time zones.
        With DataConfigs(0)
            Return SelectByTimeZone(prmTimeZoneId, .NormalMin1, .NormalMin2, .NormalMin3)
        End With
    End Function

    ''' <summary>
    ''' 時間帯の値を選ぶ：朝・昼・夕食前（1,3,5）と不明は組1、就寝前・深夜（7,8）は組2、食後（2,4,6）は組3
    ''' </summary>
    Private Shared Function SelectByTimeZone(ByVal prmTimeZoneId As Integer, ByVal prmValue1 As String, ByVal prmValue2 As String, ByVal prmValue3 As String) As String
        ' For example, zone 4 returns the third value and zone 8 returns the second. Zones 1, 3
        ' and 5, and any other id such as 0 or 9, fall through to the first value.
        Select Case prmTimeZoneId
            Case 2, 4, 6
                Return prmValue3
            Case 7, 8
                Return prmValue2
        End Select
        Return prmValue1
    End Function

    ' ---------------------------------------------------------------------------------------------------- Private

    ''' <summary>
    ''' PATIENT_ID 以外のカラム。GetValues / SetValues のフィールドと同じ順。
    ''' </summary>
    Private Shared ReadOnly Columns As String() = {
        "DISP_YOUBI_GR1", "DISP_YOUBI_GR2", "NORMAL_MAX1", "NORMAL_MAX2", "NORMAL_MAX3", "NORMAL_MIN1",
        "NORMAL_MIN2", "NORMAL_MIN3", "NORMAL_SYOKUGO", "TZTYPE", "DAILYGRAPH_START_TIME", "ULTRA_MIN1",
        "ULTRA_MIN2", "ULTRA_MIN3"}

    ''' <summary>
    ''' The field order must stay aligned with Columns and with SetValues. A new column has to be
    ''' added at the same position in all three.
    ''' </summary>
    Private Shared Function GetValues(ByVal rec As DataConfig) As String()
        With rec
            Return New String() {.DispYoubiGr1, .DispYoubiGr2, .NormalMax1, .NormalMax2, .NormalMax3, .NormalMin1,
                                 .NormalMin2, .NormalMin3, .NormalSyokugo, .TzType, .DailyGraphStartTime, .UltraMin1,
                                 .UltraMin2, .UltraMin3}
        End With
    End Function

    ''' <summary>
    ''' v must hold at least 14 entries, and v(i) belongs to Columns(i). A shorter array throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Shared Sub SetValues(ByVal rec As DataConfig, ByVal v As String())
        With rec
            .DispYoubiGr1 = v(0) : .DispYoubiGr2 = v(1) : .NormalMax1 = v(2) : .NormalMax2 = v(3)
            .NormalMax3 = v(4) : .NormalMin1 = v(5) : .NormalMin2 = v(6) : .NormalMin3 = v(7)
            .NormalSyokugo = v(8) : .TzType = v(9) : .DailyGraphStartTime = v(10) : .UltraMin1 = v(11)
            .UltraMin2 = v(12) : .UltraMin3 = v(13)
        End With
    End Sub

    Private Function IsExists(ByVal prmPatientId As String) As Boolean
        Dim sql As String = "SELECT PATIENT_ID FROM " & _TableName & " WHERE PATIENT_ID = ?"
        ' A Nothing patient ID is looked up as "" through NullConvert, which is the same value
        ' Regist writes for it.
        Return DB.GetDataTable(sql, New Object() {Text.NullConvert(prmPatientId)}).Rows.Count > 0
    End Function

End Class
End Namespace
