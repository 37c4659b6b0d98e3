' Brings the database schema up to date in a fixed order. VersionUp first makes sure the
' bookkeeping tables exist: the version, its log, and a result table. It then runs the legacy
' steps, chosen by comparing the old dotted version string. After that it walks a chain of
' numbered steps keyed on the three-part version read through GetNowDBVersionString. Each numbered
' step runs only when the stored version equals the one before it, and after its work the new
' version and a log row are written. So one call can climb from 0.0.0 to 0.0.63, and a later call
' resumes where an earlier one stopped.
Option Strict Off
Option Explicit On

Imports ExSMBG2.DBManager
Imports LogLib
Imports System.Data.OleDb
Imports ADODB

Partial Public Class DBVersionUp
    Implements IDisposable

    ''' <summary>データベースバージョンアップ(main)</summary>
    Public Sub VersionUp()
        ' Any exception from any step is written to the action log as an Error entry, under the
        ' point ID ComponentStockDao_executeInitData and CLASS_NAME, then rethrown. Steps already
        ' completed keep the versions they wrote, so the next call restarts at the first step that
        ' did not finish.
        Try

            ' The connection string is kept in Conn ahead of every table check and step below.
            Conn = DB.GetConnectionString()

            ' M_VERSION テーブルが存在しない場合
            If isExistsTable("M_VERSION") = False Then
                ' M_VERSION テーブル作成
                MakeMVersion(False)
            End If

            ' DBVersionUp テーブルが存在しない場合
            If isExistsTable("DBVersion") = False Then
                ' DBVersionUp テーブル作成
                MakeDBVersion(False)

                ' とりあえず バージョンアップをスキップできるように
                RegistDBVersionString("0", "0", "0")
            End If

            ' DBVersionUpLog テーブルが存在しない場合
            If isExistsTable("DBVersionUpLog") = False Then
                ' DBVersionUpLog テーブル作成
                MakeDBVersionLog(False)
            Else
                ' KHD0915-14:19504:SG対応
                AddDBVersionLog_TermId(False)
            End If

            ' KHD0915-14:19504:SG対応
            ' KHD0915-14結果反映テーブルが存在しない場合
            If isExistsTable("DBVersionUpPoctLog") = False Then
                ' KHD0915-14結果反映テーブル作成
                MakeDBVersionUpPoctLog(False)
            End If

            ' DBバージョン取得
            _DbVersion = GetDbVersion()

            ' limit stays 0 when DATA_HINKAI is missing, so the lock setting below is then left
            ' alone.
            Dim limit As Integer = 0
            ' verno gets its first value only at the 0.0.32 step; the blocks before it test
            ' literal version strings.
            Dim verno As Integer
            If isExistsTable("DATA_HINKAI") Then
                Dim dt As DataTable
                Dim sql As String = "SELECT COUNT(*) FROM DATA_HINKAI"
                ' COUNT(*) yields one row, so the row guard below only matters if GetDataTable
                ' returns an empty table.
                dt = DB.GetDataTable(sql, False)
                If (dt.Rows.Count > 0) Then
                    limit = CInt(dt.Rows(0)(0))
                End If
                ' The lock limit grows with the row count of DATA_HINKAI: 12,000 rows set
                ' MaxLocksPerFile to 120,000, while 9,500 rows or fewer leave DB's limit
                ' unchanged. It is set before any step runs, so every step below works under it. A
                ' count above 214,748,364 makes limit * 10 overflow Integer and throw, which the
                ' Catch logs and rethrows.
                If limit > 9500 Then
                    DB.MaxLocksPerFile = limit * 10
                End If
            End If

            ' データなしの場合はバージョンの履歴が無いので初期化作業実施
            If (_DbVersion = "") Then
                ' An empty version means GetDbVersion found no history. _DbVersion is not re-read
                ' after this call, and an empty string sorts before every legacy version string,
                ' so all four legacy steps below then run as well.
                VersionUp00020()
            End If

            ' *******************************************************

            ' 002.000.001.031より前の場合(2.25.0 => 2.25.7)
            If (_DbVersion < "002.000.001.031") Then
                ' KHD0915-14:19504:SG対応
                VersionUpChareng(False)
            End If

            ' 002.000.001.038より前の場合(2.25.7 => 2.26.6.1)
            ' For CharengSend  2016/10/27
            If (_DbVersion < "002.000.001.038") Then
                ' KHD0915-14:19504:SG対応
                VersionUpCharengSend(False)
            End If

            ' 002.000.001.040より前の場合(2.26.6.1 => 2.27.0.1)
            ' For ESMBGLink 2017/01/26
            If (_DbVersion < "002.000.001.040") Then
                ' KHD0915-14:19504:SG対応
                VersionUpESMBGLink(False)
            End If

            ' 002.000.001.041より前の場合(2.27.0.1 => 2.28.0.2)
            ' For ESMBGLink 2017/04/26
            If (_DbVersion < "002.000.001.041") Then
                ' KHD0915-14:19504:SG対応
                VersionUpESMBGLinkAdd(False)
            End If

            ' DBバージョン更新
            If (_DbVersion <= "002.000.001.041") Then
                SetDbVersion()
            End If

            ' *******************************************************

            _DbVersion = GetNowDBVersionString()
            ' 開発用バージョンの場合
            If (_DbVersion = "999.999.999") Then
                ' バージョンアップスキップ用のバージョンに更新
                RegistDBVersionString("0", "0", "0")
            End If

            ' The version is read again after the possible reset, so a development database at
            ' 999.999.999 becomes 0.0.0 here and then climbs through every numbered step below in
            ' this same call.
            _DbVersion = GetNowDBVersionString()
            ' 初期バージョンの場合
            If (_DbVersion = "0.0.0") Then
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "1")
                ' Going from 0.0.0 to 0.0.1 does no schema work; it only moves a freshly
                ' registered version onto the chain. Each log row carries the version just reached
                ' and the same completion text.
                SetDBVersionUpLog("0.0.1", "DBVersionUp is completed.")
            End If

            ' Each block re-reads the version instead of trusting _DbVersion, because the block
            ' before may just have advanced it. This is what lets one call pass through many steps
            ' in order.
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.1") Then
                ' The step's work runs before the version is written, so if it throws, the stored
                ' version stays at 0.0.1 and the next call repeats this step in full.
                VersionUp0_0_2()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "2")
                ' The log row follows the version update, giving one row per step reached.
                SetDBVersionUpLog("0.0.2", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.2") Then
                VersionUp0_0_3()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "3")
                SetDBVersionUpLog("0.0.3", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.3") Then
                ' Steps run strictly in source order. Each waits for the exact version the
                ' previous one writes, so a block whose test can never match would leave every
                ' later block unreachable.
                VersionUp0_0_4()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "4")
                SetDBVersionUpLog("0.0.4", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.4") Then
                VersionUp0_0_5()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "5")
                SetDBVersionUpLog("0.0.5", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.5") Then
                VersionUp0_0_6()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "6")
                SetDBVersionUpLog("0.0.6", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.6") Then
                VersionUp0_0_7()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "7")
                SetDBVersionUpLog("0.0.7", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.7") Then
                VersionUp0_0_8()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "8")
                SetDBVersionUpLog("0.0.8", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.8") Then
                VersionUp0_0_9()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "9")
                SetDBVersionUpLog("0.0.9", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.9") Then
                VersionUp0_0_10()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "10")
                SetDBVersionUpLog("0.0.10", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            ' Equality, not ordering, selects each step. A version outside this chain, such as
            ' 0.0.99, matches no block, and nothing after the legacy part changes the schema.
            If (_DbVersion = "0.0.10") Then
                VersionUp0_0_11()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "11")
                SetDBVersionUpLog("0.0.11", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.11") Then
                VersionUp0_0_12()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "12")
                SetDBVersionUpLog("0.0.12", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.12") Then
                VersionUp0_0_13()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "13")
                SetDBVersionUpLog("0.0.13", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.13") Then
                VersionUp0_0_14()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "14")
                SetDBVersionUpLog("0.0.14", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.14") Then
                VersionUp0_0_15()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "15")
                SetDBVersionUpLog("0.0.15", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.15") Then
                VersionUp0_0_16()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "16")
                SetDBVersionUpLog("0.0.16", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.16") Then
                VersionUp0_0_17()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "17")
                SetDBVersionUpLog("0.0.17", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.17") Then
                VersionUp0_0_18()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "18")
                SetDBVersionUpLog("0.0.18", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.18") Then
                VersionUp0_0_19()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "19")
                SetDBVersionUpLog("0.0.19", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.19") Then
                VersionUp0_0_20()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "20")
                SetDBVersionUpLog("0.0.20", "DBVersionUp is completed.")
            End If

            ' The column cleanup runs on every call regardless of version, placed after the 0.0.20
            ' step and before 0.0.21. On a database climbing the chain, the later steps therefore
            ' see LOGBOOK_COMMENT_OUTPUT. It acts only while LOGBOOK_COMMET_OUTPUT exists, so
            ' repeat calls do nothing here.
            If (isExistsColumn("INF_MASTER", "LOGBOOK_COMMET_OUTPUT", "")) Then
                Dim sql As String = "ALTER TABLE INF_MASTER DROP COLUMN LOGBOOK_COMMET_OUTPUT"
                ' The old column is dropped before the new one is checked; its values are not
                ' copied into the new column.
                DB.ExecuteSQL(sql, False)
                ' When LOGBOOK_COMMENT_OUTPUT already exists only the drop happens, so the column
                ' is never added twice.
                If (Not isExistsColumn("INF_MASTER", "LOGBOOK_COMMENT_OUTPUT", "")) Then
                    ' The DAO works on this class's DB and is disposed by Using whether
                    ' AddTextColumn returns or throws.
                    Using dataMaster As Common.DataMasterDao = New Common.DataMasterDao(Me.DB)
                        dataMaster.AddTextColumn("LOGBOOK_COMMENT_OUTPUT", 1)

                    End Using
                End If
            End If


            ' BartRequestViewControlUser 追加
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.20") Then
                VersionUp0_0_21()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "21")
                SetDBVersionUpLog("0.0.21", "DBVersionUp is completed.")
            End If

            ' ServiceStartSetting 追加
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.21") Then
                VersionUp0_0_22()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "22")
                SetDBVersionUpLog("0.0.22", "DBVersionUp is completed.")
            End If

            ' CharengSetting SECTION_CD16バイト対応 2016/05/06
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.22") Then
                VersionUp0_0_23()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "23")
                SetDBVersionUpLog("0.0.23", "DBVersionUp is completed.")
            End If

            ' For CharengSend CharengSend 2016/10/18
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.23") Then
                VersionUp0_0_24()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "24")
                SetDBVersionUpLog("0.0.24", "DBVersionUp is completed.")
            End If


            ' For CharengSend CharengSend 2016/10/18
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.24") Then
                VersionUp0_0_25()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "25")
                SetDBVersionUpLog("0.0.25", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.25") Then
                VersionUp0_0_26()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "26")
                SetDBVersionUpLog("0.0.26", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.26") Then
                VersionUp0_0_27()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "27")
                SetDBVersionUpLog("0.0.27", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.27") Then
                VersionUp0_0_28()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "28")
                SetDBVersionUpLog("0.0.28", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.28") Then
                VersionUp0_0_29()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "29")
                SetDBVersionUpLog("0.0.29", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.29") Then
                VersionUp0_0_30()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "30")
                SetDBVersionUpLog("0.0.30", "DBVersionUp is completed.")
            End If

            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.30") Then
                VersionUp0_0_31()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "31")
                SetDBVersionUpLog("0.0.31", "DBVersionUp is completed.")
            End If

            ' For CharengSend employeeId 2017/04/07
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0.31") Then
                VersionUp0_0_32()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", "32")
                SetDBVersionUpLog("0.0.32", "DBVersionUp is completed.")
            End If

            'MAP項目追加  2017/09/14
            verno = "32"
            _DbVersion = GetNowDBVersionString()
            ' The string literal is converted to the Integer 32 under Option Strict Off, so the
            ' text built here is "0.0.32" and the block runs VersionUp0_0_33.
            If (_DbVersion = "0.0." & verno) Then
                VersionUp0_0_33()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                ' verno + 1 is the Integer 33. "0.0." & 33 gives "0.0.33" for the log, and
                ' SetDBVersionString receives 33 converted implicitly to its third parameter's
                ' type.
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '0-4 停止履歴送信(デフォルト名設定)
            verno = "33"
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                VersionUp0_0_34()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            ' Up to the 0.0.40 step each literal restates the version its block expects, so these
            ' blocks do not depend on the counter left by earlier ones.
            verno = "34"
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                VersionUp0_0_35()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  2017/12/15
            verno = "35"
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                VersionUp0_0_36()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  mirrorUnitLot反映
            verno = "36"
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                VersionUp0_0_37()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            ' KHD0915-14:19504:SG対応
            ' 規定の材料抽出パラメータ切替え
            verno = "37"
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' 起動コンポーネント設定のチェンジング項目
                VersionUp0_0_38()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            ' KHD0915-14:19504:SG対応
            ' LOGBOOKコメントN数(0)設定
            verno = "38"
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' LOGBOOKコメントN数(0)設定
                VersionUp0_0_39()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            ' KHD0915-14:19504:SG対応
            ' 印字マルチ対応
            verno = "39"
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' 印字マルチ対応
                VersionUp0_0_40()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            ' KHD0915-14:19504:SG対応
            ' チェリメ送信データ作成対応
            verno = "40"
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' チェリメ送信データ作成対応
                VersionUp0_0_41()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If


            ' From here verno advances by one before each block whether or not the block runs,
            ' which keeps it in step with the method numbers. After the 0.0.40 block it is 40,
            ' this makes 41, the block tests "0.0.41" and runs VersionUp0_0_42. A new step must be
            ' added at the end with its own increment, or every later block would test the wrong
            ' version.
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' 改良項目⑥⑦
                VersionUp0_0_42()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '   2018/08/27 停止原因表示変更
            verno = verno + 1
            ' verno is 42 here, so this block moves a database from 0.0.42 to 0.0.43.
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' 停止原因表示変更
                VersionUp0_0_43()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '   2018/08/27 crcチェック対応
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' crcチェック対応
                VersionUp0_0_44()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '   2018/08/27 ラボ名称変更
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' ラボ名称変更
                VersionUp0_0_45()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '   2018/08/27 油成分検査
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' 油成分検査
                VersionUp0_0_46()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '   2018/08/31 乳成分検査
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            ' verno is 46 here: 0.0.46 becomes 0.0.47.
            If (_DbVersion = "0.0." & verno) Then
                ' 乳成分検査
                VersionUp0_0_47()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  2019/11/21の本体 バージョンアップヒストリーの 61～85
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' 乳成分検査
                VersionUp0_0_48()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  2019/11/21の本体 バージョンアップヒストリーの 61～85
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' 乳成分検査
                VersionUp0_0_49()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  2020/09/10の本体 バージョンアップ②
            SetInitData_DBVersionUp0_0_50Flg()
            ' SetInitData_DBVersionUp0_0_50Flg on the line above is called on every run, before
            ' this check, whatever the version is. verno becomes 49 here, so VersionUp0_0_50 runs
            ' only at 0.0.49.
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' 乳成分検査
                VersionUp0_0_50()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  2021/01/20の本体 バージョンアップ③ IBAR1000(CRP測定)対応
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            ' verno is 50 here, so this block can match only after the 0.0.50 step above has
            ' written 0.0.50.
            If (_DbVersion = "0.0." & verno) Then
                ' 乳成分検査
                VersionUp0_0_51()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  2021/01/20の本体 バージョンアップ② e-看とる対応
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' 乳成分検査
                VersionUp0_0_52()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  2021/01/31の本体 CRP測定ユニットの項目追加
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' 乳成分検査
                VersionUp0_0_53()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  2021/06/04の本体 「キャリブレータロット番号２」追加
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' 乳成分検査
                VersionUp0_0_54()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  2021/06/07の本体 外部ロット設定 ロット情報１２項目追加
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' 乳成分検査
                VersionUp0_0_55()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  2021/07/19の本体 EX-SMBG テーブル列項目追加
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' DATA_HINKAIテーブル「DETECTION_LED_VALUE1」追加、「DETECTION_LED_VALUE2」追加
                VersionUp0_0_56()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  2021/09/07の本体 ロット情報設定画面にCRPL罫線追加
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                VersionUp0_0_57()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            '  2021/11/04の本体 外部ロット設定 IBAR1000A対応
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' CSV送信,印刷するにチェック追加
                VersionUp0_0_58()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            ' verno becomes 58: the block takes 0.0.58 to 0.0.59.
            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' USBメモリの増設を開発する　＋ GtkC通信改造によるCRPL外部ロットの判別
                VersionUp0_0_59()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' XMLレスポンス受取改造
                VersionUp0_0_60()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                ' CRP　値を±８０点以上の値を受け入れ品質不良とする対応
                VersionUp0_0_61()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            If (_DbVersion = "0.0." & verno) Then
                '  ベッド室温測定用ロット設定画面 「R検量線用せディウム」廃止
                VersionUp0_0_62()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

            verno = verno + 1
            _DbVersion = GetNowDBVersionString()
            ' This is the last block. verno becomes 62, and a database at 0.0.62 ends this call at
            ' 0.0.63, the highest version this sequence writes.
            If (_DbVersion = "0.0." & verno) Then
                '  震潜時保留機能実装
                VersionUp0_0_63()
                ' 次バージョンに更新
                SetDBVersionString("0", "0", (verno + 1))
                SetDBVersionUpLog("0.0." & (verno + 1), "DBVersionUp is completed.")
            End If

        Catch ex As Exception
            ' The Error entry carries only ex.Message; the stack trace travels with the rethrown
            ' exception.
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.ComponentStockDao_executeInitData,
                                     CLASS_NAME,
                                     EventLogEntryType.Error,
                                     ex.Message)

            ' Throw without an argument keeps the original stack trace, and the caller receives
            ' the failure. No version was written for the step that failed.
            Throw
        End Try

    End Sub

End Class
