' Decodes one 76-byte measurement record from a device memory image into typed fields and renders
' it as one CSV line. CalcData reads each field through the inherited GetIntValue and
' GetAsciiString helpers and splits the four flag bytes into bit fields. In SVMODE it also checks
' the measurer and patient IDs against the lists held by the DeviceMemory given through
' SetDeviceMemory. GetCSVData then writes the decoded values in a fixed column order, blanking any
' ID whose not-read bit is set. So SetDeviceMemory must come before CalcData, and CalcData before
' GetCSVData.
Imports GarroVan.Norvozo

''' <summary>
''' 測定結果(測定履歴）
''' </summary>
''' <remarks></remarks>
Public Class MemMeasData
    Inherits MemBase

    ''' <summary>
    ''' Values of the not-read bits decoded into the mNReadFlg_ fields; the code only tests for
    ''' MIDOKU (1), which makes the matching ID or sensor column print as blanks or "----".
    ''' </summary>
    Public Enum IS_READ
        KIDOKU = 0
        MIDOKU = 1
    End Enum

    ''' <summary>
    ''' Gate for GetCSVData: while False the CSV line is empty. The constructor sets it False and
    ''' nothing in this class sets it True.
    ''' </summary>
    Public DataSetFlg As Boolean

    ''' <summary>
    ''' Source of the measurer and patient ID lists used in SVMODE; it is assigned only through
    ''' SetDeviceMemory and must be set before CalcData runs in that mode.
    ''' </summary>
    Private mDeviceMemory As DeviceMemory

    'Memoryアドレス
    Public Const MEM_ADDRESS_Glucose As Integer = 0
    ''' <summary>
    ''' The year is one byte holding the year minus 2000, since the date properties add 2000 back.
    ''' </summary>
    Public Const MEM_ADDRESS_MeasYear As Integer = 2
    Public Const MEM_ADDRESS_MeasMonth As Integer = 3
    Public Const MEM_ADDRESS_MeasDay As Integer = 4
    Public Const MEM_ADDRESS_MeasHour As Integer = 5
    Public Const MEM_ADDRESS_MeasMinute As Integer = 6
    Public Const MEM_ADDRESS_MeasSecond As Integer = 7
    Public Const MEM_ADDRESS_FlagA As Integer = 8
    Public Const MEM_ADDRESS_FlagB As Integer = 9
    Public Const MEM_ADDRESS_FlagC As Integer = 10
    Public Const MEM_ADDRESS_NotReadFlg As Integer = 11
    Public Const MEM_ADDRESS_MeasNo As Integer = 12
    ''' <summary>
    ''' MeasID, PatientID and IraiID are 15-byte text fields back to back (14, 29, 44), followed by
    ''' the 7-byte lot number at 59; the last field ends at byte 70, so bytes 70-75 of the 76-byte
    ''' record are not decoded.
    ''' </summary>
    Public Const MEM_ADDRESS_MeasID As Integer = 14
    Public Const MEM_ADDRESS_PatientID As Integer = 29
    Public Const MEM_ADDRESS_IraiID As Integer = 44
    Public Const MEM_ADDRESS_SensorLotNo As Integer = 59
    Public Const MEM_ADDRESS_SensorKigenYear As Integer = 66
    Public Const MEM_ADDRESS_SensorKigenMonth As Integer = 67
    Public Const MEM_ADDRESS_MeasNoNotReset As Integer = 68

    'Memoryレングス
    Public Const MEM_SIZE_Glucose As Integer = 2
    Public Const MEM_SIZE_MeasYear As Integer = 1
    Public Const MEM_SIZE_MeasMonth As Integer = 1
    Public Const MEM_SIZE_MeasDay As Integer = 1
    Public Const MEM_SIZE_MeasHour As Integer = 1
    Public Const MEM_SIZE_MeasMinute As Integer = 1
    Public Const MEM_SIZE_MeasSecond As Integer = 1
    Public Const MEM_SIZE_FlagA As Integer = 1
    Public Const MEM_SIZE_FlagB As Integer = 1
    Public Const MEM_SIZE_FlagC As Integer = 1
    Public Const MEM_SIZE_NotReadFlg As Integer = 1
    ''' <summary>
    ''' Glucose, MeasNo and MeasNoNotReset are the only 2-byte numbers; every other numeric field is
    ''' a single byte.
    ''' </summary>
    Public Const MEM_SIZE_MeasNo As Integer = 2
    Public Const MEM_SIZE_MeasID As Integer = 15
    Public Const MEM_SIZE_PatientID As Integer = 15
    Public Const MEM_SIZE_IraiID As Integer = 15
    Public Const MEM_SIZE_SensorLotNo As Integer = 7
    Public Const MEM_SIZE_SensorKigenYear As Integer = 1
    Public Const MEM_SIZE_SensorKigenMonth As Integer = 1
    Public Const MEM_SIZE_MeasNoNotReset As Integer = 2

    Private mMeasYear As Integer
    Private mMeasMonth As Integer
    Private mMeasDay As Integer
    Private mMeasHour As Integer
    Private mMeasMinute As Integer
    Private mMeasSecond As Integer
    Private mGlucose As Integer
    Private mMeasNo As Integer
    Private mMeasID As String
    Private mPatientID As String
    Private mIraiID As String
    ''' <summary>
    ''' Set only in SVMODE, to "OK", "NG" or "NO" by GetMeasNinshoInfo, and written to the CSV only
    ''' in that mode.
    ''' </summary>
    Private mMeasNinshoInfo As String
    ''' <summary>
    ''' Same three results for the patient ID, set by GetPatientNinshoInfo.
    ''' </summary>
    Private mPatientNinshoInfo As String
    Private mMeasNoNotReset As Integer
    Private mSensorLotNo As String
    Private mSensorKigenYear As Integer
    Private mSensorKigenMonth As Integer

    ''' <summary>
    ''' Bit fields filled by SetRecvDataFlgA from the FlagA byte; the one-bit fields hold 0 or 1,
    ''' the two-bit ones 0 to 3.
    ''' </summary>
    Private mFlgA_Control As Integer
    Private mFlgA_Delete As Integer
    Private mFlgA_TempWarning As Integer
    Private mFlgA_HighLow As Integer
    Private mFlgA_MostHighLow As Integer

    Private mFlgB_MeasTiming As Integer
    Private mFlgB_IDSet01 As Integer
    Private mFlgB_IDSet02 As Integer
    Private mFlgB_IDSet03 As Integer

    Private mFlgC_Cause As Integer
    Private mFlgC_UpdateRireki As Integer

    Private mNReadFlg_MeasID As Integer
    Private mNReadFlg_PatientID As Integer
    Private mNReadFlg_IraiID As Integer
    Private mNReadFlg_Sensor As Integer

    ''' <summary>
    ''' Slot number of this record; MemByteAddress multiplies it by the record size.
    ''' </summary>
    Private MemoryIndex As Integer

    Public ReadOnly Property FlgA_MostHighLow As Integer
        Get
            Return mFlgA_MostHighLow
        End Get
    End Property

    Public ReadOnly Property FlgA_HighLow As Integer
        Get
            Return mFlgA_HighLow
        End Get
    End Property

    Public ReadOnly Property FlgA_TempWarning As Integer
        Get
            Return mFlgA_TempWarning
        End Get
    End Property

    Public ReadOnly Property FlgA_Control As Integer
        Get
            Return mFlgA_Control
        End Get
    End Property

    Public ReadOnly Property FlgA_Delete As Integer
        Get
            Return mFlgA_Delete
        End Get
    End Property

    ''' <summary>
    ''' Splits the FlagA byte by (bit position, bit width) pairs: Control, Delete and TempWarning
    ''' take bits 7, 6 and 5, while HighLow and MostHighLow take two bits each at positions 2 and 0,
    ''' leaving bit 4 unread. Errors are swallowed, so fields not yet reached keep their earlier
    ''' values.
    ''' </summary>
    Private Sub SetRecvDataFlgA()
        Try
            mFlgA_Control = Me.GetIntValue(MEM_ADDRESS_FlagA, 7, 1)
            mFlgA_Delete = Me.GetIntValue(MEM_ADDRESS_FlagA, 6, 1)
            mFlgA_TempWarning = Me.GetIntValue(MEM_ADDRESS_FlagA, 5, 1)
            mFlgA_HighLow = Me.GetIntValue(MEM_ADDRESS_FlagA, 2, 2)
            mFlgA_MostHighLow = Me.GetIntValue(MEM_ADDRESS_FlagA, 0, 2)
        Catch ex As Exception

        End Try
    End Sub


    Public ReadOnly Property FlgB_IDSet01 As Integer
        Get
            Return mFlgB_IDSet01
        End Get
    End Property

    Public ReadOnly Property FlgB_IDSet02 As Integer
        Get
            Return mFlgB_IDSet02
        End Get
    End Property

    Public ReadOnly Property FlgB_IDSet03 As Integer
        Get
            Return mFlgB_IDSet03
        End Get
    End Property

    Public ReadOnly Property FlgB_MeasTiming As Integer
        Get
            Return mFlgB_MeasTiming
        End Get
    End Property

    ''' <summary>
    ''' FlagB: MeasTiming is the upper four bits (position 4, width 4), IDSet01 is bits 2-3, IDSet02
    ''' is bit 1 and IDSet03 is bit 0.
    ''' </summary>
    Private Sub SetRecvDataFlgB()
        Try
            mFlgB_MeasTiming = Me.GetIntValue(MEM_ADDRESS_FlagB, 4, 4)
            mFlgB_IDSet01 = Me.GetIntValue(MEM_ADDRESS_FlagB, 2, 2)
            mFlgB_IDSet02 = Me.GetIntValue(MEM_ADDRESS_FlagB, 1, 1)
            mFlgB_IDSet03 = Me.GetIntValue(MEM_ADDRESS_FlagB, 0, 1)

        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property FlgC_Cause As Integer
        Get
            Return mFlgC_Cause
        End Get
    End Property

    Public ReadOnly Property FlgC_UpdateRireki As Integer
        Get
            Return mFlgC_UpdateRireki
        End Get
    End Property

    ''' <summary>
    ''' FlagC uses the upper nibble for Cause and bit 0 for UpdateRireki; bits 1-3 are not read.
    ''' </summary>
    Private Sub SetRecvDataFlgC()
        Try
            mFlgC_Cause = Me.GetIntValue(MEM_ADDRESS_FlagC, 4, 4)
            mFlgC_UpdateRireki = Me.GetIntValue(MEM_ADDRESS_FlagC, 0, 1)
        Catch ex As Exception

        End Try
    End Sub


    Public ReadOnly Property NReadFlg_PatientID As Integer
        Get
            Return mNReadFlg_PatientID
        End Get
    End Property

    Public ReadOnly Property NReadFlg_IraiID As Integer
        Get
            Return mNReadFlg_IraiID
        End Get
    End Property

    Public ReadOnly Property NReadFlg_Sensor As Integer
        Get
            Return mNReadFlg_Sensor
        End Get
    End Property

    Public ReadOnly Property NReadFlg_MeasID As Integer
        Get
            Return mNReadFlg_MeasID
        End Get
    End Property


    ''' <summary>
    ''' The four not-read bits sit in the upper nibble of the byte at offset 11, one per field;
    ''' GetCSVData and SensorKigenCSV compare these values with MIDOKU.
    ''' </summary>
    Private Sub SetRecvDataNotReadFlg()
        Try
            mNReadFlg_MeasID = Me.GetIntValue(MEM_ADDRESS_NotReadFlg, 7, 1)
            mNReadFlg_PatientID = Me.GetIntValue(MEM_ADDRESS_NotReadFlg, 6, 1)
            mNReadFlg_IraiID = Me.GetIntValue(MEM_ADDRESS_NotReadFlg, 5, 1)
            mNReadFlg_Sensor = Me.GetIntValue(MEM_ADDRESS_NotReadFlg, 4, 1)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' memindex selects the record slot; the base class is sized to the same 76 bytes that
    ''' MemByteSize reports.
    ''' </summary>
    Public Sub New(ByVal memindex As Integer)
        MyBase.New(76)
        Me.MemoryIndex = memindex
        Me.DataSetFlg = False
    End Sub

    Public Overrides Function MemByteSize() As Integer
        Return 76
    End Function

    ''' <summary>
    ''' Records are packed back to back after a 64-byte offset, so slot 2 starts at 64 + 2 * 76 =
    ''' 216.
    ''' </summary>
    Public Overrides Function MemByteAddress() As Integer
        Return 64 + (Me.MemoryIndex * 76)
    End Function

    Public ReadOnly Property SensorLotNo As String
        Get
            Return Me.mSensorLotNo
        End Get
    End Property

    Public ReadOnly Property IraiID As String
        Get
            Return Me.mIraiID
        End Get
    End Property

    Public ReadOnly Property PatientID As String
        Get
            Return Me.mPatientID
        End Get
    End Property

    Public ReadOnly Property MeasID As String
        Get
            Return Me.mMeasID
        End Get
    End Property

    Public ReadOnly Property MeasNo As Integer
        Get
            Return Me.mMeasNo
        End Get
    End Property

    Public ReadOnly Property MeasNoNotReset As Integer
        Get
            Return Me.mMeasNoNotReset
        End Get
    End Property

    Public ReadOnly Property MeasYear As Integer
        Get
            Return Me.mMeasYear
        End Get

    End Property

    ''' <summary>
    ''' Four-digit year for display: stored year 15, month 3, day 7 and 9:05:00 give "2015/03/07
    ''' 09:05:00".
    ''' </summary>
    Public ReadOnly Property FormatMeasDatetime() As String
        Get
            Return String.Format("{0:0000}/{1:00}/{2:00} {3:00}:{4:00}:{5:00}", _
                                 (Me.mMeasYear + 2000), Me.mMeasMonth, Me.mMeasDay, Me.mMeasHour, Me.mMeasMinute, Me.mMeasSecond)
        End Get
    End Property

    Public ReadOnly Property MeasDate() As String
        Get
            ' The same date as an 8-digit key, such as "20150307".
            Return String.Format("{0:0000}{1:00}{2:00}", (Me.mMeasYear + 2000), Me.mMeasMonth, Me.mMeasDay)
        End Get
    End Property

    Public ReadOnly Property MeasDatetime() As String
        Get
            Return String.Format("{0:0000}{1:00}{2:00}{3:00}{4:00}{5:00}", _
                                 (Me.mMeasYear + 2000), Me.mMeasMonth, Me.mMeasDay, Me.mMeasHour, Me.mMeasMinute, Me.mMeasSecond)
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other date properties, this keeps the raw two-digit year, giving 12 digits such
    ''' as "150307090500" for the CSV column.
    ''' </summary>
    Public ReadOnly Property MeasDatetimeCSV() As String
        Get
            Return String.Format("{0:00}{1:00}{2:00}{3:00}{4:00}{5:00}", _
                                 Me.mMeasYear, Me.mMeasMonth, Me.mMeasDay, Me.mMeasHour, Me.mMeasMinute, Me.mMeasSecond)
        End Get
    End Property

    Public ReadOnly Property MeasMonth As Integer
        Get
            Return Me.mMeasMonth
        End Get
    End Property

    Public ReadOnly Property MeasDay As Integer
        Get
            Return Me.mMeasDay
        End Get
    End Property

    Public ReadOnly Property MeasHour As Integer
        Get
            Return Me.mMeasHour
        End Get
    End Property

    Public ReadOnly Property MeasMinute As Integer
        Get
            Return Me.mMeasMinute
        End Get
    End Property

    Public ReadOnly Property MeasSecond As Integer
        Get
            Return Me.mMeasSecond
        End Get
    End Property

    Public ReadOnly Property Glucose As Integer
        Get
            Return Me.mGlucose
        End Get
    End Property

    ''' <summary>
    ''' Returned as plain decimal text without zero padding, so month 4 is "4"; SensorKigenCSV is
    ''' the padded form.
    ''' </summary>
    Public ReadOnly Property SensorKigenYear As String
        Get
            Return CType(Me.mSensorKigenYear, String)
        End Get
    End Property

    Public ReadOnly Property SensorKigenMonth As String
        Get
            Return CType(Me.mSensorKigenMonth, String)
        End Get
    End Property

    Public ReadOnly Property SensorKigenCSV As String
        Get
            ' A set sensor not-read bit hides the expiry as "----"; otherwise year and month are
            ' zero-padded to four digits, so 16 and 4 give "1604".
            If Me.mNReadFlg_Sensor = MemMeasData.IS_READ.MIDOKU Then
                Return "----"
            End If
            Return String.Format("{0:00}{1:00}", Me.mSensorKigenYear, Me.mSensorKigenMonth)
        End Get
    End Property

    Public Sub SetDeviceMemory(ByVal value As DeviceMemory)
        Me.mDeviceMemory = value
    End Sub


    ''' <summary>
    ''' Builds one comma-separated line: glucose, the 12-digit date, the 15 flag values and MeasNo.
    ''' Then come a length/value pair each for MeasID, PatientID, IraiID and SensorLotNo, the
    ''' expiry, MeasNoNotReset and, in SVMODE only, the two check results. That makes 28 columns, or
    ''' 30 in SVMODE, with no trailing comma, and any exception yields an empty string rather than a
    ''' partial line.
    ''' </summary>
    Public Function GetCSVData(Optional ByVal TestMeasID As String = "") As String
        Try
            Dim s As New System.Text.StringBuilder
            If Me.DataSetFlg = True Then

                s.Append(Me.mGlucose).Append(",")                       'Glu値                
                s.Append(Me.MeasDatetimeCSV).Append(",")        '日時
                s.Append(Me.mFlgA_Control).Append(",")
                s.Append(Me.mFlgA_Delete).Append(",")
                s.Append(Me.mFlgA_TempWarning).Append(",")
                s.Append(Me.mFlgA_HighLow).Append(",")
                s.Append(Me.mFlgA_MostHighLow).Append(",")

                s.Append(Me.mFlgB_MeasTiming).Append(",")
                s.Append(Me.mFlgB_IDSet01).Append(",")
                s.Append(Me.mFlgB_IDSet02).Append(",")
                s.Append(Me.mFlgB_IDSet03).Append(",")

                s.Append(Me.mFlgC_Cause).Append(",")
                s.Append(Me.mFlgC_UpdateRireki).Append(",")
                s.Append(Me.mNReadFlg_MeasID).Append(",")
                s.Append(Me.mNReadFlg_PatientID).Append(",")
                s.Append(Me.mNReadFlg_IraiID).Append(",")
                s.Append(Me.mNReadFlg_Sensor).Append(",")


                s.Append(Me.mMeasNo).Append(",")                        '測定No

                ' When the not-read bit is set, the length column reports the full field size and
                ' the value is that many spaces, so the line keeps its column layout with no ID.
                If Me.mNReadFlg_MeasID = MemMeasData.IS_READ.MIDOKU Then
                    s.Append(MEM_SIZE_MeasID).Append(",")               '測定者コード長
                    s.Append(New String(" "c, MEM_SIZE_MeasID)).Append(",")  '測定者コード
                Else
                    ' The length is taken from the decoded string before ConvCSVData and padding,
                    ' so it can differ from the padded column width.
                    s.Append(Me.mMeasID.Length).Append(",")            '測定者コード長
                    s.Append(ComFunc.FmtSpacePadRight(ComFunc.ConvCSVData(Me.mMeasID), CStr(MEM_SIZE_MeasID))).Append(",")
                End If


                ' A non-empty TestMeasID replaces the patient ID columns whatever the patient
                ' not-read bit says, and it is padded without going through ConvCSVData.
                If TestMeasID.Length = 0 Then
                    If Me.mNReadFlg_PatientID = MemMeasData.IS_READ.MIDOKU Then
                        s.Append(MEM_SIZE_PatientID).Append(",")            '患者IDコード長
                        s.Append(New String(" "c, MEM_SIZE_PatientID)).Append(",")  '患者IDコード
                    Else
                        s.Append(Me.mPatientID.Length).Append(",")            '患者IDコード長
                        s.Append(ComFunc.FmtSpacePadRight(ComFunc.ConvCSVData(Me.mPatientID), CStr(MEM_SIZE_PatientID))).Append(",")
                    End If
                Else
                    s.Append(TestMeasID.Length).Append(",")            '患者IDコード長
                    s.Append(ComFunc.FmtSpacePadRight(TestMeasID, CStr(MEM_SIZE_PatientID))).Append(",")
                End If

                If Me.mNReadFlg_IraiID = MemMeasData.IS_READ.MIDOKU Then
                    s.Append(MEM_SIZE_IraiID).Append(",")            '依頼IDコード長
                    s.Append(New String(" "c, MEM_SIZE_IraiID)).Append(",")  '依頼IDコード
                Else
                    s.Append(Me.mIraiID.Length).Append(",")            '依頼IDコード長
                    s.Append(ComFunc.FmtSpacePadRight(ComFunc.ConvCSVData(Me.mIraiID), CStr(MEM_SIZE_IraiID))).Append(",")
                End If

                If Me.mNReadFlg_Sensor = MemMeasData.IS_READ.MIDOKU Then
                    s.Append(MEM_SIZE_SensorLotNo).Append(",")
                    s.Append(New String(" "c, MEM_SIZE_SensorLotNo)).Append(",")
                Else
                    s.Append(Me.mSensorLotNo.Length).Append(",")
                    s.Append(ComFunc.FmtSpacePadRight(ComFunc.ConvCSVData(Me.mSensorLotNo), CStr(MEM_SIZE_SensorLotNo))).Append(",")
                End If

                s.Append(Me.SensorKigenCSV).Append(",")

                ' The mode is read again here; the two check results are only filled when CalcData
                ' ran in SVMODE.
                If ComFunc.getIniPGMode() = ComDef.PG_MODE.SVMODE Then
                    s.Append(Me.mMeasNoNotReset).Append(",")                        '測定され全測定回数（*リセットなし）2015.5.18
                    s.Append(Me.mMeasNinshoInfo).Append(",")
                    s.Append(Me.mPatientNinshoInfo)
                Else
                    s.Append(Me.mMeasNoNotReset)                            '測定され全測定回数（*リセットなし）2015.5.18
                End If

            End If

            Return s.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Decodes each field from the record bytes in address order. The flags are decoded before the
    ''' IDs, and the ID checks run last because they need mMeasID and mPatientID. Any exception
    ''' stops decoding silently, leaving later fields at their earlier values.
    ''' </summary>
    Public Sub CalcData(ByVal SerialNO As String)
        Try
            mGlucose = Me.GetIntValue(MEM_ADDRESS_Glucose, MEM_SIZE_Glucose)

            mMeasYear = Me.GetIntValue(MEM_ADDRESS_MeasYear, MEM_SIZE_MeasYear)
            mMeasMonth = Me.GetIntValue(MEM_ADDRESS_MeasMonth, MEM_SIZE_MeasMonth)
            mMeasDay = Me.GetIntValue(MEM_ADDRESS_MeasDay, MEM_SIZE_MeasDay)
            mMeasHour = Me.GetIntValue(MEM_ADDRESS_MeasHour, MEM_SIZE_MeasHour)
            mMeasMinute = Me.GetIntValue(MEM_ADDRESS_MeasMinute, MEM_SIZE_MeasMinute)
            mMeasSecond = Me.GetIntValue(MEM_ADDRESS_MeasSecond, MEM_SIZE_MeasSecond)

            SetRecvDataFlgA()
            SetRecvDataFlgB()
            SetRecvDataFlgC()
            SetRecvDataNotReadFlg()

            mMeasNo = Me.GetIntValue(MEM_ADDRESS_MeasNo, MEM_SIZE_MeasNo)
            mMeasID = Me.GetAsciiString(MEM_ADDRESS_MeasID, MEM_SIZE_MeasID)
            mPatientID = Me.GetAsciiString(MEM_ADDRESS_PatientID, MEM_SIZE_PatientID)
            mIraiID = Me.GetAsciiString(MEM_ADDRESS_IraiID, MEM_SIZE_IraiID)
            mSensorLotNo = Me.GetAsciiString(MEM_ADDRESS_SensorLotNo, MEM_SIZE_SensorLotNo)
            mSensorKigenYear = Me.GetIntValue(MEM_ADDRESS_SensorKigenYear, MEM_SIZE_SensorKigenYear)
            mSensorKigenMonth = Me.GetIntValue(MEM_ADDRESS_SensorKigenMonth, MEM_SIZE_SensorKigenMonth)
            mMeasNoNotReset = Me.GetIntValue(MEM_ADDRESS_MeasNoNotReset, MEM_SIZE_MeasNoNotReset)

            ' In SVMODE the ID checks read the lists of the DeviceMemory passed to
            ' SetDeviceMemory, so that call must come first.
            If ComFunc.getIniPGMode() = ComDef.PG_MODE.SVMODE Then
                GetMeasNinshoInfo()
                GetPatientNinshoInfo()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Obsolete with the error flag set, so any call to this overload fails to compile. It looks
    ''' the ID up in the METER_POCT_UNAME table by serial number and sets the same "NO", "NG" or
    ''' "OK" results.
    ''' </summary>
    <Obsolete("GetMeasNinshoInfo()を使用する", True)> _
    Private Sub GetMeasNinshoInfo(ByVal SerialNO As String)
        Dim i As Integer = 0
        Dim sqlStr As String = ""
        Dim module1 As Common.DBCommon = Nothing
        Dim dt As DataTable = Nothing

        Try
            'DBオープン
            If Me.mMeasID.Length = 0 Then
                Me.mMeasNinshoInfo = "NO"
                Exit Sub
            End If

            module1 = New Common.DBCommon
            module1.Connect()

            sqlStr = "SELECT * FROM METER_POCT_UNAME " & _
                            " WHERE SERIAL_NO ='" & Replace(SerialNO, "'", "''") & "'" & _
                            "   AND USER_ID ='" & Replace(Me.mMeasID, "'", "''") & "'"

            dt = module1.GetDataTable(sqlStr)

            If dt.Rows.Count = 0 Then
                Me.mMeasNinshoInfo = "NG"
                Exit Sub
            End If
            Me.mMeasNinshoInfo = "OK"

        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
        Finally
            If Not IsNothing(module1) Then
                module1.Disconnect()
                module1 = Nothing
            End If
        End Try
    End Sub

    Private Sub GetMeasNinshoInfo()
        Dim i As Integer = 0
        Dim sqlStr As String = ""

        Try
            ' A blank or all-space ID gives "NO" without consulting the list.
            If Trim(Me.mMeasID).Length = 0 Then
                Me.mMeasNinshoInfo = "NO"
                Exit Sub
            End If

            ' Both sides are left-padded with zeros to 15 characters, so leading zeros don't
            ' matter: trimmed ID "123" and list entry "00123" both become "000000000000123" and
            ' give "OK". List entries are not trimmed, so an entry with spaces fails to match, and
            ' the comparison is case-sensitive.
            Dim u_id1 As String = Trim(Me.mMeasID).PadLeft(15, "0"c)

            For j As Integer = 0 To Me.mDeviceMemory.ArrayList_METER_POCT_UNAME.Count - 1
                Dim u_id As String
                u_id = Me.mDeviceMemory.ArrayList_METER_POCT_UNAME(j).ToString.PadLeft(15, "0"c)

                If u_id.Equals(u_id1) Then
                    mMeasNinshoInfo = "OK"
                    Exit Sub
                End If
            Next

            ' Reached only when no list entry matched.
            Me.mMeasNinshoInfo = "NG"

        Catch ex As Exception
            ' Errors, including a DeviceMemory not yet set, are logged, and mMeasNinshoInfo keeps
            ' its earlier value.
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Same padded comparison as GetMeasNinshoInfo, but for mPatientID against the patient list,
    ''' setting mPatientNinshoInfo.
    ''' </summary>
    Private Sub GetPatientNinshoInfo()
        Dim i As Integer = 0
        Dim sqlStr As String = ""

        Try
            If Trim(mPatientID).Length = 0 Then
                mPatientNinshoInfo = "NO"
                Exit Sub
            End If

            Dim u_id1 As String = Trim(mPatientID).PadLeft(15, "0"c)

            For j As Integer = 0 To Me.mDeviceMemory.ArrayList_METER_POCT_PNAME.Count - 1
                Dim u_id As String
                u_id = Me.mDeviceMemory.ArrayList_METER_POCT_PNAME(j).ToString.PadLeft(15, "0"c)

                If u_id.Equals(u_id1) Then
                    mPatientNinshoInfo = "OK"
                    Exit Sub
                End If
            Next

            mPatientNinshoInfo = "NG"

        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Blocked at compile time like the measurer overload; it queries METER_POCT_PNAME by serial
    ''' number and SYNC_ID.
    ''' </summary>
    <Obsolete("GetPatientNinshoInfo()を使用する", True)> _
    Private Sub GetPatientNinshoInfo(ByVal SerialNO As String)
        Dim i As Integer = 0
        Dim sqlStr As String = ""
        Dim module1 As Common.DBCommon = Nothing
        Dim dt As DataTable = Nothing

        Try
            'DBオープン
            If Me.mPatientID.Length = 0 Then
                Me.mPatientNinshoInfo = "NO"
                Exit Sub
            End If

            module1 = New Common.DBCommon
            module1.Connect()

            sqlStr = "SELECT * FROM METER_POCT_PNAME " & _
                            " WHERE SERIAL_NO = '" & Replace(SerialNO, "'", "''") & "'" & _
                            "   AND SYNC_ID = '" & Replace(Me.mPatientID, "'", "''") & "'"


            dt = module1.GetDataTable(sqlStr)

            If dt.Rows.Count = 0 Then
                Me.mPatientNinshoInfo = "NG"
                Exit Sub
            End If
            Me.mPatientNinshoInfo = "OK"

        Catch ex As Exception
            ComLog.ErrorLogNorvozo(ex, System.Reflection.MethodBase.GetCurrentMethod())
        Finally
            If Not IsNothing(module1) Then
                module1.Disconnect()
                module1 = Nothing
            End If
        End Try
    End Sub

End Class
