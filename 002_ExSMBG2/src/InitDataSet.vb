' Seeds default rows and refreshes fixed texts in a database whose schema is already in place,
' using the DBCommonVer2 connection handed to the constructor. DataSetting runs a fixed sequence.
' For most tables it loads the DAO, checks GetRecordCount for zero and only then calls InitRegist
' or initInsert, so running it again does not duplicate seed rows. Later steps run on every call
' and overwrite report names, cause names and POCT error explanations, and delete two meter
' entries. addInitDataInfKarteOptionDao builds this machine's karte-option row from the master and
' environment tables when the row is absent.
Imports System.Windows

Public Class InitDataSet
    Implements IDisposable

    ''' <summary>
    ''' The connection belongs to the caller; every DAO created here shares it, and this class never
    ''' opens or closes it.
    ''' </summary>
    Private DB As Common.DBCommonVer2
    Dim Conn As String

    Public Sub New(prmDb As Common.DBCommonVer2)
        DB = prmDb
    End Sub

    Public Sub DataSetting()
        Conn = DB.GetConnectionString()

        ' Seeding happens only into an empty table, so rows a user has already edited survive a
        ' rerun.
        Dim InfDocComment As New Common.DataInfDocComment(DB)
        InfDocComment.Load()
        If InfDocComment.GetRecordCount = 0 Then
            InfDocComment.InitRegist()
        End If

        Dim InfTiming As New Common.DataInfCharengeTiming(DB)
        InfTiming.Load()
        If InfTiming.GetRecordCount = 0 Then
            InfTiming.InitRegist()
        End If

        Dim versionDao As New Common.DataSmtVersionDao(DB)
        ' VersionUpdate(2) is called on every run, whatever the seeding steps before it did.
        versionDao.VersionUpdate(2)

        Using dbDao As New Common.DataInfCauseDao(DB)
            dbDao.Load()
            If dbDao.GetRecordCount = 0 Then
                dbDao.InitRegist()
            End If
        End Using

        Using dbDao As New Common.DataMEventDao(DB)
            dbDao.Load()
            If dbDao.GetRecordCount = 0 Then
                '測定イベント初期値登録
                dbDao.InitRegist()
            End If
        End Using

        ' This second pass covers a table that was already populated: when event kbn 10 is absent,
        ' AreRegist runs even though the count-zero seeding above was skipped.
        Using dbDao As New Common.DataMEventDao(DB)
            dbDao.Load()
            If dbDao.IsExistEventKbn(10) = False Then
                '測定イベント追加
                dbDao.AreRegist()
            End If
        End Using

        Using dbDao As New Common.DataPoctListUpdateDao(DB)
            dbDao.Load()
            If dbDao.GetRecordcount = 0 Then
                dbDao.InitRegist()
            End If
        End Using

        Using dbDao As New Common.DataInfCsvDao(DB)
            dbDao.Load()
            If dbDao.GetRecordcount = 0 Then
                dbDao.initInsert("001")
            End If
        End Using

        ''←No.996→▼
        Using dbDao As New Common.DataInfReportMstDao(DB)
            ' Report ID 6 is added only when the master has no row with that ID. The next block
            ' then refreshes its title on every run.
            dbDao.LoadbyReportID(6)
            ''帳票マスタになければ追加
            If dbDao.GetRecordCount() = 0 Then
                dbDao.AddRecHistgramByTimezone()
            End If
        End Using
        ''←No.996→▲
        Using dbDao As New Common.DataInfReportMstDao(DB)
            ' The title comes from the running WPF application's resources, so Application.Current
            ' must be non-null when this is called.
            dbDao.UpdateRecHistgramByTimezone(6, Application.Current.Resources("TitleHistGramByTimezoneReport"), "")

        End Using

        Using dbDao As New Common.DataInfHL7Dao(DB)
            dbDao.Load()
            If dbDao.GetRecordcount = 0 Then
                dbDao.initInsert()
            End If
        End Using

#Region "カルテ情報（オプション):Dao用モジュール/Dao/INF_KARTE_OPTION_Dao.vb,INF_KARTE_OPTION_info.vb"
        ' This creates or rewrites the karte-option row for Environment.MachineName.
        addInitDataInfKarteOptionDao()
#End Region

#Region "Auto印刷設定"
        Using AutoPrintDao = New Common.DataAutoPrintDao(DB)
            ' Defaults are inserted only when the DAO reports no existing row.
            If AutoPrintDao.IsExistsByTermId = False Then
                AutoPrintDao.initInsert()
            End If
        End Using
