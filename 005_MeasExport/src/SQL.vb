''' <summary>
''' SQL群: the reads and writes of MeasExport that no DAO holds, on mainForm.DB (connected in its Load).
''' Values are passed as ? parameters in order.
''' </summary>
Public Module SQL

#Region "CSV保存先"

    ''' <summary>
    ''' CSV保存先2 (INF_KARTE_OPTION.CSV_SAVE_PATH2 of this terminal). "" when no row or no path is set.
    ''' The folder is kept with its closing "\", as the file names are joined to it directly.
    ''' </summary>
    Public Function GetCsvSaveDirectory2() As String
        ' Filtered by machine name, so each terminal keeps its own save folder row.
        Dim dt As DataTable = mainForm.DB.GetDataTable("SELECT CSV_SAVE_PATH2 FROM INF_KARTE_OPTION WHERE TERM_ID = ?", New Object() {System.Environment.MachineName})
        If dt.Rows.Count = 0 Then
            Return ""
        End If
        ' Only the first matching row is read.
        Return CStr(Common.Text.NullConvert(dt.Rows(0)("CSV_SAVE_PATH2")))
    End Function

    ''' <summary>
    ''' CSV保存先2の登録 (this terminal's INF_KARTE_OPTION row, added when it has none)
    ''' </summary>
    Public Sub SetCsvSaveDirectory2(ByVal prmPath As String)
        Dim dt As DataTable = mainForm.DB.GetDataTable("SELECT TERM_ID FROM INF_KARTE_OPTION WHERE TERM_ID = ?", New Object() {System.Environment.MachineName})
        ' No row yet for this terminal, so one is inserted; afterwards the same call updates it.
        If dt.Rows.Count = 0 Then
            mainForm.DB.ExecuteSQL("INSERT INTO INF_KARTE_OPTION (TERM_ID, CSV_SAVE_PATH2) VALUES (?, ?)", New Object() {System.Environment.MachineName, prmPath})
        Else
            mainForm.DB.ExecuteSQL("UPDATE INF_KARTE_OPTION SET CSV_SAVE_PATH2 = ? WHERE TERM_ID = ?", New Object() {prmPath, System.Environment.MachineName})
        End If
    End Sub

#End Region

#Region "マスタ"

    ''' <summary>
    ''' マスタ(INF_MASTER)の先頭行。行がなければ Nothing
    ''' </summary>
    Public Function GetMasterRec() As DataRow
        ' No WHERE clause; when there are several rows, only the first is returned.
        Dim dt As DataTable = mainForm.DB.GetDataTable("SELECT * FROM INF_MASTER")
        If dt.Rows.Count = 0 Then
            Return Nothing
        End If
        Return dt.Rows(0)
    End Function

    ''' <summary>
    ''' ファイル名の患者IDゼロ埋め設定(INF_MASTER.ID_ZERO_PADDING_FILENAME "1":する "0":しない)
    ''' </summary>
    Public Sub SetIdZeroPaddingFileName(ByVal prmValue As String)
        ' No WHERE clause, so every INF_MASTER row receives the value.
        mainForm.DB.ExecuteSQL("UPDATE INF_MASTER SET ID_ZERO_PADDING_FILENAME = ?", New Object() {prmValue})
    End Sub

#End Region

#Region "品解データ(DATA_HINKAI)"

    ''' <summary>
    ''' 患者の測定データ(期間はyyyyMMddHHmm、空なら全件)を測定日時順に取得
    ''' </summary>
    Public Function GetHinkaiData(ByVal prmPatientId As String, ByVal prmStartDateTime As String, ByVal prmEndDateTime As String) As DataTable
        ' Nothing for the glucose means no glucose condition is added.
        Return GetHinkaiData(prmPatientId, prmStartDateTime, prmEndDateTime, Nothing)
    End Function

    ''' <summary>
    ''' 患者の測定データのうち、血糖値が一致するもの
    ''' </summary>
    Public Function GetHinkaiData(ByVal prmPatientId As String, ByVal prmStartDateTime As String, ByVal prmEndDateTime As String, ByVal prmGlucose As Integer?) As DataTable
        Dim prms As New List(Of Object)
        Dim strSql As String = "SELECT * FROM DATA_HINKAI WHERE PATIENT_ID = ?"
        prms.Add(prmPatientId)

        ' The 12-character yyyyMMddHHmm value is split at 8: the yyyyMMdd part is compared with
        ' MEAS_DAY and the HHmm part with MEAS_TIME, so a later day passes, and so does the same
        ' day at or after the time.
        If prmStartDateTime <> "" Then
            ' Three placeholders take three values in this order: day, day, time.
            strSql &= " AND (MEAS_DAY > ? OR (MEAS_DAY = ? AND MEAS_TIME >= ?))"
            prms.AddRange({prmStartDateTime.Substring(0, 8), prmStartDateTime.Substring(0, 8), prmStartDateTime.Substring(8)})
        End If
        If prmEndDateTime <> "" Then
            ' The end bound is inclusive in the same way: an earlier day passes, or the same day
            ' at or before the time.
            strSql &= " AND (MEAS_DAY < ? OR (MEAS_DAY = ? AND MEAS_TIME <= ?))"
            prms.AddRange({prmEndDateTime.Substring(0, 8), prmEndDateTime.Substring(0, 8), prmEndDateTime.Substring(8)})
        End If
        ' Added last, so its value comes after any date parameters, matching the placeholder
        ' order.
        If prmGlucose.HasValue Then
            strSql &= " AND GLUCOSE = ?"
            prms.Add(prmGlucose.Value)
        End If
        ' Day then time gives chronological order, since both are fixed-width digit strings.
        strSql &= " ORDER BY MEAS_DAY, MEAS_TIME"

        Return mainForm.DB.GetDataTable(strSql, prms.ToArray())
    End Function

    ''' <summary>
    ''' 同じ患者・測定日・測定時刻・血糖値のデータが登録済みか
    ''' </summary>
    Public Function GetExistHinkai(ByVal prmPatientId As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmGlucose As Integer) As Boolean
        ' All four columns together form the duplicate key, so equal glucose at another time
        ' counts as new.
        Dim dt As DataTable = mainForm.DB.GetDataTable("SELECT PATIENT_ID FROM DATA_HINKAI WHERE PATIENT_ID = ? AND MEAS_DAY = ? AND MEAS_TIME = ? AND GLUCOSE = ?",
                                                       New Object() {prmPatientId, prmMeasDay, prmMeasTime, prmGlucose})
        Return (dt.Rows.Count > 0)
    End Function

    ''' <summary>
    ''' CSV取込データの登録
    ''' </summary>
    Public Sub InsertHinkai(ByVal prmHinkai As CsvImport.DataHinkai)
        With prmHinkai
            ' Seq is stored as text, and InputFlg as the text of its integer value; the ten values
            ' follow the column list order.
            mainForm.DB.ExecuteSQL("INSERT INTO DATA_HINKAI (PATIENT_ID, MEAS_DAY, MEAS_TIME, SEQ, GLUCOSE, MEAL, MARK, SAVE_DAY, SAVE_TZ, INPUT_FLG) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                   New Object() {.PatientId, .MeasDay, .MeasTime, CStr(.Seq), .Glucose, .Meal, .Mark, .SaveDay, .Save_Tz, CStr(CInt(.InputFlg))})
        End With
    End Sub

#End Region

#Region "時間帯(INF_TIMEZONE)"

    ''' <summary>
    ''' 患者の時間帯(ZONE_01～ZONE_08の開始時刻HHmm)
    ''' </summary>
    Public Function GetTimezoneInfo(ByVal prmPatientId As String) As DataTable
        ' Returns every row for the patient, or an empty table when none is registered.
        Return mainForm.DB.GetDataTable("SELECT * FROM INF_TIMEZONE WHERE PATIENT_ID = ?", New Object() {prmPatientId})
    End Function

#End Region

End Module
