' Gathers the shared pieces of an RFID reader program: step numbers for a serial receive state
' machine, byte offsets of regions in a tag memory map, framing and reply bytes, config keys, and
' small helpers. The getIni functions read the RfidSetting section through PgRfidexeXML and fall
' back to fixed defaults when a value is absent or not numeric. PlaySound and StopSound drive
' winmm's MCI command strings under the single alias MySound, so a sound must be stopped and
' closed before that alias can be opened again. The remaining functions are stateless string and
' byte helpers.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.IO
Public Module ComFunc

    ''' <summary>
    ''' 測定データ種別
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SERIAL_RECEIVE_MODE_OLD
        ''' <summary>セクタパスワードを現在のセクタのパスワードに書き換えます</summary>
        PRESENT_SECTOR_PASSWORD = 1
        ''' <summary>機器インデックスのデータを読む/チェックを行う</summary>
        MEM_KISHU_INDEX = 11
        ''' <summary>RFインターフェースのメモリを読む/チェックを行う</summary>
        MEM_RF_CONTROL = 12
        ''' <summary>機器情報のデータを読む/チェックを行う</summary>
        MEM_KIKI_INFO = 13
        ''' <summary>測定データ管理のデータを読む/チェックを行う</summary>
        MEM_MEAS_DATA_KANRI = 14

        ''' <summary>測定データのデータを読む/チェックを行う</summary>
        MEM_MEAS_DATA = 15

        ''' <summary>測定結果High管理データを読む</summary>
        MEM_MEAS_KEKKA_HIGH = 16
        ''' <summary>測定結果Normal管理データを読む</summary>
        MEM_MEAS_KEKKA_NORMAL = 17
        ''' <summary>測定結果Low管理データを読む</summary>
        MEM_MEAS_KEKKA_LOW = 18

        ''' <summary>QCデータ管理のデータを読む/チェックを行う</summary>
        MEM_QC_DATA_KANRI = 19

        ''' <summary>運動制御のデータを読む/チェックを行う </summary>
        MEM_MOTION_CONTROL = 20

        ''' <summary>処理の終了</summary>
        END_STEP = 99
    End Enum
    ''' <summary>
    ''' Members without an explicit value take the previous value plus one, so HEADER_READ is 2 and
    ''' MEAS_DATA_CALC_RETRY is 8. Adding a member inside that run shifts every later implicit
    ''' value, which changes any step number that is stored or compared.
    ''' </summary>
    Public Enum SERIAL_RECEIVE_MODE
        ''' <summary>セクタパスワードを現在のセクタのパスワードに書き換えます</summary>
        PRESENT_SECTOR_PASSWORD = 1
        ''' <summary>Header部を読み出し準備</summary>
        HEADER_READ
        ''' <summary>Header部を計算</summary>
        HEADER_CALC

        ''' <summary>最新の新規測定データを読み出し</summary>
        GET_NEW_DATA
        ''' <summary>最新の新規測定データを計算し、エラーチェック、データを取り出し、READER_PORTの場合、APIに投げる-不足の場合はMEAS_DATA_CALCへ, 完了の場合はレスポンスを投げる</summary>
        NEW_DATA_CALC

        ''' <summary>測定データ読み出し準備</summary>
        GET_MEAS_DATA
        ''' <summary>測定データを計算、ファイルへ書き込み、READER_PORTの場合はレスポンスを投げ、MEAS_DATA_CALC_RETRYに飛ばす</summary>
        MEAS_DATA_CALC
        ''' <summary>主に(再度写真とりなおし、又は、先に再度取り直し、後で取り直し)の場合、このstepに至り
        ''' ADDRESSから5件前のデータを読み込み、チェックを行います。
        ''' ビープ音が鳴り、写真を取り直します。
        ''' 写真を取り直し後には、次のアドレスの分から測定データを読み出し、MEAS_DATA_CALCへジャンプ</summary>
        MEAS_DATA_CALC_RETRY

        ''' <summary>チェックサム更新目的(gmn_hyoji_fileのみ再度更新) </summary>
        UPDATE_CHECK_SUM_GMN_HYOJI_SHIJI = 20
        ''' <summary>チェックサム更新目的(gmn_hyoji_file, shiji_file) </summary>
        UPDATE_CHECK_SUM_START_SHIJI = 21

        ''' <summary>[strNenGappiHyojiMode]からGMN__TOP.shoharakaitanGMN_TOP_dataでセットされた時刻設定値へ変更する</summary>
        UPDATE_DATETIME01 = 26
        ''' <summary>[strNenGappiHyojiMode]からUSB経由で貰った値へ極座標設定値へ変更する</summary>
        UPDATE_DATETIME02 = 27
        ''' <summary>[strNenGappiHyojiMode]からUSB経由で貰った値へ直接設定値へ変更する</summary>
        UPDATE_DATETIME03 = 28
        ''' <summary>UPDATE_DATETIME01, 02, 03共、timeSetInfoの値も更新する</summary>
        UPDATE_TIME_SET_INFO = 38

        ''' <summary>RFインターフェースのメモリを書く(含 gmn_hyoji_flag_start_time_set、平均荷重有無判定モード情報(1Byte)、SDカード保管先(10Byte)、Summary保管先(10Byte)、SendLevel（2Byte)</summary>
        UPDATE_RF_CONTROL_HOSTSIDE_EEPROM = 50
        ''' <summary>RFインターフェースのメモリを書く(gmn_hyoji_fileのみ更新)</summary>
        UPDATE_RF_CONTROL_HOSTSIDE_ONLY_GMN_HYOJI_SHIJI = 51
        ''' <summary>RFインターフェースのメモリを書く(gmn_hyoji_file, shiji_file)</summary>
        UPDATE_RF_CONTROL_HOSTSIDE_ONLY_START_SHIJI = 52

        ''' <summary>連続読込モードによる連続読込機能</summary>
        CONTINUOUS_INVENTRY_RET = 60
        ''' <summary>連続読込モードによる連続読込機能-マックスの検出</summary>
        CONTINUOUS_INVENTRY_READMACHI = 61
        ''' <summary>コマンドモード-0x00のコマンドモードの設定</summary>
        COMMAND_MODE = 62
        ''' <summary>NAKが来た場合戻すSTEPのもととなるSTEP</summary>
        RESET_TO_READY = 63

        ''' <summary>LED(赤色)をOFFに設定する</summary>
        LED_RED_OFF = 71
        ''' <summary>LED(赤色)をONに設定する</summary>
        LED_RED_ON = 72
        ''' <summary>LED(青色)をOFFに設定する</summary>
        LED_BLUE_OFF = 73
        ''' <summary>LED(青色)をONに設定する</summary>
        LED_BLUE_ON = 74

        ''' <summary>1: [0x01] Reader Port通信の初期化</summary>
        READER_PORT_INIT1 = 76
        ''' <summary>2: [Z] Reader Port通信の初期化</summary>
        READER_PORT_INIT2 = 77
        ''' <summary>3: [0x11] Reader Port通信の初期化</summary>
        READER_PORT_INIT3 = 78

        ''' <summary>RESET信号を送る-正常の場合メモリマップ準備</summary>
        WAIT_RESET_RECV_ACK = 94
        ''' <summary>NAKの場合はメッセージ修理中等に変更</summary>
        WAIT_RESET_RECV_NAK = 95
        ''' <summary>【　リセット　】へリトライし、次のステップを指定　</summary>
        WAIT_RESET_SEND = 96

        ''' <summary>計算時にエラーが発見された場合</summary>
        ERROR_STEP = 97
        ''' <summary>SERIAL_RECEIVE_MODE_OLDに存在し、SERIAL_RECEIVE_MODEに存在しないSTEPの場合</summary>
        NOT_SEND = 98

        ''' <summary>処理の終了</summary>
        END_STEP = 99
    End Enum

    ''' <summary>QUANOREX-Q1の場合と、動物の場合とでシーケンスが異なる</summary>
    Public Enum STATUS_KOUMOKU
        'ヒト項目
        ''' <summary>セクタパスワードが正しい場合、0x01 / 間違っている場合、0x02</summary>
        PASSWORD_AUTH = 0
        ''' <summary>
        ''' Values are explicit and not contiguous: 9 and 12–20 are skipped, one group starts at 21
        ''' and another at 32. A new item must therefore pick a free number rather than rely on
        ''' ordering.
        ''' </summary>
        HEADER_READ = 1
        ''' <summary>データ個数</summary>
        DATA_COUNT = 2
        ''' <summary>最新データ格納番号　計算ステータス</summary>
        NEW_DATA_INDEX = 3
        CHK_DATA_READ = 4
        PRG_DATA_READ = 5

        CHK_QC_HIGH = 6
        CHK_QC_NORMAL = 7
        CHK_QC_LOW = 8

        MAKE_FILE = 10
        CHECK_JIKOKU = 11
        'れんこんのみ
        RF_HOST_ONLY = 21
        CHECK_SUM01 = 22
        TIME_SET_INFO01 = 23
        RF_EEPROM = 24


        CHECK_SUM02 = 32
        TIME_SET02 = 33
        TIME_SET_INFO02 = 34

    End Enum

    ''' <summary>
    ''' These section and key names are passed to PgRfidexeXML.GetValueBySettingConfig by the getIni
    ''' functions below, so renaming one changes which config entry is read.
    ''' </summary>
    Public Const CONFIG_SECTION As String = "RfidSetting"
    Public Const CONFIG_KEY_PGMODE As String = "PGMode"
    Public Const CONFIG_KEY_BUZZAR_VOL As String = "BuzzarVol"
    Public Const CONFIG_KEY_BUZZAR_CONNECTED As String = "BuzzarOnConnected"
    Public Const CONFIG_KEY_BUZZAR_ERR_DISCONNECTED As String = "BuzzarOnErrDisconnected"
    Public Const CONFIG_KEY_BUZZAR_DISCONNECTED As String = "BuzzarOnDisconnected"

    Public Const CONFIG_KEY_CONN_LOG_MODE As String = "ConnLogMode"
    Public Const CONFIG_KEY_TIME_SET_MODE As String = "TimeSetMode"
    Public Const CONFIG_KEY_TIME_SET_LIMIT As String = "TimeSetLimit"

    Public Const RECV_DATA_ACK_NAK_INDEX As Integer = 2
    ''' <summary>コマンドモード設定戻り値 データ長</summary>
    Public Const COMMAND_MODE_RETURN_DTLENGTH As Integer = 7
    ''' <summary>ブザー設定戻り値 データ長</summary>
    Public Const BUZZAR_RETURN_DTLENGTH As Integer = 7
    ''' <summary>オープン時／クローズ時戻り値 データ長(ACK)</summary>
    Public Const LED_RETURN_DTLENGTH_ACK As Integer = 8
    ''' <summary>オープン時／クローズ時戻り値 データ長(NAK</summary>
    Public Const LED_RETURN_DTLENGTH_NAK As Integer = 17

    ''' <summary>Portオープン後戻り値 データ長</summary>
    Public Const READER_PORT_INIT_RETURN_DTLENGTH As Integer = 8

    ''' <summary>リセット待ち-送信後戻り値 データ長</summary>
    Public Const RESET_WAIT_SEND_RETURN_DTLENGTH As Integer = 17

    ''' <summary>連続Inventory 戻り値のデータ長 </summary>
    Public Const CONTINUOUS_INVENTRY_COMMAND_RETURN_DTLENGTH As Integer = 7
    ''' <summary>タグデータ長</summary>
    Public Const CONTINUOUS_INVENTRY_TAGDTLENGTH As Integer = 15

    Public Const RESET_TO_READY_RETURN_DTLENGTH As Integer = 8

    ''' <summary>▼機器インデックス領域（Bank2のブロック0～3)16 バイト</summary>
    Public Const MEM_KISHU_INDEX_BYTE_ADDRESS As Integer = 0
    Public Const MEM_KISHU_INDEX_BYTE_SIZE As Integer = 16


    ''' <summary>▼RFインターフェースの為のメモリ(Bank0のブロック4～7)16 バイト</summary>
    Public Const MEM_RF_CONTROL_BYTE_ADDRESS As Integer = 16
    Public Const MEM_RF_CONTROL_BYTE_SIZE As Integer = 16
    ''' <summary>▼機器情報領域（Bank2のブロック4～11)32 バイト</summary>
    Public Const MEM_KIKI_INFO_BYTE_ADDRESS As Integer = 32
    Public Const MEM_KIKI_INFO_BYTE_SIZE As Integer = 32

    ''' <summary>▼測定データ管理領域（Bank2のブロック16～19）16 バイト</summary>
    Public Const MEM_MEAS_DATA_KANRI_BYTE_ADDRESS As Integer = 64
    Public Const MEM_MEAS_DATA_KANRI_BYTE_SIZE As Integer = 16
    ''' <summary>
    ''' The header regions lie back to back: 0+16 = 16, 16+16 = 32, 32+32 = 64 and 64+16 = 80. The
    ''' header is therefore exactly 80 bytes and ends where the measurement data begins.
    ''' </summary>
    Public Const MEM_HEADER_SIZE As Integer = 80
    ''' <summary>▼測定データ領域　（Bank3）7600 バイト</summary>
    Public Const MEM_MEAS_DATA_BYTE_ADDRESS As Integer = 80
    ''' <summary>測定データ1個数分のMEMサイズ</summary>
    Public Const MEM_MEAS_DATA_BYTE_1DATA_SIZE As Integer = 76
    ''' <summary>測定データ個数（100個）</summary>
    Public Const MEM_MEAS_DATA_KENSUU As Integer = 100
    ''' <summary>
    ''' 76 bytes × 100 records = 7600, so the data area spans bytes 80 to 7679 and the High result
    ''' region starts right after it at 7680. With records packed in order, record n (counting from
    ''' 0) would start at 80 + 76 × n, for example 308 for n = 3.
    ''' </summary>
    Public Const MEM_MEAS_DATA_BYTE_ALL_SIZE As Integer = 7600

    '▼測定結果（Bank4) 60 バイト
    'U仕様書 EP2431 No.217 A3 616ページ
    Public Const MEM_MEAS_CONTROL_HIGH_BYTE_ADDRESS As Integer = 7680
    Public Const MEM_MEAS_CONTROL_NORMAL_BYTE_ADDRESS As Integer = 7740
    Public Const MEM_MEAS_CONTROL_LOW_BYTE_ADDRESS As Integer = 7800
    ''' <summary>
    ''' The three result regions are 60 bytes each: 7680 + 60 = 7740, 7740 + 60 = 7800, and 7800 +
    ''' 60 = 7860, which is where the QC management region begins.
    ''' </summary>
    Public Const MEM_MEAS_CONTROL_BYTE_SIZE As Integer = 60


    ''' <summary>▼QCデータ管理領域（Bank5）16 バイト</summary>
    Public Const MEM_QC_DATA_KANRI_BYTE_ADDRESS As Integer = 7860
    Public Const MEM_QC_DATA_KANRI_BYTE_SIZE As Integer = 16

    ''' <summary>▼運動制御領域 (Bank5、BANK6)128 バイト</summary>
    Public Const MEM_MOTION_CONTROL_BYTE_ADDRESS As Integer = 7876
    ''' <summary>
    ''' 7860 + 16 = 7876 starts the motion control region, and 7876 + 128 = 8004 is its end, which
    ''' stays inside the 8192-byte map defined below.
    ''' </summary>
    Public Const MEM_MOTION_CONTROL_BYTE_SIZE As Integer = 128

    Public Const STX As Byte = &H2         'データスタート
    Public Const ETX As Byte = &H3         'データエンド
    Public Const DLE As Byte = &H10        'データリンクエスケープ
    Public Const NAK As Byte = &H15        'ネガティブアクノレッジ
    Public Const CR As Byte = &HD          '復帰コード
    ''' <summary>
    ''' Same value as CR; both names refer to the carriage-return byte.
    ''' </summary>
    Public Const HEX_0x0D As Byte = &HD     'CR

    Public Const RETURN_ACK As Integer = &H30
    Public Const RETURN_NAK As Integer = &H31

    ''' <summary>
    ''' The sizes nest: 4-byte blocks × 32 = 128 bytes, which equals ONE_SECTOR_SIZE, and 128 × 64
    ''' sectors = 8192, which equals MEMORY_MAP_SIZE. Every region address above therefore falls
    ''' within one 8192-byte image.
    ''' </summary>
    Public Const ONE_BLOCK_SIZE As Integer = 4
    Public Const BLOCK_COUNT As Integer = 32
    Public Const ONE_SECTOR_SIZE As Integer = 128
    Public Const SECTOR_COUNT As Integer = 64
    Public Const MEMORY_MAP_SIZE As Integer = 8192

    Public Const READ_SINGLE_BLOCK_HEADER As Integer = 6
    Public Const READ_MULTIPLE_BLOCK_HEADER As Integer = 6
    Public Const READ_MULTIPLE_BLOCK_FOOTER As Integer = 5

    Public Const CMD_PRESENT_SECTOR_PASSWORD_NAK_LENGTH As Integer = 8

    Public Const SPACE As String = " "

    Public ReadOnly PASS_CODE() As Byte = New Byte() {&H0, &H0, &H0, &H0}

    ''' <summary>
    ''' ANSI declaration of the MCI command-string call. Every caller in this module passes an empty
    ''' return buffer of length 0 and a zero callback, and none examines the returned status.
    ''' </summary>
    Private Declare Ansi Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" ( _
    ByVal lpstrCommand As String, _
    ByVal lpstrReturnString As String, _
    ByVal uReturnLength As Integer, _
    ByVal hwndCallback As Integer) As Integer

    ''' <summary>
    ''' Takes bits 8–15: 4660 (0x1234) &gt;&gt; 8 = 18 (0x12). A negative input stays negative after
    ''' the arithmetic shift and Mod, so CByte overflows and the Catch returns 0; for example, -1
    ''' gives 0.
    ''' </summary>
    Public Function UpperValue(ByVal intValue As Integer) As Byte

        Try
            Return CByte((intValue >> 8) Mod 256)

        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Keeps the low byte: 4660 Mod 256 = 52 (0x34). As with UpperValue, a negative value makes Mod
    ''' negative, CByte throws, and 0 is returned.
    ''' </summary>
    Public Function LowerValue(ByVal intValue As Integer) As Byte

        Try
            Return CByte(intValue Mod 256)

        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Every quote is doubled first, and the result is wrapped in quotes only when it holds a comma
    ''' or a quote. So a"b becomes "a""b" while abc is returned unchanged. A Nothing argument throws
    ''' inside the Try and yields an empty string.
    ''' </summary>
    Public Function ConvCSVData(ByVal value As String) As String
        Try
            'CSVフィールドに対して”を""にエスケープに関して補う
            Dim res As String = value.Replace("""", """""")

            ',、”を含む可能性がある文字列をエスケープ
            If res.IndexOf(",") >= 0 Or res.IndexOf("""") >= 0 Then
                res = """" & res & """"
            End If
            Return res
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' length arrives as text and CInt converts it, throwing for non-numeric text. PadLeft never
    ''' shortens, so ("42", "5") gives "00042" but ("123456", "5") stays "123456". The three
    ''' functions after this one follow the same rules with another pad side or character.
    ''' </summary>
    Public Function FmtZeroPadLeft(ByVal value As String, ByVal length As String) As String
        Return value.PadLeft(CInt(length), "0"c)
    End Function
    Public Function FmtZeroPadRight(ByVal value As String, ByVal length As String) As String
        Return value.PadRight(CInt(length), "0"c)
    End Function
    Public Function FmtSpacePadLeft(ByVal value As String, ByVal length As String) As String
        Return value.PadLeft(CInt(length), " "c)
    End Function
    Public Function FmtSpacePadRight(ByVal value As String, ByVal length As String) As String
        Return value.PadRight(CInt(length), " "c)
    End Function

    ''' <summary>
    ''' Splits a string by its length only, without validating the characters. 10 characters are
    ''' read as 2-2-2 then 2-2, 12 as 4-2-2 then 2-2, and 14 add a trailing seconds pair, so
    ''' ABCDEFGHIJ becomes AB/CD/EF GH:IJ. Any other length returns an empty string without logging;
    ''' only an exception, such as one from a Nothing argument, is logged.
    ''' </summary>
    Public Function FormatDateTime(ByVal dtvalue As String) As String
        Try
            Select Case dtvalue.Length
                Case Is = 10
                    Return dtvalue.Substring(0, 2) & "/" & _
                            dtvalue.Substring(2, 2) & "/" & _
                            dtvalue.Substring(4, 2) & " " & _
                            dtvalue.Substring(6, 2) & ":" & _
                            dtvalue.Substring(8, 2)
                Case Is = 12
                    Return dtvalue.Substring(0, 4) & "/" & _
                            dtvalue.Substring(4, 2) & "/" & _
                            dtvalue.Substring(6, 2) & " " & _
                            dtvalue.Substring(8, 2) & ":" & _
                            dtvalue.Substring(10, 2)
                Case Is = 14
                    Return dtvalue.Substring(0, 4) & "/" & _
                            dtvalue.Substring(4, 2) & "/" & _
                            dtvalue.Substring(6, 2) & " " & _
                            dtvalue.Substring(8, 2) & ":" & _
                            dtvalue.Substring(10, 2) & ":" & _
                            dtvalue.Substring(12, 2)
                Case Else
                    Return ""
            End Select
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return ""
        End Try
    End Function

