Imports Xunit
Imports PrintMng.Common

''' <summary>The data stand-in (stubs/Data) as a part reaches it: PrintMng's DBCommon and DAO and 011's ward list, through SMBG.config.</summary>
Public Class DataStandInTests

    ''' <summary>
    ''' Recreates the test database with TestDb.Create before connecting, so each test starts from a
    ''' freshly built schema; the caller owns the returned connection and disposes it in a Using
    ''' block.
    ''' </summary>
    Private Function Connected() As DBCommon
        TestDb.Create()
        Dim db As New DBCommon
        db.Connect()
        Return db
    End Function

    <Fact>
    Public Sub WriteThenRead_ThroughAPartsDao()
        Using db As DBCommon = Connected()
            Dim dao As New DataOrderDao With {.DB = db}
            ' The order number holds a quote: the literal SQL below doubles it as 'O''1', while
            ' the DAO is always given the raw text, so the later True shows the DAO's lookup
            ' matches the stored value.
            Assert.False(dao.IsExistsOrderId("O'1"))
            Assert.True(db.ExecuteSQL("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE, PATIENT_ID, LAST_ACCESS_DATETIME) VALUES ('O''1', '20240102', 'P1', '20240102103000')"))
            ' ExecuteSQLCount reports the rows touched by the last ExecuteSQL, so one single-row
            ' insert gives 1.
            Assert.Equal(1, db.ExecuteSQLCount)
            Assert.True(dao.IsExistsOrderId("O'1"))
            ' The ? placeholder takes its value from the object array, so the quote is passed as
            ' it stands, with no doubling.
            Dim dt As DataTable = db.GetDataTable("SELECT TOP 1 * FROM DATA_ORDER WHERE ORDER_NO = ?", New Object() {"O'1"})
            Assert.Equal("P1", dt.Rows(0)("PATIENT_ID"))
            ' TestDb.Scalar counts through its own path, and the SQLite count comes back as a
            ' Long, hence 1L.
            Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_ORDER"))
        End Using
    End Sub

    <Fact>
    Public Sub RolledBackTransaction_LeavesNoRow()
        Using db As DBCommon = Connected()
            db.BeginTransaction()
            db.ExecuteSQL("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE) VALUES ('B1', '20240101')")
            ' A DAO on the same connection sees the row before commit; after the rollback the same
            ' lookup finds nothing.
            Assert.True(New DataOrderDao With {.DB = db}.IsExistsOrderId("B1"))
            db.RollbackTransaction()
            Assert.False(New DataOrderDao With {.DB = db}.IsExistsOrderId("B1"))
            ' A failed statement rolls the open transaction back, as ExecuteSQL says.
            db.BeginTransaction()
            db.ExecuteSQL("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE) VALUES ('B2', '20240101')")
            ' B2 is already in the open transaction, so the second insert of B2 fails and throws;
            ' by the rule above, that failure also takes the first B2 away.
            Assert.ThrowsAny(Of Exception)(Function() db.ExecuteSQL("INSERT INTO DATA_ORDER (ORDER_NO, ORDER_DATE) VALUES ('B2', '20240101')"))
            ' With True as the second argument, the failing statement returns False instead of
            ' throwing.
            Assert.False(db.ExecuteSQL("INSERT INTO NO_SUCH_TABLE VALUES (1)", True))
            ' Zero rows shows neither B1 nor B2 survived the rollbacks.
            Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM DATA_ORDER"))
        End Using
    End Sub

    ' A TOP in a sub-select, as 011's ward lists read it (the meter list's sync status, the list sync): 100 rows
    ' in SORT_NO order, so the ward's own rows stay before the shared ones, then listed by PATIENT_KANA DESC.
    <Fact>
    Public Sub NestedTop_WardListKeepsTheWardRowsAndCaps()
        TestDb.Create()
        ' Ward use is switched on and this machine is tied to ward 001, which has two rows; a
        ' recursive CTE adds 100 shared rows under '-1', named K1001 to K1100, giving 102
        ' candidates for a cap of 100.
        TestDb.Exec("UPDATE INF_POCT_MASTER SET BYOTO_USE_KBN = '1';" &
                    "INSERT INTO INF_POCT_BYOTO (BYOTO_ID, BYOTO_NAME) VALUES ('001', 'Ward A');" &
                    "INSERT INTO INF_POCT_TERM_LOCATION VALUES ('" & Environment.MachineName & "', '001');" &
                    "INSERT INTO WORK_POCT_PNAME_SYNC (BYOTO_ID, SYNC_ID, PATIENT_KANA) VALUES ('001', 'W1', 'A1'), ('001', 'W2', 'A2');" &
                    "WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 100) " &
                    "INSERT INTO WORK_POCT_PNAME_SYNC (BYOTO_ID, SYNC_ID, PATIENT_KANA) SELECT '-1', 'S' || i, 'K' || (1000 + i) FROM n;")
        Dim dt As DataTable = Nothing
        Assert.Equal(0, New CALRITIX.MyByoto().GetSyncPatientDataTable(dt))
        ' 102 rows: the cap drops two shared rows, not the ward's two, which sort last by name.
        Assert.Equal(100, dt.Rows.Count)
        ' In descending name order the K names come before A2 and A1, so the two ward rows sit at
        ' indexes 98 and 99.
        Assert.Equal(New Object() {"A2", "A1"}, New Object() {dt.Rows(98)("PATIENT_KANA"), dt.Rows(99)("PATIENT_KANA")})
        Assert.Equal(98, dt.Select("SORT_NO = 2").Length)
    End Sub

    <Fact>
    Public Sub SchemaRowsets_ListTablesKeysAndColumns()
        Using db As DBCommon = Connected()
            ' Each check is tried with a present and an absent name, so a check that always
            ' answers the same way fails.
            Assert.True(db.IsExistsTable("DATA_ORDER"))
            Assert.False(db.IsExistsTable("NO_SUCH_TABLE"))
            Assert.True(db.isExistPrimaryKey("DATA_ORDER"))
            Assert.True(db.isExistsColumn("DATA_ORDER", "ORDER_TZ"))
            Assert.False(db.isExistsColumn("DATA_ORDER", "NO_SUCH_COLUMN"))
        End Using
    End Sub

    <Fact>
    Public Sub Dates_ReadFromTheTextTheCodeWrites()
        Using db As DBCommon = Connected()
            TestDb.Exec("CREATE TABLE T_DATES (D DATETIME)")
            ' The date is stored as slash-separated text and must read back as a Date value, not a
            ' string.
            db.ExecuteSQL("INSERT INTO T_DATES VALUES ('2024/01/02 10:30:00')")
            db.ExecuteSQL("INSERT INTO T_DATES VALUES (Now())")
            Dim dt As DataTable = db.GetDataTable("SELECT D FROM T_DATES")
            Assert.Equal(New Date(2024, 1, 2, 10, 30, 0), dt.Rows(0)("D"))
            Assert.Equal(Today, CDate(dt.Rows(1)("D")).Date)
        End Using
    End Sub

    <Fact>
    Public Sub MissingDatabase_FailsToConnect()
        TestDb.Create()
        ' Pointing dbPath at a file that does not exist makes Connect throw rather than return,
        ' and the connection still reports itself as unconnected afterwards.
        TestDb.SetConfig("SMBG.config", "dataSources", "dbPath", TestDb.DbPath & ".missing")
        Dim db As New DBCommon
        Assert.False(DBCommon.IsDBConnect(db))
        Assert.ThrowsAny(Of Exception)(Sub() db.Connect())
        Assert.False(DBCommon.IsDBConnect(db))
    End Sub

End Class
