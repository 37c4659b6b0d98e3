' Holds the form's patient record type and its CSV column index enums, plus maintenance and
' settings handlers that all work through the shared _dbSS connection. The purge step deletes old
' patients, then Config rows, then TimeZone rows inside one transaction. It commits only if all
' three DAO calls succeed. SelectZeroInfMasterData derives the ID zero-padding length into
' mintIdMaxLenZeroPadding. ReloadDBInfo reconnects and refreshes the DB-type and link-mode labels.
' The temp-check checkbox writes its state back to the settings file.
Imports PatientImport.Common.MeqLink
Partial Public Class Frm_PatientImport
    Inherits System.Windows.Forms.Form

#Region "Class"

    ''' <summary>
    ''' 患者カルテ情報格納クラス
    ''' </summary>
    ''' <remarks></remarks>
    Private Class TypePatientKarte
        ''' <summary>
        ''' Every field, dates included, is kept as a String.
        ''' </summary>
        Public Property ID As String
        Public Property NameKana As String
        Public Property NM As String
        Public Property Birthday As String
        Public Property Seibetsu As String
        Public Property Nyuin_Date As String
        Public Property Taiin_Date As String
        Public Property Byoto_Cd As String
        Public Property Room_No As String
        Public Property Last_Access_Datetime As String

    End Class

#End Region

#Region "Enum"

    ''' <summary>
    ''' CSVレイアウト定義のマジックナンバー
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum CsvLayout
        ''' <summary>
        ''' Members take implicit values 0 to 11 and act as column indexes: PatientID is 0,
        ''' Last_Access_DateTime 10, NewLineCode 11.
        ''' </summary>
        PatientID
        PatientNmKana
        PatientNmKanji
        BirthDay
        Sex
        EnterDate
        LeaveDate
        Ward
        RoomNo
        BedNo
        Last_Access_DateTime
        NewLineCode     '削除時に改行コード付で一致する事を
    End Enum

    ''' <summary>
    ''' OMRON DB CSVレイアウト定義のマジックナンバー
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum CsvLayoutOmron
        ''' <summary>
        ''' Same member order, and therefore the same indexes, as CsvLayout.
        ''' </summary>
        PatientID
        PatientNmKana
        PatientNmKanji
        BirthDay
        Sex
        EnterDate
        LeaveDate
        Ward
        RoomNo
        BedNo
        Last_Access_DateTime
        NewLineCode     '削除時に改行コード付で一致する事を
    End Enum

#End Region

#Region "Defined"

#End Region

#Region "Field"

#End Region