#Region "ini関係"

    ''' <summary>
    ''' Every failure path lands on SVMODE: a missing config, a value matching none of the three
    ''' modes, or an exception. The stored value is compared with the numeric text that CStr
    ''' produces for each enum member.
    ''' </summary>
    Public Function getIniPGMode() As ComDef.PG_MODE
        Try
            If Not PgRfidexeXML.IsExistConfig() Then Return ComDef.PG_MODE.SVMODE
            Dim ret As String = PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_PGMODE)
            If ret = CStr(ComDef.PG_MODE.SVMODE) Then
                Return ComDef.PG_MODE.SVMODE
            ElseIf ret = CStr(ComDef.PG_MODE.NORVOZO51) Then
                Return ComDef.PG_MODE.NORVOZO51
            ElseIf ret = CStr(ComDef.PG_MODE.NORVOZO52UPPER) Then
                Return ComDef.PG_MODE.NORVOZO52UPPER
            End If
            Return ComDef.PG_MODE.SVMODE
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
            Return ComDef.PG_MODE.SVMODE
        End Try
    End Function

    ''' <summary>
    ''' Each of these getters reads its key twice, once for IsNumeric and once for Integer.Parse,
    ''' and returns 0 when the text is not numeric. They have no Try block, so an exception from
    ''' either read or from the parse reaches the caller.
    ''' </summary>
    Public Function getIniBuzzarOnConnected() As Integer
        If Not IsNumeric(PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_BUZZAR_CONNECTED)) Then Return 0
        Return Integer.Parse(PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_BUZZAR_CONNECTED))
    End Function
    Public Function getIniBuzzarOnErrDisconnected() As Integer
        If Not IsNumeric(PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_BUZZAR_ERR_DISCONNECTED)) Then Return 0
        Return Integer.Parse(PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_BUZZAR_ERR_DISCONNECTED))
    End Function
    Public Function getIniBuzzarOnDisconnected() As Integer
        If Not IsNumeric(PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_BUZZAR_DISCONNECTED)) Then Return 0
        Return Integer.Parse(PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_BUZZAR_DISCONNECTED))
    End Function
    Public Function getIniConnLogMode() As Integer
        If Not IsNumeric(PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_CONN_LOG_MODE)) Then Return 0
        Return Integer.Parse(PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_CONN_LOG_MODE))
    End Function
    Public Function getIniTimeSetMode() As Integer
        If Not IsNumeric(PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_TIME_SET_MODE)) Then Return 0
        Return Integer.Parse(PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_TIME_SET_MODE))
    End Function
    Public Function getIniTimeSetLimit() As Integer
        ' Unlike the other getters, a missing or non-numeric limit defaults to 10.
        If Not IsNumeric(PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_TIME_SET_LIMIT)) Then Return 10
        Return Integer.Parse(PgRfidexeXML.GetValueBySettingConfig(CONFIG_SECTION, CONFIG_KEY_TIME_SET_LIMIT))
    End Function


