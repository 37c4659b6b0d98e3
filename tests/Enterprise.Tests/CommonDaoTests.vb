Imports Xunit
Imports Enterprise.Tests.Common

''' <summary>The shared DAOs on the schema's database, through DBCommon and the data stand-in.</summary>
Public Class CommonDaoTests

    ''' <summary>
    ''' The schema's database is created before DBCommon connects to it. The caller disposes the
    ''' connection through Using.
    ''' </summary>
    Private Function Connected() As DBCommon
        TestDb.Create()
        Dim db As New DBCommon
        db.Connect()
        Return db
    End Function

    <Fact>
    Public Sub Patient_InsertFindUpdate_AndDuplicateIdIsRefused()
        Using db As DBCommon = Connected()
            Dim dao As New DataPatientDao(db)
            Assert.False(dao.IsExsitsPatient("P001"))

            ' The light record carries the ID and default values for the other columns. Only the
            ' names are filled in here.
            Dim rec As DataPatientDao.DataPatient = DataPatientDao.GetLightPatientRec("P001")
            rec.PatientNm = "Taro Yamada"
            rec.NameKanji = "Taro Yamada"
            Assert.True(dao.Insert(rec))
            Assert.True(dao.IsExsitsPatient("P001"))
            Assert.Equal("Taro Yamada", dao.GetPatientName("P001"))

            ' The ID is taken: a second insert fails and says why (009 reports ErrorMsg).
            Assert.False(dao.Insert(DataPatientDao.GetLightPatientRec("P001")))
            ' A refused insert returns False, and the reason is left in ErrorMsg instead of being
            ' thrown.
            Assert.NotEqual("", dao.ErrorMsg)

            ' An update from a record filled in part (the EHR update) leaves the other columns.
            Dim part As New DataPatientDao.DataPatient
            part.PatientID = "P001"
            part.NyugaiFlg = "1"
            Assert.True(dao.Update(part))
            dao.LoadByPatientId("P001")
            Assert.Equal(1, dao.GetRecordCount())
            Assert.Equal("1", dao.GetRecord(0).NyugaiFlg)
            Assert.Equal("Taro Yamada", dao.GetRecord(0).PatientNm)
            ' CardSerial keeps the value the light record gave it at insert, showing that the
            ' partial update left it alone.
            Assert.Equal("0", dao.GetRecord(0).CardSerial)

            ' Regist of a loaded record updates it, and the last access stamp is set for all held records.
            dao.SetLastAccessDateTime("20240102030405")
            Assert.True(dao.Regist())
            Assert.Equal("20240102030405", TestDb.Scalar("SELECT LAST_ACCESS_DATETIME FROM INF_PATIENT WHERE PATIENT_ID = 'P001'"))
        End Using
    End Sub

    <Fact>
    Public Sub DischargedPatientsWithoutReadings_AreDeletedWithTheirSettings()
        Using db As DBCommon = Connected()
            Dim dao As New DataPatientDao(db)
            ' Three patients share an old last access stamp, so only their other data decides
            ' which ones are deleted.
            For Each id As String In {"OLD", "MEASURED", "INPATIENT"}
                Dim rec As DataPatientDao.DataPatient = DataPatientDao.GetLightPatientRec(id)
                rec.LastAccessDateTime = "20200101000000"
                Assert.True(dao.Insert(rec))
            Next
            ' INPATIENT gets in-patient flag 1 and MEASURED gets a reading. OLD gets a settings
            ' row in INF_CONFIG and one in INF_TIMEZONE.
            TestDb.Exec("UPDATE INF_PATIENT SET NYUGAI_FLG = '1' WHERE PATIENT_ID = 'INPATIENT';" &
                        "INSERT INTO DATA_HINKAI (PATIENT_ID, MEAS_DAY, MEAS_TIME, GLUCOSE) VALUES ('MEASURED', '20200101', '0800', 100);" &
                        "INSERT INTO INF_CONFIG (PATIENT_ID) VALUES ('OLD');" &
                        "INSERT INTO INF_TIMEZONE (PATIENT_ID) VALUES ('OLD');")

            ' Only OLD qualifies: MEASURED has a reading and INPATIENT is flagged, which leaves
            ' one row.
            Assert.Equal(1, dao.GetDeleteAllPatientData().Rows.Count)
            ' The cutoff is later than the shared stamp, so patients whose last access comes
            ' before it are candidates.
            Assert.True(dao.DeletePatientInfoNoDataHinkai("20210101000000"))
            ' These deletes remove rows whose patient is no longer in INF_PATIENT. They must run
            ' after the patient delete, or OLD's settings would still have a patient and be kept.
            Assert.True(New DataConfigDao(db).DeletePatientIdNoInfPatient())
            Assert.True(New DataTimeZoneDao(db).DeletePatientIdNoInfPatient())

            Dim kept As DataTable = TestDb.Table("SELECT PATIENT_ID FROM INF_PATIENT ORDER BY PATIENT_ID")
            Assert.Equal({"INPATIENT", "MEASURED"}, kept.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray())
            ' TestDb.Scalar returns the count as a Long, hence 0L.
            Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM INF_CONFIG"))
            Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM INF_TIMEZONE"))
        End Using
    End Sub

    <Fact>
    Public Sub ConfigAndTimeZone_RegistLoad_AndLimitsByTimeZone()
        Using db As DBCommon = Connected()
            Dim config As New DataConfigDao.DataConfig With {
                .PatientID = "P002", .DispYoubiGr1 = "1111100", .DispYoubiGr2 = "0000011",
                .NormalMax1 = "130", .NormalMax2 = "150", .NormalMax3 = "180",
                .NormalMin1 = "70", .NormalMin2 = "80", .NormalMin3 = "90", .NormalSyokugo = "0"}
            Dim configDao As New DataConfigDao(db)
            ' SetRecord gives the DAO the list to write, and Regist inserts or updates each record
            ' by patient ID.
            configDao.SetRecord(New List(Of DataConfigDao.DataConfig) From {config})
            Assert.True(configDao.Regist())
            ' A second Regist updates the row instead of adding one.
            config.NormalMax3 = "200"
            Assert.True(configDao.Regist())

            Dim loaded As New DataConfigDao(db)
            loaded.LoadByPatientId("P002")
            ' There is one row after two Regist calls, confirming the update path.
            Assert.Equal(1, loaded.GetRecordCount())
            ' Before meals pair 1, after meals pair 3, before bed and nighttime pair 2.
            Assert.Equal("130", loaded.GetTimeZoneHightValue(1))
            Assert.Equal("200", loaded.GetTimeZoneHightValue(4))
            Assert.Equal("150", loaded.GetTimeZoneHightValue(8))
            Assert.Equal("90", loaded.GetTimeZoneLowValue(6))

            ' Zone01 to Zone08 are start times. Each zone runs until the next one starts, and
            ' Zone08 runs on into the morning.
            Dim zones As New DataTimeZoneDao.TimeZone With {
                .PatientID = "P002", .Zone01 = "0600", .Zone02 = "0900", .Zone03 = "1100", .Zone04 = "1300",
                .Zone05 = "1700", .Zone06 = "1900", .Zone07 = "2100", .Zone08 = "2300"}
            Dim tzDao As New DataTimeZoneDao(db)
            tzDao.SetRecord(New List(Of DataTimeZoneDao.TimeZone) From {zones})
            Assert.True(tzDao.Regist())

            Dim tz As New DataTimeZoneDao(db)
            tz.LoadByPatientId("P002")
            Assert.Equal(1, tz.GetReordCount())
            ' 0730 falls between 0600 and 0900, so it is in zone 1.
            Assert.Equal(1, tz.GetTimeZoneIdx("0730"))
            ' A colon form is accepted. A time equal to a start time, 13:00 for Zone04, belongs to
            ' that zone, so starts are inclusive.
            Assert.Equal(4, tz.GetTimeZoneIdx("13:00"))
            ' Nighttime runs past midnight, and a reading after midnight belongs to the day before.
            Assert.Equal(8, tz.GetTimeZoneIdx("015500"))
            ' A reading at 0155 is dated to the previous calendar day. One at 2330 keeps its own
            ' day.
            Assert.Equal(New Date(2024, 2, 29), tz.GetMeasDate(New Date(2024, 3, 1), "0155"))
            Assert.Equal(New Date(2024, 3, 1), tz.GetMeasDate(New Date(2024, 3, 1), "2330"))
        End Using
    End Sub

    <Fact>
    Public Sub Hinkai_RegistFindSendAndDelete()
        Using db As DBCommon = Connected()
            Dim dao As New DataHinkaiDao(db)
            ' Three readings for one meter, SN1. The last carries mark 1, a control reading.
            For Each r In {New With {.Day = "20240301", .Time = "0800", .Mark = "0"},
                           New With {.Day = "20240302", .Time = "1200", .Mark = "0"},
                           New With {.Day = "20240305", .Time = "0700", .Mark = "1"}}
                Dim rec As New DataHinkaiDao.DataHinkai With {
                    .PatientId = "P003", .MeasDay = r.Day, .MeasTime = r.Time, .Glucose = 123, .Mark = r.Mark,
                    .SerialNo = "SN1", .MeasSeq = "1", .HostSendFlg = "0", .OrderNo = "ORD1", .OrderDate = r.Day}
                Assert.True(dao.Regist(rec))
            Next
            Assert.True(dao.IsExistsHinkaiBykey("SN1", "20240301", "0800", "123"))
            Assert.True(dao.IsExistsDetailHinkaiBykey("SN1", "20240301", "0800", "1", "123"))
            Assert.False(dao.IsExistsHinkaiBykey("SN1", "20240301", "0800", "124"))
            Assert.True(dao.IsExistsOrderNo("ORD1", "20240302"))

            ' A control reading (mark 1) counts for the last day only when the master says so.
            Assert.Equal("20240302", dao.GetLastCalcData("P003", "0", "0", "0"))
            Assert.Equal("20240305", dao.GetLastCalcData("P003", "0", "1", "0"))

            ' Unsent readings in the range (both ends included), then marked sent.
            Assert.True(dao.GetHinkaiNotSend("SN1", "202403020000", "202403051200"))
            Assert.Equal(2, dao.GetDataCount())
            ' Marking one of the loaded readings as sent takes it out of later unsent queries.
            Assert.True(dao.UpdateHinkaiSentData(dao.GetRecord(0)))
            ' Empty bounds mean no range. Three readings minus the one marked sent leaves 2.
            Assert.True(dao.GetHinkaiNotSend("SN1", "", ""))
            Assert.Equal(2, dao.GetAll().Count)

            ' Every reading on or before the given day is deleted and the count returned: the
            ' first two readings, then 0 on a repeat. Only the control reading remains.
            Assert.Equal(2, dao.DeleteHinkaiDatabyMeasDay("20240302"))
            Assert.Equal(0, dao.DeleteHinkaiDatabyMeasDay("20240302"))
            Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_HINKAI"))
        End Using
    End Sub

    <Fact>
    Public Sub OrderHistory_IsNumberedPerOrderDate_AndKeepsEachDate()
        Using db As DBCommon = Connected()
            Dim dao As New DataOrderRirekiDao(db)
            ' Two records on the same order date and one on another date, all for one order
            ' number.
            For Each orderDate As String In {"20240301", "20240302", "20240302"}
                Dim rec As New DataOrderRirekiDao.Record With {.OrderNo = "ORD9", .OrderDate = orderDate, .PatientId = "P9"}
                ' GetMaxIndexNo returns the next number for that order and date: 1 when there is
                ' none yet, 2 after the first, and so on.
                rec.IndexNo = CStr(dao.GetMaxIndexNo("ORD9", orderDate))
                Assert.True(dao.Regist(rec))
            Next
            ' || is SQL string concatenation, joining date and index for a single comparison.
            Dim rows As DataTable = TestDb.Table("SELECT ORDER_DATE || '/' || INDEX_NO FROM DATA_ORDER_RIREKI ORDER BY 1")
            Assert.Equal({"20240301/1", "20240302/1", "20240302/2"}, rows.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub CauseName_ByMeterThenCommon_ByHighLowDivision()
        Using db As DBCommon = Connected()
            ' Meter '0000' holds the common names. H and L are the high and low divisions, and SN9
            ' has only a high name of its own.
            TestDb.Exec("INSERT INTO INF_CAUSE VALUES ('0000', 'H', '1', 'After meal');" &
                        "INSERT INTO INF_CAUSE VALUES ('0000', 'L', '1', 'Hypoglycemia');" &
                        "INSERT INTO INF_CAUSE VALUES ('SN9', 'H', '1', 'Snack');")
            Dim dao As New DataInfCauseDao(db)
            dao.Load()
            ' A meter's own name comes before the common one. Glucose 250 selects the H division.
            Assert.Equal("Snack", dao.GetCauseName("SN9", "250", "1"))
            ' SN1 has no rows of its own, so the common H name is used.
            Assert.Equal("After meal", dao.GetCauseName("SN1", "120", "1"))
            ' Glucose 100 selects the L division. SN9 has no L row, so the lookup falls back to
            ' the common name.
            Assert.Equal("Hypoglycemia", dao.GetCauseName("SN9", "100", "1"))
            ' No name for the cause: the cause ID itself.
            Assert.Equal("7", dao.GetCauseName("SN1", "250", "7"))
            ' An empty cause ID gives an empty name.
            Assert.Equal("", dao.GetCauseName("SN1", "250", ""))
            ' GetRecordByKey looks up meter, division and cause ID exactly, with no fallback.
            Assert.Equal("Hypoglycemia", dao.GetRecordByKey("0000", "L", "1").CauseName)
        End Using
    End Sub

End Class
