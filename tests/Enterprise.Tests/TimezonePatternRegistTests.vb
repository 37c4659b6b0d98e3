Imports Xunit
Imports Tzp = TimezonePatternRegist

''' <summary>
''' 016_TimezonePatternRegist: the meal-time pattern dialog's models and DAO on the connection MainWindow.Display
''' hands to the DAOs. The views don't run here (MainWindow and the views are XAML windows); the models' message
''' boxes are the WPF stand-in's (stubs/Wpf), which keep the text shown.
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
        WpfMessageBox.Take()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tzp.Common.BaseDao.DB.Dispose()
        Tzp.Common.BaseDao.DB = Nothing
    End Sub

    ''' <summary>The text KeyMessage shows for a key of POCTMessage.xml.</summary>
    Private Shared Function Msg(ByVal key As String, ByVal ParamArray args() As String) As String
        Return New Tzp.KeyMessage().GetshowMessage(key, args)
    End Function

    ''' <summary>"New" on the list: the register view-model with the name and the eight times entered.</summary>
    Private Shared Function NewPattern(ByVal name As String, ByVal ParamArray zones() As String) As Tzp.TimezonePatternRegistViewModel
        Dim vm As New Tzp.TimezonePatternRegistViewModel
        vm.RegistModeIns = True
        vm.PatternId = String.Empty
        With vm.Model
            .PatternName = name
            .Zone01 = zones(0) : .Zone02 = zones(1) : .Zone03 = zones(2) : .Zone04 = zones(3)
            .Zone05 = zones(4) : .Zone06 = zones(5) : .Zone07 = zones(6) : .Zone08 = zones(7)
        End With
        Return vm
    End Function

    Private Shared Sub AddPattern(ByVal id As Integer, ByVal name As String)
        TestDb.Exec("INSERT INTO INF_TIMEZONE_PATTERN VALUES (" & id & ", '" & name & "', '0600', '0800', '1200', '1400', '1800', '2000', '2200', '0200')")
    End Sub

    <Fact>
    Public Sub PatternList_EmptyTableGetsMasterDefault_PickEnablesButtonsAndDecides()
        Dim vm As New Tzp.TimezonePatternListViewModel
        Dim row = Assert.Single(vm.TimezonePatternList)
        Assert.Equal("1", row.PatternId)
        Assert.Equal("Default", row.PatternName)
        Assert.Equal({"07:00", "09:00", "11:30", "13:00", "17:30", "19:00", "21:00", "03:00"},
                     {row.Zone01, row.Zone02, row.Zone03, row.Zone04, row.Zone05, row.Zone06, row.Zone07, row.Zone08})
        ' Only an empty table gets the default.
        Assert.Single(New Tzp.TimezonePatternListViewModel().TimezonePatternList)

        ' "Decide" without a row: E020; with the pick: its ID (Display then joins its eight zones into ReturnValue).
        Assert.False(vm.IsDataSave())
        Assert.Equal({Msg("E020", "Data")}, WpfMessageBox.Take())
        vm.SaveTarget = row
        Assert.True(vm.IsBtnEnabled)
        Assert.True(vm.IsDataSave())
        Assert.Equal("1", vm.PatternId)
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

        ' "Register": zones stored as HHmm, I001; an update of the same pattern keeps its ID.
        Assert.True(NewPattern("Ward B", "06:30", "08:30", "11:30", "13:30", "17:30", "19:30", "21:30", "01:30").IsDataSave())
        Assert.Equal({Msg("I001")}, WpfMessageBox.Take())
        Dim upd As New Tzp.TimezonePatternRegistViewModel
        upd.RegistModeIns = False
        upd.PatternId = "2"
        upd.Model.PatternName = "Ward C"
        Assert.True(upd.IsDataSave())

        Dim list As New Tzp.TimezonePatternListViewModel
        Assert.Equal({"1", "2"}, list.TimezonePatternList.Select(Function(r) r.PatternId))
        Assert.Equal("Ward C", list.TimezonePatternList(1).PatternName)
        Assert.Equal("06:30", list.TimezonePatternList(1).Zone01)
        Assert.Equal("0130", TestDb.Scalar("SELECT ZONE_08 FROM INF_TIMEZONE_PATTERN WHERE PATTERN_ID = 2"))
    End Sub

    ' InputCheck: a name another pattern has (E007), a 31-character name (E036) and times whose order round the
    ' day breaks more than once (E017) are refused with their message; nothing is written.
    <Theory>
    <InlineData("Ward A", "08:00", "E007", "the name of dietary conditions", "")>
    <InlineData("1234567890123456789012345678901", "08:00", "E036", "the name of dietary conditions", "30")>
    <InlineData("Ward B", "13:00", "E017", "Meas. time zone", "")>
    Public Sub DataSave_RefusesDuplicateNameLongNameAndTimesOutOfOrder(ByVal name As String, ByVal zone02 As String, ByVal key As String,
                                                                       ByVal arg0 As String, ByVal arg1 As String)
        AddPattern(1, "Ward A")
        Dim vm = NewPattern(name, "06:00", zone02, "12:00", "14:00", "18:00", "20:00", "22:00", "02:00")
        Assert.False(vm.IsDataSave())
        Assert.Equal({Msg(key, arg0, arg1)}, WpfMessageBox.Take())
        Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM INF_TIMEZONE_PATTERN"))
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
        Assert.True(vm.IsDelete())
        Assert.Equal({Msg("I002")}, WpfMessageBox.Take())
        Assert.Equal(2L, TestDb.Scalar("SELECT PATTERN_ID FROM INF_TIMEZONE_PATTERN"))
        Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM INF_TIMEZONE_PATTERN"))
        ' Nothing to delete is a failure (E021).
        Assert.False(New Tzp.Common.InfTimezonePatternDao().DeleteBy("1"))
    End Sub

End Class
