' Reads a POCT measurement file, or a list of database records, and turns it into a BGDataUnit
' through BGDatConverter; a BGDataUnit is a header plus a list of BGDataDetail measurement rows.
' Load and LoadOrder store the path and file type and read the file as Shift_JIS: HidDat files
' become raw lines and RFidDat files become comma-split fields. They then pass that text to the
' matching converter and keep the result in _BGDataUnit. ConvertBGDataUnitWithDB,
' ConvertOrderDataUnitWithDB and GetData read that stored unit and branch on the stored file type,
' state that only Load or LoadOrder sets, so one of those must run first. Database records go to a
' separate unit exposed by BGDBDataUnit, and CombItem is a plain Id and Name pair.
Imports System.IO
Imports System.Data.SqlClient
Imports LogLib

''' <summary>
''' POCTデータIFデータベース管理クラス
''' </summary>
Public Class POCTDataDao

#Region " 定数・変数 "

    ''' <summary>
    ''' クラス名
    ''' </summary>
    Private Const CLASS_NAME As String = "POCTDataDao"

    ''' <summary>ファイルパス</summary>
    Private _FilePath As String
    ''' <summary>ファイル形式</summary>
    Private _FileType As PoctDataFileMng.FileType

    ''' <summary>
    ''' Result of the most recent Load or LoadOrder, shared by GetData and the two ...WithDB
    ''' methods. Each load replaces it, so a second load discards the first file's data.
    ''' </summary>
    Private _BGDataUnit As BGDataUnit

#End Region

