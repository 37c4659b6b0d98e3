Imports Xunit
Imports Enterprise.Tests.Common

''' <summary>The data stand-in (stubs/Data) as the parts reach it: through DBCommon and SMBG.config.</summary>
Public Class DataStandInTests

    Private Function Connected() As DBCommon
        TestDb.Create()
        TestDb.Exec("CREATE TABLE T_STANDIN (ID VARCHAR(10) NOT NULL, QTY INT, MEAS_DATE DATETIME, CONSTRAINT PK_T_STANDIN PRIMARY KEY (ID))")
        Dim db As New DBCommon
        db.Connect()
        Return db
    End Function

    <Fact>
    Public Sub WriteThenRead_ThroughDBCommon()
        Using db As DBCommon = Connected()
            Assert.True(db.ExecuteSQL("INSERT INTO T_STANDIN (ID, QTY, MEAS_DATE) VALUES ('A1', 5, '2024/01/02 10:30:00')"))
            Assert.Equal(1, db.ExecuteSQLCount)
            Dim dt As DataTable = db.GetDataTable("SELECT TOP 1 * FROM T_STANDIN WHERE ID = 'A1'", False)
            Assert.Equal(5, dt.Rows(0)("QTY"))
            Assert.Equal(New Date(2024, 1, 2, 10, 30, 0), dt.Rows(0)("MEAS_DATE"))
            Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM T_STANDIN"))
        End Using
    End Sub

    <Fact>
    Public Sub RolledBackTransaction_LeavesNoRow()
        Using db As DBCommon = Connected()
            db.BeginTransaction()
            db.ExecuteSQL("INSERT INTO T_STANDIN (ID, QTY) VALUES ('B1', 1)")
            Assert.Equal(1, db.GetDataTable("SELECT * FROM T_STANDIN").Rows.Count)
            db.RollbackTransaction()
            Assert.Equal(0, db.GetDataTable("SELECT * FROM T_STANDIN").Rows.Count)
            ' A failed statement rolls the open transaction back, as ExecuteSQL says.
            db.BeginTransaction()
            db.ExecuteSQL("INSERT INTO T_STANDIN (ID, QTY) VALUES ('B2', 2)")
            Assert.ThrowsAny(Of Exception)(Function() db.ExecuteSQL("INSERT INTO T_STANDIN (ID, QTY) VALUES ('B2', 3)"))
            Assert.False(db.ExecuteSQL("INSERT INTO NO_SUCH_TABLE VALUES (1)", True))
            Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM T_STANDIN"))
        End Using
    End Sub

    <Fact>
    Public Sub SchemaRowsets_ListTablesKeysAndColumns()
        Using db As DBCommon = Connected()
            Assert.True(db.IsExistsTable("T_STANDIN"))
            Assert.False(db.IsExistsTable("NO_SUCH_TABLE"))
            Assert.True(db.isExistPrimaryKey("T_STANDIN"))
            Assert.True(db.isExistsColumn("T_STANDIN", "QTY"))
            Assert.False(db.isExistsColumn("T_STANDIN", "NO_SUCH_COLUMN"))
        End Using
    End Sub

    <Fact>
    Public Sub MissingDatabase_FailsToConnect()
        TestDb.Create()
        TestDb.SetConfig("SMBG.config", "dataSources", "dbPath", TestDb.DbPath & ".missing")
        Dim db As New DBCommon
        Assert.False(DBCommon.IsDBConnect(db))
        Assert.ThrowsAny(Of Exception)(Sub() db.Connect())
        Assert.False(DBCommon.IsDBConnect(db))
    End Sub

End Class
