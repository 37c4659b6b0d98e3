Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports Xunit

' 012_GarroVan: the RFID reader programs. The serial port is the boundary: the frames the three reader
' loops send and take are built and read here with the code's own Command*/Recv*/BaseCmd rules.
Public Class GarroVanTests

    ''' <summary>
    ''' Settings file beside the test binaries. Tests that change reader settings go through
    ''' WithPgRfid, which puts its text back afterwards, so one test's settings do not leak into the
    ''' next.
    ''' </summary>
    Private Shared ReadOnly PgRfidConfig As String = AppDomain.CurrentDomain.BaseDirectory & "PGRFID.config"

#Region "helpers"

    ''' <summary>
    ''' Finds an instance method that is not public on the object's runtime type and calls it. An
    ''' unknown name makes GetMethod return Nothing and the call fail with NullReferenceException.
    ''' An exception thrown inside the method arrives wrapped in TargetInvocationException.
    ''' </summary>
    Private Shared Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, args)
    End Function

    ''' <summary>
    ''' GetField with these flags searches only the runtime type itself, so a private field declared
    ''' on a base class is not found.
    ''' </summary>
    Private Shared Sub SetPrivate(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(target, value)
    End Sub

    ''' <summary>
    ''' Searches all nested containers and takes the first control with that name. No match throws
    ''' IndexOutOfRangeException, and a control of another type throws InvalidCastException.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Pumps the message loop until done() or about five seconds have passed.</summary>
    Private Shared Function PumpUntil(done As Func(Of Boolean)) As Boolean
        ' Runs 101 rounds with a 50 ms sleep each, about five seconds. DoEvents comes first, so
        ' queued timer ticks and posted closes run before each check.
        For i As Integer = 0 To 100
            Application.DoEvents()
            If done() Then Return True
            Threading.Thread.Sleep(50)
        Next
        ' One last check after the final sleep, so a condition that turned true during that sleep
        ' still counts as success.
        Return done()
    End Function

    ''' <summary>
    ''' A GL reader reply as RecvDataBlock and frmMainGL.isDataTextCheck read it: sequence number, status,
    ''' data length (low byte first), data, CRC-16 of all that (ComFuncGL, low byte first), DLE ETX; a DLE
    ''' in the data or the CRC goes twice. Returned in the 1001-byte receive buffer the form keeps.
    ''' </summary>
    Private Shared Function GLReply(ByRef length As Integer, ParamArray data As Byte()) As Byte()
        ' Unescaped header: sequence number 100, status 0, then the data length, low byte first.
        ' Six data bytes give {100, 0, 6, 0}.
        Dim raw As New List(Of Byte) From {100, 0, CByte(data.Length And &HFF), CByte(data.Length >> 8)}
        raw.AddRange(data)
        ' The CRC covers the header and data before any DLE doubling; doubling happens only on the
        ' wire.
        Dim crc As Long = GarroVan.ComFuncGL.CalculateCRC(raw.ToArray())
        ' The four header bytes are copied as they are; only data and CRC bytes get the DLE
        ' doubling below.
        Dim wire As New List(Of Byte)(raw.Take(4))
        ' Each 10h in the data or CRC is written twice. Data {0,0,10h,1,2,3} becomes
        ' 0,0,10h,10h,1,2,3, so with a CRC free of 10h the frame is 4+7+2+2 = 15 bytes.
        For Each b As Byte In data.Concat({CByte(crc And &HFF), CByte(crc >> 8)})
            wire.Add(b)
            If b = &H10 Then wire.Add(b)
        Next
        wire.AddRange({CByte(&H10), CByte(3)})
        ' The caller uses this count as the receive index, which is what isDataTextCheck compares
        ' against.
        length = wire.Count
        ' Dim buffer(1000) gives 1001 bytes; the bytes after the frame stay zero. A frame longer
        ' than 1001 bytes would make CopyTo throw.
        Dim buffer(1000) As Byte
        wire.CopyTo(buffer)
        Return buffer
    End Function

    ''' <summary>
    ''' A meter memory map (8192 bytes) as the Mem* classes read it: model ID, software version and serial,
    ''' the record count and next slot, QC high and low present, one 76-byte record per slot from 80, the
    ''' QC high result at 7680 and the clock block at 7876.
    ''' </summary>
    Private Shared Function MeterMemory(serial As String, count As Integer, nextSlot As Integer) As Byte()
        ' Upper bound 8191 gives the full 8192-byte map: 64 chunks of 128 bytes, each 32 blocks of
        ' 4 bytes.
        Dim m(8191) As Byte
        ' The model-ID bytes that IsKishuIDEquals accepts in the header tests.
        Dim kishu As Byte() = {&H1, &H9, &H0, &H92, &H0, &H3}
        kishu.CopyTo(m, 0)
        Encoding.ASCII.GetBytes("V1.2").CopyTo(m, 32)
        Encoding.ASCII.GetBytes(serial).CopyTo(m, 39)
        ' Record count at 64, next slot at 66, present flags at 68. The value 5 sets bits 0 and 2,
        ' which the header test reads back as high 1, normal 0, low 1.
        m(64) = CByte(count) : m(66) = CByte(nextSlot) : m(68) = &H5
        ' 100 slots of 76 bytes from offset 80 end exactly at 80 + 7600 = 7680, where the QC high
        ' result begins.
        For slot As Integer = 0 To 99
            ' Slot 2 starts at 80 + 2*76 = 232 and ends at 307, inside chunks 1 and 2.
            Dim r As Integer = 80 + slot * 76
            ' Glucose is 100 plus the slot number, so slot 2 decodes as 102, the first CSV field.
            m(r) = CByte(100 + slot) : m(r + 1) = 0                       ' glucose
            ' Time fields, with the minute byte set to slot Mod 60 so each slot's timestamp
            ' differs; slot 2 gets minute 02.
            m(r + 2) = 24 : m(r + 3) = 5 : m(r + 4) = 10 : m(r + 5) = 9 : m(r + 6) = CByte(slot Mod 60) : m(r + 7) = 0
            m(r + 12) = CByte(slot + 1)                                   ' measurement number
            Encoding.ASCII.GetBytes("U01").CopyTo(m, r + 14)
            ' Patient ID "P" plus the slot number; the CSV pads it to 15 characters, so slot 2
            ' shows "P2" followed by spaces.
            Encoding.ASCII.GetBytes("P" & slot).CopyTo(m, r + 29)
            Encoding.ASCII.GetBytes("LOT1234").CopyTo(m, r + 59)
            m(r + 66) = 26 : m(r + 67) = 4
            ' Never-reset measurement number 500 + slot, low byte first. Slot 2 gives 502 = 1F6h,
            ' stored as F6h, 01h.
            m(r + 68) = CByte((500 + slot) And &HFF) : m(r + 69) = CByte((500 + slot) >> 8)
        Next
        ' 44 + 1*256 = 300, the QC high value the QC CSV starts with.
        m(7680) = 44 : m(7681) = 1 : m(7682) = 24 : m(7683) = 5 : m(7684) = 9   ' QC high: 300
        Encoding.ASCII.GetBytes("QC01").CopyTo(m, 7688)
        ' Offset 4 of the clock block is the time-set instruction that MemMotionControl reads as
        ' TimeSetInfo; zero means no instruction.
        m(7876 + 4) = 0                                                   ' clock: no instruction
        Return m
    End Function

    ''' <summary>
    ''' The current text is read first, so a missing file throws before anything is changed. Nothing
    ''' as settings keeps the file as it is but still restores it. The Finally block writes the
    ''' saved text back even when an assertion inside body fails.
    ''' </summary>
    Private Shared Sub WithPgRfid(settings As String, body As Action)
        Dim saved As String = File.ReadAllText(PgRfidConfig)
        Try
            If settings IsNot Nothing Then
                File.WriteAllText(PgRfidConfig, "<?xml version=""1.0"" encoding=""utf-8""?><configuration><RfidSetting>" & settings & "</RfidSetting></configuration>")
            End If
            body()
        Finally
            File.WriteAllText(PgRfidConfig, saved)
        End Try
    End Sub

#End Region

    <Fact>
    Public Sub GLReader_CommandFramesCarryTheirCrcAndSendDleTwice()
        ' GetMeasCalc's request: one block from block 4.
        Dim read As New GarroVan.CommandReadMultipleBlock
        ' Reads one block starting at block 4, i.e. bytes 16-19 of the meter map.
        read.BlockNo = 4
        read.BlockSuu = 1
        Dim frame As Byte() = read.SendByteDt()
        Assert.Equal(New Byte() {100, &HFF, 7, 0, 5, 0, &HA, 35, 4, 0, 0}, frame.Take(11).ToArray())
        ' A frame built by SendByteDt, including its appended CRC, checks to zero under
        ' CalculateCRC, which is how its CRC is verified here.
        Assert.Equal(0L, GarroVan.ComFuncGL.CalculateCRC(frame))

        ' UpdateCheckSum's write to block 1995: the data byte 10h goes twice, the CRC covers it once.
        Dim write As New GarroVan.CommandWriteSingleBlock
        ' 1995 = 07CBh, so the block number goes out as CB 07. 1995*4 = 7980 lies inside the clock
        ' block at 7876.
        write.BlockNo = 1995
        write.WriteData = New Byte() {&H10, &H22, 0, 0}
        frame = write.SendByteDt()
        ' From offset 8 the frame carries the block number, then the data with its leading 10h
        ' doubled.
        Assert.Equal(New Byte() {&HCB, 7, &H10, &H10, &H22, 0, 0}, frame.Skip(8).Take(7).ToArray())
        Dim sent As List(Of Byte) = frame.ToList()
        ' Removing the second 10h restores the unescaped frame, and that frame checks to zero.
        ' This shows the CRC was computed over the single DLE.
        sent.RemoveAt(10)
        Assert.Equal(0L, GarroVan.ComFuncGL.CalculateCRC(sent.ToArray()))
    End Sub

    <Fact>
    Public Sub GLReader_ReplyIsWholeOnlyWithAllItsBytesAndParsesWithoutDoubledDle()
        Dim frm As New GarroVan.frmMainGL
        Try
            Dim length As Integer
            ' The reply to one block: status, flags, then block 4 whose first byte is a DLE.
            Dim reply As Byte() = GLReply(length, 0, 0, &H10, 1, 2, 3)
            SetPrivate(frm, "mReceiveData", reply)
            ' One byte short of the full frame, so isDataTextCheck must report the reply as
            ' incomplete.
            SetPrivate(frm, "mReceiveDataIndex", length - 1)
            Assert.False(CBool(CallPrivate(frm, "isDataTextCheck")))
            SetPrivate(frm, "mReceiveDataIndex", length)
            Assert.True(CBool(CallPrivate(frm, "isDataTextCheck")))

            ' The argument is the number of blocks expected. ReadData drops the status and flags
            ' bytes and undoes the DLE doubling.
            Dim block As New GarroVan.RecvReadMultipleBlock(1)
            block.SetRecvData(reply)
            Assert.True(block.ResponseFlg)
            Assert.Equal(New Byte() {&H10, 1, 2, 3}, block.ReadData)

            ' One data byte is a link error (status 1: no card), three a reader error.
            Dim noCard As New GarroVan.RecvPresentPassword
            ' A reply with one data byte is a link-level error; that byte becomes ErrStatus.
            noCard.SetRecvData(GLReply(length, 1))
            Assert.False(noCard.ResponseFlg)
            Assert.Equal(GarroVan.RecvDataBlock.em_ErrType.CONNECT_ERR_TYPE, noCard.ErrType)
            Assert.Equal(CByte(1), noCard.ErrStatus)
            Dim refused As New GarroVan.RecvWriteSingleBlock
            ' Three data bytes are classed as a reader return-code error, not a link error.
            refused.SetRecvData(GLReply(length, 1, 0, &HF))
            Assert.Equal(GarroVan.RecvDataBlock.em_ErrType.RETURN_CODE_TYPE, refused.ErrType)
        Finally
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub GL2Reader_FramesCarryLengthAndDataChecksumsAndRepliesGiveTheBlocks()
        Assert.Equal(New Byte() {0, 0, &HFF, 6, &HFA, &H4C, 0, 3, &H26, 1, 0, &H8A, 0}, New GarroVan.CommandInventory2().SendByteDt())

        ' The last chunk of the memory map (blocks 1920-1951), read after every import.
        Dim read As New GarroVan.CommandReadMultipleBlock2
        ' Chunk 60 times 32 blocks per chunk gives block 1920, the start of the QC and clock tail.
        read.BlockNo = 60 * 32
        read.BlockSuu = 32
        Dim frame As Byte() = read.SendByteDt()
        ' 1920 = 780h appears as 80h, 07h. 1Fh is 31, the block count minus one.
        Assert.Equal(New Byte() {0, 0, &HFF, 8, &HF8, &H4C, 0, 5, &HA, &H23, &H80, 7, &H1F, &HDC, 0}, frame)
        ' The length byte plus its checksum byte is 0 mod 256: 8 + F8h = 256.
        Assert.Equal(0, (CInt(frame(3)) + frame(4)) And &HFF)
        ' The data checksum is chosen so that length+1 bytes from offset 5 sum to 0 mod 256.
        Assert.Equal(0, frame.Skip(5).Take(frame(3) + 1).Sum(Function(b) CInt(b)) And &HFF)

        ' Reply to one block, after the reader's acknowledgement: 4D, status 1 and 2, card length, flags, block.
        Dim payload As Byte() = {&H4D, 0, 0, 5, 0, 1, 0, 0, 0}
        ' The six-byte acknowledgement, then a frame whose length byte 9 is followed by 256 - 9 =
        ' 247.
        Dim reply As New List(Of Byte) From {0, 0, &HFF, 0, &HFF, 0, 0, 0, &HFF, CByte(payload.Length), CByte((256 - payload.Length) And &HFF)}
        reply.AddRange(payload)
        ' The payload sums to 4Dh+5+1 = 83, so the data checksum is 173, followed by the trailing
        ' 0.
        reply.AddRange({CByte((256 - payload.Sum(Function(b) CInt(b))) And &HFF), CByte(0)})
        Dim block As New GarroVan.RecvReadMultipleBlock2(1)
        block.SetRecvData(reply.ToArray())
        Assert.True(block.ResponseFlg)
        ' After 4Dh, two statuses, card length 5 and flags 0, the remaining four bytes are the
        ' block.
        Assert.Equal(New Byte() {1, 0, 0, 0}, block.ReadData)

        ' The password frame's data checksum fits the password it carries.
        Dim password As Byte() = New GarroVan.CommandPresentPassword2().SendByteDt()
        Assert.Equal(0, password.Skip(5).Take(password(3) + 1).Sum(Function(b) CInt(b)) And &HFF)

        ' A reply of three bytes (4D and the two statuses, no card answer) is a return-code error, one byte a link error.
        For Each err As Byte() In {New Byte() {&H4D, 1, 0}, New Byte() {&H7F}}
            ' Same framing as the good reply; only the payload length decides the error kind.
            reply = New List(Of Byte) From {0, 0, &HFF, 0, &HFF, 0, 0, 0, &HFF, CByte(err.Length), CByte((256 - err.Length) And &HFF)}
            reply.AddRange(err)
            reply.AddRange({CByte((256 - err.Sum(Function(b) CInt(b))) And &HFF), CByte(0)})
            Dim write As New GarroVan.RecvWriteSingleBlock2
            write.SetRecvData(reply.ToArray())
            Assert.False(write.ResponseFlg)
            Assert.Equal(If(err.Length = 3, GarroVan.RecvDataBlock2.em_ErrType.RETURN_CODE_TYPE, GarroVan.RecvDataBlock2.em_ErrType.CONNECT_ERR_TYPE), write.ErrType)
        Next
    End Sub

    <Fact>
    Public Sub TakayaReader_BaseCmdFramesAndTheHeaderReply()
        ' MEAS_DATA_CALC's request: the RF control host side (offset 4).
        Dim rf As New GarroVan.MemRFControl
        ' Passed in as Nothing and filled by the call.
        Dim cmd As GarroVan.BaseCmd = Nothing
        rf.SetBaseCmd_GetDeviceSide(cmd)
        Assert.Equal(New Byte() {2, 0, &H78, 7, &HFF, &H81, 8, &HB, &H20, 4, 0, 3, &H3B, &HD}, cmd.SendDt)

        ' The reader's OK reply ('0') to the 20-block header read: 91 bytes, the header from offset 6.
        Dim header As Byte() = MeterMemory("GV0000000001", 3, 3).Take(80).ToArray()
        Dim reply As New GarroVan.BaseCmd
        ' Command '0' is 48, checked at frame(2) below.
        reply.Command = AscW("0"c)
        ' 84 = two leading bytes + 80 header bytes + two trailing bytes.
        reply.DataLength = 84
        reply.Data = New Byte() {&H78, 0}.Concat(header).Concat(New Byte() {0, 0}).ToArray()
        Dim frame As Byte() = reply.SendDt
        ' 84 data bytes plus 7 framing bytes. frame(89) is the low byte of the sum of the first 89
        ' bytes, and frame(90) is 13.
        Assert.Equal(91, frame.Length)
        Assert.Equal(48, CInt(frame(2)))
        Assert.Equal(13, CInt(frame(90)))
        Assert.Equal(frame.Take(89).Sum(Function(b) CInt(b)) And &HFF, CInt(frame(89)))

        Dim dm As New GarroVan.DeviceMemory
        ' Offset 6 skips the frame bytes before the header. The final 0 places the 80 bytes at map
        ' offset 0.
        dm.SetRecvData(frame, 6, 80, 0)
        dm.CalcHeaderData()
        Assert.True(dm.mem_kishu_index.IsKishuIDEquals())
        Assert.Equal("GV0000000001", dm.mem_kiki_info.SerialNo)
    End Sub

    <Fact>
    Public Sub MeterMemory_ChunksOfTheNewestRecordsDecodeToRecordsAndQc()
        ' A fresh database for this test.
        TestDb.Create()
        ' Only an operator row is inserted for this serial. The record's last two CSV fields read
        ' OK for the operator check and NG for the patient check.
        TestDb.Exec("INSERT INTO METER_POCT_UNAME (SERIAL_NO, USER_ID) VALUES ('GV0000000001', '0U01')")
        ' Three records with next slot 3, so the newest record is in slot 2.
        Dim image As Byte() = MeterMemory("GV0000000001", 3, 3)
        Dim dm As New GarroVan.DeviceMemory
        Dim length As Integer

        ' 20 blocks of 4 bytes cover the 80-byte header. The reply data starts with the two status
        ' and flags bytes.
        Dim header As New GarroVan.RecvReadMultipleBlock(20)
        header.SetRecvData(GLReply(length, New Byte() {0, 0}.Concat(image.Take(80)).ToArray()))
        dm.SetRecvData(header.ReadData, 0, 80, 0)
        dm.CalcHeaderData()
        Assert.True(dm.mem_kishu_index.IsKishuIDEquals())
        ' Next slot 3 minus one gives 2, the slot of the newest record.
        Assert.Equal(2, dm.mem_meas_data_kanri.GluLastDataIndex)
        Assert.Equal({1, 0, 1}, {dm.mem_meas_data_kanri.RecordUmuHigh, dm.mem_meas_data_kanri.RecordUmuNormal, dm.mem_meas_data_kanri.RecordUmuLow})

        ' The two newest records (slots 2 and 1) and the tail chunks, as the reader loops mark them.
        dm.ResetReadMemoryMapFlg()
        dm.ResetMemData_dataSetFlg()
        For Each slot As Integer In {2, 1}
            ' Marks the chunks that hold the slot: slot 2 spans bytes 232-307 (chunks 1 and 2),
            ' and slot 1 spans 156-231 (chunk 1).
            dm.SetReadMemoryMapFlg(slot)
            dm.mem_meas_data(slot).DataSetFlg = True
        Next
        ' Adds chunks 60-63, bytes 7680-8191, which hold the QC results and the clock block.
        dm.setReadMemoryMapFlg_TailInfo()
        Dim chunks As Integer() = Enumerable.Range(0, 64).Where(Function(i) dm.ReadMemoryMapFlg(i) = 1).ToArray()
        Assert.Equal({1, 2, 60, 61, 62, 63}, chunks)
        For Each i As Integer In chunks
            Dim block As New GarroVan.RecvReadMultipleBlock(32)
            ' Each chunk is read as 32 blocks and written back at i*128 in the map.
            block.SetRecvData(GLReply(length, New Byte() {0, 0}.Concat(image.Skip(i * 128).Take(128)).ToArray()))
            dm.SetRecvData(block.ReadData, 0, 128, i * 128)
        Next
        dm.CalcMeasData()

        Dim rec As GarroVan.MemMeasData = dm.mem_meas_data(2)
        Assert.Equal("20240510090200", rec.MeasDatetime)
        ' 500 + 2 from the record's never-reset field.
        Assert.Equal(502, rec.MeasNoNotReset)
        Assert.StartsWith("102,240510090200,", rec.GetCSVData())
        Assert.Contains(",3,3," & "U01".PadRight(15) & ",2," & "P2".PadRight(15) & ",", rec.GetCSVData())
        ' SV mode ends with the never-reset number and the operator / patient checks against the meter's lists.
        Assert.EndsWith(",502,OK,NG", rec.GetCSVData())
        ' Slot 0 was not flagged with DataSetFlg, so it yields an empty line.
        Assert.Equal("", dm.mem_meas_data(0).GetCSVData())
        Assert.StartsWith("300,240509000000,4," & "QC01".PadRight(15) & ",", dm.mem_meas_kekka_high.GetCSVData())
        ' With False the header is version and serial only; the default form adds the ward-move
        ' flag.
        Assert.Equal("V1.2,GV0000000001", dm.GetHeaderCSVData(False))
    End Sub

    <Fact>
    Public Sub NewDataIndexAndWardMove_ComeFromTheDatabase()
        TestDb.Create()
        Dim frm As New GarroVan.frmMainGL
        Try
            ' The last measurement imported: INF_POCT_DEVICE in SV mode, PGRFIDDIFFMAS in the Norvozo modes.
            Assert.Equal(-1, CInt(CallPrivate(frm, "GetDBReadIndex", "GV1")))
            TestDb.Exec("INSERT INTO INF_POCT_DEVICE (SERIAL_NO, LAST_MEAS_SEQ) VALUES ('GV1', '498')")
            ' The stored text "498" is parsed to 498.
            Assert.Equal(498, CInt(CallPrivate(frm, "GetDBReadIndex", "GV1")))
            ' An empty stored number is no history, in all three reader loops.
            Dim readers As Form() = {frm, New GarroVan.frmMainGL2, New GarroVan.frmMainTakaya}
            TestDb.Exec("UPDATE INF_POCT_DEVICE SET LAST_MEAS_SEQ = ''")
            Assert.All(readers, Sub(r) Assert.Equal(-1, CInt(CallPrivate(r, "GetDBReadIndex", "GV1"))))
            ' PGMode 1 switches the source to PGRFIDDIFFMAS, which has no row yet.
            WithPgRfid("<add Key=""PGMode"" Value=""1"" />",
                Sub()
                    Assert.Equal(-1, CInt(CallPrivate(frm, "GetDBReadIndex", "GV1")))
                    TestDb.Exec("INSERT INTO PGRFIDDIFFMAS (SERIALNO, LASTMEASSEQ) VALUES ('GV1', '')")
                    Assert.All(readers, Sub(r) Assert.Equal(-1, CInt(CallPrivate(r, "GetDBReadIndex", "GV1"))))
                    TestDb.Exec("DELETE FROM PGRFIDDIFFMAS")
                    ' Replaces the empty row with a number so the parse path runs in this mode
                    ' too.
                    TestDb.Exec("INSERT INTO PGRFIDDIFFMAS (SERIALNO, LASTMEASSEQ) VALUES ('GV1', '65530')")
                    Assert.Equal(65530, CInt(CallPrivate(frm, "GetDBReadIndex", "GV1")))
                End Sub)
            readers(1).Dispose()
            readers(2).Dispose()
        Finally
            frm.Dispose()
        End Try

        ' The data file's header says 1 when wards are in use and the meter's ward is not this PC's.
        Dim dm As New GarroVan.DeviceMemory
        ' A header with count 0 is enough for GetHeaderCSVData.
        dm.SetRecvData(MeterMemory("GV1", 0, 0), 0, 80, 0)
        dm.CalcHeaderData()
        Assert.Equal("V1.2,GV1,0", dm.GetHeaderCSVData())
        ' Wards in use: this machine is in ward 1 and the meter in ward 2, so the flag becomes 1.
        TestDb.Exec("UPDATE INF_POCT_MASTER SET BYOTO_USE_KBN = '1';" &
                    "INSERT INTO INF_POCT_TERM_LOCATION (TERM_ID, BYOTO_ID) VALUES ('" & Environment.MachineName & "', '1');" &
                    "INSERT INTO INF_POCT_METER_LOCATION (SERIAL_NO, BYOTO_ID) VALUES ('GV1', '2')")
        Assert.Equal("V1.2,GV1,1", dm.GetHeaderCSVData())
        ' The same ward on both sides gives 0 again.
        TestDb.Exec("UPDATE INF_POCT_METER_LOCATION SET BYOTO_ID = '1'")
        Assert.Equal("V1.2,GV1,0", dm.GetHeaderCSVData())
    End Sub

    <Fact>
    Public Sub DataFiles_NumberedDatFilesInRfidPathsAndNorvozoTextPerPort()
        Dim smbg As String = AppDomain.CurrentDomain.BaseDirectory & "SMBG.config"
        ' SMBG.config is changed through TestDb.SetConfig and written back in Finally.
        Dim saved As String = File.ReadAllText(smbg)
        ' A unique folder with a trailing separator, because the code under test appends file
        ' names to this path directly.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "GarroVan" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        ' Port 7 maps to the COM(7) folder under LogComm next to the startup path.
        Dim norvozo As String = Path.Combine(Application.StartupPath, "..", "LogComm", "COM(7)")
        Try
            TestDb.SetConfig("SMBG.config", "poct", "RFIDPath", dir)
            TestDb.SetConfig("SMBG.config", "poct", "RFIDQcPath", dir & "QC" & Path.DirectorySeparatorChar)
            ' "[CR][LF]" inside a line becomes a real line break in the file, as the content check
            ' shows.
            Dim lines As New List(Of String) From {"102,240510090200,患者[CR][LF]2", "101,240510090100"}
            Assert.True(New GarroVan.FileCreater().MakeDatFile("V1.2,GV1,0", lines))
            ' A second call in the same folder takes the next number, 000002.DAT, instead of
            ' overwriting 000001.DAT.
            Assert.True(New GarroVan.FileCreater().MakeDatFile("V1.2,GV1,0", lines.Take(1).ToList()))
            ' QC files go to their own folder and are numbered independently, starting again at
            ' 000001.
            Assert.True(New GarroVan.FileCreaterQC().MakeDatFile("V1.2,GV1", New List(Of String) From {"300,240509000000"}))

            ' GetFiles lists only the top folder, so the QC subfolder is not counted.
            Assert.Equal({"000001.DAT", "000002.DAT"}, Directory.GetFiles(dir).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
            Assert.Equal("V1.2,GV1,0" & vbCrLf & "102,240510090200,患者" & vbCrLf & "2" & vbCrLf & "101,240510090100",
                         File.ReadAllText(dir & "000001.DAT", Encoding.GetEncoding("shift_jis")))
            Assert.Equal("V1.2,GV1" & vbCrLf & "300,240509000000", File.ReadAllText(dir & "QC" & Path.DirectorySeparatorChar & "000001.DAT"))

            ' Norvozo modes: one yyyyMMddHHmmss.txt per import under ..\LogComm\COM(port)\MEAS.
            Assert.True(New GarroVan.FileCreaterNorvozo().MakeDatFile(7, "V1.2,GV1", lines.Skip(1).ToList()))
            Dim txt As String = Directory.GetFiles(Path.Combine(norvozo, "MEAS")).Single()
            ' The name is a 14-digit timestamp followed by .txt.
            Assert.Matches("^\d{14}\.txt$", Path.GetFileName(txt))
            Assert.Equal("V1.2,GV1" & vbCrLf & "101,240510090100", File.ReadAllText(txt))

            ' A second import in the same second gets the next free second's name, not the first file's.
            Assert.True(New GarroVan.FileCreaterNorvozo().MakeDatFile(7, "V1.2,GV2", lines.Take(1).ToList()))
            Dim txts As String() = Directory.GetFiles(Path.Combine(norvozo, "MEAS")).OrderBy(Function(f) f).ToArray()
            Assert.Equal(2, txts.Length)
            ' The first file stays unchanged after the second import.
            Assert.Equal("V1.2,GV1" & vbCrLf & "101,240510090100", File.ReadAllText(txts(0)))
            Assert.StartsWith("V1.2,GV2" & vbCrLf, File.ReadAllText(txts(1), Encoding.GetEncoding("shift_jis")))
        Finally
            File.WriteAllText(smbg, saved)
            If Directory.Exists(dir) Then Directory.Delete(dir, True)
            If Directory.Exists(norvozo) Then Directory.Delete(norvozo, True)
            ' Removes LogComm only if it is empty, so logs written there by other code stay.
            If Not Directory.EnumerateFileSystemEntries(Path.GetDirectoryName(norvozo)).Any() Then Directory.Delete(Path.GetDirectoryName(norvozo))
        End Try
    End Sub

    <Fact>
    Public Sub ClockSet_ChecksumWrittenMatchesTheClockBlockAfterTheWrites()
        Dim block(127) As Byte
        For i As Integer = 0 To 127
            ' A multiple-of-7 pattern so the checksum over the block is not trivial.
            block(i) = CByte((i * 7) And &HFF)
        Next
        ' Offsets 4-5 hold the time-set instruction, read back as TimeSetInfo 2.
        block(4) = 2 : block(5) = 0
        Dim mc As New GarroVan.MemMotionControl
        mc.SetRecvData(block, 0, 128)
        mc.CalcData()
        Assert.Equal(2, mc.TimeSetInfo)

        ' START_SHIJI chain: year/month with the instruction, day to second, then the checksum (blocks
        ' 1970, 1971 and 1995 of the clock block at 7876).
        mc.PreUpdateTimeSetInfo(GarroVan.MemMotionControl.TIME_SET_INFO.START_SHIJI)
        Dim c1 As GarroVan.BaseCmd = Nothing, c2 As GarroVan.BaseCmd = Nothing, sum As GarroVan.BaseCmd = Nothing
        mc.SetBaseCmd_UpdateDateTime01(c1, GarroVan.MemMotionControl.TIME_SET_INFO.START_SHIJI)
        mc.SetBaseCmd_UpdateDateTime02(c2)
        mc.SetBaseCmd_UpdateCheckSum(sum)
        Dim meter As Byte() = CType(block.Clone(), Byte())
        For Each c As GarroVan.BaseCmd In {c1, c2}
            ' Data(5..6) is the block number, low byte first, and Data(7..10) its four bytes.
            ' Block 1970 gives 1970*4 - 7876 = 4, and block 1971 gives offset 8.
            Array.Copy(c.Data, 7, meter, (c.Data(5) + c.Data(6) * 256) * 4 - 7876, 4)
        Next
        ' Block 1995 sits at 7980 - 7876 = 104, right after the 104 bytes the checksum covers.
        Assert.Equal(1995, sum.Data(5) + sum.Data(6) * 256)
        ' The checksum is the sum of clock-block bytes 0-103 after both date writes are applied,
        ' stored low byte first.
        Assert.Equal(meter.Take(104).Sum(Function(b) CInt(b)), sum.Data(7) + sum.Data(8) * 256)
        ' The instruction 3 and a zero byte, then the two-digit year, month and day.
        Assert.Equal(New Byte() {3, 0, CByte(Now.Year - 2000), CByte(Now.Month), CByte(Now.Day)}, meter.Skip(4).Take(5).ToArray())
    End Sub

    <Fact>
    Public Sub Settings_DialogsWriteTheBuzzerSwitchesAndVolume()
        ' Nothing keeps the current settings file; WithPgRfid still restores it afterwards.
        WithPgRfid(Nothing,
            Sub()
                Using dlg As New GarroVan.frmGLSetting
                    dlg.Show()
                    Find(Of CheckBox)(dlg, "chkBuzzarOnConnected").Checked = True
                    Find(Of CheckBox)(dlg, "chkBuzzarOnDisconnected").Checked = True
                    Find(Of TrackBar)(dlg, "trkVolume").Value = 30
                    ' Clicking update saves all three switches and the volume to the settings
                    ' file.
                    Find(Of Button)(dlg, "btnUpdate").PerformClick()
                End Using
                Assert.Equal(1, GarroVan.ComFunc.getIniBuzzarOnConnected())
                Assert.Equal(1, GarroVan.ComFunc.getIniBuzzarOnDisconnected())
                ' This switch was left unchecked, so it stays 0.
                Assert.Equal(0, GarroVan.ComFunc.getIniBuzzarOnErrDisconnected())
                Assert.Equal("30", GarroVan.PgRfidexeXML.GetValueBySettingConfig("RfidSetting", "BuzzarVol"))

                Using dlg As New GarroVan.frmTakayaSetting
                    dlg.Show()
                    ' The Takaya dialog reads the same settings, so it shows the switch the GL
                    ' dialog saved.
                    Assert.True(Find(Of CheckBox)(dlg, "chkBuzzarOnConnected").Checked)
                    Find(Of CheckBox)(dlg, "chkBuzzarOnErrDisconnected").Checked = True
                    Find(Of Button)(dlg, "btnUpdate").PerformClick()
                End Using
                Assert.Equal(1, GarroVan.ComFunc.getIniBuzzarOnErrDisconnected())
            End Sub)
    End Sub

    <Fact>
    Public Sub Buzzer_WithoutAVolumeSettingTheSystemVolumeStaysAsItWas()
        Dim endpoint As New GarroVan.MMDeviceApi.CAEndpointVolume
        ' PGMode is the only key, so no BuzzarVol setting exists.
        WithPgRfid("<add Key=""PGMode"" Value=""0"" />",
            Sub()
                For Each frm As Form In New Form() {New GarroVan.frmMainGL, New GarroVan.frmMainGL2}
                    endpoint.MasterVolume = 0.6F
                    ' Known non-default values, so any change made by the calls below would show.
                    endpoint.Mute = True
                    Try
                        CallPrivate(frm, "SetBuzzarVol")
                        CallPrivate(frm, "SetDefaultVol")
                    Finally
                        frm.Dispose()
                    End Try
                    Assert.Equal(0.6F, endpoint.MasterVolume)
                    Assert.True(endpoint.Mute)
                Next
            End Sub)
        ' Leaves the endpoint at full volume and unmuted for later tests.
        endpoint.MasterVolume = 1.0F
        endpoint.Mute = False
    End Sub

    <Fact>
    Public Sub Settings_AValueThatIsNotSavedIsReportedAndTheDialogStaysOpen()
        ' A settings file without the BuzzarVol key: the volume cannot be saved.
        WithPgRfid("<add Key=""BuzzarOnConnected"" Value=""0"" /><add Key=""BuzzarOnDisconnected"" Value=""0"" /><add Key=""BuzzarOnErrDisconnected"" Value=""0"" />",
            Sub()
                Using dlg As New GarroVan.frmGLSetting
                    dlg.Show()
                    Dim boxes As Integer = 0
                    ' A Forms timer ticks on the UI thread. The modal box's own message loop keeps
                    ' it ticking while PerformClick is blocked.
                    Dim closer As New Timer With {.Interval = 200}
                    AddHandler closer.Tick,
                        Sub()
                            ' Closes each open form whose type name contains "MessageBox" and
                            ' counts it.
                            For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().FullName.Contains("MessageBox")).ToList()
                                boxes += 1
                                box.Close()
                            Next
                        End Sub
                    closer.Start()
                    Find(Of Button)(dlg, "btnUpdate").PerformClick()
                    closer.Stop()
                    ' Exactly one report for the unsaved value, and the dialog itself stays open.
                    Assert.Equal(1, boxes)
                    Assert.False(dlg.IsDisposed)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub MessageAndConnectionLog_PopupClosesOnRequestAndLogLinesGoToTheConnLog()
        Dim msg As New GarroVan.frmMessage
        msg.gMessage = "Measurement data is obtained."
        msg.Show()
        ' The label is filled after Show, so the message loop is pumped until it shows the text.
        Assert.True(PumpUntil(Function() Find(Of Label)(msg, "lblMessage").Text = "Measurement data is obtained."))
        ' Starts the close countdown; PumpUntil lets its ticks run until the form is disposed.
        msg.SetTimerCountClose()
        Assert.True(PumpUntil(Function() msg.IsDisposed))

        ' ConnLogMode 1: every line of the log box also goes to LogBGRFID\Conn\dd.log.
        Dim frm As New GarroVan.frmMainGL
        Try
            ' A unique line, so a match cannot come from an earlier run's log.
            Dim line As String = "connection log " & Guid.NewGuid().ToString()
            CallPrivate(frm, "SetTxtLog", line)
            ' One log file per day of the month, named by the two-digit day.
            Dim log As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LogBGRFID", "Conn", Now.ToString("dd") & ".log")
            Assert.Contains(line, File.ReadAllText(log))
        Finally
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ConfigVersionUp_AddsTheNewKeysWhenTheFormLoads()
        ' A settings file with only the older keys.
        WithPgRfid("<add Key=""ReaderMode"" Value=""0"" /><add Key=""PGMode"" Value=""0"" /><add Key=""ConnLogMode"" Value=""0"" />",
            Sub()
                ' Load runs IsConfigVersionUp (Load itself also takes the runner's first argument for a host port).
                Using frm As New GarroVan.frmMainGL
                    Assert.True(CBool(CallPrivate(frm, "IsConfigVersionUp")))
                End Using
                ' After the form has run, the new keys exist with the values checked below.
                Assert.Equal("0", GarroVan.PgRfidexeXML.GetValueBySettingConfig("RfidSetting", "ConnLogMode"))
                Assert.Equal("0", GarroVan.PgRfidexeXML.GetValueBySettingConfig("RfidSetting", "TimeSetMode"))
                Assert.Equal("10", GarroVan.PgRfidexeXML.GetValueBySettingConfig("RfidSetting", "TimeSetLimit"))
            End Sub)
    End Sub

    <Fact>
    Public Sub HostLink_UnloadFromTheHostEndsTheForm()
        Dim frm As New GarroVan.frmMainGL
        ' Reading Handle creates the window, so calls queued through the message loop can reach
        ' the form.
        Assert.NotEqual(IntPtr.Zero, frm.Handle)
        ' Two CRLF-terminated lines from the host; UNLOAD makes the form end itself.
        CallPrivate(frm, "tcpClient_DataArrival", "STATUS" & vbCrLf & "UNLOAD" & vbCrLf, 0)
        ' The close runs through the message loop, so it is pumped until the form is disposed.
        Assert.True(PumpUntil(Function() frm.IsDisposed))
    End Sub

End Class
