Imports Xunit
Imports Tzp = TimezonePatternRegist

''' <summary>
''' 016_TimezonePatternRegist: the meal-time pattern dialog's models and DAO (WPF views don't run here),
''' on the connection MainWindow.Display hands to the DAOs.
''' </summary>
Public Class TimezonePatternRegistTests
    Implements IDisposable

    Public Sub New()
        TestDb.Create()
        ' The master's default zones (TZ_TIME1_0, 2_0, 1_1, 2_1, 1_2, 2_2, 1_3, 1_4), which the default pattern copies.
        TestDb.Exec("INSERT INTO INF_MASTER (TZ_TIME1_0) SELECT '0700' WHERE NOT EXISTS (SELECT 1 FROM INF_MASTER);" &
                    "UPDATE INF_MASTER SET TZ_TIME1_0 = '0700', TZ_TIME2_0 = '0900', TZ_TIME1_1 = '1130', TZ_TIME2_1 = '1300'," &
                    " TZ_TIME1_2 = '1730', TZ_TIME2_2 = '1900', TZ_TIME1_3 = '2100', TZ_TIME1_4 = '0300'")
        Dim db As New Tzp.Common.DBCommon
        db.Connect()
        Tzp.Common.BaseDao.DB = db
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tzp.Common.BaseDao.DB.Dispose()
        Tzp.Common.BaseDao.DB = Nothing
    End Sub

    Private Shared Sub AddPattern(ByVal id As Integer, ByVal name As String)
        TestDb.Exec("INSERT INTO INF_TIMEZONE_PATTERN VALUES (" & id & ", '" & name & "', '0600', '0800', '1200', '1400', '1800', '2000', '2200', '0200')")
    End Sub

    <Fact>
    Public Sub PatternList_EmptyTableGetsMasterDefault_PickEnablesButtons()
        Dim vm As New Tzp.TimezonePatternListViewModel
        Dim row = Assert.Single(vm.TimezonePatternList)
        Assert.Equal("1", row.PatternId)
        Assert.Equal("Default", row.PatternName)
        Assert.Equal({"07:00", "09:00", "11:30", "13:00", "17:30", "19:00", "21:00", "03:00"},
                     {row.Zone01, row.Zone02, row.Zone03, row.Zone04, row.Zone05, row.Zone06, row.Zone07, row.Zone08})
        ' Only an empty table gets the default.
        Assert.Single(New Tzp.TimezonePatternListViewModel().TimezonePatternList)

        vm.SaveTarget = row
        Assert.True(vm.IsBtnEnabled)
        vm.SaveTarget = Nothing
        Assert.False(vm.IsBtnEnabled)
    End Sub

    <Fact>
    Public Sub NewPattern_TakesNextIdAndPlaceholders_SavedRowIsListed()
        AddPattern(1, "Ward A")
        Dim vm As New Tzp.TimezonePatternRegistViewModel
        vm.RegistModeIns = True
        vm.PatternId = String.Empty
        Assert.Equal("2", vm.PatternId)
        Assert.Equal("--:--", vm.Model.Zone08)

        ' The record DataSave writes (RegistOrderData): zones as HHmm.
        Dim dao As New Tzp.Common.InfTimezonePatternDao
        Dim rec As New Tzp.Common.InfTimezonePatternDao.Record With {
            .PatternId = vm.PatternId, .PatternName = "Ward B",
            .Zone01 = "0630", .Zone02 = "0830", .Zone03 = "1130", .Zone04 = "1330",
            .Zone05 = "1730", .Zone06 = "1930", .Zone07 = "2130", .Zone08 = "0130"}
        Assert.True(dao.RegistRec(rec))
        rec.PatternName = "Ward C"
        Assert.True(dao.RegistRec(rec))

        Dim list As New Tzp.TimezonePatternListViewModel
        Assert.Equal({"1", "2"}, list.TimezonePatternList.Select(Function(r) r.PatternId))
        Assert.Equal("Ward C", list.TimezonePatternList(1).PatternName)
        Assert.Equal("06:30", list.TimezonePatternList(1).Zone01)
    End Sub

    <Fact>
    Public Sub PatternName_IsDuplicateOnlyAgainstAnotherPattern()
        AddPattern(1, "Ward A")
        Dim dao As New Tzp.Common.InfTimezonePatternDao
        Assert.True(dao.isExistPatternName(2, "Ward A"))
        Assert.False(dao.isExistPatternName(1, "Ward A"))
        Assert.False(dao.isExistPatternName(2, "Ward B"))
    End Sub

    <Fact>
    Public Sub UpdateModeLoadsPattern_InsertModeCopiesItUnderNewId()
        AddPattern(1, "Ward A")
        Dim upd As New Tzp.TimezonePatternRegistViewModel
        upd.RegistModeIns = False
        upd.PatternId = "1"
        Assert.Equal("1", upd.PatternId)
        Assert.Equal("Ward A", upd.Model.PatternName)
        Assert.Equal("06:00", upd.Model.Zone01)
        Assert.Equal("02:00", upd.Model.Zone08)

        Dim ins As New Tzp.TimezonePatternRegistViewModel
        ins.RegistModeIns = True
        ins.PatternId = "1"
        Assert.Equal("2", ins.PatternId)
        Assert.Equal("Ward A", ins.Model.PatternName)
        Assert.Equal("22:00", ins.Model.Zone07)
    End Sub

    <Fact>
    Public Sub Delete_RemovesThePattern()
        AddPattern(1, "Ward A")
        AddPattern(2, "Ward B")
        Dim vm As New Tzp.TimezonePatternRegistViewModel
        vm.RegistModeIns = False
        vm.PatternId = "1"
        ' The I002 box after the delete is WPF's MessageBox, which Mono has not got.
        Assert.ThrowsAny(Of TypeLoadException)(Function() vm.IsDelete())
        Assert.Equal(2L, TestDb.Scalar("SELECT PATTERN_ID FROM INF_TIMEZONE_PATTERN"))
        Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM INF_TIMEZONE_PATTERN"))
        ' Nothing to delete is a failure (E021).
        Assert.False(New Tzp.Common.InfTimezonePatternDao().DeleteBy("1"))
    End Sub

End Class
