Imports Xunit
Imports PatientRegist

''' <summary>
''' 004_PatientRegist: the quick registration's model (PatientRegistModel.DataSave) on the connection
''' MainWindow.Display opens. Its message boxes are the WPF stand-in's (stubs/Wpf), which keep the text shown.
''' </summary>
Public Class PatientRegistTests
    Implements IDisposable

    ''' <summary>
    ''' Each test starts from a fresh database. The master is then set so IDs are padded to ten
    ''' digits and the new patient's config and timezone rows get known values to compare.
    ''' </summary>
    Public Sub New()
        TestDb.Create()
        ' IDs are zero-padded to 10; the master's ranges and zones the new patient's rows copy.
        TestDb.Exec("UPDATE INF_MASTER SET ID_MAX_LENGTH = '10', ID_ZERO_PADDING_ENTRY = '1', NORMAL_MAX1 = '160'," &
                    " NORMAL_MIN1 = '80', ULTRA_MIN2 = '60', TZ_TIME1_0 = '0700', TZ_TIME2_0 = '0900', TZ_TIME1_4 = '0300'")
        ' DataSave works on the shared MainWindow.DB, so that connection must be assigned and
        ' opened before any model saves. Dispose clears it so no later test reuses a closed
        ' connection.
        MainWindow.DB = New PatientRegist.Common.DBCommon
        MainWindow.DB.Connect()
        ' Take drains the message texts recorded so far, so each test sees only the messages its
        ' own DataSave produced.
        WpfMessageBox.Take()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MainWindow.DB.Dispose()
        MainWindow.DB = Nothing
    End Sub

    ''' <summary>
    ''' Builds a female patient with the given ID and name and checks that DataSave returns the
    ''' expected result before the caller looks at messages and tables. Refused saves pass
    ''' saved:=False.
    ''' </summary>
    Private Shared Function Save(ByVal id As String, ByVal name As String, Optional ByVal saved As Boolean = True) As PatientRegistModel
        Dim vm As New PatientRegistModel
        vm.PatientId = id
        vm.PatientName = name
        vm.MaleIsChecked = False
        vm.FemaleIsChecked = True
        Assert.Equal(saved, vm.DataSave())
        Return vm
    End Function

    ''' <summary>The text KeyMessage shows for a key of POCTMessage.xml.</summary>
    Private Shared Function Msg(ByVal key As String, ByVal ParamArray args() As String) As String
        Return New KeyMessage().GetshowMessage(key, args)
    End Function

    Private Shared Function Cols(ByVal row As DataRow, ByVal ParamArray names() As String) As String()
        ' Returns the named columns as strings in the order given, so a single Assert.Equal
        ' compares a whole slice of a row.
        Return names.Select(Function(n) row(n).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub DataSave_NewId_WritesPatientConfigAndTimezoneZeroPadded()
        Dim vm As PatientRegistModel = Save("123", "Yamada Hanako")
        ' DataSave rewrites PatientId in place: "123" with a length of 10 and padding on becomes
        ' seven zeros followed by 123.
        Assert.Equal("0000000123", vm.PatientId)
        Assert.Equal({Msg("I001")}, WpfMessageBox.Take())

        Dim p As DataRow = TestDb.Table("SELECT * FROM INF_PATIENT").Rows.Cast(Of DataRow).Single()
        Assert.Equal({"0000000123", "Yamada Hanako", "Yamada Hanako", "2", "0", "2"},
                     Cols(p, "PATIENT_ID", "NAME_KANJI", "NAME_KANA", "SEIBETU", "CARD_SERIAL", "NYUGAI_FLG"))
        ' Fourteen characters fits a yyyyMMddHHmmss stamp; only the length is checked because the
        ' value depends on the clock.
        Assert.Equal(14, p("LAST_ACCESS_DATETIME").ToString().Length)

        Dim c As DataRow = TestDb.Table("SELECT * FROM INF_CONFIG WHERE PATIENT_ID = '0000000123'").Rows(0)
        ' The 160, 80 and 60 values are the ones set on INF_MASTER in the constructor, now found
        ' in the new patient's config row.
        Assert.Equal({"1111100", "0000011", "160", "160", "80", "80", "60"},
                     Cols(c, "DISP_YOUBI_GR1", "DISP_YOUBI_GR2", "NORMAL_MAX1", "NORMAL_MAX3", "NORMAL_MIN1", "NORMAL_MIN2", "ULTRA_MIN2"))

        Dim t As DataRow = TestDb.Table("SELECT * FROM INF_TIMEZONE WHERE PATIENT_ID = '0000000123'").Rows(0)
        ' Each zone has a distinct value, which shows ZONE_01, ZONE_02 and ZONE_08 come from
        ' TZ_TIME1_0, TZ_TIME2_0 and TZ_TIME1_4.
        Assert.Equal({"0700", "0900", "0300"}, Cols(t, "ZONE_01", "ZONE_02", "ZONE_08"))
    End Sub

    ' InputCheck: an ID already registered (found after padding), a 16-character ID and an empty name are
    ' refused with their message; nothing is written.
    <Theory>
    <InlineData("123", "Yamada Hanako", "E007", "Patient ID", "")>
    <InlineData("1234567890123456", "Yamada Hanako", "E036", "Patient ID", "15")>
    <InlineData("456", "", "E001", "Patient name", "")>
    Public Sub DataSave_RefusesExistingIdTooLongIdAndEmptyName(ByVal id As String, ByVal name As String, ByVal key As String,
                                                              ByVal arg0 As String, ByVal arg1 As String)
        ' The existing row is stored under the padded ID, so the "123" case is refused only
        ' because DataSave pads before it checks for a duplicate.
        TestDb.Exec("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM, NAME_KANJI) VALUES ('0000000123', 'Suzuki', 'Suzuki')")
        Save(id, name, saved:=False)

        ' Exactly one message is expected, built from the key and its two arguments; the length
        ' case passes 15 as the limit.
        Assert.Equal({Msg(key, arg0, arg1)}, WpfMessageBox.Take())
        ' All stored names concatenated are still only the pre-existing one, so no patient row was
        ' added or overwritten. An empty INF_CONFIG shows no config row was written either.
        Assert.Equal("Suzuki", TestDb.Scalar("SELECT GROUP_CONCAT(NAME_KANJI) FROM INF_PATIENT"))
        Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM INF_CONFIG"))
    End Sub

    <Fact>
    Public Sub DataSave_KarteLinkOn_CopiesBirthdayWardAndRoom()
        ' With PATIENT_INFO_LINK on and a karte option row for this machine, DataSave also looks
        ' the padded ID up in the separate database at TestDb.KartePath.
        TestDb.Exec("UPDATE INF_MASTER SET PATIENT_INFO_LINK = '1'")
        TestDb.Exec("INSERT INTO INF_KARTE_OPTION (TERM_ID, KNJ_DBPATH, KNJ_TBL_NAME, KNJ_DBTYPE) VALUES ('" &
                    Environment.MachineName & "', '" & TestDb.KartePath & "', 'KARTE_PATIENT', '0')")
        TestDb.Exec("INSERT INTO KARTE_PATIENT (PATIENT_ID, PATIENT_NM, BIRTHDAY, NYUIN_DATE, BYOTO_CODE, ROOM_NO)" &
                    " VALUES ('0000000456', 'Karte Name', '19500401', '20240110', 'W3', '305')", TestDb.KartePath)

        Save("456", "Yamada Hanako")

        Dim p As DataRow = TestDb.Table("SELECT * FROM INF_PATIENT WHERE PATIENT_ID = '0000000456'").Rows(0)
        ' Birthday, admission date, ward and room come from the karte row, while the name stays
        ' the entered one and not the karte's PATIENT_NM.
        Assert.Equal({"19500401", "20240110", "W3", "305", "Yamada Hanako", "2"},
                     Cols(p, "BIRTHDAY", "NYUIN_DATE", "BYOTO_CODE", "ROOM_NO", "NAME_KANJI", "NYUGAI_FLG"))
    End Sub

End Class
