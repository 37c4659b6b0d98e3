Imports System.Windows
Imports POCTMng.Common

''' <summary>
''' POCTMng のアプリケーション（起動）
''' </summary>
''' <remarks>
''' Start: the text resources, the upgrade of the DB of SMBG.config (POCTDBVersionUp), the connection
''' (My.Application.DB), this terminal's display mode; then every meter data file waiting in the folders of SMBG.config poct
''' (PoctDataFileMng) is reviewed in turn and moved to its log folder. A QC file opens the QC list; a
''' glucose file opens the HCP registration (CalcUserRegist / OrderCalcUserRegist in order mode) while
''' readings lack their HCP, else the name check (ConfirmNGData) and the reading list (POCTDataView /
''' OrderDataView). With no file waiting, the held readings of DATA_POCT_UNREGIST open. The program ends
''' when the last window is closed.
''' </remarks>
Class Application

    Private Const CLASS_NAME As String = "Application"

    Private Sub Application_Startup(ByVal sender As Object, ByVal e As StartupEventArgs) Handles Me.Startup
        Try
            For Each res In New AppResource
                Resources(res.Key) = res.Value
            Next

            ' The upgrade first: its DAOs put its own connection in My.Application.DB for its transaction.
            Dim verUp As New POCTDBVersionUp
            If Not verUp.DBVersionUp() Then
                Return
            End If

            My.Application.DB = New DBCommon
            My.Application.DB.Connect()

            POCTCommon.DisplayMode = GetDisplayMode()

            Dim files As List(Of PoctDataFileMng.DataFile) = PoctDataFileMng.GetDataFileList()
            If files.Count = 0 Then
                ReserveDataOpen()
            End If
            For Each dataFile In files
                DataFileOpen(dataFile)
                PoctDataFileMng.MoveToLog(dataFile)
            Next

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.APPLICATION, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            My.Application.ErrMsg(CLASS_NAME & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & " Error:", ex, False)
        Finally
            If My.Application.DB IsNot Nothing Then
                My.Application.DB.Disconnect()
            End If
            Shutdown()
        End Try
    End Sub

    ''' <summary>
    ''' 端末の表示モード（INF_DISPLAY_MODE、端末の行がなければ通常表示）
    ''' </summary>
    Private Function GetDisplayMode() As DataInfDisplayModeDao.InfDisplayMode
        Using dao As New DataInfDisplayModeDao
            dao.LoadbyTermId(Environment.MachineName)
            Dim rec As DataInfDisplayModeDao.InfDisplayMode = dao.GetRecord()
            If rec Is Nothing Then
                rec = New DataInfDisplayModeDao.InfDisplayMode With {.TermId = Environment.MachineName, .TitleBar = "1", .EveryMaximized = "0", .PositionSaveFlg = "0", .SizeVariableFlg = "1"}
            End If
            Return rec
        End Using
    End Function

    ''' <summary>
    ''' 測定データファイル1件の確認画面を開く
    ''' </summary>
    Private Sub DataFileOpen(ByVal prmFile As PoctDataFileMng.DataFile)
        Dim com As New POCTCommon

        Select Case prmFile.Type
            Case PoctDataFileMng.FileType.HidQcDat, PoctDataFileMng.FileType.RFidQcDat
                Dim qcDao As POCTQCDao = PoctDataFileMng.LoadQcData(prmFile)
                If qcDao IsNot Nothing Then
                    com.QcDataViewOpen(qcDao.QCUnit)
                End If

            Case Else
                Dim dao As POCTDataDao = PoctDataFileMng.LoadPoctData(prmFile)
                If dao Is Nothing OrElse dao.GetData().DataList.Count = 0 Then
                    Return
                End If
                POCTCommon.CommonDataUnit = dao.GetData()
                POCTCommon.CommonDatFileType = prmFile.Type

                Dim masterRec As DataInfPOCTMasterDao.Record
                Using masterDao As New DataInfPOCTMasterDao
                    masterDao.load()
                    masterRec = masterDao.GetRecord(0)
                End Using
                Dim isOrder As Boolean = PoctDataFileMng.IsOrderMode()

                If com.GetUserAuthNOCount(dao) > 0 Then
                    ' 測定者の登録画面（閉じると一覧を開く）
                    If isOrder Then
                        Dim regist As New OrderCalcUserRegist
                        regist.SetData(masterRec, dao)
                        regist.ShowDialog()
                    Else
                        Dim regist As New CalcUserRegist
                        regist.SetData(masterRec, dao)
                        regist.ShowDialog()
                    End If
                Else
                    If masterRec.NameCheckUseKbn = "1" AndAlso com.IsNGData(dao) Then
                        com.ConfirmNGDataOpen()
                    End If
                    If isOrder Then
                        com.OrderViewOpen()
                    Else
                        com.PoctViewOpen()
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' 保留データ（DATA_POCT_UNREGIST）一覧を開く
    ''' </summary>
    Private Sub ReserveDataOpen()
        Dim records As List(Of DataPoctUnRegistDao.Record)
        Using unregistDao As New DataPoctUnRegistDao
            unregistDao.LoadbyTermId(Environment.MachineName)
            records = unregistDao.GetAll()
        End Using
        If records.Count = 0 Then
            Return
        End If

        Dim dao As New POCTDataDao
        If PoctDataFileMng.IsOrderMode() Then
            dao.LoadPoctDBDataListOrder(records)
        Else
            dao.LoadPoctDBDataList(records)
        End If
        POCTCommon.CommonDataUnit = dao.BGDBDataUnit
        Call New POCTCommon().PoctReserveViewOpen()
    End Sub

End Class
