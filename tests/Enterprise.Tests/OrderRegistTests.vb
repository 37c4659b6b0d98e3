Imports Xunit
Imports OrderRegist

''' <summary>
''' 008_OrderRegist: the quick order registration's save on the connection MainWindow.Display opens.
''' WPF doesn't run here, and OrderRegistModel.InputCheck holds an inline WPF MessageBox call: Mono can't
''' compile that method at all, so DataSave (and with it every refusal of the input check) ends in the
''' logged load error. The tests run the save itself (RegistOrderData, private, reached by reflection on
''' the model as Display fills it) and the rule the duplicate check rests on (GetOrderEntryDiv).
''' </summary>
Public Class OrderRegistTests
    Implements IDisposable

    Public Sub New()
        TestDb.Create()
        TestDb.Exec("INSERT INTO INF_PATIENT (PATIENT_ID, PATIENT_NM, NAME_KANJI) VALUES ('P1', 'Yamada', 'Yamada'), ('P2', 'Suzuki', 'Suzuki')")
        MainWindow.DB = New OrderRegist.Common.DBCommon
        MainWindow.DB.Connect()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MainWindow.DB.Dispose()
        MainWindow.DB = Nothing
    End Sub

    ''' <summary>The model as Display fills it, then the save after the input check.</summary>
    Private Shared Function Save(ByVal mode As Structures.TransDiv, ByVal orderNo As String, ByVal patientId As String,
                                 ByVal orderDate As String, ByVal tz As Structures.TimeZoneDiv) As OrderRegistViewModel
        Dim vm As New OrderRegistViewModel
        vm.RegistModeIns = mode
        vm.OrderId = orderNo
        vm.PatientId = patientId
        vm.OrderDate = orderDate
        vm.DefOrderTzIndex = tz
        Assert.True(GetType(OrderRegistModel).GetMethod("RegistOrderData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(vm, Nothing))
        Return vm
    End Function

    Private Shared Function Orders() As String
        Return TestDb.Scalar("SELECT GROUP_CONCAT(ORDER_NO || ':' || ORDER_DATE || ':' || PATIENT_ID || ':' || ORDER_TZ || ':' || COMPLETE_STATUS, ' ')" &
                             " FROM (SELECT * FROM DATA_ORDER ORDER BY ORDER_NO, ORDER_DATE)").ToString()
    End Function

    <Fact>
    Public Sub RegistOrderData_NewOrder_WritesOrderReadingDateHistoryAndReturnValue()
        ' A reading of this order number without an order date, and one already dated.
        TestDb.Exec("INSERT INTO DATA_ORDER_UNREGIST (TERM_ID, SERIAL_NO, ORDER_NO, MEAS_DAY, MEAS_TIME, MEAS_SEQ, GLUCOSE, ORDER_DATE)" &
                    " VALUES ('T', 'S', 'A001', '20240501', '0800', '1', 100, ''), ('T', 'S', 'A001', '20240430', '0800', '2', 110, '20240430')")

        Dim vm As OrderRegistViewModel = Save(0, "A001", "P1", "2024/05/01", Structures.TimeZoneDiv.BeforeDayTime)

        Assert.Equal("A001:20240501:P1:3:0", Orders())
        Assert.Equal("20240501,20240430", TestDb.Scalar("SELECT GROUP_CONCAT(ORDER_DATE) FROM (SELECT ORDER_DATE FROM DATA_ORDER_UNREGIST ORDER BY MEAS_SEQ)"))
        Dim h As DataRow = TestDb.Table("SELECT * FROM DATA_ORDER_RIREKI").Rows.Cast(Of DataRow).Single()
        Assert.Equal({"A001", "1", "20240501", "P1", "3", "1"},
                     {"ORDER_NO", "INDEX_NO", "ORDER_DATE", "PATIENT_ID", "ORDER_TZ", "REGIST_KBN"}.Select(Function(c) h(c).ToString()).ToArray())
        Dim ret() As String = vm.ReturnValue.Split(","c)
        Assert.Equal({"A001", "20240501", "P1", "1", "3", "0", "1", ""}, ret.Take(6).Concat(ret.Skip(7)).ToArray())
        Assert.Equal(h("LAST_ACCESS_DATETIME").ToString(), ret(6))
    End Sub

    <Fact>
    Public Sub GetOrderEntryDiv_OpenRowsOfTheNumberAndTheDateDecide()
        TestDb.Exec("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE, COMPLETE_STATUS) VALUES ('A001', '20240501', '1')," &
                    " ('B001', '20240501', '1'), ('B001', '20240502', '0')")
        Dim dao As New OrderRegist.Common.DataOrderDao
        ' InputCheck refuses 1 and 2 (E007) and 4 (open order elsewhere); 0 and 3 register.
        Assert.Equal({0, 2, 3, 1, 4},
                     {dao.GetOrderEntryDiv("C001", "20240501"), dao.GetOrderEntryDiv("A001", "20240501"), dao.GetOrderEntryDiv("A001", "20240503"),
                      dao.GetOrderEntryDiv("B001", "20240501"), dao.GetOrderEntryDiv("B001", "20240503")}.Select(Function(d) CInt(d)).ToArray())
    End Sub

    <Fact>
    Public Sub RegistOrderData_Update_ChangesTheRowOfThatDateAndAddsHistory()
        TestDb.Exec("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE, PATIENT_ID, ORDER_TZ, COMPLETE_STATUS) VALUES ('A001', '20240501', 'P1', '1', '0')")
        TestDb.Exec("INSERT INTO DATA_ORDER_RIREKI (ORDER_NO, INDEX_NO, ORDER_DATE, PATIENT_ID, ORDER_TZ) VALUES ('A001', '1', '20240501', 'P1', '1')")

        Save(Structures.TransDiv.Update, "A001", "P2", "2024/05/01", Structures.TimeZoneDiv.BeforeEvening)

        Assert.Equal("A001:20240501:P2:5:0", Orders())
        Assert.Equal("1:P1:1 2:P2:5", TestDb.Scalar("SELECT GROUP_CONCAT(INDEX_NO || ':' || PATIENT_ID || ':' || ORDER_TZ, ' ')" &
                                                    " FROM (SELECT * FROM DATA_ORDER_RIREKI ORDER BY INDEX_NO)"))
    End Sub

End Class
