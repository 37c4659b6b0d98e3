' Reads a POCT QC data file in one of two layouts and turns it into a BGQCUnit through
' BGQCConverter. It then exposes that unit, converts its detail rows into DataQCDataDao records,
' and maps numeric QC codes to display names. The hidden-ID layout is read as whole text lines;
' the RFID layout is read as comma-separated fields; both are decoded as Shift_JIS. Load must be
' called first, because it sets the path, the file type and the unit. DataCount, QCUnit, FileType,
' ConvertQCDataUnitWithDB and GetRegistData all read that state. The shared name functions stand
' alone and compare the code they are given against QCConstants.
Imports LogLib

Public Class POCTQCDao

    Const CLASS_NAME As String = "POCTQCDao"

#Region " プロパティ "

    '// テストファイルパス
    Private _FilePath As String '; テストファイルパス
    '// テストファイルタイプ
    Private _FileType As PoctDataFileMng.FileType '; テストファイルタイプ


#End Region

#Region " 変数 "

    Private prmTxt As List(Of String)
    ''' <summary>
    ''' Holds the unit built by the last Load. It stays Nothing until Load runs a conversion, so
    ''' DataCount, QCUnit and GetRegistData must not be used before a successful Load.
    ''' </summary>
    Private _BGQCUnit As BGQCUnit

#End Region

