
''' <summary>
''' POCT共通クラス
''' </summary>
Public Class POCTCommon

#Region "定数"
    Public Const lblPatientId As String = "Patient ID"        '患者ID
    Public Const lblPatientName As String = "Patient name"     '患者氏名
    Public Const lblSeibetsu As String = "Sex"  '性別

    ''' <summary>
    ''' These texts are returned in place of a patient name by GetPatientNameStatusUpd and matched
    ''' by exact text in GetForeColorIndex to pick a colour, so changing one changes both
    ''' behaviours.
    ''' </summary>
    Public Const NO_PATIENT_ID_MSG As String = "Entered patient ID does not exist."       'No patient ID
    Public Const NO_USER_ID_MSG As String = "Entered user ID does not exist."             'No user ID
    Public Const NO_DATA_MSG As String = "Unread data"                   '未読データ
    Public Const SVNG_DATA_MSG As String = "SV not registered data"      '未保存データ

    Public Const DEF_INIT_USER_ID As String = "MEQNET"  'デフォルトログインID

    ''' <summary>ユーザーID入力最大文字数</summary>
    Public Const USER_ID_MAX_LEN As Integer = 15
    ''' <summary>患者ID入力最大文字数</summary>
    Public Const PATIENT_ID_MAX_LEN As Integer = 15
    ''' <summary>漢字名入力最大文字数</summary>
    Public Const PATIENT_KANANAME_MAX_LEN As Integer = 50
    Public Const PATIENT_NAME_MAX_LEN As Integer = 50          ' 文字列長
#End Region


#Region "変数"

    '内部クラス
    Private clsDataMasterDao As DataMasterDao
    'マスター情報レコード
    Private MasterRec As DataMasterDao.DataMaster

    ''' <summary>
    ''' First record of the DataInfPOCTMasterDao master, kept for the object's lifetime;
    ''' getConvPatientIdDigit reads its digit settings from here.
    ''' </summary>
    Private POCTMasterRec As DataInfPOCTMasterDao.Record

#End Region


#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ 
    ''' </summary>
    Public Sub New()

        ' Both masters are read once here and only record 0 of each is kept, so later calls see
        ' this snapshot rather than the current table contents.
        clsDataMasterDao = New DataMasterDao()

        '初期処理
        clsDataMasterDao.Load()

        '先頭レコードのみ取得
        MasterRec = clsDataMasterDao.GetRecord(0)

        '院内情報マスタ読込
        Using mstDao As New DataInfPOCTMasterDao
            mstDao.load()
            POCTMasterRec = mstDao.GetRecord(0)
        End Using
    End Sub

#End Region

