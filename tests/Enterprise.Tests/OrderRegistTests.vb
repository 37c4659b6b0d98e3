Imports Xunit
Imports OrderRegist

''' <summary>
''' 008_OrderRegist: the quick order registration's save ("登録": IsDataSave) on the model as Display fills it,
''' on the connection Display opens. Its message boxes are the WPF stand-in's (stubs/Wpf), which keep the text shown.
''' </summary>
Public Class OrderRegistTests
    Implements IDisposable

    ''' <summary>
    ''' Each test starts from a new test database holding patients P1 and P2, and opens the shared
    ''' MainWindow.DB connection that the view-model and DAOs use. The Take call throws away any
    ''' boxes left over, so each test's own Take sees only what its own calls showed.
    ''' </summary>
    Public Sub New()
        TestDb.Create()
        TestDb.Exec("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM, NAME_KANJI) VALUES ('P1', 'Yamada', 'Yamada'), ('P2', 'Suzuki', 'Suzuki')")
        MainWindow.DB = New OrderRegist.Common.DBCommon
        MainWindow.DB.Connect()
        WpfMessageBox.Take()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MainWindow.DB.Dispose()
        ' Clearing the shared connection after disposing it means a later use without a fresh
        ' Connect meets Nothing rather than a closed connection.
        MainWindow.DB = Nothing
    End Sub

    ''' <summary>The model as Display fills it.</summary>
    Private Shared Function Model(ByVal mode As Structures.TransDiv, ByVal orderNo As String, ByVal patientId As String,
                                  ByVal orderDate As String, ByVal tz As Structures.TimeZoneDiv) As OrderRegistViewModel
        ' Only the fields the save reads are set: the mode (0 for a new order, TransDiv.Update for
        ' a change), the order number, the patient, the date in the screen's yyyy/MM/dd form and
        ' the default time zone.
        Dim vm As New OrderRegistViewModel
        vm.RegistModeIns = mode
        vm.OrderId = orderNo
        vm.PatientId = patientId
        vm.OrderDate = orderDate
        vm.DefOrderTzIndex = tz
        Return vm
    End Function

    ''' <summary>"登録": the input check passes, the save succeeds and I001 is shown.</summary>
    Private Shared Function Save(ByVal mode As Structures.TransDiv, ByVal orderNo As String, ByVal patientId As String,
                                 ByVal orderDate As String, ByVal tz As Structures.TimeZoneDiv) As OrderRegistViewModel
        Dim vm As OrderRegistViewModel = Model(mode, orderNo, patientId, orderDate, tz)
        Assert.True(vm.IsDataSave())
        ' Exactly one box is expected, and it must be the text KeyMessage gives for I001, so any
        ' extra or error box makes the arrays differ.
        Assert.Equal({New KeyMessage().GetshowMessage("I001")}, WpfMessageBox.Take())
        Return vm
    End Function

    Private Shared Function Orders() As String
        ' Each row becomes ORDER_NO:ORDER_DATE:PATIENT_ID:ORDER_TZ:COMPLETE_STATUS, and the rows
        ' are joined by a space after sorting by number then date, so A001 on two dates reads
        ' "A001:20240501:… A001:20240502:…".
        Return TestDb.Scalar("SELECT GROUP_CONCAT(ORDER_NO || ':' || ORDER_DATE || ':' || PATIENT_ID || ':' || ORDER_TZ || ':' || COMPLETE_STATUS, ' ')" &
                             " FROM (SELECT * FROM DATA_ORDER ORDER BY ORDER_NO, ORDER_DATE)").ToString()
    End Function

    <Fact>
    Public Sub DataSave_NewOrder_WritesOrderReadingDateHistoryAndReturnValue()
        ' A reading of this order number without an order date, and one already dated.
        TestDb.Exec("INSERT INTO DATA_ORDER_UNREGIST (TERM_ID, SERIAL_NO, ORDER_NO, MEAS_DAY, MEAS_TIME, MEAS_SEQ, GLUCOSE, ORDER_DATE)" &
                    " VALUES ('T', 'S', 'A001', '20240501', '0800', '1', 100, ''), ('T', 'S', 'A001', '20240430', '0800', '2', 110, '20240430')")

        Dim vm As OrderRegistViewModel = Save(0, "A001", "P1", "2024/05/01", Structures.TimeZoneDiv.BeforeDayTime)

        ' The new order is open (COMPLETE_STATUS 0), with the screen date "2024/05/01" stored as
        ' 20240501 and BeforeDayTime stored as time zone 3.
        Assert.Equal("A001:20240501:P1:3:0", Orders())
        ' Only the undated reading of A001 takes the order's date; the one already dated 20240430
        ' keeps its date.
        Assert.Equal("20240501,20240430", TestDb.Scalar("SELECT GROUP_CONCAT(ORDER_DATE) FROM (SELECT ORDER_DATE FROM DATA_ORDER_UNREGIST ORDER BY MEAS_SEQ)"))
        Dim h As DataRow = TestDb.Table("SELECT * FROM DATA_ORDER_RIREKI").Rows.Cast(Of DataRow).Single()
        Assert.Equal({"A001", "1", "20240501", "P1", "3", "1"},
                     {"ORDER_NO", "INDEX_NO", "ORDER_DATE", "PATIENT_ID", "ORDER_TZ", "REGIST_KBN"}.Select(Function(c) h(c).ToString()).ToArray())
        Dim ret() As String = vm.ReturnValue.Split(","c)
        ' ReturnValue is comma-separated; field 6 is left out here because it is the history row's
        ' LAST_ACCESS_DATETIME, which the next line checks against that row.
        Assert.Equal({"A001", "20240501", "P1", "1", "3", "0", "1", ""}, ret.Take(6).Concat(ret.Skip(7)).ToArray())
        Assert.Equal(h("LAST_ACCESS_DATETIME").ToString(), ret(6))
    End Sub

    <Fact>
    Public Sub GetOrderEntryDiv_OpenRowsOfTheNumberAndTheDateDecide()
        TestDb.Exec("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE, COMPLETE_STATUS) VALUES ('A001', '20240501', '1')," &
                    " ('B001', '20240501', '1'), ('B001', '20240502', '0')")
        ' Traced against the rows above: C001 has no row, giving 0; A001 on its own closed date
        ' gives 2; A001 on a new date with no open row gives 3; B001 on its closed date while its
        ' 20240502 row is open gives 1; B001 on a new date while that row is open gives 4.
        Dim dao As New OrderRegist.Common.DataOrderDao
        ' InputCheck refuses 1 and 2 (E007) and 4 (open order elsewhere); 0 and 3 register.
        Assert.Equal({0, 2, 3, 1, 4},
                     {dao.GetOrderEntryDiv("C001", "20240501"), dao.GetOrderEntryDiv("A001", "20240501"), dao.GetOrderEntryDiv("A001", "20240503"),
                      dao.GetOrderEntryDiv("B001", "20240501"), dao.GetOrderEntryDiv("B001", "20240503")}.Select(Function(d) CInt(d)).ToArray())
    End Sub

    ' InputCheck refuses a number registered on that date (E007), a number still open under another date (its own
    ' box, not from POCTMessage.xml) and a time zone outside 0–8 (E007, "測定時間帯"); nothing is written.
    <Theory>
    <InlineData("A001", "2024/05/01", "3", "E007", "依頼番号・実施日")>
    <InlineData("B001", "2024/05/03", "3", Nothing, "未完了の依頼番号データが既に登録されています。")>
    <InlineData("C001", "2024/05/01", "9", "E007", "測定時間帯")>
    Public Sub DataSave_RefusesDuplicateOrderNumberAndTimeZone9(ByVal orderNo As String, ByVal orderDate As String, ByVal tz As String,
                                                              ByVal key As String, ByVal text As String)
        ' A001 is closed on 20240501 and B001 is open on 20240502. The three cases hit, in order,
        ' the same number and date, B001 still open under another date, and time zone 9.
        TestDb.Exec("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE, PATIENT_ID, COMPLETE_STATUS) VALUES ('A001', '20240501', 'P1', '1')," &
                    " ('B001', '20240502', 'P1', '0')")
        Dim vm As OrderRegistViewModel = Model(0, orderNo, "P1", orderDate, 0)
        ' The time zone is given as a CombItem whose Id is the raw string, so an out-of-range "9"
        ' reaches the check.
        vm.OrderTzIndex = New CombItem With {.Id = tz}

        Assert.False(vm.IsDataSave())
        ' A case without a key expects the literal text as the box; the others expect KeyMessage's
        ' E007 text filled with the field name.
        Assert.Equal({If(key Is Nothing, text, New KeyMessage().GetshowMessage(key, text))}, WpfMessageBox.Take())
        ' Scalar gives the count as a Long, hence 2L; both counts show the tables unchanged after
        ' the refusal.
        Assert.Equal(2L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_ORDER"))
        Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_ORDER_RIREKI"))
    End Sub

    ' The table the DAO makes itself holds what Regist writes, one row per order number and date.
    <Fact>
    Public Sub CreateTable_TakesOrdersOfOneNumberOnTwoDates()
        TestDb.Exec("DROP TABLE DATA_ORDER")
        Dim dao As New OrderRegist.Common.DataOrderDao
        dao.CreateTable()
        ' Both Regist calls use the same number on different dates and both succeed, so the table
        ' CreateTable builds accepts one row per number and date.
        Assert.True(dao.Regist(New OrderRegist.Common.DataOrderDao.Record With {.OrderNo = "A001", .OrderDate = "20240501", .PatientId = "P1", .OrderTz = "3", .CompleteStatus = "1"}))
        Assert.True(dao.Regist(New OrderRegist.Common.DataOrderDao.Record With {.OrderNo = "A001", .OrderDate = "20240502", .PatientId = "P1", .OrderTz = "5", .CompleteStatus = "0"}))

        Assert.Equal("A001:20240501:P1:3:1 A001:20240502:P1:5:0", Orders())
    End Sub

    <Fact>
    Public Sub DataSave_Update_ChangesTheRowOfThatDateAndAddsHistory()
        TestDb.Exec("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE, PATIENT_ID, ORDER_TZ, COMPLETE_STATUS) VALUES ('A001', '20240501', 'P1', '1', '0')")
        ' History already holds INDEX_NO 1 for this order, as the first registration in the
        ' new-order test leaves it.
        TestDb.Exec("INSERT INTO DATA_ORDER_RIREKI (ORDER_NO, INDEX_NO, ORDER_DATE, PATIENT_ID, ORDER_TZ) VALUES ('A001', '1', '20240501', 'P1', '1')")

        Save(Structures.TransDiv.Update, "A001", "P2", "2024/05/01", Structures.TimeZoneDiv.BeforeEvening)

        ' The update rewrites the existing 20240501 row in place: patient P2, BeforeEvening stored
        ' as 5, and status still open.
        Assert.Equal("A001:20240501:P2:5:0", Orders())
        ' The first history row stays as it was, and the update adds INDEX_NO 2 with the new
        ' patient and time zone.
        Assert.Equal("1:P1:1 2:P2:5", TestDb.Scalar("SELECT GROUP_CONCAT(INDEX_NO || ':' || PATIENT_ID || ':' || ORDER_TZ, ' ')" &
                                                    " FROM (SELECT * FROM DATA_ORDER_RIREKI ORDER BY INDEX_NO)"))
    End Sub

End Class