#Region "Event"

    Private Sub DeletePatientInfoNoDataHinkai()
        Dim strMinDate As String
        Dim blnRet As Boolean
        Try

            blnRet = False

            ' Cutoff is midnight of the day mintDeleteDayCount days ago, as the day string plus
            ' "000000"; with a count of 30 it is 00:00:00 thirty days before today.
            strMinDate = Now.AddDays(-1 * mintDeleteDayCount).ToString(MC_YYYYMMDD) + "000000"

            ' All three deletes share one transaction: any False result rolls everything back and
            ' leaves silently, and an exception rolls back and logs a warning.
            _dbSS.BeginTransaction()

            Using objDao As New Common.DataPatientDao(_dbSS)
                blnRet = objDao.DeletePatientInfoNoDataHinkai(strMinDate)

                If blnRet = False Then
                    ' Exit Sub inside Using still disposes the DAO.
                    _dbSS.RollbackTransaction()
                    Exit Sub
                End If
            End Using

            Using objDao As New Common.DataConfigDao(_dbSS)
                blnRet = objDao.DeletePatientIdNoInfPatient()

                If blnRet = False Then
                    _dbSS.RollbackTransaction()
                    Exit Sub
                End If
            End Using

            Using objDao As New Common.DataTimeZoneDao(_dbSS)
                blnRet = objDao.DeletePatientIdNoInfPatient()

                If blnRet = False Then
                    _dbSS.RollbackTransaction()
                    Exit Sub
                End If
            End Using

            _dbSS.CommitTransaction()
        Catch ex As Exception
            _dbSS.RollbackTransaction()
            Output_LocalWarnLogMsg("DeletePatientInfoNoDataHinkai Error:" + ex.Message)
        End Try
    End Sub

    Private Function SelectZeroInfMasterData(ByRef strError As String) As Boolean
        Dim strSql As String = String.Empty

        Try

            strSql = "SELECT * FROM INF_MASTER "

            ' Reset first, so padding stays off (0) unless the checks below pass.
            mintIdMaxLenZeroPadding = 0

            ' The query runs again for each value read; only the first row of INF_MASTER is used.
            If _dbSS.GetDataTable(strSql).Rows.Count > 0 Then

                Dim digitZeroPadding As String = String.Empty
                Dim maxLenSizeZeroPadding As String = String.Empty
                digitZeroPadding = common.Text.NullConvert(_dbSS.GetDataTable(strSql).Rows(0).Item("ID_ZERO_PADDING_ENTRY"))
                If digitZeroPadding = "1" Then
                    maxLenSizeZeroPadding = common.Text.NullConvert(_dbSS.GetDataTable(strSql).Rows(0).Item("ID_MAX_LENGTH"))
                    ' With ID_ZERO_PADDING_ENTRY "1" and ID_MAX_LENGTH "8" the result is 8; a
                    ' length of "0" leaves it 0, and a non-numeric length makes CInt throw, which
                    ' ends in the catch below.
                    If (CInt(maxLenSizeZeroPadding) > 0) Then
                        mintIdMaxLenZeroPadding = maxLenSizeZeroPadding
                    End If
                End If

            Else
                ' An empty INF_MASTER returns False without touching strError.
                Return False
            End If

            Return True

        Catch ex As Exception
            strError = ex.Message
            Common.Log.Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error:" & ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' パンクアイコンの解放
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DelNotifyIcon()

        ' Hides and disposes the tray icon so it does not linger in the notification area, then
        ' forces a collection.
        If Me.NotifyIcon1 IsNot Nothing Then
            Me.NotifyIcon1.Visible = False
            Me.NotifyIcon1.Dispose()
            System.GC.Collect()
        End If

    End Sub

    Public Function GetInfkarteOptionRec() As Common.DataInfKarteOptionDao.InfkarteOption
        Try
            Dim _DataInfKarteOptionDao As New Common.DataInfKarteOptionDao(_dbSS)
            ' The option record is looked up by this computer's name; on any exception the method
            ' logs and returns Nothing.
            _DataInfKarteOptionDao.LoadByTemId(Environment.MachineName)
            Return _DataInfKarteOptionDao.GetRecord
        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error:" & ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function GetInfkarteOptionRec2() As Common.DataInfKarteOptionDao.InfkarteOption
        Try
            ' Same as GetInfkarteOptionRec, but it reconnects first.
            ConnectDb()
            Dim _DataInfKarteOptionDao As New Common.DataInfKarteOptionDao(_dbSS)
            _DataInfKarteOptionDao.LoadByTemId(Environment.MachineName)
            Return _DataInfKarteOptionDao.GetRecord
        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error:" & ex.Message)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' 設定ファイル再読み込みボタンのクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnReloadDBInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReloadDBInfo.Click
        Try
            ReloadDBInfo()
        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' DB再読み込み処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReloadDBInfo()

        Try

            ' Matching ignores case; any value other than ACCESS is shown as SqlServer.
            Dim strSettingDBKind As String = Common.XML.GetValueBySettingConfig("dataSources", "DBKind")

            If strSettingDBKind.ToUpper = "ACCESS" Then
                lblDbType.Text = "Access"
            Else
                lblDbType.Text = "SqlServer"
            End If

            ' Reconnects before reading the option record, so the next label reflects the reloaded
            ' settings.
            ConnectDb()

            ' KnjDbtype 1 shows SqlServer and any other value shows Access; a Nothing record
            ' throws here, and the outer catch logs it.
            If GetInfkarteOptionRec.KnjDbtype = 1 Then
                lblKnjDbType.Text = "SqlServer"
            Else
                lblKnjDbType.Text = "Access"
            End If

            Dim strMsg As String = String.Empty

            ' On failure the link-mode label keeps its previous text.
            If SelectInfMasterData(strMsg) = False Then
                Exit Sub
            End If

            '{OMRONリンク}
            If Me.mstrOmronLink = "1" Then
                lblLinkMode.Text = "ON"
            Else
                lblLinkMode.Text = "OFF"
            End If

        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error:" & ex.Message)
        End Try

    End Sub

    Private Sub chkTempCheckOutput_Click(sender As Object, e As EventArgs) Handles chkTempCheckOutput.Click
        Try
            If chkTempCheckOutput.Checked = True Then
                mstrTempCheckOutput = MC_TEMP_CHECK_OUTPUT_ON
            Else
                mstrTempCheckOutput = MC_TEMP_CHECK_OUTPUT_OFF
            End If

            ' The in-memory value is already switched before this write, so on failure the setting
            ' file and mstrTempCheckOutput differ until the next successful save.
            If common.XML.SetValueBySettingConfigPatientImport("csv", MC_TEMP_CHECK_OUTPUT, mstrTempCheckOutput) = False Then
                MessageBox.Show("config file update error:TempCheckOutput:" & mstrTempCheckOutput, GC_ExeTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

        Catch ex As Exception
            Output_LocalLogMsg(System.Reflection.MethodBase.GetCurrentMethod.Name & " Error:" & ex.Message)
        End Try

    End Sub

#End Region
End Class
