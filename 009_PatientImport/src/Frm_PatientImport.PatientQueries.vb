Option Strict Off
Option Explicit On

Imports PatientImport.Common

Partial Public Class Frm_PatientImport
    Inherits System.Windows.Forms.Form

    '*********************************************************************
    '　機能：データテーブル使用フラグ
    '　入値：なし
    '　出値：なし
    '　備考：
    '*********************************************************************

    Private Function SelectInfPatientDataAll(ByRef strError As String) As Boolean

        ' Loads every INF_PATIENT row through _dbSS into P_dtPatientInfAll, which
        ' GetInfPatientDataByDataTable searches in memory when _IsUseDataTable is set. The result
        ' goes only to the field. strError is never written, and a failure shows only as False
        ' plus a local log line.
        Dim strSQL As String = String.Empty

        Try

            strSQL = " SELECT * FROM INF_PATIENT"

            Dim dt As DataTable = _dbSS.GetDataTable(strSQL, False)

            ' Only a non-empty result replaces the cache. An empty table leaves the field as it
            ' was, so on a first load it stays Nothing and later lookups treat every ID as not
            ' found.
            If dt.Rows.Count > 0 Then
                P_dtPatientInfAll = dt
            Else
                '存在しない時
            End If

            Return True

        Catch ex As Exception
            Output_LocalLogMsg(Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Does the same as the INF_PATIENT loader, but for the table named in mstrTableName through
    ''' _dbMdb, and fills P_dtPatientKarteAll for GetKartePatientDataByDataTable. mstrTableName must
    ''' be set before the call, because it is concatenated straight into the SELECT.
    ''' </summary>
    Private Function SelectKartePatientDataAll(ByRef strError As String) As Boolean

        Dim strSQL As String = String.Empty

        Try

            strSQL = " SELECT * FROM " & mstrTableName

            Dim dt As DataTable = _dbMdb.GetDataTable(strSQL, False)

            ' An empty table keeps the previous cache. A cache that was never filled stays Nothing
            ' and makes every in-memory karte lookup a miss.
            If dt.Rows.Count > 0 Then
                P_dtPatientKarteAll = dt
            Else
                '存在しない時
            End If

            Return True

        Catch ex As Exception
            Output_LocalLogMsg(Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Finds one INF_PATIENT row by PATIENT_ID and returns PATIENT_NM, NAME_KANA and NAME_KANJI
    ''' through the ByRef arguments, with blnExists telling whether a row matched. It returns True
    ''' both on a match and on a miss, and False only when an exception was logged. On a miss the
    ''' three name arguments keep whatever the caller passed in.
    ''' </summary>
    Private Function GetInfPatientDataByDataTable(ByRef strError As String, ByRef blnExists As Boolean, _
                                                  ByVal strPatientId As String, ByRef strName As String, ByRef strNameKana As String, ByRef strNameKanji As String, _
                                                  ByVal strFileName As String) As Boolean

        Dim strSQL As String = String.Empty

        Try
            blnExists = False

            ' With _IsUseDataTable the cached table is filtered. Otherwise a single-row query goes
            ' to _dbSS.
            If _IsUseDataTable Then
                ' A missing cache counts as not found, with no fallback to the database.
                If P_dtPatientInfAll Is Nothing Then
                    Return True
                End If

                ' Single quotes are doubled so an ID such as AB'1 becomes 'AB''1', a valid literal
                ' both in the DataTable filter expression and in the SQL below.
                Dim rows() As DataRow = P_dtPatientInfAll.Select("PATIENT_ID = '" & Replace(strPatientId, "'", "''") & "'")
                If rows.Count > 0 Then
                    ' If several rows share the ID, only the first is read. NullConvert turns DB
                    ' nulls into strings for the ByRef outputs.
                    strName = NullConvert(rows(0)("PATIENT_NM"))
                    strNameKana = NullConvert(rows(0)("NAME_KANA"))
                    strNameKanji = NullConvert(rows(0)("NAME_KANJI"))
                    blnExists = True
                End If

            Else
                strSQL = " SELECT * FROM INF_PATIENT"
                strSQL = strSQL & " WHERE PATIENT_ID = '" & Replace(strPatientId, "'", "''") & "'"

                Dim dt As DataTable = _dbSS.GetDataTable(strSQL, False)

                If dt.Rows.Count > 0 Then
                    strName = NullConvert(dt.Rows(0)("PATIENT_NM"))
                    strNameKana = NullConvert(dt.Rows(0)("NAME_KANA"))
                    strNameKanji = NullConvert(dt.Rows(0)("NAME_KANJI"))
                    blnExists = True
                End If
            End If
            Return True

        Catch ex As Exception
            Output_LocalLogMsg(Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message & " FILE:" & strFileName & "")
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Finds the patient in the karte-side table. Unlike the INF_PATIENT lookup, it writes the
    ''' names into the form fields mstrName, mstrNameKana and mstrNameKanji, which
    ''' UpdateInfPatientData reads later. For MC_EASCKJ_EATBKJ the key is the numeric KJID column
    ''' and the names come from MC_EE_KJNM and MC_EE_KJKNM, with the kanji name copied from the
    ''' plain name. Any other table is keyed by PATIENT_ID and uses the INF_PATIENT column names.
    ''' </summary>
    Private Function GetKartePatientDataByDataTable(ByRef strError As String, ByRef blnExists As Boolean, _
                                                    ByVal strPatientId As String, ByVal strFileName As String) As Boolean

        Dim strSQL As String = String.Empty

        Try
            blnExists = False

            If _IsUseDataTable Then
                ' The in-memory path does not clear the mstrName fields first, so on a miss they
                ' keep values from an earlier lookup. The query path clears them below.
                If P_dtPatientKarteAll Is Nothing Then
                    Return True
                End If

                ' The ID must convert with CDbl. If it does not, the method returns True with
                ' blnExists False. For example, "00123" becomes 123 and matches KJID 123.
                If mstrTableName = MC_EASCKJ_EATBKJ Then
                    Dim dblKJID As Double
                    Try
                        dblKJID = CDbl(strPatientId)
                    Catch ex As Exception
                        '数値に変換出来ない場合
                        Return True
                    End Try

                    ' InvariantCulture keeps "." as the decimal separator in the filter
                    ' expression, whatever the machine's locale, so 12.5 gives "KJID = 12.5".
                    Dim rows() As DataRow = P_dtPatientKarteAll.Select("KJID = " & dblKJID.ToString(System.Globalization.CultureInfo.InvariantCulture) & "")
                    If rows.Count > 0 Then
                        mstrName = NullConvert(rows(0)(MC_EE_KJNM))
                        mstrNameKana = NullConvert(rows(0)(MC_EE_KJKNM))
                        mstrNameKanji = mstrName
                        blnExists = True
                    End If
                Else
                    Dim rows() As DataRow = P_dtPatientKarteAll.Select("PATIENT_ID = '" & Replace(strPatientId, "'", "''") & "'")
                    If rows.Count > 0 Then
                        mstrName = NullConvert(rows(0)("PATIENT_NM"))
                        mstrNameKana = NullConvert(rows(0)("NAME_KANA"))
                        mstrNameKanji = NullConvert(rows(0)("NAME_KANJI"))
                        blnExists = True
                    End If
                End If
            Else
                ' Cleared so that a miss on the query path leaves empty names rather than stale
                ' ones.
                mstrName = String.Empty
                mstrNameKana = String.Empty
                mstrNameKanji = String.Empty
                If mstrTableName = MC_EASCKJ_EATBKJ Then
                    Dim dblKJID As Double
                    ' The Catch filter below swallows an exception only while strSQL is still
                    ' empty, which means it came from CDbl, and treats it as not found. Once the
                    ' SQL is built, a database error reaches the outer Catch and the method
                    ' returns False.
                    Try
                        dblKJID = CDbl(strPatientId)

                        strSQL = " SELECT * FROM " & mstrTableName
                        strSQL = strSQL & " WHERE KJID = " & dblKJID & ""

                        Dim dt As DataTable = _dbMdb.GetDataTable(strSQL, False)

                        If dt.Rows.Count > 0 Then
                            mstrName = NullConvert(dt.Rows(0)(MC_EE_KJNM))
                            mstrNameKana = NullConvert(dt.Rows(0)(MC_EE_KJKNM))
                            mstrNameKanji = mstrName
                            blnExists = True
                        End If

                    Catch ex As Exception When strSQL = String.Empty
                        '数値に変換出来ない場合
                    End Try
                Else
                    ' PATIENT_ID is compared as a quoted string with doubled quotes, as in the
                    ' INF_PATIENT lookup.
                    strSQL = " SELECT * FROM " & mstrTableName
                    strSQL = strSQL & " WHERE PATIENT_ID = '" & Replace(strPatientId, "'", "''") & "'"

                    Dim dt As DataTable = _dbMdb.GetDataTable(strSQL, False)

                    If dt.Rows.Count > 0 Then
                        mstrName = NullConvert(dt.Rows(0)("PATIENT_NM"))
                        mstrNameKana = NullConvert(dt.Rows(0)("NAME_KANA"))
                        mstrNameKanji = NullConvert(dt.Rows(0)("NAME_KANJI"))
                        blnExists = True
                    End If
                End If
            End If

            Return True

        Catch ex As Exception
            Output_LocalLogMsg(Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message & " FILE:" & strFileName & "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Performs the same karte lookup as the query path above, but for P_PatientKarte.ID. It always
    ''' queries _dbMdb, whatever _IsUseDataTable says. Results go to mstrName, mstrNameKana and
    ''' mstrNameKanji, which are cleared first, and to blnExists.
    ''' </summary>
    Public Function SelectKarte_PatientData(ByRef strError As String, ByRef blnExists As Boolean, ByVal strFileName As String) As Boolean

        Dim strSQL As String = String.Empty

        Try

            blnExists = False
            mstrName = String.Empty
            mstrNameKana = String.Empty
            mstrNameKanji = String.Empty

            If mstrTableName = MC_EASCKJ_EATBKJ Then
                Dim dblKJID As Double
                ' A non-numeric ID makes CDbl throw while strSQL is still empty. The filtered
                ' Catch then ends the lookup as not found, and the method still returns True.
                Try
                    dblKJID = CDbl(P_PatientKarte.ID)

                    strSQL = " SELECT * FROM " & mstrTableName
                    strSQL = strSQL & " WHERE KJID = " & dblKJID & ""

                    ' Each GetDataTable call runs the SELECT again. A match therefore costs three
                    ' queries here and four in the PATIENT_ID branch, with every column read from
                    ' a freshly fetched table.
                    If _dbMdb.GetDataTable(strSQL, False).Rows.Count > 0 Then
                        mstrName = NullConvert(_dbMdb.GetDataTable(strSQL, False).Rows(0)(MC_EE_KJNM))
                        mstrNameKana = NullConvert(_dbMdb.GetDataTable(strSQL, False).Rows(0)(MC_EE_KJKNM))
                        mstrNameKanji = mstrName
                        blnExists = True
                    End If

                Catch ex As Exception When strSQL = String.Empty
                    '数値に変換出来ない場合
                End Try
            Else
                strSQL = " SELECT * FROM " & mstrTableName
                ' The ID is quoted with single quotes doubled, so a text key containing an
                ' apostrophe still forms a valid literal.
                strSQL = strSQL & " WHERE PATIENT_ID = '" & Replace(P_PatientKarte.ID, "'", "''") & "'"

                If _dbMdb.GetDataTable(strSQL, False).Rows.Count > 0 Then
                    mstrName = NullConvert(_dbMdb.GetDataTable(strSQL, False).Rows(0)("PATIENT_NM"))
                    mstrNameKana = NullConvert(_dbMdb.GetDataTable(strSQL, False).Rows(0)("NAME_KANA"))
                    mstrNameKanji = NullConvert(_dbMdb.GetDataTable(strSQL, False).Rows(0)("NAME_KANJI"))
                    blnExists = True
                End If
            End If

            Return True

        Catch ex As Exception
            Output_LocalLogMsg(Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message & " FILE:" & strFileName & "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Normalises P_PatientKarte in place (names defaulted or truncated, ward and room cut to
    ''' length, separators stripped from dates), then inserts it into mstrTableName through _dbMdb.
    ''' Because the record is changed in place, callers see the trimmed values afterwards. For
    ''' MC_EASCKJ_EATBKJ the normalisation still happens, but nothing is inserted and True is
    ''' returned.
    ''' </summary>
    Public Function InsertKarte_PatientData(ByRef strError As String, ByVal strFileName As String) As Boolean

        Dim strSQL As String = String.Empty

        ' Cleared at the start. The other methods here leave strError untouched.
        strError = String.Empty

        Try

            '----***----***----***----***----***----***----***----***----***----***
            '2018/04/30 文字数制約対応
            '文字数調整(カナ・漢字)

            With P_PatientKarte
                ' There are four cases, depending on which of kana and name is blank. For example,
                ' with kana "ヤマダ" and an empty NM, the kana is cut to MC_MAXLEN_KANA and NM
                ' receives its first MC_MAXLEN_NAME characters.
                If .NameKana = String.Empty AndAlso .NM = String.Empty Then
                    '両方共ブランクは、カナ氏名を「Not registered」、漢字氏名を「Not registered」にして登録
                    .NameKana = MC_KANA_DEFAULT
                    .NM = MC_NAME_DEFAULT
                ElseIf Not .NameKana = String.Empty AndAlso .NM = String.Empty Then
                    '漢字ブランクは、カナ50以内（先頭から）を抽出し漢字にコピー
                    .NameKana = LeftVB6(.NameKana, MC_MAXLEN_KANA)
                    ' NM is cut from the already-truncated kana, so its length is at most the
                    ' smaller of the two limits.
                    .NM = LeftVB6(.NameKana, MC_MAXLEN_NAME)
                ElseIf .NameKana = String.Empty AndAlso Not .NM = String.Empty Then
                    'カナブランクは、カナ氏名を「Not registered」にして登録
                    .NameKana = MC_KANA_DEFAULT
                    ' Only the kana is replaced by the default. The existing name is kept, cut to
                    ' MC_MAXLEN_NAME.
                    .NM = LeftVB6(.NM, MC_MAXLEN_NAME)
                Else
                    .NameKana = LeftVB6(.NameKana, MC_MAXLEN_KANA)
                    .NM = LeftVB6(.NM, MC_MAXLEN_NAME)
                End If

                .Byoto_Cd = LeftVB6(.Byoto_Cd, MC_MAXLEN_BYOTO)
                .Room_No = LeftVB6(.Room_No, MC_MAXLEN_ROOM)

                ' Slashes are removed, so a value in yyyy/MM/dd form is stored as yyyyMMdd.
                .Birthday = Replace(.Birthday, "/", "")
                .Nyuin_Date = Replace(.Nyuin_Date, "/", "")
                .Taiin_Date = Replace(.Taiin_Date, "/", "")

                ' The three replacements turn yyyy/MM/dd HH:mm:ss into yyyyMMddHHmmss.
                .Last_Access_Datetime = Replace(.Last_Access_Datetime, "/", "")
                .Last_Access_Datetime = Replace(.Last_Access_Datetime, ":", "")
                .Last_Access_Datetime = Replace(.Last_Access_Datetime, " ", "")

                If mstrTableName = MC_EASCKJ_EATBKJ Then
                    Return True
                End If

                ' The column list and the VALUES list must stay in the same order. NAME_KANJI is
                ' filled from .NM, the same value as PATIENT_NM.
                strSQL = "INSERT INTO " & mstrTableName & "("
                'PATIENT_ID, パラメーターNO.1
                strSQL = strSQL & "  PATIENT_ID,"
                'PATIENT_NM, パラメーターNO.2
                strSQL = strSQL & "  PATIENT_NM,"
                'NAME_KANA, パラメーターNO.3
                strSQL = strSQL & "  NAME_KANA,"
                'NAME_KANJI, パラメーターNO.3
                strSQL = strSQL & "  NAME_KANJI,"
                'SEIBETU, パラメーターNO.4
                strSQL = strSQL & "  SEIBETU,"
                'BIRTHDAY, パラメーターNO.5
                strSQL = strSQL & "  BIRTHDAY,"
                'NYUIN_DATE, パラメーターNO.6
                strSQL = strSQL & "  NYUIN_DATE,"
                'TAIIN_DATE, パラメーターNO.7
                strSQL = strSQL & "  TAIIN_DATE,"
                'BYOTO_CODE, パラメーターNO.8
                strSQL = strSQL & "  BYOTO_CODE,"
                'ROOM_NO, パラメーターNO.9
                strSQL = strSQL & "  ROOM_NO,"
                'UPDATE_PCNAME, パラメーターNO.10
                strSQL = strSQL & "  UPDATE_PCNAME,"
                'SAVE_DATETIME, パラメーターNO.11
                strSQL = strSQL & "  SAVE_DATETIME,"
                'UPDATE_DATETIME, パラメーターNO.12
                strSQL = strSQL & "  UPDATE_DATETIME,"
                'LAST_ACCESS_DATETIME, パラメーターNO.13
                strSQL = strSQL & "  LAST_ACCESS_DATETIME"

                ' The ID is quoted with doubled quotes. The names, ward code and room go through
                ' Common.Text.GetStringDBConvert for the _dbMdb database type, which supplies the
                ' whole literal. The other fields are wrapped in quotes around ConvertStrTrim, and
                ' both SAVE_DATETIME and UPDATE_DATETIME get mstrNow.
                strSQL = strSQL & " ) VALUES("
                'PATIENT_ID, パラメーターNO.1
                strSQL = strSQL & " '" & Replace(.ID, "'", "''") & "',"
                'PATIENT_NM, パラメーターNO.2
                strSQL += " " & Common.Text.GetStringDBConvert(.NM, _dbMdb.GetDbType) & ","
                'NAME_KANA, パラメーターNO.3
                strSQL += " " & Common.Text.GetStringDBConvert(.NameKana, _dbMdb.GetDbType) & ","
                'NAME_KANJI, パラメーターNO.3
                strSQL += " " & Common.Text.GetStringDBConvert(.NM, _dbMdb.GetDbType) & ","
                'SEIBETU, パラメーターNO.4
                strSQL += " '" & _dbMdb.ConvertStrTrim(.Seibetsu) & "',"
                'BIRTHDAY, パラメーターNO.5
                strSQL += " '" & _dbMdb.ConvertStrTrim(.Birthday) & "',"
                'NYUIN_DATE, パラメーターNO.6
                strSQL += " '" & _dbMdb.ConvertStrTrim(.Nyuin_Date) & "',"
                'TAIIN_DATE, パラメーターNO.7
                strSQL += " '" & _dbMdb.ConvertStrTrim(.Taiin_Date) & "',"
                'BYOTO_CODE, パラメーターNO.8
                strSQL += " " & Common.Text.GetStringDBConvert(.Byoto_Cd, _dbMdb.GetDbType) & ","
                'ROOM_NO, パラメーターNO.9
                strSQL += " " & Common.Text.GetStringDBConvert(.Room_No, _dbMdb.GetDbType) & ","
                'UPDATE_PCNAME, パラメーターNO.10
                strSQL += " '" & _dbMdb.ConvertStrTrim(G_GTermName) & "',"
                'SAVE_DATETIME, パラメーターNO.11
                strSQL += " '" & _dbMdb.ConvertStrTrim(mstrNow) & "',"
                'UPDATE_DATETIME, パラメーターNO.12
                strSQL += " '" & _dbMdb.ConvertStrTrim(mstrNow) & "',"
                'LAST_ACCESS_DATETIME, パラメーターNO.13
                strSQL = strSQL & " '" & _dbMdb.ConvertStrTrim(.Last_Access_Datetime) & "'"
                strSQL = strSQL & " )"
            End With

            ' The result of ExecuteSQL is the method's result. Exceptions are logged with the file
            ' name, and the method returns False.
            Return _dbMdb.ExecuteSQL(strSQL, False)

        Catch ex As Exception
            Output_LocalLogMsg(Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message & " FILE:" & strFileName & "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Updates the existing INF_PATIENT row for P_PatientKarte.ID with values from G_PatientInf.
    ''' The names written are chosen by combining the stored names, the normalised incoming names
    ''' and any karte names left in mstrName by an earlier lookup. If no row exists, nothing is
    ''' written (there is no insert) and True is returned.
    ''' </summary>
    Public Function UpdateInfPatientData(ByRef strError As String, ByVal strFileName As String) As Boolean

        Dim strSQL As String = String.Empty

        'カナ・漢字変換防止の為
        'すべての変換はFalseでスタート　2018/06/27
        Dim G_ChangeFLGKanji As Boolean = False 'カナ・漢字変換防止用
        Dim G_ChangeFLGKana As Boolean = False 'カナ・漢字変換防止用

        ' Set by GetInfPatientDataByDataTable. It decides whether any UPDATE is issued.
        Dim blnExists As Boolean = False

        Dim wstrName As String = String.Empty
        Dim wstrNameKana As String = String.Empty
        Dim wstrNameKanji As String = String.Empty

        Try

            ' The stored names arrive in the w-prefixed variables and are then overridden below. A
            ' failed lookup ends the method with False.
            If GetInfPatientDataByDataTable(strError, blnExists, P_PatientKarte.ID, wstrName, wstrNameKana, wstrNameKanji, strFileName) = False Then
                Return False
            End If

            If blnExists Then

                '存在する時 カナ漢字を更新
                '
                '2018/04/30
                '文字数調整(カナ・漢字)
                '1.カナor漢字が0の時はカナ漢字ともに「Not registered」にて更新
                '2.カナor漢字0文字の時、更新日付は更新する
                '3.カナor漢字0文字以外は50文字を切り取り0文字の方に登録

                With G_PatientInf
                    ' This is the same four-way normalisation as the insert, applied in place to
                    ' G_PatientInf. In addition, a flag is set True only where that name was blank
                    ' and replaced by a default: both flags when both names are blank, and only
                    ' the kana flag when just the kana is blank.
                    If .NameKana = String.Empty AndAlso .NM = String.Empty Then
                        '両方共ブランクは、カナ氏名を「Not registered」、漢字氏名を「Not registered」にして更新
                        '更新日は更新する(new GD)　2019/05/28  2019/07/03
                        .NameKana = MC_KANA_DEFAULT
                        .NM = MC_NAME_DEFAULT
                        G_ChangeFLGKanji = True
                        G_ChangeFLGKana = True
                    ElseIf Not .NameKana = String.Empty AndAlso .NM = String.Empty Then
                        '漢字ブランクは、カナ50以内（先頭から）を抽出し漢字にコピーして更新
                        .NameKana = LeftVB6(.NameKana, MC_MAXLEN_KANA)
                        .NM = LeftVB6(.NameKana, MC_MAXLEN_NAME)
                        G_ChangeFLGKanji = False 'カナ・漢字変換防止用
                        G_ChangeFLGKana = False 'カナ・漢字変換防止用
                    ElseIf .NameKana = String.Empty AndAlso Not .NM = String.Empty Then
                        'カナブランクは、カナ氏名を「Not registered」にして更新
                        '更新日は更新する(new GD)　2019/05/28 2019/07/03
                        .NameKana = MC_KANA_DEFAULT
                        .NM = LeftVB6(.NM, MC_MAXLEN_NAME)
                        G_ChangeFLGKanji = False 'カナ・漢字変換防止用
                        G_ChangeFLGKana = True 'カナ・漢字変換防止用 2019/07/03
                    Else
                        .NameKana = LeftVB6(.NameKana, MC_MAXLEN_KANA)
                        .NM = LeftVB6(.NM, MC_MAXLEN_NAME)
                        G_ChangeFLGKanji = False 'カナ・漢字変換防止用
                        G_ChangeFLGKana = False 'カナ・漢字変換防止用
                    End If

                    .Byoto_Cd = LeftVB6(.Byoto_Cd, MC_MAXLEN_BYOTO)
                    .Room_No = LeftVB6(.Room_No, MC_MAXLEN_ROOM)

                    .Birthday = Replace(.Birthday, "/", "")
                    .Nyuin_Date = Replace(.Nyuin_Date, "/", "")
                    .Taiin_Date = Replace(.Taiin_Date, "/", "")

                    .Last_Access_Datetime = Replace(.Last_Access_Datetime, "/", "")
                    .Last_Access_Datetime = Replace(.Last_Access_Datetime, ":", "")
                    .Last_Access_Datetime = Replace(.Last_Access_Datetime, " ", "")

                    'ADD 2019/05/28---------------------------------------------------------------------
                    If wstrNameKanji = "" OrElse wstrNameKanji = MC_NAME_DEFAULT OrElse G_ChangeFLGKanji = False Then
                        wstrNameKanji = G_PatientInf.NM
                    End If

                    If wstrNameKana = "" OrElse wstrNameKana = MC_KANA_DEFAULT OrElse G_ChangeFLGKana = False Then
                        wstrNameKana = G_PatientInf.NameKana
                    End If

                    ' PATIENT_NM follows the kanji flag, because both it and NAME_KANJI come from
                    ' .NM.
                    If wstrName = "" OrElse wstrName = MC_NAME_DEFAULT OrElse G_ChangeFLGKanji = False Then
                        wstrName = G_PatientInf.NM
                    End If

                    ' Any value still equal to the default is replaced by a non-empty karte name
                    ' held in the form fields. Those fields come from whichever karte lookup ran
                    ' last, so that lookup must run for the same patient before this method.
                    If mstrName <> String.Empty AndAlso wstrNameKanji = MC_NAME_DEFAULT Then
                        wstrNameKanji = mstrName
                    End If
                    If mstrNameKana <> String.Empty AndAlso wstrNameKana = MC_KANA_DEFAULT Then
                        wstrNameKana = mstrNameKana
                    End If

                    If mstrName <> String.Empty AndAlso wstrName = MC_NAME_DEFAULT Then
                        wstrName = mstrName
                    End If
                    'ADD 2019/05/28---------------------------------------------------------------------

                    strSQL = "UPDATE INF_PATIENT"
                    ' The string columns use Common.Text.GetStringDBConvert for the _dbSS database
                    ' type. The code and date columns are quoted around ConvertStrTrim.
                    strSQL = strSQL & "  SET "
                    strSQL += "  PATIENT_NM = " & Common.Text.GetStringDBConvert(wstrName, _dbSS.GetDBType) & ","
                    strSQL += "  NAME_KANA = " & Common.Text.GetStringDBConvert(wstrNameKana, _dbSS.GetDBType) & ","
                    strSQL += "  NAME_KANJI = " & Common.Text.GetStringDBConvert(wstrNameKanji, _dbSS.GetDBType) & ","
                    strSQL += "  SEIBETU =  '" & _dbSS.ConvertStrTrim(.Seibetsu) & "',"
                    strSQL += "  BIRTHDAY =  '" & _dbSS.ConvertStrTrim(.Birthday) & "',"
                    strSQL += "  NYUIN_DATE =  '" & _dbSS.ConvertStrTrim(.Nyuin_Date) & "',"
                    strSQL += "  TAIIN_DATE =  '" & _dbSS.ConvertStrTrim(.Taiin_Date) & "',"
                    strSQL += "  BYOTO_CODE = " & Common.Text.GetStringDBConvert(.Byoto_Cd, _dbSS.GetDBType) & ","
                    strSQL += "  ROOM_NO = " & Common.Text.GetStringDBConvert(.Room_No, _dbSS.GetDBType)
                    ' LAST_ACCESS_DATETIME is written only when the incoming value is non-empty,
                    ' so a blank value never erases the stored one.
                    If Not .Last_Access_Datetime = String.Empty Then
                        strSQL += ", LAST_ACCESS_DATETIME =  '" & _dbSS.ConvertStrTrim(.Last_Access_Datetime) & "'"
                    End If
                    strSQL += " WHERE"
                    ' The key is quoted with single quotes doubled, matching the lookup that
                    ' confirmed the row exists.
                    strSQL += "  PATIENT_ID =  '" & Replace(.ID, "'", "''") & "'"
                End With

                ' A failed execution returns False without a log line from this method. A thrown
                ' exception is logged by the Catch.
                If _dbSS.ExecuteSQL(strSQL) = False Then
                    Return False
                End If

            End If

            Return True

        Catch ex As Exception
            Output_LocalLogMsg(Reflection.MethodBase.GetCurrentMethod().Name & " Error:" & ex.Message & " FILE:" & strFileName & "")
            Return False
        End Try

    End Function

End Class
