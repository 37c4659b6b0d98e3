Imports Xunit
Imports PatientRegist

''' <summary>
''' 004_PatientRegist: the quick registration's model (PatientRegistModel.DataSave) on the connection
''' MainWindow.Display opens. WPF doesn't run here: every message box of DataSave (the refusals' and the
''' success message I001) fails to load, so DataSave returns False either way and the rows tell the result.
''' </summary>
Public Class PatientRegistTests
    Implements IDisposable

    Public Sub New()
        TestDb.Create()
        ' IDs are zero-padded to 10; the master's ranges and zones the new patient's rows copy.
        TestDb.Exec("UPDATE INF_MASTER SET ID_MAX_LENGTH = '10', ID_ZERO_PADDING_ENTRY = '1', NORMAL_MAX1 = '160'," &
                    " NORMAL_MIN1 = '80', ULTRA_MIN2 = '60', TZ_TIME1_0 = '0700', TZ_TIME2_0 = '0900', TZ_TIME1_4 = '0300'")
        MainWindow.DB = New PatientRegist.Common.DBCommon
        MainWindow.DB.Connect()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MainWindow.DB.Dispose()
        MainWindow.DB = Nothing
    End Sub

    Private Shared Function Save(ByVal id As String, ByVal name As String) As PatientRegistModel
        Dim vm As New PatientRegistModel
        vm.PatientId = id
        vm.PatientName = name
        vm.MaleIsChecked = False
        vm.FemaleIsChecked = True
        vm.DataSave()
        Return vm
    End Function

    Private Shared Function Cols(ByVal row As DataRow, ByVal ParamArray names() As String) As String()
        Return names.Select(Function(n) row(n).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub DataSave_NewId_WritesPatientConfigAndTimezoneZeroPadded()
        Dim vm As PatientRegistModel = Save("123", "Yamada Hanako")
        Assert.Equal("0000000123", vm.PatientId)

        Dim p As DataRow = TestDb.Table("SELECT * FROM INF_PATIENT").Rows.Cast(Of DataRow).Single()
        Assert.Equal({"0000000123", "Yamada Hanako", "Yamada Hanako", "2", "0", "2"},
                     Cols(p, "PATIENT_ID", "NAME_KANJI", "NAME_KANA", "SEIBETU", "CARD_SERIAL", "NYUGAI_FLG"))
        Assert.Equal(14, p("LAST_ACCESS_DATETIME").ToString().Length)

        Dim c As DataRow = TestDb.Table("SELECT * FROM INF_CONFIG WHERE PATIENT_ID = '0000000123'").Rows(0)
        Assert.Equal({"1111100", "0000011", "160", "160", "80", "80", "60"},
                     Cols(c, "DISP_YOUBI_GR1", "DISP_YOUBI_GR2", "NORMAL_MAX1", "NORMAL_MAX3", "NORMAL_MIN1", "NORMAL_MIN2", "ULTRA_MIN2"))

        Dim t As DataRow = TestDb.Table("SELECT * FROM INF_TIMEZONE WHERE PATIENT_ID = '0000000123'").Rows(0)
        Assert.Equal({"0700", "0900", "0300"}, Cols(t, "ZONE_01", "ZONE_02", "ZONE_08"))
    End Sub

    <Fact>
    Public Sub DataSave_RefusesExistingIdTooLongIdAndEmptyName()
        TestDb.Exec("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM, NAME_KANJI) VALUES ('0000000123', 'Suzuki', 'Suzuki')")
        ' The existing ID is found after padding.
        Save("123", "Yamada Hanako")
        Save("1234567890123456", "Yamada Hanako")
        Save("456", "")

        Assert.Equal("Suzuki", TestDb.Scalar("SELECT GROUP_CONCAT(NAME_KANJI) FROM INF_PATIENT"))
        Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM INF_CONFIG"))
        Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM INF_TIMEZONE"))
    End Sub

    <Fact>
    Public Sub DataSave_KarteLinkOn_CopiesBirthdayWardAndRoom()
        TestDb.Exec("UPDATE INF_MASTER SET PATIENT_INFO_LINK = '1'")
        TestDb.Exec("INSERT INTO INF_KARTE_OPTION (TERM_ID, KNJ_DBPATH, KNJ_TBL_NAME, KNJ_DBTYPE) VALUES ('" &
                    Environment.MachineName & "', '" & TestDb.KartePath & "', 'KARTE_PATIENT', '0')")
        TestDb.Exec("INSERT INTO KARTE_PATIENT (PATIENT_ID, PATIENT_NM, BIRTHDAY, NYUIN_DATE, BYOTO_CODE, ROOM_NO)" &
                    " VALUES ('0000000456', 'Karte Name', '19500401', '20240110', 'W3', '305')", TestDb.KartePath)

        Save("456", "Yamada Hanako")

        Dim p As DataRow = TestDb.Table("SELECT * FROM INF_PATIENT WHERE PATIENT_ID = '0000000456'").Rows(0)
        Assert.Equal({"19500401", "20240110", "W3", "305", "Yamada Hanako", "2"},
                     Cols(p, "BIRTHDAY", "NYUIN_DATE", "BYOTO_CODE", "ROOM_NO", "NAME_KANJI", "NYUGAI_FLG"))
    End Sub

End Class