#Region "Property"
    ''' <summary>
    ''' Kept apart from _BGDataUnit so that database-sourced data and file-sourced data can be held
    ''' at the same time. Only LoadPoctDBDataList and LoadPoctDBDataListOrder assign it inside this
    ''' class, and the public setter lets callers replace it.
    ''' </summary>
    Private _BGDBDataUnit As BGDataUnit
    Public Property BGDBDataUnit() As BGDataUnit
        Get
            Return _BGDBDataUnit
        End Get
        Set(ByVal value As BGDataUnit)
            _BGDBDataUnit = value
        End Set
    End Property
#End Region

#Region " publicメソッド "

    ''' <summary>
    ''' データファイル読込み
    ''' </summary>
    ''' <param name="prmFilePath">ファイルパス</param>
    ''' <param name="prmFileType">ファイル形式</param>
    ''' <returns>True:成功/False:失敗</returns>
    ''' <remarks>ログファイル読込み</remarks>
    Public Function Load(ByVal prmFilePath As String, ByVal prmFileType As PoctDataFileMng.FileType) As Boolean

        ' Starts as False, so a file type other than HidDat or RFidDat returns False without the
        ' file being opened.
        Dim blnRtn As Boolean = False

        ' Both values are stored on the instance rather than passed along: GetFileText and
        ' GetFileText2 read _FilePath, and the later ConvertBGDataUnitWithDB and GetData calls
        ' branch on _FileType.
        Me._FilePath = prmFilePath
        Me._FileType = prmFileType

        ' HidDat input is kept as whole lines, while RFidDat input is split into comma-separated
        ' fields before conversion. The two readers therefore produce different list types, and
        ' each feeds its own converter method.
        Select Case Me._FileType
            Case PoctDataFileMng.FileType.HidDat
                ' The file is read here, outside the try block of LoadPoctDataList, so an I/O
                ' exception such as a missing file reaches the caller of Load instead of being
                ' logged and turned into False.
                Dim lisText As List(Of String) = GetFileText()
                blnRtn = LoadPoctDataList(lisText)

            Case PoctDataFileMng.FileType.RFidDat
                ' Read errors here propagate to the caller as well, because GetFileText2 runs
                ' before LoadPoctRfidDataList's try block. Only conversion errors are caught and
                ' returned as False.
                Dim lisText As List(Of String()) = GetFileText2()
                blnRtn = LoadPoctRfidDataList(lisText)

        End Select

        Return blnRtn
    End Function

    ''' <summary>
    ''' データファイル読込み
    ''' </summary>
    ''' <param name="prmFileType">ファイル形式</param>
    ''' <returns>True:成功/False:失敗</returns>
    ''' <remarks>ログファイル読込み</remarks>
    Public Function ConvertBGDataUnitWithDB(ByVal prmFileType As PoctDataFileMng.FileType) As Boolean

        ' The branch is chosen by _FileType as stored by the last Load or LoadOrder call, not by
        ' the argument. Without a prior load, _FileType holds its enum default and _BGDataUnit is
        ' Nothing.
        Select Case Me._FileType
            Case PoctDataFileMng.FileType.HidDat
                Dim objBGDatConverte As New BGDatConverter 'BGDatConverter
                ' Both branches make the same call with the stored unit. Any change that
                ' ConvertDataListWithDB makes is visible through GetData, because the same object
                ' stays in _BGDataUnit.
                objBGDatConverte.ConvertDataListWithDB(Me._BGDataUnit)

            Case PoctDataFileMng.FileType.RFidDat
                Dim objBGDatConverte As New BGDatConverter 'BGDatConverter
                objBGDatConverte.ConvertDataListWithDB(Me._BGDataUnit)

        End Select

        ' Returns True whenever the call completes. There is no try block here, so an exception
        ' from the converter propagates to the caller, unlike ConvertOrderDataUnitWithDB, which
        ' logs it and returns False.
        Return True
    End Function


    ''' <summary>
    ''' コンバートした値を返す
    ''' </summary>
    ''' <returns>コンバートした値</returns>
    ''' <remarks>コンバートした値を返す</remarks>
    Public Function GetData() As BGDataUnit

        ' Stays Nothing when _FileType is neither HidDat nor RFidDat, so callers get Nothing
        ' rather than a stale unit in that case.
        Dim objBGDataUnit As BGDataUnit = Nothing

        Select Case Me._FileType
            Case PoctDataFileMng.FileType.HidDat
                objBGDataUnit = Me._BGDataUnit
            Case PoctDataFileMng.FileType.RFidDat
                objBGDataUnit = Me._BGDataUnit
        End Select

        Return objBGDataUnit

    End Function

    ''' <summary>
    ''' POCTデータリスト読込み
    ''' </summary>
    ''' <returns>True:成功/False:失敗</returns>
    ''' <remarks>POCTデータリスト読込み</remarks>
    Private Function LoadPoctDataList(ByVal prmDatText As List(Of String)) As Boolean

        ' Replacing the unit before the try means that, if conversion throws, _BGDataUnit is an
        ' empty BGDataUnit (no header values, empty DataList) rather than the previous file's
        ' data.
        Me._BGDataUnit = New BGDataUnit

        Try
            Dim objBGDatConverte As New BGDatConverter
            ' The converter builds and returns a new unit, which replaces the empty placeholder
            ' only when conversion succeeds.
            Me._BGDataUnit = objBGDatConverte.ConvertDataList(prmDatText)

            Return True
        Catch ex As Exception
            ' Any conversion exception is written both to the action log, with the
            ' DataConvertError point ID and the message, and to the common error log with the full
            ' exception. After that the method reports failure through its return value instead of
            ' throwing.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataConvertError, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Common.Log.AddErrLog(ex, "")

            Return False
        End Try

    End Function

    ''' <summary>
    ''' RFID
    ''' </summary>
    Private Function LoadPoctRfidDataList(ByVal prmDatText As List(Of String())) As Boolean

        ' Same reset-then-convert pattern as LoadPoctDataList, here taking the field arrays
        ' produced by GetFileText2.
        Me._BGDataUnit = New BGDataUnit

        Try
            Dim objBGDatConverte As New BGDatConverter
            Me._BGDataUnit = objBGDatConverte.ConvertRfidDataList(prmDatText)

            Return True
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataConvertError, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Common.Log.AddErrLog(ex, "")

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Converts records from the database into the separate _BGDBDataUnit. On failure the property
    ''' is left holding an empty unit, and the error is logged to both logs.
    ''' </summary>
    Public Function LoadPoctDBDataList(ByVal UnRegistData As List(Of Common.DataPoctUnRegistDao.Record)) As Boolean
        ' Reset first so that a failed conversion leaves an empty unit in BGDBDataUnit, not the
        ' result of an earlier call.
        Me._BGDBDataUnit = New BGDataUnit

        Try
            Dim objBGDatConverte As New BGDatConverter
            Me._BGDBDataUnit = objBGDatConverte.ConvertDBDataList(UnRegistData)

            Return True
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataConvertError, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Common.Log.AddErrLog(ex, "")

            Return False
        End Try
    End Function

    ''' <summary>
    ''' 1行ずつファイル読込み
    ''' </summary>
    Private Function GetFileText() As List(Of String)
        ' Returns one string per line, decoded as Shift_JIS. Line endings are removed and blank
        ' lines in the middle of the file are kept as empty strings.
        Dim lisText As New List(Of String)
        Dim fileText As String

        ' The whole file is read into memory and the reader is closed before splitting, so the
        ' file handle is released before line processing starts.
        Using sr As New StreamReader(_FilePath, System.Text.Encoding.GetEncoding("shift_jis"))
            fileText = sr.ReadToEnd()
        End Using

        'テキストボックス用内容文字列の読み込み
        ' StringReaderの生成
        Using stringReader As New StringReader(fileText)

            ' Peek returns -1 at the end of the text, which ends the loop. For "A\r\n\r\nB\r\n"
            ' the list becomes "A", "", "B": the blank line is kept because Peek sees the carriage
            ' return, and the trailing line break adds no entry. An empty file gives an empty
            ' list.
            While stringReader.Peek() > 0
                lisText.Add(stringReader.ReadLine())
            End While

        End Using

        Return lisText
    End Function
    ''' <summary>
    ''' RFID 1行ずつファイル読込み
    ''' </summary>
    Private Function GetFileText2() As List(Of String())
        ' Each element is one parsed row of the RFID file, holding that row's field values in
        ' order.
        Dim lisText As New List(Of String())

        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser _
               (_FilePath, System.Text.Encoding.GetEncoding("shift_jis"))

            ' Fields are split on commas by TextFieldParser. With its default quote handling, a
            ' quoted value containing a comma stays one field, so A,"B,C" gives the two fields A
            ' and B,C.
            MyReader.SetDelimiters(",")
            ' Spaces around values are kept as read, so A, B gives "A" and " B". The converter
            ' therefore receives the raw text of each field.
            MyReader.TrimWhiteSpace = False

            Dim currentRow As String()

            ' ReadFields advances through the file row by row until EndOfData. TextFieldParser
            ' skips blank lines, so unlike GetFileText this list has no empty entries for them.
            While Not MyReader.EndOfData
                currentRow = MyReader.ReadFields()
                lisText.Add(currentRow)
            End While
        End Using

        Return lisText
    End Function

    ''' <summary>
    ''' オーダーデータファイル読込み
    ''' </summary>
    ''' <param name="prmFilePath">ファイルパス</param>
    ''' <param name="prmFileType">ファイル形式</param>
    ''' <returns>True:成功/False:失敗</returns>
    ''' <remarks>ログファイル読込み</remarks>
    Public Function LoadOrder(ByVal prmFilePath As String, ByVal prmFileType As PoctDataFileMng.FileType) As Boolean

        ' Mirrors Load but routes the text to the order converters. It sets the same _FilePath,
        ' _FileType and _BGDataUnit, so a call to LoadOrder replaces data from an earlier Load and
        ' the reverse.
        Dim blnRtn As Boolean = False

        Me._FilePath = prmFilePath
        Me._FileType = prmFileType

        Select Case Me._FileType
            Case PoctDataFileMng.FileType.HidDat
                ' As in Load, file read errors are raised here, outside the conversion try block,
                ' and reach the caller.
                Dim lisText As List(Of String) = GetFileText()
                blnRtn = LoadOrderDataList(lisText)

            Case PoctDataFileMng.FileType.RFidDat
                Dim lisText As List(Of String()) = GetFileText2()
                blnRtn = LoadOrderRfidDataList(lisText)
        End Select

        Return blnRtn
    End Function


    ''' <summary>
    ''' オーダーPOCTデータリスト読込み(Rfid)
    ''' </summary>
    ''' <returns>True:成功/False:失敗</returns>
    ''' <remarks>POCTデータリスト読込み</remarks>
    Private Function LoadOrderRfidDataList(ByVal prmDatText As List(Of String())) As Boolean

        ' Reset before converting, so a failed order conversion leaves an empty unit rather than
        ' earlier data.
        Me._BGDataUnit = New BGDataUnit

        Try
            Dim objBGDatConverte As New BGDatConverter
            ' Order RFID rows go to ConvertOrderRfidDataList, not ConvertRfidDataList, so the same
            ' file format yields order-shaped details.
            Me._BGDataUnit = objBGDatConverte.ConvertOrderRfidDataList(prmDatText)

            Return True
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataConvertError, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Common.Log.AddErrLog(ex, "")

            Return False
        End Try

    End Function

    ''' <summary>
    ''' オーダーPOCTデータリスト読込み
    ''' </summary>
    ''' <returns>True:成功/False:失敗</returns>
    ''' <remarks>POCTデータリスト読込み</remarks>
    Private Function LoadOrderDataList(ByVal prmDatText As List(Of String)) As Boolean

        ' Same empty-unit reset as the other load helpers, keeping _BGDataUnit non-Nothing after
        ' any LoadOrder call that reaches conversion.
        Me._BGDataUnit = New BGDataUnit

        Try
            Dim objBGDatConverte As New BGDatConverter
            Me._BGDataUnit = objBGDatConverte.ConvertOrderDataList(prmDatText)

            Return True
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataConvertError, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Common.Log.AddErrLog(ex, "")

            Return False
        End Try

    End Function

    ''' <summary>
    ''' データファイル読込み
    ''' </summary>
    ''' <param name="prmFileType">ファイル形式</param>
    ''' <returns>True:成功/False:失敗</returns>
    ''' <remarks>ログファイル読込み</remarks>
    Public Function ConvertOrderDataUnitWithDB(ByVal prmFileType As PoctDataFileMng.FileType) As Boolean
        ' Any exception from the converter is logged and False is returned, as in the load
        ' methods.
        Try
            ' The branch uses the stored _FileType from the last LoadOrder or Load, and both
            ' branches make the same call.
            Select Case Me._FileType
                Case PoctDataFileMng.FileType.HidDat
                    Dim objBGDatConverte As New BGDatConverter
                    ' Unlike ConvertBGDataUnitWithDB, the file type is passed on to the converter
                    ' along with the stored unit.
                    objBGDatConverte.ConvertOrderDataListWithDB(Me._BGDataUnit, Me._FileType)

                Case PoctDataFileMng.FileType.RFidDat
                    Dim objBGDatConverte As New BGDatConverter
                    objBGDatConverte.ConvertOrderDataListWithDB(Me._BGDataUnit, Me._FileType)

            End Select
            Return True
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataConvertError, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Common.Log.AddErrLog(ex, "")

            Return False
        End Try
    End Function


    ''' <summary>
    ''' This works like LoadPoctDBDataList but uses the order conversion. When it fails,
    ''' BGDBDataUnit is left as an empty unit and the error is logged.
    ''' </summary>
    Public Function LoadPoctDBDataListOrder(ByVal UnRegistData As List(Of Common.DataPoctUnRegistDao.Record)) As Boolean
        ' Reset before conversion so BGDBDataUnit never keeps an older result after this call.
        Me._BGDBDataUnit = New BGDataUnit

        Try
            Dim objBGDatConverte As New BGDatConverter
            ' Uses ConvertDBDataListOrder, so the same kind of unregistered records is shaped as
            ' order data instead of plain measurement data.
            Me._BGDBDataUnit = objBGDatConverte.ConvertDBDataListOrder(UnRegistData)

            Return True
        Catch ex As Exception
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.DataConvertError, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Common.Log.AddErrLog(ex, "")

            Return False
        End Try
    End Function


