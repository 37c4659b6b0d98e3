' Builds one row of a printed measurement report as a WPF user control. The constructor stores a
' patient lookup, a measurement-user lookup and the master settings. SetPrm then fills the row's
' labels from one DataPoctRpt001 record, resolving names, time zone and glucose units. Finally
' getcanvas detaches the filled canvas so a caller can place it elsewhere, so calls must follow
' that order.
#Region "Imports"

Imports System.Windows.Controls
Imports System.Windows.Media

Imports PrintMng.Common
Imports PrintMng.Common.DataPoctRpt001Dao
Imports LogLib

#End Region

Public Class R002Row
    Inherits System.Windows.Controls.UserControl

    Private Const CLASS_NAME As String = "R002Row"

#Region "Field"

    ''' <summary>患者データアクセスオブジェクト</summary>
    ''' <remarks></remarks>
    Private mclsPatientDao As DataPatientDao

    ''' <summary>測定者データアクセスオブジェクト</summary>
    ''' <remarks></remarks>
    Private mclsMeasUserDao As DataMeasUserDao
    ''' <summary>
    ''' Master settings that choose the glucose unit and are passed to GetZeroEntryPatientId to
    ''' build the patient lookup key.
    ''' </summary>
    Private MasterRec As DataMasterDao.DataMaster

#End Region

    ''' <summary>
    ''' Row用に印字データをセットする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetPrm(ByVal prmIdx As Integer, ByVal prmData As DataPoctRpt001)

        ' On any exception the error is logged and the remaining labels stay unset, while labels
        ' already filled keep their values.
        Try

            '背景クリア
            Me.rowCanvas.Background = Brushes.Transparent

            Me.txtNo.Content = prmIdx           'No
            Me.txtPatientId.Content = prmData.PatientId 'PatientId

            '患者名
            Dim sIDZero As String = Text.GetZeroEntryPatientId(prmData.PatientId, MasterRec)
            ' The name is cut to at most 15 characters, and a shorter name is shown unchanged.
            Me.txtPatientName.Content = Left(Me.mclsPatientDao.GetPatientName(sIDZero), 15)

            Me.txtMeasDate.Content = Text.GetDateByDigit8(prmData.MeasDay)

            '測定時間
            Me.txtMeasDay.Content = Text.GetFormatTime(prmData.MeasTime)
            Dim tzID As Integer

            If (prmData.SaveTz = "") Or (prmData.SaveTz = "0") Then
                Me.txtTimeZone.Content = "NS"
            Else
                ' The implicit string-to-Integer conversion throws on non-numeric text, which ends
                ' up in the Catch.
                tzID = prmData.SaveTz
                Me.txtTimeZone.Content = DataTimeZoneDao.GetTimezoneNameByID(tzID)
            End If

            ' When UnitFlg is "1" the stored glucose is shown as is, otherwise it is converted for
            ' mmol display; both get a trailing space.
            If MasterRec.UnitFlg = "1" Then
                Me.txtGluocse.Content = prmData.Glucose & " "
            Else
                Me.txtGluocse.Content = MathCalc.GetTransValuemmolDisp(prmData.Glucose) & " "
            End If

            '中央送信済み：設定なし=□(checked),設定有・送信済=■(checked)
            If prmData.HostsendFlg <> "" AndAlso CDbl(prmData.HostsendFlg) = 0 Then
                ' For example "0" or "0.0" gives ■, while "" or "1" gives □.
                Me.txtHostsendflg.Content = "■"
            Else
                Me.txtHostsendflg.Content = "□"
            End If

            Me.txtHlflg.Content = ExSMBG.Hinkai.GetHLFlgName(prmData.HlFlg)

            Me.txtMeasUserId.Content = prmData.MeasUserid

            '測定者名
            Me.txtMeasUserName.Content = Left(Me.mclsMeasUserDao.GetMeasUserName(prmData.MeasUserid), 15)
        Catch ex As Exception
            ' エラーログ出力処理
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Initial, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Row
    ''' </summary>
    ''' <remarks></remarks>
    Public Function getcanvas() As System.Windows.Controls.Canvas

        Try
            ' Clearing Content releases rowCanvas from this control, because a WPF element can
            ' have only one logical parent.
            Me.Content = Nothing

            Return Me.rowCanvas

        Catch ex As Exception
            ' エラーログ出力処理
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Initial, CLASS_NAME, EventLogEntryType.Error, ex.Message)

            Return Nothing

        End Try

    End Function


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmPatientDao As DataPatientDao, _
                   ByVal prmMeasUserDao As DataMeasUserDao, _
                   ByVal prmMasterRec As DataMasterDao.DataMaster)

        Try

            InitializeComponent()

            Me.mclsPatientDao = prmPatientDao
            Me.mclsMeasUserDao = prmMeasUserDao
            ' If InitializeComponent throws, these fields stay Nothing and later SetPrm calls fail
            ' into its Catch.
            Me.MasterRec = prmMasterRec

        Catch ex As Exception
            ' エラーログ出力処理
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Initial, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try

    End Sub

End Class