#Region "Public"

    ''' <summary>
    ''' 患者名の存在判断を行い、データが存在しない場合は状態の設定を行います
    ''' </summary>
    ''' <param name="prmPatientId">患者ID</param>
    ''' <returns>患者漢字名</returns>
    Public Function GetPatientNameStatusUpd(ByVal prmPatientId As String, ByRef prmStatus As Structures.POCTAuthType) As String
        'Result（Return値）
        Dim result As String = String.Empty

        '患者IDトリム
        Dim PatID As String = Strings.Trim(prmPatientId)

        '患者マスタから名称を取得
        result = GetPatientNameExSMBG(PatID)

        ' Empty means the patient master has no name for the trimmed ID, so the karte is tried
        ' next. prmStatus comes in as the current state and may be rewritten on the way out.
        Select Case result
            Case String.Empty
                '-------------------------------------------------------
                'データが存在しない場合はカルテから参照
                '-------------------------------------------------------
                '取得
                result = GetKartePatientNameby(PatID)
                Select Case result
                    Case String.Empty
                    Case Else
                        ' A name found in the karte marks the status NG_KARTE, which also stops
                        ' the next Select from replacing that name with a message.
                        prmStatus = Structures.POCTAuthType.NG_KARTE
                End Select
                ' The result is still empty here unless the karte supplied a name. Status NO
                ' yields NO_DATA_MSG, NG_NOSV yields SVNG_DATA_MSG, and any other status returns
                ' an empty string; e.g. NG_NOSV with no name anywhere returns SVNG_DATA_MSG.
                Select Case prmStatus
                    Case Structures.POCTAuthType.NO
                        result = NO_DATA_MSG
                    Case Structures.POCTAuthType.NG_NOSV
                        result = SVNG_DATA_MSG
                        prmStatus = Structures.POCTAuthType.NG_NOSV
                    Case Else
                        '基本なし
                End Select
            Case Else
                ' The patient master had a name: NG_NOSV becomes NG_EXSMBG and the name is kept,
                ' while NO discards it for NO_DATA_MSG; e.g. status NO with a name found returns
                ' NO_DATA_MSG and the status stays NO.
                Select Case prmStatus
                    Case Structures.POCTAuthType.NG_NOSV
                        prmStatus = Structures.POCTAuthType.NG_EXSMBG
                    Case Structures.POCTAuthType.NO
                        result = NO_DATA_MSG
                    Case Else
                        '未読チェックがない場合はデータを表示
                End Select
        End Select

        Return result
    End Function

    ''' <summary>
    ''' ID指定によるカルテデータ取得
    ''' </summary>
    Public Function GetKartePatientNameby(ByVal prmId As String) As String
        ' Stays empty when karte linkage is off (PatientInfoLink is anything but "1") or when no
        ' karte record matches; the ID is used exactly as passed.
        Dim result As String = String.Empty
        'マスターのカルテ連携フラグ確認
        If MasterRec.PatientInfoLink = "1" Then
            'データベース接続
            Using optionDao As New DataInfKarteOptionDao
                'レコードロード
                optionDao.LoadByTemId(Environment.MachineName)
                '共通処理インスタンス作成
                Dim clsComdb As New DBCommonKarte
                ' Connection settings are the option record for this computer's MachineName.
                ' Connect runs before the Try, so the Finally's Disconnect is reached only once
                ' Connect has returned.
                clsComdb.Connect(optionDao.GetRecord)
                Try
                '患者データテーブルアクセスクラスインスタンス作成
                Using clsPatientDao As New DataKartePatientDao(clsComdb, "KARTE_PATIENT")
                    '全件ロード
                    clsPatientDao.LoadByPatientId(prmId)
                    If clsPatientDao.GetRecordCount <> 0 Then
                        ' When several karte records share the ID, only the first one's kanji name
                        ' is used.
                        result = clsPatientDao.GetRecord(0).NameKanji
                    End If
                End Using
                Finally
                clsComdb.Disconnect()
                End Try
            End Using
        End If
        Return result
    End Function

    ''' <summary>
    ''' 患者名の存在判断を行います
    ''' </summary>
    ''' <param name="prmPatientId">患者ID</param>
    ''' <returns>患者漢字名</returns>
    Public Function GetPatientNameExSMBG(ByVal prmPatientId As String) As String
        'Result（Return値）
        Dim result As String = String.Empty

        '患者IDトリム
        Dim PatID As String = Strings.Trim(prmPatientId)

        '患者マスタから名称を取得
        Using clsPDao As New DataPatientDao
            ' The ID was trimmed above, so " 123 " and "123" find the same record. The first
            ' record's kanji name is returned, or empty if none matches.
            clsPDao.LoadByPatientId(PatID)
            If clsPDao.GetRecordCount > 0 Then
                result = clsPDao.GetRecord(0).NameKanji
            End If
        End Using
        Return result
    End Function

    ''' <summary>
    ''' 患者名の存在判断を行います
    ''' </summary>
    ''' <param name="prmPatientId">患者ID</param>
    ''' <returns>患者漢字名</returns>
    Public Function GetPatientName(ByVal prmPatientId As String) As String
        'Result（Return値）
        Dim result As String = String.Empty

        '患者IDトリム
        Dim PatID As String = Strings.Trim(prmPatientId)

        '患者マスタから名称を取得
        Using clsPDao As New DataPatientDao
            clsPDao.LoadByPatientId(PatID)
            If clsPDao.GetRecordCount > 0 Then
                result = clsPDao.GetRecord(0).NameKanji
            End If
        End Using
        ' Unlike GetPatientNameExSMBG, an empty master result falls back to the karte, which is
        ' queried only in that case and only when linkage is on.
        If result = String.Empty Then
            result = Me.GetKartePatientNameby(PatID)
        End If
        Return result
    End Function

    ''' <summary>
    ''' FloatBoxのForecolorの色指定を行います
    ''' </summary>
    Public Shared Function GetForeColorIndex(ByVal prmName As String, ByVal prmIsDelete As Boolean) As Integer
        ' 0 means no special colour; 1 to 4 mark the four message sentinels, matched by exact
        ' text.
        Dim result As Integer = 0

        Select Case prmName
            Case POCTCommon.NO_USER_ID_MSG
                result = 1                                          'ログインID入力エラーキャラクター色ID
            Case POCTCommon.NO_DATA_MSG
                result = 2                                          '未読データエラーキャラクター色ID
            Case POCTCommon.NO_PATIENT_ID_MSG
                result = 3                                          '患者名未登録エラーキャラクター色ID
            Case POCTCommon.SVNG_DATA_MSG
                result = 4                                          '未保存データエラーキャラクター色ID
            Case Else
                '基本なにもしない。
        End Select
        ' Deleted rows always get 5, overriding any sentinel colour; e.g. NO_DATA_MSG with
        ' prmIsDelete True returns 5.
        If prmIsDelete Then
            'データを黒からグレーへ変更します。
            result = 5
        End If
        Return result
    End Function

    ''' <summary>
    ''' 桁数調整を行います
    ''' </summary>
    ''' <param name="prmPatientId">患者ID</param>
    ''' <returns>桁数調整されたデータ</returns>
    Public Function getConvPatientIdDigit(ByVal prmPatientId As String) As String

        ' Any exception, for instance a Nothing ID reaching Length, is logged and the ID is
        ' returned as passed.
        Dim ret As String = prmPatientId
        Try
            '桁数調整オプションが有効でない場合か、データが空の場合は何もしない
            If POCTMasterRec.ReadPatientIdDigitUse <> "1" Then Exit Try
            If prmPatientId.Length = 0 Then Exit Try

            ' With 8 digits configured, "123" becomes "00000123", "0012345678" keeps its rightmost
            ' eight as "12345678", and an 8-character ID is unchanged.
            If POCTMasterRec.ReadPatientIdDigit > ret.Length Then
                '左ゼロ詰め
                ret = ret.ToString.PadLeft(POCTMasterRec.ReadPatientIdDigit, "0")
            ElseIf POCTMasterRec.ReadPatientIdDigit < ret.Length Then
                '右から指定桁数分を抽出(左00以外)
                ret = Right(ret, CInt(POCTMasterRec.ReadPatientIdDigit))
            End If
        Catch ex As Exception
            MainWindow.ErrLog("getConvPatientIdDigit Error:" & ex.Message)     ' ADD 2020/06/15 ERR-14の修正
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' TextBoxのText値を取得します
    ''' </summary>
    ''' <returns>キーロックテキスト</returns>
    Public Shared Function GetRepNoReadIdText(ByVal MaxLength As Integer) As String

        ' Being Shared, this cannot use MasterRec, so it reloads the master on each call. StrDup
        ' repeats the first character of NoReadIdText MaxLength times, e.g. "*" with 3 gives
        ' "***".
        Using Mst As New DataMasterDao
            Mst.Load()
            Return StrDup(MaxLength, Mst.GetRecord(0).NoReadIdText)
        End Using

    End Function

    Public Shared Function CheckChar(ByVal prmKeyChar As Char) As Boolean

        '全ての入力許可文字を含める
        Dim strCheckChar As String = GetCheckChar()

        ' InStr returns 0 when the character is absent from the allowed set, which is rebuilt on
        ' every call.
        If InStr(strCheckChar, prmKeyChar) = 0 Then
            '入力許可文字でない場合False返す
            Return False
        End If

        'OKの場合True返す
        Return True

    End Function

    Private Shared Function GetCheckChar() As String

        ' Half-width ASCII letters, digits and most symbols are allowed, but the double quote and
        ' backquote are not listed. Kanji, hiragana and the full-width space are absent too, so
        ' CheckChar returns False for them.
        Dim str As String = ""

        '空白、ｰを含めるものとする
        str &= " ｰ"
        '半角数字
        str &= "0123456789"
        '半角英子文字
        str &= "abcdefghijklmnopqrstuvwxyz"
        '半角英大文字
        str &= "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        '半角記号
        str &= "!#$%&()*+,-./:;<=>?@[\]^_~{|}"
        str &= "'"
        '全角数字
        str &= "０１２３４５６７８９"
        '全角英子文字
        str &= "ａｂｃｄｅｆｇｈｉｊｋｌｍｎｏｐｑｒｓｔｕｖｗｘｙｚ"
        '全角英大文字
        str &= "ＡＢＣＤＥＦＧＨＩＪＫＬＭＮＯＰＱＲＳＴＵＶＷＸＹＺ"
        '全角記号、半角カタカナ
        ' 2016/08/12 #503 修正-----------------------------------------------------------Start
        str &= "！＃＄％＆（）＊＋、－．／：；＜＝＞？＠「￥」～＾＿｛｜｝。「」・"
        ' 2016/08/12 #503 修正-----------------------------------------------------------End
        str &= "’"

        Return str
    End Function

#End Region

End Class
