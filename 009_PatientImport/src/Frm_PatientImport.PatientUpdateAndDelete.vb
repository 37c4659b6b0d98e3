' Handles the database side of a patient import: it adds a patient to INF_PATIENT, updates
' INF_PATIENT and a second patient table from the shared import records, and removes a patient's
' rows when no specimen data exists. It also keeps a monthly log of deleted discharged patients
' and prunes old log folders. Each method reads patient data from the form-wide records
' G_PatientInf or P_PatientKarte and changes them in place. The module fields mstrName and
' mstrNameKana are read by UpdateInf_PatientData and overwritten by UpdateKarte_PatientData, so
' the result of one depends on whether the other ran first.
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports PatientImport.Common

#Region " Frm_PatientImport "

Partial Public Class Frm_PatientImport
    Inherits Form

    '================================================================================================
    '定数定義
    '================================================================================================
    '================================================================================================
    'モジュール変数定義
    '================================================================================================
    '================================================================================================
    'モジュール変数定義
    '================================================================================================

    '------------------------------------------------------------.
    '   機能        INF_PATIENTテーブルInsert処理
    '   返り値      True  : 処理成功
    '               False : 処理失敗
    '   機能説明    
    '   備考        
    '------------------------------------------------------------'
    Private Function InsertInf_PatientData(ByRef strError As String) As Boolean

        '変数定義
        Dim strSQL As String = String.Empty                                  'SQL文格納用

        ' Runs only when INF_PATIENT has no row for G_PatientInf.ID; it normalizes the shared
        ' record and hands it to BCRDataModel for registration. Returns True when the row already
        ' exists (nothing is written) or registration succeeds; returns False with strError filled
        ' on failure.
        strError = String.Empty
        Dim temp As String = String.Empty
        Dim strRoomNo As String = String.Empty

        Try
            'INF_PATIENTテーブル存在チェック 
            strSQL = " SELECT * FROM INF_PATIENT"                       'INF_PATIENT
            ' Single quotes in the ID are doubled so the value stays inside the SQL string
            ' literal, e.g. O'Neil becomes O''Neil.
            strSQL += " WHERE PATIENT_ID = '" & Replace(G_PatientInf.ID, "'", "''") & "'"    '患者ID

            ' An existing row is not treated as an error; the method falls through to Return True
            ' without touching the database.
            If _dbSS.GetDataTable(strSQL, False).Rows.Count() = 0 Then

                '存在しない場合 

                'バインド変数格納

                With G_PatientInf

                    'ｶﾅ氏名・氏名が未入力の場合は補正
                    '1.ｶﾅ氏名あり、氏名なし → ｶﾅ氏名をDB登録
                    '2.ｶﾅ氏名なし、氏名あり → 氏名をDB登録
                    '3.ｶﾅ氏名なし、氏名なし → 未登録をDB登録
                    If .NameKana = String.Empty And .NM = String.Empty Then

                        '1.ｶﾅ氏名なし、氏名なしの場合
                        .NameKana = MC_KANA_DEFAULT
                        ' Both names empty: each gets its placeholder constant so neither column
                        ' is stored blank.
                        .NM = MC_NAME_DEFAULT

                    ElseIf .NameKana <> String.Empty And .NM = String.Empty Then
                        '1.ｶﾅ氏名あり、氏名なしの場合
                        .NameKana = LeftVB6(.NameKana, MC_MAXLEN_KANA)
                        ' Kana present, name empty: the name is copied from the already-trimmed
                        ' kana and cut to MC_MAXLEN_NAME, so both columns hold the kana text.
                        .NM = LeftVB6(.NameKana, MC_MAXLEN_NAME)

                    ElseIf .NameKana = String.Empty And .NM <> String.Empty Then
                        '2.ｶﾅ氏名なし、氏名ありの場合
                        .NameKana = MC_KANA_DEFAULT
                        ' Name present, kana empty: the kana gets its placeholder and the name is
                        ' only cut to length.
                        .NM = LeftVB6(.NM, MC_MAXLEN_NAME)

                    Else
                        '3.ｶﾅ氏名あり、氏名ありの場合
                        .NameKana = LeftVB6(.NameKana, MC_MAXLEN_KANA)
                        .NM = LeftVB6(.NM, MC_MAXLEN_NAME)
                    End If

                    '文字列の長さが規定をオーバーするケース
                    .Byoto_Cd = LeftVB6(.Byoto_Cd, MC_MAXLEN_BYOTO)
                    ' LeftVB6 cuts each field to its column limit; shorter values pass through
                    ' unchanged.
                    .Room_No = LeftVB6(.Room_No, MC_MAXLEN_ROOM)

                    'DateTime型への変換エラーを防ぐ
                    .Birthday = Replace(.Birthday, "/", "")
                    ' Separators are stripped so dates reach the database as plain digits, e.g.
                    ' 2001/02/03 becomes 20010203.
                    .Nyuin_Date = Replace(.Nyuin_Date, "/", "")
                    .Taiin_Date = Replace(.Taiin_Date, "/", "")
                    ' Last access time loses "/", ":" and spaces in three passes, e.g. 2001/02/03
                    ' 04:05:06 becomes 20010203040506.
                    .Last_Access_Datetime = Replace(.Last_Access_Datetime, "/", "")
                    .Last_Access_Datetime = Replace(.Last_Access_Datetime, ":", "")
                    .Last_Access_Datetime = Replace(.Last_Access_Datetime, " ", "")

                    'DB登録時のテーブル使用個所を見直し
                    Dim lngPatientRec As DataPatientDao.DataPatient = New DataPatientDao.DataPatient()
                    ' The default record created above is replaced by the one GetLightPatientRec
                    ' returns; every field the insert needs is then overwritten from the shared
                    ' record.
                    lngPatientRec = DataPatientDao.GetLightPatientRec(.ID)

                    lngPatientRec.PatientID = .ID                            'PATIENT_ID
                    lngPatientRec.PatientNm = .NM                            'PATIENT_NM
                    lngPatientRec.NameKana = .NameKana
                    lngPatientRec.NameKanji = .NM
                    lngPatientRec.Seibetu = .Seibetsu                'SEIBETU


                    lngPatientRec.Birthday = .Birthday               'BIRTHDAY
                    ' The save time is the current clock time in MC_YYYYMMDDHHMMSS14 format, not a
                    ' value from the import.
                    lngPatientRec.SaveDateTime = Format(Now, MC_YYYYMMDDHHMMSS14)
                    lngPatientRec.LastAccessDateTime = .Last_Access_Datetime
                    lngPatientRec.NyuinDate = .Nyuin_Date            'NYUIN_DATE
                    lngPatientRec.TaiinDate = .Taiin_Date            'TAIIN_DATE
                    lngPatientRec.ByotoCode = .Byoto_Cd            'BYOTO_CODE
                    lngPatientRec.RoomNo = .Room_No                'ROOM_NO

                    'INF_PATIENT・INF_TIMEZONE・INF_CONFIG追加
                    Dim bcr As BCRDataModel = New BCRDataModel(_dbSS)
                    ' DataRegistInit performs the actual writes; judging by the error text it
                    ' covers INF_PATIENT, INF_CONFIG and INF_TIMEZONE. Its ErrorMsg is appended to
                    ' strError.
                    If Not bcr.DataRegistInit(G_PatientInf.ID, lngPatientRec) Then
                        strError = "Unable to add INF_PATIENT・INF_CONFIG・INF_TIMEZONE." & Space(1) & bcr.ErrorMsg
                        Return False
                    End If

                    bcr = Nothing

                End With

            End If

            Return True

        Catch ex As Exception
            ' Any exception is reported through both strError and the local log before returning
            ' False.
            strError = ex.Message
            Call Common.Log.Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message, False)
            Return False
        End Try

    End Function

    '------------------------------------------------------------.
    '   機能        INF_PATIENTテーブルUpdate処理
    '   返り値      True  : 処理成功
    '               False : 処理失敗
    '   機能説明    LastAccessYYYY09ファイルを元にINF_PATIENTテーブルの更新を行う
    '   備考        
    '------------------------------------------------------------'
    Public Function UpdateInf_PatientData(ByRef strError As String, ByVal strFileName As String) As Boolean

        '変数定義
        Dim strSQL As String = String.Empty                                   'SQL文格納用

        ' Rewrites an existing INF_PATIENT row from G_PatientInf, merging names so that stored
        ' real names are not replaced by placeholders. When no row exists, strError is set to "No
        ' data to update" but the function still returns True.
        strError = String.Empty
        Dim blnNameKanji As Boolean = False
        Dim blnNameKana As Boolean = False

        Dim myInfPatient As String = String.Empty
        Dim myNameKana As String = String.Empty
        Dim myNameKanji As String = String.Empty


        Try
            'INF_PATIENTテーブル存在チェック
            strSQL = " SELECT * FROM INF_PATIENT"                       'INF_PATIENT
            strSQL += " WHERE PATIENT_ID = '" & Replace(G_PatientInf.ID, "'", "''") & "'"    '患者ID


            ' Only an existing patient is updated; the else branch handles the missing case
            ' without inserting.
            If _dbSS.GetDataTable(strSQL, False).Rows.Count() > 0 Then

                '存在する場合 

                'バインド変数格納

                With G_PatientInf
                    '■　修正内容の確認　■
                    '  1.INF_PATIENT_のデータ（更新引数）が「未登録」である。
                    '  2.INF_PATIENTから取得したデータが「未登録以外」である。
                    '  　→すべて「未登録」であれば、INF_PATIENT_を取得してUPDATE文を発行している。
                    '  　　（発行されるUPDATE文は、すべての列に対して行われる）
                    '  　→一つでも「未登録以外」が存在すれば、INF_PATIENTを取得してUPDATE文を発行する。
                    '  　　（発行されるUPDATE文は、「未登録以外」のみに対して行われる）

                    '  　　上記の処理では、導入後のマスタ上「PATIENT_NM」「NAME_KANA」のみが「未登録」であった場合に
                    '  　　他の列の内容は空のままで保留され、「未登録」のまま放置される。
                    '  　　よって、下の処理を追記する。
                    myInfPatient = String.Empty
                    myNameKana = String.Empty
                    myNameKanji = String.Empty

                    ' Each stored name is read by running the same SELECT again and taking its
                    ' first row; NullConvert turns database nulls into strings before the
                    ' comparisons below.
                    myInfPatient = NullConvert(_dbSS.GetDataTable(strSQL, False).Rows(0)("PATIENT_NM"))
                    myNameKana = NullConvert(_dbSS.GetDataTable(strSQL, False).Rows(0)("NAME_KANA"))
                    myNameKanji = NullConvert(_dbSS.GetDataTable(strSQL, False).Rows(0)("NAME_KANJI"))

                    'ｶﾅ氏名・氏名が未入力の場合は補正
                    '1.ｶﾅ氏名あり、氏名なし → ｶﾅ氏名をDB登録
                    '2.ｶﾅ氏名なし、氏名あり → 氏名をDB登録
                    '3.ｶﾅ氏名なし、氏名なし → 未登録をDB登録
                    If .NameKana = String.Empty And .NM = String.Empty Then

                        '1.ｶﾅ氏名なし、氏名なしの場合
                        .NameKana = MC_KANA_DEFAULT
                        .NM = MC_NAME_DEFAULT
                        ' The flags mark which incoming names are placeholders. Both are True only
                        ' when both incoming names were empty; kana alone is True when only the
                        ' kana was empty.
                        blnNameKanji = True
                        blnNameKana = True

                    ElseIf .NameKana <> String.Empty And .NM = String.Empty Then
                        '1.ｶﾅ氏名あり、氏名なしの場合
                        .NameKana = LeftVB6(.NameKana, MC_MAXLEN_KANA)
                        .NM = LeftVB6(.NameKana, MC_MAXLEN_NAME)
                        blnNameKanji = False
                        blnNameKana = False

                    ElseIf .NameKana = String.Empty And .NM <> String.Empty Then
                        '2.ｶﾅ氏名なし、氏名ありの場合
                        .NameKana = MC_KANA_DEFAULT
                        .NM = LeftVB6(.NM, MC_MAXLEN_NAME)
                        blnNameKanji = False
                        blnNameKana = True

                    Else
                        '3.ｶﾅ氏名あり、氏名ありの場合
                        .NameKana = LeftVB6(.NameKana, MC_MAXLEN_KANA)
                        .NM = LeftVB6(.NM, MC_MAXLEN_NAME)
                        blnNameKanji = False
                        blnNameKana = False
                    End If

                    '文字列の長さが規定をオーバーするケース
                    .Byoto_Cd = LeftVB6(.Byoto_Cd, MC_MAXLEN_BYOTO)
                    .Room_No = LeftVB6(.Room_No, MC_MAXLEN_ROOM)

                    'DateTime型への変換エラーを防ぐ
                    .Birthday = Replace(.Birthday, "/", "")
                    .Nyuin_Date = Replace(.Nyuin_Date, "/", "")
                    .Taiin_Date = Replace(.Taiin_Date, "/", "")
                    .Last_Access_Datetime = Replace(.Last_Access_Datetime, "/", "")
                    .Last_Access_Datetime = Replace(.Last_Access_Datetime, ":", "")
                    .Last_Access_Datetime = Replace(.Last_Access_Datetime, " ", "")

                    ' Or and OrElse share one precedence level and are evaluated left to right, so
                    ' a stored name is kept only when it is non-empty, not the placeholder, and
                    ' the incoming name is a placeholder. Example: stored NAME_KANA "ﾔﾏﾀﾞ",
                    ' incoming kana empty → blnNameKana True → stored kana kept; stored kana empty
                    ' → placeholder written.
                    If myInfPatient = "" OrElse myInfPatient = MC_NAME_DEFAULT Or blnNameKanji = False Then
                        myInfPatient = .NM
                    End If
                    If myNameKana = "" OrElse myNameKana = MC_KANA_DEFAULT Or blnNameKana = False Then
                        myNameKana = .NameKana
                    End If
                    If myNameKanji = "" OrElse myNameKanji = MC_NAME_DEFAULT Or blnNameKanji = False Then
                        myNameKanji = .NM
                    End If

                    '患者マスタに登録するデータもExcelから取り込む
                    '■　修正内容の確認　■
                    '　　追加された引数mstr〜→STIMULUS.mdb〜ExcelからGetした値
                    If mstrName <> String.Empty Then

                        ' When the merged value is still the placeholder, the value from mstrName
                        ' is used instead, provided it is non-empty.
                        If myInfPatient = MC_NAME_DEFAULT Then
                            myInfPatient = mstrName
                        End If

                    End If

                    If mstrNameKana <> String.Empty Then

                        If myNameKana = MC_KANA_DEFAULT Then
                            myNameKana = mstrNameKana
                        End If

                    End If

                    If mstrName <> String.Empty Then

                        ' NAME_KANJI falls back to mstrName as well, not to mstrNameKanji.
                        If myNameKanji = MC_NAME_DEFAULT Then
                            myNameKanji = mstrName
                        End If

                    End If


                    'INF_PATIENTテーブルUpdate文作成
                    strSQL = "UPDATE INF_PATIENT"
                    strSQL += "  SET "
                    ' GetStringDBConvert builds the quoted literal for the current database type;
                    ' the later date and sex fields are wrapped in quotes here and passed through
                    ' ConvertStrTrim.
                    strSQL += "  PATIENT_NM = " & Common.Text.GetStringDBConvert(myInfPatient, _dbSS.GetDBType()) & ","                     'PATIENT_NM
                    strSQL += "  NAME_KANA = " & Common.Text.GetStringDBConvert(myNameKana, _dbSS.GetDBType()) & ","                     'NAME_KANA
                    strSQL += "  NAME_KANJI = " & Common.Text.GetStringDBConvert(myNameKanji, _dbSS.GetDBType()) & ","                     'NAME_KANJI
                    strSQL += "  SEIBETU = " & " '" & _dbSS.ConvertStrTrim(.Seibetsu) & "',"                     'SEIBETU
                    'DateTime型への変換エラーを防ぐ
                    strSQL += "  BIRTHDAY = " & " '" & _dbSS.ConvertStrTrim(.Birthday) & "',"                     'BIRTHDAY
                    strSQL += "  NYUIN_DATE = " & " '" & _dbSS.ConvertStrTrim(.Nyuin_Date) & "',"                     'NYUIN_DATE
                    strSQL += "  TAIIN_DATE = " & " '" & _dbSS.ConvertStrTrim(.Taiin_Date) & "',"                     'TAIIN_DATE
                    strSQL += "  BYOTO_CODE = " & " " & Common.Text.GetStringDBConvert(.Byoto_Cd, _dbSS.GetDBType()) & ","                     'BYOTO_CODE
                    ' ROOM_NO has no trailing comma because the optional LAST_ACCESS_DATETIME
                    ' clause below starts with its own comma.
                    strSQL += "  ROOM_NO = " & " " & Common.Text.GetStringDBConvert(.Room_No, _dbSS.GetDBType()) & ""                     'ROOM_NO

                    ' An empty last access time leaves the column's current value untouched.
                    If (.Last_Access_Datetime <> String.Empty) Then
                        strSQL += ", LAST_ACCESS_DATETIME = " & " '" & _dbSS.ConvertStrTrim(.Last_Access_Datetime) & "'"
                    End If

                    strSQL += " WHERE"
                    strSQL += "  PATIENT_ID = " & " '" & Replace(.ID, "'", "''") & "'"                     'PATIENT_ID

                End With

                ' A failed UPDATE returns False with a fixed message; ExecuteSQL gives no further
                ' detail here.
                If Not _dbSS.ExecuteSQL(strSQL) Then
                    strError = "Unable to update INF_PATIENT."
                    Return False
                End If

            Else
                strError = "No data to update"
            End If
            ' Reached both after a successful update and when the patient was missing.
            UpdateInf_PatientData = True
        Catch ex As Exception
            ' On exception the message and the import file name go to the local log; strError
            ' keeps whatever it held before the exception.
            Call Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message & " FILE:" & strFileName & "")
            UpdateInf_PatientData = False
        End Try

    End Function

    '------------------------------------------------------------.
    '   機能        患者テーブルUpdate処理
    '   返り値      True  : 処理成功
    '               False : 処理失敗
    '   機能説明    患者基本情報を元に患者テーブルの更新を行う
    '   備考        
    '------------------------------------------------------------'
    Public Function UpdateKarte_PatientData(ByRef strError As String, ByVal strFileName As String) As Boolean

        '変数定義
        Dim strSQL As String = String.Empty                                  'SQL文格納用

        ' Applies the same name and field normalization to P_PatientKarte and writes the result to
        ' the table named in mstrTableName through _dbMdb. Returns ExecuteSQL's result; strError
        ' is cleared here and not filled on failure.
        strError = String.Empty
        Dim blnNameKanji As Boolean = False
        Dim blnNameKana As Boolean = False

        Try

            ' Fields of P_PatientKarte are trimmed and reformatted in place, so later readers of
            ' that record see the normalized values.
            With P_PatientKarte

                'ｶﾅ氏名・氏名が未入力の場合は補正
                '1.ｶﾅ氏名あり、氏名なし → ｶﾅ氏名をDB登録
                '2.ｶﾅ氏名なし、氏名あり → 氏名をDB登録
                '3.ｶﾅ氏名なし、氏名なし → 未登録をDB登録
                If .NameKana = String.Empty And .NM = String.Empty Then

                    '1.ｶﾅ氏名なし、氏名なしの場合
                    .NameKana = MC_KANA_DEFAULT
                    .NM = MC_NAME_DEFAULT
                    ' Flags follow the same pattern as in UpdateInf_PatientData: True means the
                    ' incoming name became a placeholder.
                    blnNameKanji = True
                    blnNameKana = True

                ElseIf .NameKana <> String.Empty And .NM = String.Empty Then
                    '1.ｶﾅ氏名あり、氏名なしの場合
                    .NameKana = LeftVB6(.NameKana, MC_MAXLEN_KANA)
                    .NM = LeftVB6(.NameKana, MC_MAXLEN_NAME)
                    blnNameKanji = False
                    blnNameKana = False


                ElseIf .NameKana = String.Empty And .NM <> String.Empty Then
                    '2.ｶﾅ氏名なし、氏名ありの場合
                    .NameKana = MC_KANA_DEFAULT
                    .NM = LeftVB6(.NM, MC_MAXLEN_NAME)
                    blnNameKanji = False
                    blnNameKana = True

                Else
                    '3.ｶﾅ氏名あり、氏名ありの場合
                    .NameKana = LeftVB6(.NameKana, MC_MAXLEN_KANA)
                    .NM = LeftVB6(.NM, MC_MAXLEN_NAME)
                    blnNameKanji = False
                    blnNameKana = False
                End If


                '文字列の長さが規定をオーバーするケース
                .Byoto_Cd = LeftVB6(.Byoto_Cd, MC_MAXLEN_BYOTO)
                .Room_No = LeftVB6(.Room_No, MC_MAXLEN_ROOM)

                'DateTime型への変換エラーを防ぐ
                .Birthday = Replace(.Birthday, "/", "")
                .Nyuin_Date = Replace(.Nyuin_Date, "/", "")
                .Taiin_Date = Replace(.Taiin_Date, "/", "")
                .Last_Access_Datetime = Replace(.Last_Access_Datetime, "/", "")
                .Last_Access_Datetime = Replace(.Last_Access_Datetime, ":", "")
                .Last_Access_Datetime = Replace(.Last_Access_Datetime, " ", "")

                ' Unlike UpdateInf_PatientData, the merge writes into the module fields
                ' themselves, so mstrName and mstrNameKana change for any method that reads them
                ' afterwards, including UpdateInf_PatientData.
                If mstrName = "" OrElse mstrName = MC_NAME_DEFAULT Or blnNameKanji = False Then
                    mstrName = .NM
                End If
                If mstrNameKana = "" OrElse mstrNameKana = MC_KANA_DEFAULT Or blnNameKana = False Then
                    mstrNameKana = .NameKana
                End If
                If mstrNameKanji = "" OrElse mstrNameKanji = MC_NAME_DEFAULT Or blnNameKanji = False Then
                    mstrNameKanji = .NM
                End If

                '使用テーブルがEASCKJ_EATBKJの時、SQLエラー「更新できるのは直接または結合テーブルだけです。」が発生するため処理除外
                If mstrTableName = MC_EASCKJ_EATBKJ Then

                    ' For the EASCKJ_EATBKJ table the UPDATE is skipped and True is returned,
                    ' because, per the existing comment, the database rejects updates on it. The
                    ' module name fields above have already been changed by then.
                    UpdateKarte_PatientData = True
                    Exit Function

                End If

                'テーブルUpdate文作成
                strSQL = "UPDATE " & mstrTableName
                ' The table name is concatenated unquoted, so mstrTableName must hold a valid
                ' table name before this runs.
                strSQL += "  SET "
                strSQL += "  PATIENT_NM = " & Common.Text.GetStringDBConvert(mstrName, _dbMdb.GetDbType()) & ","                     'PATIENT_NM
                strSQL += "  NAME_KANA = " & Common.Text.GetStringDBConvert(mstrNameKana, _dbMdb.GetDbType()) & ","                     'NAME_KANA
                strSQL += "  NAME_KANJI = " & Common.Text.GetStringDBConvert(mstrNameKanji, _dbMdb.GetDbType()) & ","                     'NAME_KANJI
                strSQL += "  SEIBETU = " & " '" & _dbMdb.ConvertStrTrim(.Seibetsu) & "',"                     'SEIBETU
                strSQL += "  BIRTHDAY = " & " '" & _dbMdb.ConvertStrTrim(.Birthday) & "',"                     'BIRTHDAY
                strSQL += "  NYUIN_DATE = " & " '" & _dbMdb.ConvertStrTrim(.Nyuin_Date) & "',"                     'NYUIN_DATE
                strSQL += "  TAIIN_DATE = " & " '" & _dbMdb.ConvertStrTrim(.Taiin_Date) & "',"                     'TAIIN_DATE
                strSQL += "  BYOTO_CODE = " & " " & Common.Text.GetStringDBConvert(.Byoto_Cd, _dbMdb.GetDbType()) & ","                     'BYOTO_CODE
                strSQL += "  ROOM_NO = " & " " & Common.Text.GetStringDBConvert(.Room_No, _dbMdb.GetDbType()) & ","                     'ROOM_NO
                ' Records which terminal and when, using the global terminal name and the module
                ' timestamp mstrNow rather than the current clock.
                strSQL += "  UPDATE_PCNAME = " & " '" & _dbMdb.ConvertStrTrim(Global_Variable.G_GTermName) & "',"                     'UPDATE_PCNAME
                strSQL += "  UPDATE_DATETIME = " & " '" & _dbMdb.ConvertStrTrim(mstrNow) & "'"                     'UPDATE_DATETIME
                ' As in the INF_PATIENT update, a blank last access time is left out so the stored
                ' value is kept.
                If (.Last_Access_Datetime <> String.Empty) Then
                    strSQL += " ,LAST_ACCESS_DATETIME = " & " '" & _dbMdb.ConvertStrTrim(.Last_Access_Datetime) & "'"
                End If
                strSQL += " WHERE"
                strSQL += "  PATIENT_ID = " & " '" & Replace(.ID, "'", "''") & "'"                     'PATIENT_ID

            End With

            ' The second argument False is passed through to ExecuteSQL; the Boolean result
            ' becomes the function result directly.
            UpdateKarte_PatientData = _dbMdb.ExecuteSQL(strSQL, False)

        Catch ex As Exception
            ' Exceptions are logged with the file name and turned into False.
            Call Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message & " FILE:" & strFileName & "")
            UpdateKarte_PatientData = False
        End Try

    End Function

    '------------------------------------------------------------.
    '   機能        患者マスタ削除処理
    '   返り値      True  : 処理成功
    '               False : 処理失敗
    '   機能説明    
    '   備考        
    '------------------------------------------------------------'
    Private Function DeletePatientData(ByRef strError As String) As Boolean

        '変数定義
        Dim strSQL As String = String.Empty                                  'SQL文格納用
        Dim intHinkaiCnt As Integer
        Dim intPoctCnt As Integer
        Dim strPatientID As String
        Dim blnRet As Boolean

        ' Deletes a patient from seven patient-related tables only when DATA_HINKAI and
        ' DATA_POCT_UNREGIST hold no rows for the patient. When specimen rows exist nothing is
        ' deleted and the result is still True.
        strError = String.Empty

        ' The ID is quote-escaped once and reused in every statement below.
        strPatientID = Replace(G_PatientInf.ID, "'", "''")
        intHinkaiCnt = 0
        intPoctCnt = 0

        Try

            'データ存在有無チェック(DATA_HINKAI)
            strSQL = " SELECT * FROM DATA_HINKAI"
            strSQL = strSQL & " WHERE PATIENT_ID = '" & strPatientID & "'"
            ' Row counts serve as existence checks; any row in either table keeps the patient.
            intHinkaiCnt = _dbSS.GetDataTable(strSQL, False).Rows.Count()

            'データ存在有無チェック(DATA_POCT_UNREGIST)
            strSQL = " SELECT * FROM DATA_POCT_UNREGIST"
            strSQL = strSQL & " WHERE PATIENT_ID = '" & strPatientID & "'"
            intPoctCnt = _dbSS.GetDataTable(strSQL, False).Rows.Count()

            '検体データが存在しない場合
            If (intHinkaiCnt + intPoctCnt) = 0 Then

                'INF_PATIENT
                strSQL = " DELETE FROM INF_PATIENT"
                strSQL = strSQL & " WHERE PATIENT_ID = '" & strPatientID & "'"
                ' Deletes run in a fixed order and the first failed ExecuteSQL returns False at
                ' once, leaving strError empty and skipping the remaining tables.
                blnRet = _dbSS.ExecuteSQL(strSQL)
                If blnRet = False Then
                    Return False
                End If

                'INF_TIMEZONE
                strSQL = " DELETE FROM INF_TIMEZONE"
                strSQL = strSQL & " WHERE PATIENT_ID = '" & strPatientID & "'"
                blnRet = _dbSS.ExecuteSQL(strSQL)
                If blnRet = False Then
                    Return False
                End If

                'INF_CONFIG
                strSQL = " DELETE FROM INF_CONFIG"
                strSQL = strSQL & " WHERE PATIENT_ID = '" & strPatientID & "'"
                blnRet = _dbSS.ExecuteSQL(strSQL)
                If blnRet = False Then
                    Return False
                End If

                'INF_EXERCISE_HIKAKU
                strSQL = " DELETE FROM INF_EXERCISE_HIKAKU"
                strSQL = strSQL & " WHERE PATIENT_ID = '" & strPatientID & "'"
                blnRet = _dbSS.ExecuteSQL(strSQL)
                If blnRet = False Then
                    Return False
                End If

                'INF_LOCK_PATIENT
                strSQL = " DELETE FROM INF_LOCK_PATIENT"
                strSQL = strSQL & " WHERE PATIENT_ID = '" & strPatientID & "'"
                blnRet = _dbSS.ExecuteSQL(strSQL)
                If blnRet = False Then
                    Return False
                End If

                'DATA_AUTO_PRINT
                strSQL = " DELETE FROM DATA_AUTO_PRINT"
                strSQL = strSQL & " WHERE PATIENT_ID = '" & strPatientID & "'"
                blnRet = _dbSS.ExecuteSQL(strSQL)
                If blnRet = False Then
                    Return False
                End If

                'INF_GRAPH_JK_TZ
                strSQL = " DELETE FROM INF_GRAPH_JK_TZ"
                strSQL = strSQL & " WHERE PATIENT_ID = '" & strPatientID & "'"
                blnRet = _dbSS.ExecuteSQL(strSQL)
                If blnRet = False Then
                    Return False
                End If

            End If

            ' True covers both the full deletion and the skip because specimen data exists.
            DeletePatientData = True

        Catch ex As Exception
            ' Only exceptions fill strError; failed statements above do not.
            strError = ex.Message
            Call Common.Log.Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message, False)
            DeletePatientData = False
        End Try

    End Function

    '------------------------------------------------------------.
    '   機能        退院患者削除Log追加
    '   返り値      なし
    '   機能説明    
    '   備考        
    '------------------------------------------------------------'
    Public Sub AddDeleteInfoLog(ByVal prmPatientId As String, ByVal prmTaiinDate As String)

        Try

            ' Log root is the executable's folder plus the two log path constants; files go under
            ' yyyy\MM subfolders below it.
            Dim saveDirPath = Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) & MC_LOCAL_LOG & MC_LOCAL_DEL_LOG
            Dim strYYYY As String = Now.ToString("yyyy")
            Dim strMM As String = Now.ToString("MM")
            Dim saveDirYYYY As String = saveDirPath & "" & strYYYY & "\"
            Dim saveDirMM As String = saveDirYYYY & "" & strMM & "\"
            ' File name is year and month joined plus MC_EXT_LOG, so every entry of one month goes
            ' into one file, e.g. folder 03 holds yyyy03 followed by the extension.
            Dim fileName As String = saveDirMM & strYYYY & strMM & MC_EXT_LOG

            ' ログフォルダが存在しない場合はフォルダ作成
            If Not Directory.Exists(saveDirPath) Then
                ' Each level is checked and created in turn; creating an existing folder is
                ' skipped.
                Directory.CreateDirectory(saveDirPath)
            End If

            ' ログフォルダYYYY が存在しない場合はフォルダ作成
            If Not Directory.Exists(saveDirYYYY) Then
                Directory.CreateDirectory(saveDirYYYY)
            End If

            ' ログフォルダMM が存在しない場合はフォルダ作成
            If Not Directory.Exists(saveDirMM) Then
                Directory.CreateDirectory(saveDirMM)
            End If

            ' ログ出力
            Dim strLog As String = "[" & Now.ToString(MC_YYYYMMDDHHMMSS) & "] " & prmPatientId & "," & prmTaiinDate
            ' Opens the file in append mode with UTF-8 and adds one line per call: the bracketed
            ' current timestamp, then the patient ID and discharge date separated by a comma.
            Using sw As IO.StreamWriter = New IO.StreamWriter(fileName, True, System.Text.Encoding.UTF8)
                sw.WriteLine(strLog)
            End Using

        Catch ex As Exception
            ' Failures are only written to the warning log; the caller is not informed.
            Output_LocalWarnLogMsg("AddDeleteInfoLog Error:" & ex.Message & " Patient ID:" & prmPatientId & " Date of discharge:" & prmTaiinDate)
        End Try

    End Sub

    '------------------------------------------------------------.
    '   機能        退院患者削除Log削除
    '   返り値      なし
    '   機能説明    
    '   備考        
    '------------------------------------------------------------'
    Private Sub DelDeleteInfoLog()

        '1年前の年.月を取得
        Dim b1YearsAgoYYYY As String
        ' Removes deletion-log folders older than one year, using the yyyy\MM layout written by
        ' AddDeleteInfoLog. The cutoff year and month both come from the date one year before now.
        Dim b1YearsAgoMM As String
        b1YearsAgoYYYY = Now.AddYears(-1).ToString("yyyy")
        b1YearsAgoMM = Now.AddYears(-1).ToString("MM")

        '----Log保持期間(12ヶ月)を超過した履歴情報を削除（年.月のフォルダを削除）----
        Dim saveDirPath = Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) & MC_LOCAL_LOG & MC_LOCAL_DEL_LOG
        ' With no log root there is nothing to prune.
        If Not Directory.Exists(saveDirPath) Then
            Return
        End If

        Dim dirYYYY As String
        Dim dirName As String
        Dim dirYYYYArr() As String

        For Each dirYYYY In Directory.GetDirectories(saveDirPath)
            Try
                dirYYYYArr = Split(dirYYYY, Path.DirectorySeparatorChar)
                ' The folder's last path segment is compared as a string; with four-digit years
                ' this gives numeric order. Example: cutoff year 2022 → folder 2021 is deleted
                ' with all contents, 2022 is checked month by month, 2023 is kept.
                dirName = dirYYYYArr(UBound(dirYYYYArr))
                '年
                If dirName < b1YearsAgoYYYY Then
                    '1年前よりも古い年のフォルダは削除
                    Directory.Delete(dirYYYY, True)
                ElseIf dirName = b1YearsAgoYYYY Then
                    '1年前の年と同じ場合は月を確認
                    For Each dirMM As String In Directory.GetDirectories(dirYYYY)
                        Try
                            dirYYYYArr = Split(dirMM, Path.DirectorySeparatorChar)
                            dirName = dirYYYYArr(UBound(dirYYYYArr))
                            ' Within the cutoff year only months before the cutoff month are
                            ' removed; with cutoff month 05, folders 01 to 04 go and 05 to 12
                            ' stay, since MM names are two digits.
                            If dirName < b1YearsAgoMM Then
                                '1年前よりも古い月のフォルダは削除
                                Directory.Delete(dirMM, True)
                            End If
                        Catch ex As Exception
                            ' A failure on one month folder ends that year's month loop and passes
                            ' to the outer handler.
                            Throw ex
                        End Try
                    Next
                End If
            Catch ex As Exception
                ' Errors are logged as warnings and the loop moves on to the next year folder.
                Output_LocalWarnLogMsg("DelDeleteInfoLog Error:" & ex.Message)

            End Try
        Next

    End Sub

End Class

#End Region