#Region " コンストラクタ/デストラクタ "

    ''' <summary>
    ''' Nothing is initialised here; every piece of working state comes from Load.
    ''' </summary>
    Sub New()

    End Sub

#End Region

#Region " プロパティ "
    ''' <summary>
    ''' Counts every detail row, including deleted and error rows, because it reads the unit's list
    ''' directly.
    ''' </summary>
    Public ReadOnly Property DataCount() As Integer
        Get
            Return _BGQCUnit.DataList.Count
        End Get
    End Property

    Public ReadOnly Property QCUnit() As BGQCUnit
        Get
            Return _BGQCUnit
        End Get
    End Property

    Public ReadOnly Property FileType() As PoctDataFileMng.FileType
        Get
            Return _FileType
        End Get
    End Property

#End Region

#Region " 関数/メソッド "

    ''' <summary>
    ''' データファイルを読み込み、ユニットデータを取得
    ''' </summary>
    ''' <param name="prmFilePath">ファイルパス文字列</param>
    ''' <param name="prmFileType">ファイルタイプ</param>
    ''' <returns>読み込み成否</returns>
    ''' <remarks></remarks>
    Public Function Load(ByVal prmFilePath As String, _
                         ByVal prmFileType As PoctDataFileMng.FileType) As Boolean

        ' Starts as failure, so a file type other than HidQcDat or RFidQcDat returns False and
        ' leaves the previous unit in place.
        Load = False
        Try
            ' The path and type are stored before any reading, so the error logs can name the file
            ' and FileType shows the last requested type even when the load fails.
            _FilePath = prmFilePath
            _FileType = prmFileType
            Select Case (_FileType)
                Case PoctDataFileMng.FileType.HidQcDat
                    Dim dat As List(Of String) = GetFileText()
                    ' LoadPoctQCList catches conversion errors itself and returns False, so
                    ' exceptions that reach the Catch below come from reading the file.
                    Load = LoadPoctQCList(dat)

                Case PoctDataFileMng.FileType.RFidQcDat
                    Dim dat As List(Of String()) = GetFileText2()
                    Load = LoadPoctQCRfidDataList(dat)
            End Select

        Catch ex As Exception
            ' ロガークラスを呼び出す
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.RogFormFnc, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Read failures are written to the action log and also passed to ErrMsg together with
            ' the path; the method then reports False.
            My.Application.ErrMsg("Unable to obtain QC file. FilePath:" & _FilePath, ex, False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' ユニットデータをDBデータに変換
    ''' </summary>
    ''' <param name="prmFileType">ファイルタイプ</param>
    ''' <returns>読み込み成否</returns>
    Public Function ConvertQCDataUnitWithDB(ByVal prmFileType As PoctDataFileMng.FileType) As Boolean

        ' The branch depends on the type stored by the last Load call, not on prmFileType. Any
        ' other stored type skips conversion and still returns True.
        Try
            Select Case (_FileType)
                Case PoctDataFileMng.FileType.HidQcDat, PoctDataFileMng.FileType.RFidQcDat

                    Dim conv As New BGQCConverter
                    ' The converter is given the loaded unit, and any value it returns is not
                    ' used. If it throws, the Catch returns False without writing a log.
                    conv.ConvertQCDataListWithDB(_BGQCUnit)
                    Exit Select

            End Select

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' POCT QCデータリストの読み込み（rfid_data_qc.dat）
    ''' </summary>
    ''' <param name="prmDatText">ファイル読み込みデータ</param>
    ''' <returns>読み込み成否データ</returns>
    ''' <remarks></remarks>
    Private Function LoadPoctQCRfidDataList(ByVal prmDatText As List(Of String())) As Boolean

        ' The old unit is replaced before conversion, so a failed conversion leaves callers with
        ' an empty unit (DataCount 0) rather than the previous file's rows.
        _BGQCUnit = New BGQCUnit

        Try
            Dim bgqcConv As New BGQCConverter
            ' The converter builds a new unit from the parsed field arrays, one array per record.
            _BGQCUnit = bgqcConv.ConvertRfidQCList(prmDatText)
            Return True

        Catch ex As Exception
            ' ロガークラスを呼び出す
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.RogFormFnc, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' The error goes to both logs with the file path, and the False result flows back as
            ' the result of Load.
            Common.Log.AddErrLog(ex, " FilePath:" & _FilePath)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Parses the RFID QC file into one string array per record. Because TrimWhiteSpace is off, the
    ''' record A,B, C gives the three fields "A", "B" and " C". A malformed line makes ReadFields
    ''' throw, and that exception reaches the Catch in Load.
    ''' </summary>
    Private Function GetFileText2() As List(Of String())

        Dim dataList As New List(Of String())

        '指定エンコードでファイルの終わりまで読み込む
        Using s As New _
            FileIO.TextFieldParser(_FilePath, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim line As String()
            'フィールドが「,」で区切られていることを指定する(デフォルト)
            s.SetDelimiters(New String() {","})
            'フィールドがスペースでトリムされないように設定する（デフォルト）
            s.TrimWhiteSpace = False

            '指定エンコードでファイルの終わりまで読み込む
            While s.EndOfData = False
                '文字列をフィールドに分割して返す
                line = s.ReadFields
                ' Rows are kept in file order; the converter receives them exactly as parsed.
                dataList.Add(line)
            End While
        End Using

        Return dataList

    End Function

    ''' <summary>
    ''' PoctQCデータの読み込み（data_qc.dat/ExSmbg用）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFileText() As List(Of String)

        Dim dataList As New List(Of String)
        Dim rderText As String

        Using sr As System.IO.StreamReader = _
            New System.IO.StreamReader(_FilePath, System.Text.Encoding.GetEncoding("shift_jis"))

            rderText = sr.ReadToEnd
        End Using

        Using srText As New System.IO.StringReader(rderText)
            ' Peek returns -1 at the end of the text, so the text a CR LF b CR LF gives the two
            ' entries "a" and "b" with no empty tail. A blank line in the middle is kept as "",
            ' because Peek sees the CR (13). A U+0000 character at the start of a line also ends
            ' the loop, since its Peek value is 0.
            While srText.Peek > 0
                dataList.Add(srText.ReadLine)
            End While
        End Using

        Return dataList

    End Function

    ''' <summary>
    ''' POCT QCデータリストの読み込み（data_qc.dat/ExSmbg用）
    ''' </summary>
    ''' <param name="prmDatText">ファイル読み込みデータ</param>
    ''' <returns>読み込み成否データ</returns>
    ''' <remarks></remarks>
    Private Function LoadPoctQCList(ByVal prmDatText As List(Of String)) As Boolean

        _BGQCUnit = New BGQCUnit

        Try
            Dim bgqcConv As New BGQCConverter
            _BGQCUnit = bgqcConv.ConvertDataList(prmDatText)
            Return True

        Catch ex As Exception
            ' ロガークラスを呼び出す
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.RogFormFnc, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, " FilePath:" & _FilePath)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' BGDataUnitを元にDataQCDataDao.Recordリストを作成する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRegistData() As List(Of Common.DataQCDataDao.Record)

        GetRegistData = New List(Of Common.DataQCDataDao.Record)

        For nLoopCnt As Integer = 0 To _BGQCUnit.DataList.Count - 1

            Dim rec As Common.DataQCDataDao.Record = New Common.DataQCDataDao.Record
            Dim bgdetail As BGQCUnit.BGQCDetail = _BGQCUnit.DataList(nLoopCnt)

            With rec
                ' The serial number comes from the unit header and is copied onto every record
                ' unchanged, at full length.
                .SerialNo = _BGQCUnit.SirialNo
                .MeasDay = bgdetail.CalcDateValue.ToString("yyyyMMdd")
                .MeasTime = bgdetail.CalcTimeValue
                ' CInt parses the text as a number and rounds halves to even, so "120.5" becomes
                ' 120. Text that is not numeric throws here, and this method does not catch it.
                .MeasValue = CInt(bgdetail.GlucoseValue)
                .QCPass = bgdetail.QCPass
                .ContMark = bgdetail.ControlMark
                .DelMark = bgdetail.DeleteMark
                .TempMark = bgdetail.TempErrMark
                .HlFlg = bgdetail.HiLo
                .SensorLotNo = bgdetail.SenserLotNo
                .ReagentLotNo = bgdetail.ControlLotNo
                .MeasUserId = bgdetail.CalcUserId
                .QcMeasSeq = bgdetail.CalcSeqNo
                .ReagentType = bgdetail.ControlType
                .UpperRimit = bgdetail.RangeUpper
                .LowerRimit = bgdetail.RangeLower
                ' The expiry values are year-month text. They become the last day of that month,
                ' or "" when absent.
                .RegentExprtDate = ConvertExprtDate(bgdetail.ExproationConNengetu)
                .SensorExprtDate = ConvertExprtDate(bgdetail.ExproationLotNengetu)
            End With

            GetRegistData.Add(rec)
        Next

    End Function

    ''' <summary>
    ''' Turns two-digit-year plus month text into the last day of that month as yyyyMMdd. An empty
    ''' value and the placeholder "----" both give "". The year is always placed in the 2000s.
    ''' </summary>
    Private Function ConvertExprtDate(ByVal prmString As String) As String

        Dim resultDate As String = ""

        If prmString = "" Then
            Return resultDate
        End If

        If prmString = "----" Then
            Return resultDate
        End If

        ''"1404"形式の文字列を"20140401"形式に変換
        Dim dt As DateTime = Common.Text.GetDateByDigit8("20" & prmString & "01")

        ''1ヶ月加算して月末の日付を取得
        Dim retDt As DateTime = dt.AddMonths(1)
        ' Going to the first day of the next month and stepping back one day finds the month end.
        ' From 2014-02-01 this gives 20140228, and from 2016-02-01 it gives 20160229.
        resultDate = retDt.AddDays(-1).ToString("yyyyMMdd")

        Return resultDate

    End Function

    ''' <summary>
    ''' コントロールPass/NG名称を返す
    ''' </summary>
    ''' <param name="nQcPassKbn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetQCPassName(ByVal nQcPassKbn As Integer) As String

        Dim retValue As String = ""

        If nQcPassKbn = QCConstants.QC_PASS_KBN_PASS Then
            retValue = QCConstants.QC_PASS_KBN_PASS_STRING
        ElseIf nQcPassKbn = QCConstants.QC_PASS_KBN_NG Then
            retValue = QCConstants.QC_PASS_KBN_NG_STRING
        Else
            retValue = QCConstants.QC_PASS_KBN_NONE_STRING
        End If

        Return retValue

    End Function

    ''' <summary>
    '''  Hi/Lo名称を返す
    ''' </summary>
    ''' <param name="nHiLoFlg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetHiLoFlgName(ByVal nHiLoFlg As Integer) As String

        Dim retValue As String = ""

        If nHiLoFlg = QCConstants.HI_LOW_FLG_NONE Then
            retValue = QCConstants.HI_LOW_FLG_NONE_STRING
        ElseIf nHiLoFlg = QCConstants.HI_LOW_FLG_HIGH Then
            retValue = QCConstants.HI_LOW_FLG_HIGH_STRING
        ElseIf nHiLoFlg = QCConstants.HI_LOW_FLG_LOW Then
            retValue = QCConstants.HI_LOW_FLG_LOW_STRING
        ElseIf nHiLoFlg = QCConstants.HI_LOW_FLG_NA Then
            retValue = QCConstants.HI_LOW_FLG_NA_STRING
        Else
            retValue = QCConstants.HI_LOW_FLG_ERR_STRING
        End If

        Return retValue

    End Function

    ''' <summary>
    '''  Reagent Type 名称を返す
    ''' </summary>
    ''' <param name="nReagentType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetReagentTypeName(ByVal nReagentType As Integer) As String

        Dim retValue As String = ""

        If nReagentType = QCConstants.REAGENT_TYPE_NONE Then
            retValue = QCConstants.REAGENT_TYPE_NONE_STRING
        ElseIf nReagentType = QCConstants.REAGENT_TYPE_LOW Then
            retValue = QCConstants.REAGENT_TYPE_LOW_STRING
        ElseIf nReagentType = QCConstants.REAGENT_TYPE_NORMAL Then
            retValue = QCConstants.REAGENT_TYPE_NORMAL_STRING
        ElseIf nReagentType = QCConstants.REAGENT_TYPE_HIGH Then
            retValue = QCConstants.REAGENT_TYPE_HIGH_STRING
        Else
            retValue = QCConstants.REAGENT_TYPE_ERR_STRING
        End If

        Return retValue

    End Function
#End Region

#Region " クラス "
    ''' <summary>
    ''' QCファイル全体
    ''' </summary>
    ''' <remarks></remarks>
    Public Class BGQCUnit
        ''' <summary>
        ''' BGECツール製品コード
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ProductCode() As String
        ''' <summary>
        ''' 本体ST番号（記録時）0
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SirialNo() As String
        ''' <summary>
        ''' BGECツールソフトバージョン
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SoftVer() As String
        ''' <summary>
        ''' データリスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DataList As New List(Of BGQCDetail)

        ''' <summary>
        ''' One measurement row. Every field is kept as text except the measurement date, so numeric
        ''' meaning is applied only where callers convert the values, as GetRegistData does with
        ''' CInt.
        ''' </summary>
        Public Class BGQCDetail
            ''' <summary>
            ''' ｸﾞﾙｺｰｽ値（HEX）※[xxxx]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property GlucoseValue() As String
            ''' <summary>
            ''' 測定日（記録時）[yyyyMMdd]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property CalcDateValue() As Date
            ''' <summary>
            ''' 測定時間（記録時）[HHmm]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property CalcTimeValue() As String
            ''' <summary>
            ''' 測定者ID（記録時）[12345678⇒15桁前方スペースで補完]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property CalcUserId() As String
            ''' <summary>
            ''' Conロットナンバー（記録時）[xxxxxxx]or[-10桁であること(6桁以降はダッシュ)]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property ControlLotNo() As String
            ''' <summary>
            ''' センサーロットナンバー（記録時）[xxxxxxx]  [-10桁]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property SenserLotNo() As String
            ''' <summary>
            ''' コントロール種別（記録時）　※ [0:None,1:Low,2:Normal,3:High]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property ControlType() As String
            ''' <summary>
            ''' コントロールマーク（記録時）　※ [0:Gluecose,1:Control]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property ControlMark() As String
            ''' <summary>
            ''' 削除マーク（記録時）　※ [0:NoDelete,1:Delete,9:SoftWare_Delete]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property DeleteMark() As String
            ''' <summary>
            ''' ﾃﾝﾎﾟﾗﾘｴﾗｰﾏｰｸ（記録時）　※ [0:No,1:Error]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property TempErrMark() As String
            ''' <summary>
            ''' PASS/NGマーク（計算値とコントロール値の差、記録時） [0:PASS,1:NG,2:-]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property QCPass() As String
            ''' <summary>
            ''' Hi/Lo（記録時） 　※ [0:通常範囲,1:Hi,2:Lo,3:N/A?]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property HiLo() As String
            ''' <summary>
            ''' 更新区分  ※[未定]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property UpdDiv() As String
            ''' <summary>
            '''  コントロールID読取設定（記録時点で使用した設定） [0:OFF,1:ON]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property CntrolIdReadSetting() As String

            ''' <summary>
            '''  測定者ID読取設定（記録時点で使用した設定） [0:OFF,1:ON]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property CalcIdReadSetting() As String

            ''' <summary>
            '''  センサー読取設定（記録時点で使用した設定） [0:OFF,1:ON]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property SenserReadSetting() As String
            ''' <summary>
            '''  コントロールID状態（記録時） [0:未読み込み,1:読み込み]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property ControReadFlg() As String
            ''' <summary>
            ''' ロット有効期限読込状態（コントロール）（記録時） [0:未読み込み,1:読み込み]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property ControlExproationReadFlg() As String
            ''' <summary>
            '''  センサーID読取状態（記録時） [0:未読み込み,1:読み込み]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property SenserIdReadFlg() As String
            ''' <summary>
            '''  センサー有効期限状態（記録時） [0:未読み込み,1:読み込み]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property SenserExproationReadFlg() As String
            ''' <summary>
            '''  測定者ID状態（記録時） [0:未読み込み,1:読み込み]
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property CalcIdReadFlg() As String
            ''' <summary>
            ''' 測定No
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property CalcNo() As String
            ''' <summary>
            ''' 管理範囲上限
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property RangeUpper() As String
            ''' <summary>
            ''' 管理範囲下限
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property RangeLower() As String
            ''' <summary>
            ''' 入力用有効期限①
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property ExproationConNengetu() As String
            ''' <summary>
            ''' 入力用有効期限②
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property ExproationLotNengetu() As String
            ''' <summary>
            ''' 測定回数
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property CalcSeqNo() As String

        End Class
    End Class

#End Region

End Class
