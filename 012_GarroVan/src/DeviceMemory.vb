''' <summary>
''' Holds one device's memory image as an 8192-byte buffer and decodes fixed byte ranges of it into
''' section objects: four header sections in bytes 0-79, 100 measurement slots of 76 bytes from byte
''' 80, three 60-byte result lists, a QC block and a motion block. Callers fill the buffer with
''' SetRecvData, then call CalcHeaderData before CalcMeasData, because the measurement step and the
''' CSV header both read the serial number that the header step decodes. Two 64-entry flag arrays
''' mark which 128-byte blocks of the map are to be read. Database lookups keyed by that serial
''' number supply the user and sync ID lists and the ward-change flag written into the header.
''' </summary>
Public Class DeviceMemory
    ''' <summary>
    ''' メモリマップデータ
    ''' 00000-02047 管理情報
    ''' 02048-07679 検体情報
    ''' 07680-07740 測定結果High
    ''' 07740-07800 測定結果Normal
    ''' 07800-07860 測定結果Low
    ''' 07860-07932 QC管理情報
    ''' 07932-08192 Motion
    ''' </summary>
    ''' <remarks></remarks>
    Private MemoryMapData() As Byte

    ''' <summary>
    ''' 前回の読み込み時のメモリーマップリストフラグ8192/128=64
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadMemoryMapFlgSave() As Byte

    ''' <summary>
    ''' 読み込み行うメモリーマップリストフラグ8192/128=64
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadMemoryMapFlg() As Byte

    Public NowMemoryMapIndex As Integer


    Public mem_kishu_index As MemKishuIndex
    Public mem_rf_control As MemRFControl
    Public mem_kiki_info As MemKikiInfo
    Public mem_meas_data_kanri As MemMeasDataKanri
    ''' <summary>
    ''' One slot per stored measurement, 100 after ResetRecvData; slot i decodes bytes 80 + i*76
    ''' through 80 + i*76 + 75.
    ''' </summary>
    Public mem_meas_data As MemMeasData()

    Public mem_meas_kekka_high As MemMeasKekka
    Public mem_meas_kekka_normal As MemMeasKekka
    Public mem_meas_kekka_low As MemMeasKekka
    Public mem_qc_data_kanri As MemQCDataKanri
    Public mem_motion_control As MemMotionControl

    ''' <summary>
    ''' CalcMeasData fills both lists from the database for the current serial number (user IDs
    ''' here, sync IDs in the next list), and each run replaces the lists.
    ''' </summary>
    Public ArrayList_METER_POCT_UNAME As ArrayList
    Public ArrayList_METER_POCT_PNAME As ArrayList

    ''' <summary>
    ''' After this call, CalcMeasData copies and decodes no slot until the flags are set again.
    ''' </summary>
    Public Sub ResetMemData_dataSetFlg()
        For intCount = 0 To Me.mem_meas_data.Length - 1
            Me.mem_meas_data(intCount).DataSetFlg = False
        Next
    End Sub
    ''' <summary>
    ''' Reallocates the zeroed map and both flag arrays and creates fresh section objects,
    ''' discarding everything decoded before; each slot object receives its index 0-99 when it is
    ''' constructed.
    ''' </summary>
    Public Sub ResetRecvData()
        '8192分用意 実際には7932の使用
        ReDim MemoryMapData(8191)

        '継続リスト64個
        ReDim ReadMemoryMapFlgSave(63)
        ReDim ReadMemoryMapFlg(63)

        mem_kishu_index = New MemKishuIndex
        mem_rf_control = New MemRFControl
        mem_kiki_info = New MemKikiInfo
        mem_meas_data_kanri = New MemMeasDataKanri
        ReDim mem_meas_data(99)
        For intCount = 0 To 99
            mem_meas_data(intCount) = New MemMeasData(intCount)
        Next
        mem_meas_kekka_high = New MemMeasKekka
        mem_meas_kekka_normal = New MemMeasKekka
        mem_meas_kekka_low = New MemMeasKekka
        mem_qc_data_kanri = New MemQCDataKanri
        mem_motion_control = New MemMotionControl


    End Sub

    ''' <summary>
    ''' Returns the buffer itself, not a copy, so writes through it change the data that the Calc
    ''' methods decode.
    ''' </summary>
    Public ReadOnly Property MemoryMap() As Byte()
        Get
            Return MemoryMapData
        End Get
    End Property

    Public Sub SetRecvData(ByVal value() As Byte, ByVal FromIndex As Integer, ByVal Length As Integer, ByVal ToIndex As Integer)
        ' Array.Copy throws when either range runs past its array, and nothing catches it here.
        System.Array.Copy(value, FromIndex, MemoryMapData, ToIndex, Length)
    End Sub

    Public Sub New()
        Try
            ' Errors are swallowed here, which would leave the arrays and sections unset.
            ResetRecvData()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary> データを取り込む ファイル出力用ヘッダーデータを取得する </summary>
    ''' <param name="booByotoKbnDisp">病棟リスト表示フラグ 病棟の移動が無い場合にDBをアクセスしないために利用</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetHeaderCSVData(Optional ByVal booByotoKbnDisp As Boolean = True) As String
        ' The result is "SoftwareVersion,SerialNo" from the decoded device info, with ",0" or ",1"
        ' from the ward check appended only when that check is requested and the program runs in
        ' server mode; a device on a different ward than this terminal makes the result end in
        ' ",1". Any exception yields an empty string.
        Try

            Dim objSB As New System.Text.StringBuilder()

            If booByotoKbnDisp = True Then
                'NORVOZO対応の為追加①
                If ComFunc.getIniPGMode() = ComDef.PG_MODE.SVMODE Then
                    'NORVOZO対応の為追加①
                    Dim byoto_chg_flg As String = ""
                    byoto_chg_flg = isCheckByoto_SVtoMeter()

                    objSB.Append(mem_kiki_info.SoftwareVersion).Append(",")
                    objSB.Append(mem_kiki_info.SerialNo).Append(",")
                    objSB.Append(byoto_chg_flg)

                    'NORVOZO対応の為追加②
                Else
                    objSB.Append(mem_kiki_info.SoftwareVersion).Append(",")
                    objSB.Append(mem_kiki_info.SerialNo)
                End If  'NORVOZO対応の為追加②
            Else
                objSB.Append(mem_kiki_info.SoftwareVersion).Append(",")
                objSB.Append(mem_kiki_info.SerialNo)
            End If


            Return objSB.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' 病棟の移動を確認する
    ''' </summary>
    ''' <returns>strRet "0":変更なし 、"1":変更あり</returns>
    ''' <remarks></remarks>
    Private Function isCheckByoto_SVtoMeter() As String
        Dim obj_DB As Common.DBCommon = Nothing
        Dim sqlstr As String = ""
        Dim dt As DataTable = Nothing
        Dim byoto_id_Meter As Integer = 0
        Dim byoto_id_term As Integer = 0
        Dim max As Integer = 0
        Dim strRet As Integer = 0

        ' Compares the ward stored for this PC's machine name with the ward stored for the
        ' device's serial number; a missing row or a null or unparsable BYOTO_ID becomes -1 on
        ' either side, so both missing gives -1 = -1 and "0", while a terminal ward of 3 against a
        ' meter ward of 5 gives "1".
        Try
            obj_DB = New Common.DBCommon

            obj_DB.Connect()
            'INF_POCT_MASTER台帳
            'BYOTO_USE_KBN ：0：病棟以外の指定、1：病棟毎の指定
            '                   ０の場合は変更無でファイル書き込み

            sqlstr = "SELECT * FROM INF_POCT_MASTER "
            dt = obj_DB.GetDataTable(sqlstr)
            ' When there is no master row, the check does not stop here and falls through to the
            ' location comparison; only a null or "0" BYOTO_USE_KBN returns "0" at once.
            If dt.Rows.Count = 0 Then
                'レコードが無い
                'マスタ未設定
                strRet = "0"
            Else
                If IsDBNull(dt.Rows(0)("BYOTO_USE_KBN")) = True Then
                    'データが空の場合
                    strRet = "0"
                    Return strRet
                Else
                    Dim BYOTO_USE_KBN As String = dt.Rows(0)("BYOTO_USE_KBN")
                    If BYOTO_USE_KBN.Equals("0") Then
                        '病棟以外の指定
                        strRet = "0"
                        Return strRet
                    End If
                End If
            End If

            'INF_POCT_TERM_LOCATION、INF_POCT_METER_LOCATION
            '       で２つのキーで指定

            'INF_POCT_TERM_LOCATION端末
            'SYSTEM_MANAGEMENT ComFunc.getIniTERM() が 開発+"00"
            Dim strTERM_ID As String = System.Environment.MachineName
            sqlstr = "SELECT * FROM INF_POCT_TERM_LOCATION WHERE TERM_ID = '" + strTERM_ID + "' "
            dt = obj_DB.GetDataTable(sqlstr)
            If dt.Rows.Count = 0 Then
                'レコードが無い
                'マスタ未設定
                byoto_id_term = -1
            Else
                ' A null BYOTO_ID still reaches the Parse below, which fails on the empty text, so
                ' the catch sets -1.
                If IsDBNull(dt.Rows(0)("BYOTO_ID")) = True Then
                    'データが空の場合
                    '0番 ２回目の訪問看護は移動でも追加でもない為移動しない。
                    byoto_id_term = -1
                End If
                Try
                    byoto_id_term = Integer.Parse(dt.Rows(0)("BYOTO_ID").ToString())
                Catch ex As Exception
                    byoto_id_term = -1
                End Try
            End If

            'INF_POCT_METER_LOCATION
            '    データ受信した機種
            Dim strSERIAL_NO As String = Me.mem_kiki_info.SerialNo
            ' Single quotes in the serial number are doubled so the value stays inside the SQL
            ' literal.
            sqlstr = "SELECT * FROM INF_POCT_METER_LOCATION WHERE SERIAL_NO = '" + Replace(strSERIAL_NO, "'", "''") + "' "
            dt = obj_DB.GetDataTable(sqlstr)
            If dt.Rows.Count = 0 Then
                'レコードが無い
                '追加された機種
                byoto_id_Meter = -1
            Else
                If IsDBNull(dt.Rows(0)("BYOTO_ID")) = True Then
                    'データが空の場合
                    '0番 ２回目の訪問看護は移動でも追加でもない為移動しない。
                    byoto_id_Meter = -1
                End If
                Try
                    byoto_id_Meter = Integer.Parse(dt.Rows(0)("BYOTO_ID").ToString())
                Catch ex As Exception
                    byoto_id_Meter = -1
                End Try
            End If

            'byoto_id_term と byoto_id_Meterで判定
            If byoto_id_term = byoto_id_Meter Then
                'データなし・病棟移動なし
                Return "0"
            Else
                Return "1"
            End If
        Catch ex As Exception
            ' Any database failure is logged and reported as no change.
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)
            Return "0"
        Finally
            ' The connection is closed on every path, including the early returns above.
            If IsNothing(obj_DB) = False Then
                obj_DB.Disconnect()
                obj_DB = Nothing
            End If
        End Try
    End Function
    Public Sub CalcHeaderData()
        Try

            ' All four header sections are copied from the first 80 bytes (0-15, 16-31, 32-63,
            ' 64-79) before any of them is decoded; an exception at any step is swallowed and
            ' skips the remaining steps.
            Me.mem_kishu_index.SetRecvData(Me.MemoryMapData, 0, 16)
            Me.mem_rf_control.SetRecvData(Me.MemoryMapData, 16, 16)
            Me.mem_kiki_info.SetRecvData(Me.MemoryMapData, 32, 32)
            Me.mem_meas_data_kanri.SetRecvData(Me.MemoryMapData, 64, 16)

            Me.mem_kishu_index.CalcData()
            Me.mem_rf_control.CalcData()
            Me.mem_kiki_info.CalcData()
            Me.mem_meas_data_kanri.CalcData()

        Catch ex As Exception

        End Try
    End Sub

    Public Sub CalcMeasData()
        Try
            'MeasData
            GetMeasNinshoInfo(Me.mem_kiki_info.SerialNo)
            GetPatientNinshoInfo(Me.mem_kiki_info.SerialNo)

            For intCount = 0 To Me.mem_meas_data.Length - 1
                ' Every slot gets a back reference to this object, including slots without data.
                Me.mem_meas_data(intCount).SetDeviceMemory(Me)
                If Me.mem_meas_data(intCount).DataSetFlg = True Then
                    ' Slots are packed back to back, so slot 2 reads bytes 232-307 and slot 99
                    ' reads bytes 7604-7679, ending where the high result list starts at 7680.
                    Me.mem_meas_data(intCount).SetRecvData(Me.MemoryMapData, 80 + intCount * 76, 76)
                    Me.mem_meas_data(intCount).CalcData(Me.mem_kiki_info.SerialNo)
                End If
            Next

            'MeasurementResultList
            Me.mem_meas_kekka_high.SetRecvData(Me.MemoryMapData, 7680, 60)
            Me.mem_meas_kekka_normal.SetRecvData(Me.MemoryMapData, 7740, 60)
            Me.mem_meas_kekka_low.SetRecvData(Me.MemoryMapData, 7800, 60)
            Me.mem_qc_data_kanri.SetRecvData(Me.MemoryMapData, 7860, 16)
            Me.mem_motion_control.SetRecvData(Me.MemoryMapData, 7876, 128)
            Me.mem_meas_kekka_high.CalcData()
            Me.mem_meas_kekka_normal.CalcData()
            Me.mem_meas_kekka_low.CalcData()
            Me.mem_qc_data_kanri.CalcData()
            Me.mem_motion_control.CalcData()

        Catch ex As Exception

        End Try

    End Sub
    Private Sub GetMeasNinshoInfo(ByVal SerialNO As String)
        Dim iData As Integer = 0
        Dim sqlStr As String = ""
        Dim obj_DB As Common.DBCommon = Nothing
        Try
            If Me.ArrayList_METER_POCT_UNAME Is Nothing Then

            Else
                Me.ArrayList_METER_POCT_UNAME = Nothing
            End If
            ' The list is replaced before the query, so after a database error it is empty or
            ' holds only the rows added before the failure.
            Me.ArrayList_METER_POCT_UNAME = New ArrayList()
            Me.ArrayList_METER_POCT_UNAME.Clear()
            obj_DB = New Common.DBCommon
            obj_DB.Connect()

            ' Rows come back in USER_ID order, and the list keeps that order.
            sqlStr = "SELECT * FROM METER_POCT_UNAME " _
                & " WHERE SERIAL_NO ='" & Replace(SerialNO, "'", "''") & "' " _
                & " ORDER BY USER_ID"
            Dim dt As DataTable
            dt = obj_DB.GetDataTable(sqlStr)
            For intCount = 0 To dt.Rows.Count - 1
                Me.ArrayList_METER_POCT_UNAME.Add(dt.Rows(intCount).Item("USER_ID"))
            Next
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)

        Finally
            If IsNothing(obj_DB) = False Then
                obj_DB.Disconnect()
                obj_DB = Nothing
            End If
        End Try
    End Sub

    Private Sub GetPatientNinshoInfo(ByVal SerialNO As String)
        Dim iData As Integer = 0
        Dim sqlStr As String = ""
        Dim obj_DB As Common.DBCommon = Nothing
        Try
            If Me.ArrayList_METER_POCT_PNAME Is Nothing Then

            Else
                Me.ArrayList_METER_POCT_PNAME = Nothing
            End If
            ' This follows the same pattern as GetMeasNinshoInfo, but the list holds SYNC_ID
            ' values in SYNC_ID order.
            Me.ArrayList_METER_POCT_PNAME = New ArrayList()
            Me.ArrayList_METER_POCT_PNAME.Clear()
            obj_DB = New Common.DBCommon
            obj_DB.Connect()

            sqlStr = "SELECT * FROM METER_POCT_PNAME " _
                & " WHERE SERIAL_NO = '" & Replace(SerialNO, "'", "''") & "' " _
                & " ORDER BY SYNC_ID "

            Dim dt As DataTable
            dt = obj_DB.GetDataTable(sqlStr)
            For intCount = 0 To dt.Rows.Count - 1
                Me.ArrayList_METER_POCT_PNAME.Add(dt.Rows(intCount).Item("SYNC_ID"))
            Next
        Catch ex As Exception
            Norvozo.ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod)

        Finally
            If IsNothing(obj_DB) = False Then
                obj_DB.Disconnect()
                obj_DB = Nothing
            End If
        End Try
    End Sub

    Public Sub ResetReadMemoryMapFlg()
        ' New arrays are allocated zeroed, which clears every block flag in both the saved and the
        ' current set.
        ReDim ReadMemoryMapFlgSave(63)
        ReDim ReadMemoryMapFlg(63)
    End Sub

    Public Sub setReadMemoryMapFlg_TailInfo()
        '最後のデータの保存先
        ReadMemoryMapFlgSave(63) = 1
        ' Blocks 60-63 cover bytes 7680-8191 (60*128 = 7680), the result, QC and motion area, so
        ' they are marked in both arrays whichever slots are requested.
        ReadMemoryMapFlg(63) = 1
        ReadMemoryMapFlgSave(62) = 1
        ReadMemoryMapFlg(62) = 1
        ReadMemoryMapFlgSave(61) = 1
        ReadMemoryMapFlg(61) = 1
        ReadMemoryMapFlgSave(60) = 1
        ReadMemoryMapFlg(60) = 1

    End Sub
    Public Sub SetReadMemoryMapFlg(ByVal MeasDataIndex As Integer)
        Try
            '読込対象のメモリー
            Dim intStartIndex As Integer = 80 + (76 * MeasDataIndex)
            Dim intEndIndex As Integer = intStartIndex + 76 - 1

            'データの保存先

            Dim LastListIndex As Integer = CInt(Math.Floor(intStartIndex / 128))
            Dim FirstListIndex As Integer = CInt(Math.Floor(intEndIndex / 128))

            ' An index whose bytes fall past block 63 throws here, and the catch drops the error
            ' silently.
            ReadMemoryMapFlg(LastListIndex) = 1
            ReadMemoryMapFlg(FirstListIndex) = 1

        Catch ex As Exception

        End Try


    End Sub

End Class
