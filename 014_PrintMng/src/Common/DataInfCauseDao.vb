Namespace Common

    '/// <summary>
    '/// INF_CAUSE（測定データの事由名マスタ）を操作するクラス
    '/// </summary>
    '/// <remarks>
    '/// Keyed by SERIAL_NO (the meter; "0000" holds the names for every meter), HL_DIV ("H", "L" or ""
    '/// for the reading's high/low division) and CAUSE_ID (the CAUSE_FLG a reading carries).
    '/// </remarks>
    Public Class DataInfCauseDao
        Inherits BaseDao

        ''' <summary>全機器共通の事由名のシリアルNo</summary>
        Public Const DEF_SERIAL_NO As String = "0000"

        Public Class InfCause
            Public SerialNo As String
            Public HLDiv As String
            Public CauseId As String
            Public CauseName As String
        End Class

        Private InfCauses As New List(Of InfCause)

        ''' <summary>
        ''' コンストラクタ（接続は BaseDao の既定のもの）
        ''' </summary>
        Public Sub New()
            _TableName = "INF_CAUSE"
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="prmDB">Dbオブジェクト</param>
        Public Sub New(ByVal prmDB As DBCommon)
            DB = prmDB
            _TableName = "INF_CAUSE"
        End Sub

        ''' <summary>
        ''' 全件読み込む
        ''' </summary>
        Public Sub Load()
            Dim dt As DataTable = DB.GetDataTable("SELECT * FROM " & _TableName)
            InfCauses = New List(Of InfCause)
            For Each row As DataRow In dt.Rows
                Dim rec As New InfCause
                rec.SerialNo = CStr(Text.NullConvert(row("SERIAL_NO")))
                rec.HLDiv = CStr(Text.NullConvert(row("HL_DIV")))
                rec.CauseId = CStr(Text.NullConvert(row("CAUSE_ID")))
                rec.CauseName = CStr(Text.NullConvert(row("CAUSE_NAME")))
                InfCauses.Add(rec)
            Next
        End Sub

        ''' <summary>
        ''' 読み込んだ事由名からキーに一致するものを返す
        ''' </summary>
        ''' <returns>一致しなければ Nothing</returns>
        Public Function GetRecordByKey(ByVal prmSerialNo As String, ByVal prmHLDiv As String, ByVal prmCauseId As String) As InfCause
            For Each rec As InfCause In InfCauses
                If rec.SerialNo = prmSerialNo AndAlso rec.HLDiv = prmHLDiv AndAlso rec.CauseId = prmCauseId Then
                    Return rec
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' 測定データの事由名（その機器の名前、なければ全機器共通の名前、どちらもなければ事由IDのまま）
        ''' </summary>
        ''' <param name="prmSerialNo">機器のシリアルNo</param>
        ''' <param name="prmGlucose">測定値（High/Low の区分に使う）</param>
        ''' <param name="prmCauseFlg">事由ID</param>
        Public Function GetCauseName(ByVal prmSerialNo As String, ByVal prmGlucose As String, ByVal prmCauseFlg As String) As String
            If prmCauseFlg = "" Then
                Return ""
            End If
            Dim hlDiv As String = GetHLDiv(prmGlucose)
            Dim rec As InfCause = GetRecordByKey(prmSerialNo, hlDiv, prmCauseFlg)
            If rec Is Nothing Then
                rec = GetRecordByKey(DEF_SERIAL_NO, hlDiv, prmCauseFlg)
            End If
            If rec Is Nothing Then
                Return prmCauseFlg
            End If
            Return rec.CauseName
        End Function

        ''' <summary>
        ''' High/Low 区分：100 以下は "L"、120 以上は "H"、その間と数値でないものは ""（POCTCommon.GetHLDiv と同じ）
        ''' </summary>
        Private Shared Function GetHLDiv(ByVal prmGlucose As String) As String
            If Not IsNumeric(prmGlucose) Then
                Return ""
            End If
            If CDbl(prmGlucose) <= 100 Then
                Return "L"
            ElseIf CDbl(prmGlucose) >= 120 Then
                Return "H"
            End If
            Return ""
        End Function

    End Class

End Namespace