#End Region

    ''' <summary>
    ''' 実行ファイルパス取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEXEPath() As String
        Dim sEXEPath As String = System.Windows.Forms.Application.ExecutablePath
        Return sEXEPath
    End Function

    ''' <summary>
    ''' 実行ファイルフォルダ取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEXEFolder() As String
        ' GetDirectoryName drops the file name from the full executable path, leaving the folder
        ' that holds the program.
        Dim sEXEFolder As String = System.IO.Path.GetDirectoryName(GetEXEPath())
        Return sEXEFolder
    End Function

    ''' <summary>
    ''' WAVファイルを再生する
    ''' </summary>
    ''' <remarks>WAVファイルを再生する</remarks>
    Public Sub PlaySound()

        ' The sound file is fixed as glwave.wav in the startup folder.
        Dim wfile As String = System.Windows.Forms.Application.StartupPath & "\glwave.wav"

        ' StopSound first stops and closes the MySound alias, because MCI will not open a second
        ' device under an alias that is already open.
        StopSound()
        PlaySound(wfile)
    End Sub

    Public Sub PlaySound(ByVal waveFile As String)
        Try
            Dim com As String
            Dim rt As String = ""

            '一応、エイリアスという名前でファイルをオープンする
            com = String.Format("open ""{0}"" alias MySound", waveFile)
            ' The path is wrapped in quotes so a file name containing spaces stays one MCI
            ' argument.
            mciSendString(com, rt, 0, 0)
            '▲WAVが鳴るまでのタイムラグを防ぐため、PlayするWAVは予めオープンしておく

            '再生についてはより柔軟に対応できるよう、エイリアス指定で対応
            com = "play MySound"
            ' Without the wait flag, MCI play returns as soon as playback starts, so this Sub does
            ' not block while the sound plays.
            Call mciSendString(com, "", 0, 0)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' WAVファイルの再生を停止する
    ''' </summary>
    ''' <remarks>WAVファイルの再生を停止する</remarks>
    Public Sub StopSound()

        ' Stop then close releases the alias for the next open. Status codes are not checked, so
        ' an alias that is not open only yields an error status that goes unread.
        mciSendString("stop MySound", "", 0, 0)
        mciSendString("close MySound", "", 0, 0)
    End Sub

End Module