#End Region

        ' The column check keeps SMBG_NFC initialisation from running against a schema that lacks
        ' the column.
        If DB.isExistsColumn("INF_COMM_SETTING", "SMBG_NFC") Then
            Using dbDao As New Common.DataInfCommSettingDao(DB)
                dbDao.RegSMBGNfcInit()
            End Using
        End If

        Using dao As New Common.DataEnvironmentDao(DB)
            dao.SetInitContents()
        End Using

        Using dao As New Common.DataInfReportMstDao(DB)
            ' Report names 0 through 6 are overwritten with English text on every run, including
            ' ID 6, which is seeded above.
            dao.UpdateReportName(0, "Time-series line chart")
            dao.UpdateReportName(1, "Within day line chart")
            dao.UpdateReportName(2, "Weekly line chart")
            dao.UpdateReportName(3, "Histogram")
            dao.UpdateReportName(4, "Pie chart")
            dao.UpdateReportName(5, "Summary by time zone")
            dao.UpdateReportName(6, "Cumulative bar chart by time zone")
        End Using

        Using dbDao As New Common.DataInfCauseDao(DB)
            dbDao.ResetCauseName()
        End Using

        Using dbDao As New Common.DataMeterDao(DB)
            ' Meter entries "16" and "18" are deleted on every run.
            dbDao.Delteby("16")
            dbDao.Delteby("18")

        End Using

        ' The table check skips all error-text updates when MST_POCT_ERROR is absent.
        If DB.IsExistsTable("MST_POCT_ERROR") Then
            Using dbDao As New Common.MstPoctErrorDao(DB)
                ' Each call sets the explanation for one error code; "*" is the code for an
                ' undefined error.
                dbDao.UpdateErrorExplanation("*", "Undefined error")
                dbDao.UpdateErrorExplanation("01", "Used sensor error")
                dbDao.UpdateErrorExplanation("02", "Reagent dispensing error")
                dbDao.UpdateErrorExplanation("03", "F-4 insertion error")
                dbDao.UpdateErrorExplanation("04", "Sensor pattern error")
                dbDao.UpdateErrorExplanation("05", "Reagent detection error")
                dbDao.UpdateErrorExplanation("06", "Hematocrit data error")
                dbDao.UpdateErrorExplanation("07", "Battery voltage error")
                dbDao.UpdateErrorExplanation("08", "External temperature error")
                dbDao.UpdateErrorExplanation("09", "Temperature variation error")
                dbDao.UpdateErrorExplanation("10", "Temperature increase error")
                dbDao.UpdateErrorExplanation("11", "Memory checksum error")
                dbDao.UpdateErrorExplanation("12", "Double dose detection error")
                dbDao.UpdateErrorExplanation("13", "USB cable detection during measurement")
                dbDao.UpdateErrorExplanation("14", "Insufficient sample error")
                dbDao.UpdateErrorExplanation("15", "Hematocrit measurement range error")
                dbDao.UpdateErrorExplanation("16", "Glu self check error")
                dbDao.UpdateErrorExplanation("17", "Hct self check error")
                dbDao.UpdateErrorExplanation("18", "Thermometer failure error")
                dbDao.UpdateErrorExplanation("19", "Measurement target (Cont detection)")
                dbDao.UpdateErrorExplanation("20", "Measurement target (Glu detection) ")
                dbDao.UpdateErrorExplanation("21", "F-Code not matched")

            End Using
        End If

    End Sub


    ''' <summary>
    ''' Makes sure the karte-option row for this machine exists, keyed by Environment.MachineName.
    ''' </summary>
    Private Sub addInitDataInfKarteOptionDao()
        ' Only the new-row branch fills every field; the update branch replaces info with the
        ' loaded record.
        Dim info As New Common.DataInfKarteOptionDao.InfkarteOption
        Using dbDao As New Common.DataInfKarteOptionDao(DB)

            '端末IDの設定がない場合のみ(更新対象あり)
            dbDao.LoadByTemId(Environment.MachineName)
            ' Nothing means this machine name has no karte-option row yet, so a complete new
            ' record is built.
            If dbDao.GetRecord Is Nothing Then
                info.TermId = Environment.MachineName
                info.KnjDbPath = String.Empty
                info.KnjTblName = String.Empty
                info.KnjDbtype = Common.DataInfKarteOptionDao.DBTYPE.Access
                info.KnjServer = String.Empty
                info.KnjDbname = String.Empty
                info.KnjUser = String.Empty
                info.KnjPass = String.Empty
                info.CsvSavePath = String.Empty
                info.CsvSavePath2 = String.Empty
                info.KarteOption = String.Empty
                info.CsvOutputFlg = String.Empty
                info.CsvOutputFlg2 = String.Empty
                info.Hl7OutputFlg = String.Empty
                info.hl7SavePath = String.Empty
                ' Only the first master row is copied. If the master is empty, the flags and
                ' KarteOption stay as empty strings.
                Using DbMasterDao = New Common.DataMasterDao(DB)
                    DbMasterDao.Load()
                    If DbMasterDao.GetRecordCount > 0 Then
                        Dim crntInfo = DbMasterDao.GetRecord(0)
                        info.KarteOption = crntInfo.KarteOption
                        info.CsvOutputFlg = crntInfo.CsvOutputFlg
                        info.CsvOutputFlg2 = crntInfo.CsvOutputFlg2
                        info.Hl7OutputFlg = crntInfo.Hl7OutputFlg
                        info.hl7SavePath = crntInfo.Hl7SavePath
                    End If
                End Using
                ' The environment row is read after the master, so its Hl7SavePath wins. For
                ' example, master "A" and environment "B" store "B"; with no environment row, "A"
                ' is kept.
                Using Dao = New Common.DataEnvironmentDao(DB)
                    Dao.LoadByTermId(Environment.MachineName)
                    If Dao.GetRecordCount > 0 Then
                        Dim crntNInfo = Dao.GetRecord(0)
                        info.CsvSavePath = crntNInfo.CsvSavePath
                        info.CsvSavePath2 = crntNInfo.CsvSavePath2
                        info.hl7SavePath = crntNInfo.Hl7SavePath
                    End If
                End Using
                dbDao.setRecord(info)
                dbDao.Regist()
            Else
                ' An existing row is written back exactly as loaded, without changing any of its
                ' values.
                info = dbDao.GetRecord       '更新対象(あり)
                dbDao.setRecord(info)
                dbDao.Regist()
            End If
        End Using
    End Sub

#Region " IDisposable Support "
    ' Visual Basic はこのコードを正しく実装するために追加されました。
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the flag changes, and after the first call repeated Dispose calls have no further
        ' effect.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Visual Basic はこのコードを正しく実装するために追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
