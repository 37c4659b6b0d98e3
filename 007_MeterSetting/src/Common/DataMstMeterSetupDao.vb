Namespace Common
''' <summary>
''' MST_METER_SETUP（保存した測定器設定）テーブル用Daoクラス。SET_ID ごとに1行。
''' 列は 002 の DataMstMeterSetupDao.CreateTable のとおり。
''' </summary>
Public Class DataMstMeterSetupDao
    Inherits BaseDao

    ''' <summary>列名（MeterSetup のプロパティと同じ順）</summary>
    Private Shared ReadOnly COLUMNS() As String = {
        "SET_ID", "SET_NAME", "CUSTOM_IMAGE_PATH", "NAME_IMAGE_SEND_FLG", "NAME_IMAGE_TYPE", "NAME_OTHER_CONTENT",
        "NAME_IMAGE_FONT_NAME", "NAME_IMAGE_FONT_STYLE", "NAME_IMAGE_FONT_SIZE", "NAME_IMAGE_FONT_SET",
        "NAME_IMAGE_FONT_COLOR", "NAME_IMAGE_BACK_COLOR", "NAME_IMAGE_ALIGIN", "TIME_DISP", "YYMM_DISP",
        "BUZZER_VOLUME", "AVERAGE_DISP", "ALARM_FLG", "ALARM_TIME", "ALARM2_1", "ALARM2_2", "ALARM2_3",
        "ALARM2_4", "ALARM2_5", "ALARM2_6", "ALARM2_7", "BT_SET", "CUSTOM_DISP_TIME", "SEARCH_TARGET",
        "DALTY_PARIOD", "GRAPH_DISP", "DISPLAY_BRIGHTNESS", "MEAL_ELAPSED_SET", "CUSTOM_MODE", "MEAS_TIMEBLOCK",
        "TARGET_VAL_LOWER", "TARGET_VAL_UPPER", "METER_TYPE", "REGIST_DATE"}

    ''' <summary>
    ''' Holds the rows read by the last Load, in SET_ID order. It stays empty until Load runs, and
    ''' GetRecordCount and GetRecord read only this list, never the table.
    ''' </summary>
    Private _MeterSetupList As New List(Of MeterSetup)

    ''' <summary>
    ''' Every statement below runs through the stored DB object, and _TableName is joined into each
    ''' SQL text.
    ''' </summary>
    Public Sub New(ByVal prmDB As Object)
        DB = prmDB
        _TableName = "MST_METER_SETUP"
    End Sub

    ''' <summary>
    ''' 全件取得（SET_ID 順）
    ''' </summary>
    Public Sub Load()
        Dim dt As DataTable = DB.GetDataTable("SELECT * FROM " & _TableName & " ORDER BY SET_ID", False)

        ' A new list replaces the old one, so calling Load again does not append duplicates. A
        ' caller still holding the earlier list keeps the earlier rows.
        _MeterSetupList = New List(Of MeterSetup)
        For Each row As DataRow In dt.Rows
            Dim rec As New MeterSetup
            ' One slot per entry in COLUMNS: 39 columns give indexes 0 to 38, the same indexes
            ' SetValues reads.
            Dim values(COLUMNS.Length - 1) As Object
            For i As Integer = 0 To COLUMNS.Length - 1
                ' Each column is read by name, and Text.NullConvert handles a database null before
                ' CStr, so every slot holds a String.
                values(i) = CStr(Text.NullConvert(row(COLUMNS(i))))
            Next
            ' SetValues maps slots by position. Adding or moving a column therefore means changing
            ' COLUMNS, GetValues and SetValues together, or values land in the wrong properties.
            rec.SetValues(values)
            _MeterSetupList.Add(rec)
        Next
    End Sub

    ''' <summary>レコード件数取得</summary>
    Public Function GetRecordCount() As Integer
        ' This count is the upper bound for GetRecord: valid indexes run from 0 to this value
        ' minus 1.
        Return _MeterSetupList.Count
    End Function

    ''' <summary>レコード取得（0 ～ GetRecordCount - 1）</summary>
    Public Function GetRecord(ByVal prmIdx As Integer) As MeterSetup
        ' An index outside 0 to GetRecordCount - 1 makes List.Item throw
        ' ArgumentOutOfRangeException.
        Return _MeterSetupList.Item(prmIdx)
    End Function

    ''' <summary>
    ''' 新規データ（SET_ID が空なので MstMeterSettingModel.Regist は登録になる）
    ''' </summary>
    Public Function GetNewData() As MeterSetup
        ' Every property, SetId included, starts as an empty string.
        Return New MeterSetup
    End Function

    ''' <summary>登録（REGIST_DATE は現在日時）</summary>
    Public Sub insert(ByVal prmRec As MeterSetup)
        ' The timestamp is written into the caller's record itself, so the caller sees the stored
        ' 14-digit value after the insert.
        prmRec.RegistDate = Now.ToString("yyyyMMddHHmmss")
        ' One "?" per column, bound in the order GetValues returns. SET_ID is inserted exactly as
        ' the record holds it, including an empty one.
        Dim sql As String = "INSERT INTO " & _TableName & " (" & String.Join(", ", COLUMNS) & ") VALUES (" &
                            String.Join(", ", Enumerable.Repeat("?", COLUMNS.Length)) & ")"
        DB.ExecuteSQL(sql, prmRec.GetValues)
    End Sub

    ''' <summary>更新（SET_ID で1行、REGIST_DATE は現在日時）</summary>
    Public Sub Update(ByVal prmRec As MeterSetup)
        prmRec.RegistDate = Now.ToString("yyyyMMddHHmmss")
        Dim values As Object() = prmRec.GetValues
        ' Column 0 (SET_ID) is left out of the SET list, so an update never changes the key. It
        ' only selects the row.
        Dim sql As String = "UPDATE " & _TableName & " SET " &
                            String.Join(", ", COLUMNS.Skip(1).Select(Function(c) c & " = ?")) & " WHERE SET_ID = ?"
        ' The parameters are reordered to match the placeholders: values 1 to 38 fill the 38 "= ?"
        ' slots, then values(0) fills WHERE SET_ID = ?, giving 39 in all. An unknown SET_ID
        ' changes no row.
        DB.ExecuteSQL(sql, values.Skip(1).Concat({values(0)}).ToArray)
    End Sub

    ''' <summary>削除（SET_ID）</summary>
    Public Sub DeleteByKey(ByVal prmKey As String)
        ' The key is bound as a parameter rather than joined into the SQL text.
        DB.ExecuteSQL("DELETE FROM " & _TableName & " WHERE SET_ID = ?", New Object() {prmKey})
    End Sub

    ''' <summary>
    ''' MST_METER_SETUP の1行
    ''' </summary>
    Public Class MeterSetup
        ''' <summary>
        ''' Each property defaults to an empty string, so a record built without Load holds no
        ''' Nothing values.
        ''' </summary>
        Public Property SetId As String = ""
        Public Property SetName As String = ""
        Public Property CustomImagePath As String = ""
        Public Property NameImageSendFlg As String = ""
        Public Property NameImageType As String = ""
        Public Property NameOtherContent As String = ""
        Public Property NameImageFontName As String = ""
        Public Property NameImageFontStyle As String = ""
        Public Property NameImageFontSize As String = ""
        Public Property NameImageFontSet As String = ""
        Public Property NameImageFontColor As String = ""
        Public Property NameImageBackColor As String = ""
        Public Property NameImageAligin As String = ""
        Public Property TimeDisp As String = ""
        Public Property YYMMDisp As String = ""
        Public Property BuzzerVolume As String = ""
        Public Property AverageDisp As String = ""
        Public Property AlarmFlg As String = ""
        Public Property AlarmTime As String = ""
        Public Property Alarm2_1 As String = ""
        Public Property Alarm2_2 As String = ""
        Public Property Alarm2_3 As String = ""
        Public Property Alarm2_4 As String = ""
        Public Property Alarm2_5 As String = ""
        Public Property Alarm2_6 As String = ""
        Public Property Alarm2_7 As String = ""
        Public Property BtSet As String = ""
        Public Property CustomDispTime As String = ""
        Public Property SearchTarget As String = ""
        Public Property DaltyPariod As String = ""
        Public Property GraphDisp As String = ""
        Public Property DisplayBrightness As String = ""
        Public Property MeasElapsedSet As String = ""
        Public Property CustomMode As String = ""
        Public Property MeasTimeBlock As String = ""
        Public Property TargetValLower As String = ""
        Public Property TargetValUpper As String = ""
        Public Property MeterType As String = ""
        Public Property RegistDate As String = ""

        ''' <summary>値（COLUMNS の順）</summary>
        Friend Function GetValues() As Object()
            ' The order must match COLUMNS index for index, with SetId at 0 and RegistDate at 38.
            ' insert and Update bind these values positionally.
            Return New Object() {SetId, SetName, CustomImagePath, NameImageSendFlg, NameImageType, NameOtherContent,
                NameImageFontName, NameImageFontStyle, NameImageFontSize, NameImageFontSet,
                NameImageFontColor, NameImageBackColor, NameImageAligin, TimeDisp, YYMMDisp,
                BuzzerVolume, AverageDisp, AlarmFlg, AlarmTime, Alarm2_1, Alarm2_2, Alarm2_3,
                Alarm2_4, Alarm2_5, Alarm2_6, Alarm2_7, BtSet, CustomDispTime, SearchTarget,
                DaltyPariod, GraphDisp, DisplayBrightness, MeasElapsedSet, CustomMode, MeasTimeBlock,
                TargetValLower, TargetValUpper, MeterType, RegistDate}
        End Function

        ''' <summary>値のセット（COLUMNS の順）</summary>
        Friend Sub SetValues(ByVal v As Object())
            ' v(i) goes to the property for COLUMNS(i). An array shorter than 39 items throws
            ' IndexOutOfRangeException partway through, leaving the earlier properties already
            ' set.
            SetId = v(0) : SetName = v(1) : CustomImagePath = v(2) : NameImageSendFlg = v(3) : NameImageType = v(4)
            NameOtherContent = v(5) : NameImageFontName = v(6) : NameImageFontStyle = v(7) : NameImageFontSize = v(8)
            NameImageFontSet = v(9) : NameImageFontColor = v(10) : NameImageBackColor = v(11) : NameImageAligin = v(12)
            TimeDisp = v(13) : YYMMDisp = v(14) : BuzzerVolume = v(15) : AverageDisp = v(16) : AlarmFlg = v(17)
            AlarmTime = v(18) : Alarm2_1 = v(19) : Alarm2_2 = v(20) : Alarm2_3 = v(21) : Alarm2_4 = v(22)
            Alarm2_5 = v(23) : Alarm2_6 = v(24) : Alarm2_7 = v(25) : BtSet = v(26) : CustomDispTime = v(27)
            SearchTarget = v(28) : DaltyPariod = v(29) : GraphDisp = v(30) : DisplayBrightness = v(31)
            MeasElapsedSet = v(32) : CustomMode = v(33) : MeasTimeBlock = v(34) : TargetValLower = v(35)
            TargetValUpper = v(36) : MeterType = v(37) : RegistDate = v(38)
        End Sub
    End Class

End Class
End Namespace
