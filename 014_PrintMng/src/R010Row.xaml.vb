' Fills one report row from an unregistered-report record, using lookup objects passed in at
' construction to turn IDs into names and labels. It recolours the row for deleted marks and for
' orders that match the alert condition. The constructor must store the lookups before SetPrm
' runs, and SetPrm fills the labels. getcanvas then hands the row canvas out so a caller can place
' it in another container. Each method logs exceptions instead of throwing them.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports LogLib.LogWriter

Partial Public Class R010Row
    Private Const CLASS_NAME As String = "R010Row"

    Private mclsPatientDao As Common.DataPatientDao
    Private mclsMeasUserDao As Common.DataMeasUserDao
    Private mclsInfCauseDao As Common.DataInfCauseDao
    Private mclsInfPoctByotoDao As Common.InfPoctByotoDao
    Private mclsInfPOCTMasterRec As Common.DataInfPOCTMasterDao.Record
    Private DataOrderDao As Common.DataOrderDao
    Private MasterRec As Common.DataMasterDao.DataMaster

    ''' <summary>
    ''' R010Rowにデータセット
    ''' </summary>
    Public Sub SetPrm(ByVal prmIdx As Integer, ByVal prmData As Common.DataUnregistRpt001Dao.DataUnregistRpt001)
        Try
            ' 背景色：透明(奇数行はpanelでセット)
            rowCanvas.Background = Brushes.Transparent

            ' 行No
            txtNo.Content = prmIdx
            ' 依頼No
            txtOrderNo.Content = prmData.OrderNo
            ' シリアルNo
            txtSerialNo.Content = prmData.SerialNo
            ' 患者ID
            txtPatientId.Content = prmData.PatientId
            ' 患者氏名
            txtPatientName.Content = Left(mclsPatientDao.GetPatientName(prmData.PatientId), 15)
            ' 測定日時
            txtMeasDay.Content = Common.Text.GetDateByDigit8(prmData.MeasDay) & " " & Common.Text.GetFormatTime(prmData.MeasTime)
            ' 食時
            If prmData.MeasTz = "" Or prmData.MeasTz = "0" Then
                ' An empty or "0" time zone shows "NS". Any other value must parse as an integer,
                ' or CInt throws and the remaining fields are left unfilled.
                txtTimeZone.Content = "NS"
            Else
                Dim tmpTZ As Integer = CInt(prmData.MeasTz)
                txtTimeZone.Content = PrintMng.Common.DataTimeZoneDao.GetTimezoneNameByID(tmpTZ)
            End If
            ' 濃度
            If MasterRec.UnitFlg = "1" Then
                txtGluocse.Content = prmData.Glucose & " "
            Else
                'ミリモルの場合はここで変換
                txtGluocse.Content = Common.MathCalc.GetTransValuemmolDisp(CObj(prmData.Glucose)) & " "
            End If
            ' 送信転送
            If prmData.HostsendFlg <> String.Empty Then
                ' A blank flag leaves this label untouched. Non-numeric text would throw in CInt
                ' and stop filling the row here.
                txtHostsendflg.Content = PrintMng.ExSMBG.Hinkai.GetHostSendFlgName(CInt(prmData.HostsendFlg))
            End If
            ' ＨＩ
            txtHlflg.Content = PrintMng.ExSMBG.Hinkai.GetHLFlgName(prmData.HlFlg)
            ' マーク
            txtMark.Content = PrintMng.ExSMBG.Hinkai.GetDivNameShort(CInt(prmData.Mark))
            ' Both deleted mark kinds shade both lines with the application's "DeleteRow" brush.
            ' The pink alert check further down runs after this, so pink replaces this colour.
            Select Case prmData.Mark
                Case Structures.MarkDiv.DELETE, Structures.MarkDiv.UC_SKIP_DELETE
                    stpLine1.Background = CType(My.Application.Resources("DeleteRow"), Brush)
                    stpLine2.Background = CType(My.Application.Resources("DeleteRow"), Brush)
            End Select
            ' 誤差フラグ
            txtCauseflg.Content = mclsInfCauseDao.GetCauseName(prmData.SerialNo, prmData.Glucose, prmData.CauseFlg)
            ' 依頼日付
            txtOrderDate.Content = Common.Text.GetDateByDigit8(prmData.OrderDate)
            ' 病棟
            If mclsInfPOCTMasterRec.ByotoUseKbn = "1" Then
                ' The ward name is looked up only when the master record's ByotoUseKbn is "1".
                ' Otherwise the label is cleared.
                txtByoto.Content = mclsInfPoctByotoDao.GetByotoName(prmData.PatientId)
            Else
                txtByoto.Content = String.Empty
            End If
            ' 測定者ID
            txtMeasUserId.Content = prmData.UserId
            ' 測定者名
            txtMeasUserName.Content = Left(mclsMeasUserDao.GetMeasUserName(prmData.UserId), 15)
            ' ロットNo
            txtLotNo.Content = prmData.SensorLotno
            ' 依頼状態(依頼済orDB登録済のデータを出力しているが、依頼があるか判定する)
            Dim eOrderRegistFlg As Structures.OrderRegistDiv
            ' The status shows Regist or UnRegist depending only on whether the order number
            ' exists.
            If DataOrderDao.IsExistsOrderId(prmData.OrderNo) Then
                eOrderRegistFlg = Structures.OrderRegistDiv.Regist
            Else
                eOrderRegistFlg = Structures.OrderRegistDiv.UnRegist
            End If
            txtOrderStatus.Content = Common.Text.GetOrderRegistName(eOrderRegistFlg)

            'アラート条件を満たす場合は行の背景色をピンクにする
            'アラート条件：同一オーダ内に他の測定日時がある
            If DataOrderDao.IsExistsAlertOtherMeasDate(prmData.OrderNo, prmData.MeasDay) Then
                ' This check runs after the delete colouring, so an alert row turns pink on both
                ' lines and also on grdLine.
                stpLine1.Background = Brushes.Pink
                stpLine2.Background = Brushes.Pink
                grdLine.Background = Brushes.Pink
            End If


        Catch ex As Exception
            ' An exception ends filling at the failing field. Earlier labels keep their values,
            ' later ones stay at their defaults, and the error is only logged.
            WriteActionLog(OccuerdPointID.Exception, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub

    Public Function getcanvas() As Canvas
        Try
            ' The control's Content is cleared first because a WPF element can have only one
            ' parent. Without this, the returned canvas could not be added to another panel if it
            ' were still attached here.
            Content = Nothing
            Return rowCanvas
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Exception, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(prmPatientDao As Common.DataPatientDao, prmMeasUserDao As Common.DataMeasUserDao, prmInfCauseDao As Common.DataInfCauseDao, prmInfPoctByotoDao As Common.InfPoctByotoDao, prmDataInfPOCTMasterRec As Common.DataInfPOCTMasterDao.Record, prmDataOrderDao As Common.DataOrderDao, prmMasterRec As Common.DataMasterDao.DataMaster)
        Try
            ' This call is required by the designer.
            InitializeComponent()
            ' SetPrm dereferences these stored references, so a Nothing argument makes SetPrm fail
            ' at that field and log the exception.
            mclsPatientDao = prmPatientDao
            mclsMeasUserDao = prmMeasUserDao
            mclsInfCauseDao = prmInfCauseDao
            mclsInfPoctByotoDao = prmInfPoctByotoDao
            mclsInfPOCTMasterRec = prmDataInfPOCTMasterRec
            DataOrderDao = prmDataOrderDao
            MasterRec = prmMasterRec
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Exception, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub


End Class