#End Region


    ''' <summary>
    ''' パラメータデータクラス
    ''' </summary>
    Public Class BGDataUnit

        ''' <summary>クラス名</summary>
        Private Const CLASS_NAME As String = "BGDataUnit"

        ''' <summary>商品コード</summary>
        Private _ProductCode As String
        ''' <summary>シリアルナンバー</summary>
        Private _SerialNo As String
        ''' <summary>ソフトバージョン</summary>
        Private _SoftVer As String
        ''' <summary>データリスト</summary>
        Dim _DataList As New List(Of BGDataDetail)

        ''' <summary>
        ''' Header values for the whole unit, shared by all of its DataList rows. They are plain
        ''' get/set wrappers with no validation, so whatever the converter writes is returned as is.
        ''' </summary>
        Public Property ProductCode() As String
            Get
                Return _ProductCode
            End Get
            Set(ByVal Value As String)
                _ProductCode = Value
            End Set
        End Property
        Public Property SerialNo() As String
            Get
                Return _SerialNo
            End Get
            Set(ByVal Value As String)
                _SerialNo = Value
            End Set
        End Property
        Public Property SoftVer() As String
            Get
                Return _SoftVer
            End Get
            Set(ByVal Value As String)
                _SoftVer = Value
            End Set
        End Property
        ''' <summary>
        ''' The backing list is created with the unit, so a freshly constructed BGDataUnit, such as
        ''' the placeholder made before conversion, has an empty list rather than Nothing. Assigning
        ''' Nothing through this setter would remove that guarantee.
        ''' </summary>
        Public Property DataList() As List(Of BGDataDetail)
            Get
                Return _DataList
            End Get
            Set(ByVal Value As List(Of BGDataDetail))
                _DataList = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds one measurement row together with its order, patient, operator, authentication,
        ''' alarm and display state. Values read from the file or the database are carried mostly as
        ''' strings, and every member is a plain get/set property over its backing field.
        ''' </summary>
        Public Class BGDataDetail

            ''' <summary>血糖データ値</summary>
            Private _GlucoseValue As String
            ''' <summary>計測日付</summary>
            Private _CalcDateValue As Date
            ''' <summary>計測時間</summary>
            Private _CalcTimeValue As String
            ''' <summary>計測時間(秒)</summary>
            Private _CalcTimeSecValue As String
            ''' <summary>測定機マーク</summary>
            Private _Mark As Structures.MarkDiv
            ''' <summary>1mg/dl or 0.01mmol/L設定値</summary>
            Private _ValueDiv As String
            ''' <summary>測定機マーク(高/低)</summary>
            Private _HiLoDiv As String
            ''' <summary>食前食後</summary>
            Private _TimeZone As String
            ''' <summary>Bytoキーボード患者ナンバーリード 依頼REC(RQ)</summary>
            Private _MngIdReadSetting As String
            ''' <summary>Bytoキーボード操作者ナンバーリード 依頼REC(RQ)</summary>
            Private _CalcIdReadSetting As String
            ''' <summary>センサーナンバー 依頼REC(RQ)</summary>
            Private _SenserNoReadSetting As String
            ''' <summary>脱着イベント事由ID</summary>
            Private _CauseId As String
            ''' <summary>測定更新時単位</summary>
            Private _UserUpdte As String
            ''' <summary>測定機作業者(血糖)</summary>
            Private _CalcUserId As String
            ''' <summary>測定機ロット番号(血糖)</summary>
            Private _LotNo As String
            ''' <summary>測定機試薬使用期限(血糖)</summary>
            Private _ExproationNengetu As String
            ''' <summary>測定機作業者 認証種別</summary>
            Private _MeasUserAuth As String
            ''' <summary>測定機患者認証種別</summary>
            Private _PatientAuth As String
            ''' <summary>計測NO</summary>
            Private _CalcNo As String
            ''' <summary>オーダーNo付与時の患者ID</summary>
            Private _PatientId As String
            ''' <summary>オーダーNO付与時の枝番(シーケンス)</summary>
            Private _CalcSeqNo As String
            ''' <summary>オーダー番号</summary>
            Private _OrderNo As String
            ''' <summary>更新年月日時分(108&109)</summary>
            Private _OrderDate As String
            ''' <summary>未読フラグ</summary>
            Private _OrderUnreadFlg As String
            ''' <summary>オーダーの情報が存在するかどうか</summary>
            Private _IsExistsOrderNo As Boolean
            ''' <summary>ユーザー毎患者認証設定</summary>
            Private _PatientAuthType As Structures.POCTAuthType
            ''' <summary>ユーザー毎認証設定</summary>
            Private _MeasUserAuthType As Structures.POCTAuthType
            ''' <summary>アラーム設定</summary>
            Private _IsDelete As Boolean
            ''' <summary>患者名</summary>
            Private _PatientName As String
            ''' <summary>測定者名</summary>
            Private _MeasUserName As String
            ''' <summary>測定時間帯ID</summary>
            Private _TimeZoneId As String
            ''' <summary>測定時間帯(前・昼前等)</summary>
            Private _TimeZoneName As String
            ''' <summary>編集ボタン制御用</summary>
            Private _EditBtnType As Structures.EditBtnType
            ''' <summary>シリアルナンバー</summary>
            Private _SerialNo As String
            ''' <summary>商品コード</summary>
            Private _ProductCd As String
            ''' <summary>測定機登録日時</summary>
            Private _RegistDateTime As String
            ''' <summary>データ改ざんフラグ</summary>
            Private _IsDataHinkai As Boolean
            ''' <summary>アラーム機能使用フラグ(同一日時)</summary>
            Private _IsAlertSameMeasDatetime As Boolean
            ''' <summary>アラーム機能使用フラグ(血糖値上限)</summary>
            Private _IsAlertHighValueOver As Boolean
            ''' <summary>アラーム機能使用フラグ(血糖値下限)</summary>
            Private _IsAlertLowValueUnder As Boolean
            ''' <summary>アラーム値上限値</summary>
            Private _AlertHighValue As String
            ''' <summary>アラーム値下限値</summary>
            Private _AlertLowValue As String
            ''' <summary>アラームメッセージ内容</summary>
            Private _AlertMessage As String
            ''' <summary>アラーム機能使用フラグ(削除)</summary>
            Private _IsDeleteEnabled As Boolean
            ''' <summary>アラーム機能使用フラグ(同一オーダー)</summary>
            Private _IsAlertSameOrder As Boolean
            ''' <summary>アラーム機能使用フラグ(オーダー実施済)</summary>
            Private _IsAlertComplateOrder As Boolean
            ''' <summary>アラーム機能使用フラグ(他日付計測)</summary>
            Private _IsAlertOtherMeasDate As Boolean
            ''' <summary>アラーム機能使用フラグ(オーダーNo未登録また企図通知未)</summary>
            Private _IsOrderNoregistKarteSend As Boolean
            ''' <summary>アラームメッセージ内容(同一オーダー)</summary>
            Private _AlertSameOrder As String
            ''' <summary>アラームメッセージ内容(オーダー実施済)</summary>
            Private _AlertComplateOrder As String
            ''' <summary>アラームメッセージ内容(他日付計測)</summary>
            Private _AlertOtherMeasDate As String
            ''' <summary>アラームメッセージ内容(オーダーNo未登録また企図通知未)</summary>
            Private _OrderNoregistKarteSend As String
            ''' <summary>POCT未登録データフラグ</summary>
            Private _IsPoctUnregist As Boolean
            ''' <summary> 追加データのPOCT未登録フラグ </summary>
            Private _IsAddPoctUnregist As Boolean

            ''' <summary>
            ''' These ten flags are set to False explicitly; the other Boolean fields, such as
            ''' IsExistsOrderNo, IsDelete and IsDeleteEnabled, also start as False through the
            ''' language default. String fields start as Nothing until a converter assigns them.
            ''' </summary>
            Public Sub New()
                Me.IsDataHinkai = False
                Me.IsAlertSameMeasDatetime = False
                Me.IsAlertHighValueOver = False
                Me.IsAlertLowValueUnder = False
                Me.IsAlertSameOrder = False
                Me.IsAlertComplateOrder = False
                Me.IsAlertOtherMeasDate = False
                Me.IsOrderNoregistKarteSend = False
                Me.IsPoctUnregist = False
                Me.IsAddPoctUnregist = False
            End Sub

            ''' <summary>
            ''' Kept as a string, so any numeric comparison, for example against AlertHighValue or
            ''' AlertLowValue, has to parse it first.
            ''' </summary>
            Public Property GlucoseValue() As String
                Get
                    Return _GlucoseValue
                End Get
                Set(ByVal Value As String)
                    _GlucoseValue = Value
                End Set
            End Property
            ''' <summary>
            ''' Until assigned, this holds the Date default of 1 January 0001, not Nothing, so an
            ''' unset value cannot be told apart by a null check.
            ''' </summary>
            Public Property CalcDateValue() As Date
                Get
                    Return _CalcDateValue
                End Get
                Set(ByVal Value As Date)
                    _CalcDateValue = Value
                End Set
            End Property
            ''' <summary>
            ''' The time of day is stored as text separately from CalcDateValue, and seconds are
            ''' stored in CalcTimeSecValue, so combining them is left to the code that reads these
            ''' values.
            ''' </summary>
            Public Property CalcTimeValue() As String
                Get
                    Return _CalcTimeValue
                End Get
                Set(ByVal Value As String)
                    _CalcTimeValue = Value
                End Set
            End Property
            Public Property CalcTimeSecValue() As String
                Get
                    Return _CalcTimeSecValue
                End Get
                Set(ByVal Value As String)
                    _CalcTimeSecValue = Value
                End Set
            End Property
            ''' <summary>
            ''' Uses the Structures.MarkDiv enum, so its default before assignment is that enum's
            ''' zero value.
            ''' </summary>
            Public Property Mark() As Structures.MarkDiv
                Get
                    Return _Mark
                End Get
                Set(ByVal Value As Structures.MarkDiv)
                    _Mark = Value
                End Set
            End Property
            Public Property ValueDiv() As String
                Get
                    Return _ValueDiv
                End Get
                Set(ByVal Value As String)
                    _ValueDiv = Value
                End Set
            End Property
            Public Property HiLoDiv() As String
                Get
                    Return _HiLoDiv
                End Get
                Set(ByVal Value As String)
                    _HiLoDiv = Value
                End Set
            End Property
            Public Property TimeZone() As String
                Get
                    Return _TimeZone
                End Get
                Set(ByVal Value As String)
                    _TimeZone = Value
                End Set
            End Property
            Public Property MngIdReadSetting() As String
                Get
                    Return _MngIdReadSetting
                End Get
                Set(ByVal Value As String)
                    _MngIdReadSetting = Value
                End Set
            End Property
            Public Property CalcIdReadSetting() As String
                Get
                    Return _CalcIdReadSetting
                End Get
                Set(ByVal Value As String)
                    _CalcIdReadSetting = Value
                End Set
            End Property
            Public Property SenserNoReadSetting() As String
                Get
                    Return _SenserNoReadSetting
                End Get
                Set(ByVal Value As String)
                    _SenserNoReadSetting = Value
                End Set
            End Property
            Public Property CauseId() As String
                Get
                    Return _CauseId
                End Get
                Set(ByVal Value As String)
                    _CauseId = Value
                End Set
            End Property
            Public Property UserUpdte() As String
                Get
                    Return _UserUpdte
                End Get
                Set(ByVal Value As String)
                    _UserUpdte = Value
                End Set
            End Property
            Public Property CalcUserId() As String
                Get
                    Return _CalcUserId
                End Get
                Set(ByVal Value As String)
                    _CalcUserId = Value
                End Set
            End Property
            Public Property LotNo() As String
                Get
                    Return _LotNo
                End Get
                Set(ByVal Value As String)
                    _LotNo = Value
                End Set
            End Property
            Public Property ExproationNengetu() As String
                Get
                    Return _ExproationNengetu
                End Get
                Set(ByVal Value As String)
                    _ExproationNengetu = Value
                End Set
            End Property
            Public Property MeasUserAuth() As String
                Get
                    Return _MeasUserAuth
                End Get
                Set(ByVal Value As String)
                    _MeasUserAuth = Value
                End Set
            End Property
            Public Property PatientAuth() As String
                Get
                    Return _PatientAuth
                End Get
                Set(ByVal Value As String)
                    _PatientAuth = Value
                End Set
            End Property
            Public Property CalcNo() As String
                Get
                    Return _CalcNo
                End Get
                Set(ByVal Value As String)
                    _CalcNo = Value
                End Set
            End Property
            Public Property PatientId() As String
                Get
                    Return _PatientId
                End Get
                Set(ByVal Value As String)
                    _PatientId = Value
                End Set
            End Property
            Public Property CalcSeqNo() As String
                Get
                    Return _CalcSeqNo
                End Get
                Set(ByVal Value As String)
                    _CalcSeqNo = Value
                End Set
            End Property
            Public Property OrderNo() As String
                Get
                    Return _OrderNo
                End Get
                Set(ByVal Value As String)
                    _OrderNo = Value
                End Set
            End Property
            Public Property OrderDate() As String
                Get
                    Return _OrderDate
                End Get
                Set(ByVal Value As String)
                    _OrderDate = Value
                End Set
            End Property
            Public Property OrderUnreadFlg() As String
                Get
                    Return _OrderUnreadFlg
                End Get
                Set(ByVal Value As String)
                    _OrderUnreadFlg = Value
                End Set
            End Property
            ''' <summary>
            ''' A Boolean rather than a check on OrderNo, so it must be set by whoever fills the
            ''' order fields. It defaults to False.
            ''' </summary>
            Public Property IsExistsOrderNo() As Boolean
                Get
                    Return _IsExistsOrderNo
                End Get
                Set(ByVal Value As Boolean)
                    _IsExistsOrderNo = Value
                End Set
            End Property
            ''' <summary>
            ''' Both authentication-type properties use the Structures.POCTAuthType enum and are
            ''' never set in the constructor.
            ''' </summary>
            Public Property PatientAuthType() As Structures.POCTAuthType
                Get
                    Return _PatientAuthType
                End Get
                Set(ByVal Value As Structures.POCTAuthType)
                    _PatientAuthType = Value
                End Set
            End Property
            Public Property MeasUserAuthType() As Structures.POCTAuthType
                Get
                    Return _MeasUserAuthType
                End Get
                Set(ByVal Value As Structures.POCTAuthType)
                    _MeasUserAuthType = Value
                End Set
            End Property
            Public Property IsDelete() As Boolean
                Get
                    Return _IsDelete
                End Get
                Set(ByVal Value As Boolean)
                    _IsDelete = Value
                End Set
            End Property
            Public Property PatientName() As String
                Get
                    Return _PatientName
                End Get
                Set(ByVal Value As String)
                    _PatientName = Value
                End Set
            End Property
            Public Property MeasUserName() As String
                Get
                    Return _MeasUserName
                End Get
                Set(ByVal Value As String)
                    _MeasUserName = Value
                End Set
            End Property
            Public Property TimeZoneId() As String
                Get
                    Return _TimeZoneId
                End Get
                Set(ByVal Value As String)
                    _TimeZoneId = Value
                End Set
            End Property
            Public Property TimeZoneName() As String
                Get
                    Return _TimeZoneName
                End Get
                Set(ByVal Value As String)
                    _TimeZoneName = Value
                End Set
            End Property
            Public Property EditBtnType() As Structures.EditBtnType
                Get
                    Return _EditBtnType
                End Get
                Set(ByVal Value As Structures.EditBtnType)
                    _EditBtnType = Value
                End Set
            End Property

            ''' <summary>
            ''' A per-row copy of the serial number and product code, stored separately from the
            ''' unit-level SerialNo and ProductCode headers.
            ''' </summary>
            Public Property SerialNo() As String
                Get
                    Return _SerialNo
                End Get
                Set(ByVal Value As String)
                    _SerialNo = Value
                End Set
            End Property
            Public Property ProductCd() As String
                Get
                    Return _ProductCd
                End Get
                Set(ByVal Value As String)
                    _ProductCd = Value
                End Set
            End Property
            Public Property RegistDateTime() As String
                Get
                    Return _RegistDateTime
                End Get
                Set(ByVal Value As String)
                    _RegistDateTime = Value
                End Set
            End Property

            ''' <summary>
            ''' Each alarm condition has its own flag, and several have a matching message string
            ''' such as AlertSameOrder or AlertOtherMeasDate. A flag and its message are set
            ''' independently.
            ''' </summary>
            Public Property IsDataHinkai() As Boolean
                Get
                    Return _IsDataHinkai
                End Get
                Set(ByVal Value As Boolean)
                    _IsDataHinkai = Value
                End Set
            End Property
            Public Property IsAlertSameMeasDatetime() As Boolean
                Get
                    Return _IsAlertSameMeasDatetime
                End Get
                Set(ByVal Value As Boolean)
                    _IsAlertSameMeasDatetime = Value
                End Set
            End Property
            Public Property IsAlertHighValueOver() As Boolean
                Get
                    Return _IsAlertHighValueOver
                End Get
                Set(ByVal Value As Boolean)
                    _IsAlertHighValueOver = Value
                End Set
            End Property
            Public Property IsAlertLowValueUnder() As Boolean
                Get
                    Return _IsAlertLowValueUnder
                End Get
                Set(ByVal Value As Boolean)
                    _IsAlertLowValueUnder = Value
                End Set
            End Property
            Public Property AlertHighValue() As String
                Get
                    Return _AlertHighValue
                End Get
                Set(ByVal Value As String)
                    _AlertHighValue = Value
                End Set
            End Property
            Public Property AlertLowValue() As String
                Get
                    Return _AlertLowValue
                End Get
                Set(ByVal Value As String)
                    _AlertLowValue = Value
                End Set
            End Property
            Public Property AlertMessage() As String
                Get
                    Return _AlertMessage
                End Get
                Set(ByVal Value As String)
                    _AlertMessage = Value
                End Set
            End Property

            Public Property IsDeleteEnabled() As Boolean
                Get
                    Return _IsDeleteEnabled
                End Get
                Set(ByVal Value As Boolean)
                    _IsDeleteEnabled = Value
                End Set
            End Property
            Public Property IsAlertSameOrder() As Boolean
                Get
                    Return _IsAlertSameOrder
                End Get
                Set(ByVal Value As Boolean)
                    _IsAlertSameOrder = Value
                End Set
            End Property
            Public Property IsAlertComplateOrder() As Boolean
                Get
                    Return _IsAlertComplateOrder
                End Get
                Set(ByVal Value As Boolean)
                    _IsAlertComplateOrder = Value
                End Set
            End Property
            Public Property IsAlertOtherMeasDate() As Boolean
                Get
                    Return _IsAlertOtherMeasDate
                End Get
                Set(ByVal Value As Boolean)
                    _IsAlertOtherMeasDate = Value
                End Set
            End Property
            Public Property IsOrderNoregistKarteSend() As Boolean
                Get
                    Return _IsOrderNoregistKarteSend
                End Get
                Set(ByVal Value As Boolean)
                    _IsOrderNoregistKarteSend = Value
                End Set
            End Property
            Public Property AlertSameOrder() As String
                Get
                    Return _AlertSameOrder
                End Get
                Set(ByVal Value As String)
                    _AlertSameOrder = Value
                End Set
            End Property
            Public Property AlertComplateOrder() As String
                Get
                    Return _AlertComplateOrder
                End Get
                Set(ByVal Value As String)
                    _AlertComplateOrder = Value
                End Set
            End Property
            Public Property AlertOtherMeasDate() As String
                Get
                    Return _AlertOtherMeasDate
                End Get
                Set(ByVal Value As String)
                    _AlertOtherMeasDate = Value
                End Set
            End Property
            Public Property OrderNoregistKarteSend() As String
                Get
                    Return _OrderNoregistKarteSend
                End Get
                Set(ByVal Value As String)
                    _OrderNoregistKarteSend = Value
                End Set
            End Property
            ''' <summary>
            ''' IsPoctUnregist and IsAddPoctUnregist are separate flags, both cleared by the
            ''' constructor, and nothing in this class links them to each other.
            ''' </summary>
            Public Property IsPoctUnregist() As Boolean
                Get
                    Return _IsPoctUnregist
                End Get
                Set(ByVal value As Boolean)
                    _IsPoctUnregist = value
                End Set
            End Property
            Public Property IsAddPoctUnregist() As Boolean
                Get
                    Return _IsAddPoctUnregist
                End Get
                Set(ByVal value As Boolean)
                    _IsAddPoctUnregist = value
                End Set
            End Property
        End Class

        ''' <summary>BYOT下限</summary>
        Private _ByotoAuth As String

        ''' <summary>
        ''' A unit-level string value, declared after BGDataDetail but belonging to BGDataUnit.
        ''' </summary>
        Public Property ByotoAuth() As String
            Get
                Return _ByotoAuth
            End Get
            Set(ByVal Value As String)
                _ByotoAuth = Value
            End Set
        End Property


        ''' <summary>
        ''' An auto-implemented property, so unlike the other members it has no declared backing
        ''' field. It starts as False for every new unit, including the placeholders made before
        ''' conversion.
        ''' </summary>
        Public Property IsUnregist() As Boolean = False

    End Class

End Class

''' <summary>
''' コンボボックスデータクラス
''' </summary>
Public Class CombItem

#Region "定数・変数定義"

    ''' <summary>
    ''' Backing field for Id; Nothing until set.
    ''' </summary>
    Private _Id As String

    ''' <summary>
    ''' Backing field for Name; Nothing until set.
    ''' </summary>
    Private _Name As String

#End Region


#Region "プロパティ"


    ''' <summary>
    ''' IDの取得・設定
    ''' </summary>
    Public Property Id As String
        Set(ByVal value As String)
            ' Stores the value as given, with no checks, so Nothing or an empty string is
            ' accepted.
            _Id = value
        End Set
        Get
            Return _Id
        End Get
    End Property

    ''' <summary>
    ''' Nameの取得・設定
    ''' </summary>
    Public Property Name As String
        Set(ByVal value As String)
            ' Stores the value as given, with no checks, so Nothing or an empty string is
            ' accepted.
            _Name = value
        End Set
        Get
            Return _Name
        End Get
    End Property

#End Region

End Class
