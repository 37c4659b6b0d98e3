' Builds one printed row of a QC report from a DataQcRpt001 record. The constructor keeps the
' lookup DAOs and master records the caller supplies, and SetPrm uses them to turn IDs and codes
' into names. The caller then uses getcanvas to take the filled canvas out of this control and
' place it on a page. The expected order is construct, then SetPrm, then getcanvas. Every failure
' is logged and swallowed, so a row that hits an error keeps whatever labels were set before it.
Imports LogLib.LogWriter
Imports System.Windows.Controls

Public Class R003Row
    Private Const CLASS_NAME As String = "R003Row"

    ''' <summary>
    ''' DAO
    ''' </summary>
    ''' <remarks></remarks>
    Private mclsMeasUserDao As Common.DataMeasUserDao
    ''' <summary>
    ''' These are set only by the constructor and read by SetPrm. If one is Nothing, its lookup
    ''' throws there, and the labels after it stay empty.
    ''' </summary>
    Private mclsInfPoctByotoDao As Common.InfPoctByotoDao
    Private mclsInfPOCTMasterRec As Common.DataInfPOCTMasterDao.Record
    Private mclsInfPoctMeterLocationDao As Common.InfPoctMeterLocationDao
    Private MasterRec As Common.DataMasterDao.DataMaster
    ''' <summary>
    ''' パラメータセット
    ''' </summary>
    ''' <param name="prmIdx"></param>
    ''' <param name="prmData"></param>
    ''' <remarks></remarks>
    Public Sub SetPrm(prmIdx As Integer, prmData As Common.DataQcRpt001Dao.DataQcRpt001)
        Try
            ' Clears any background so the row draws without a fill of its own.
            rowCanvas.Background = Windows.Media.Brushes.Transparent
            '行番号
            lblNo.Content = prmIdx
            'シリアル番号
            lblSerialNo.Content = prmData.SerialNo
            '機器名
            lblMachineName.Content = mclsInfPoctMeterLocationDao.GetMachineName(prmData.SerialNo)
            '測定者ID
            lblMeasUserId.Content = prmData.MeasUserid
            '測定日
            lblMeasDay.Content = Common.Text.GetDateByDigit8(prmData.MeasDay) & " " & Common.Text.GetFormatTime6To4(prmData.MeasTime)
            'マーク・温度異常
            lblMarkDivTmpErr2.Content = Common.DataQcRpt001Dao.GetTempErrMarkName(prmData.TempErrMark)
            'センサーロット番号
            lblSensorLotno.Content = Left(prmData.SensorLotno, 7)
            'センサー期限
            lblSensorExpryDate.Content = Common.Text.GetDateByDigit8(prmData.SensorExpryDate)
            '試薬種類
            lblReagentType.Content = Common.DataQcRpt001Dao.GetReagentTypeName(prmData.ReagentType)
            ' When UnitFlg is "1", values are shown as stored. Otherwise the measured value and
            ' both limits go through the same conversion helper, and the measured value gets a
            ' trailing space.
            If MasterRec.UnitFlg = "1" Then
                '結果値
                lblMeasValue.Content = prmData.MeasValue
                '上限
                lblUpperLimit.Content = prmData.UpperLimit
                '下限
                lblLowerLimit.Content = prmData.LowerLimit

            Else
                '結果値
                lblMeasValue.Content = Common.MathCalc.GetTransValuemmolDisp(prmData.MeasValue) & " "
                '上限
                lblUpperLimit.Content = Common.MathCalc.GetTransValuemmolDisp(prmData.UpperLimit)
                '下限
                lblLowerLimit.Content = Common.MathCalc.GetTransValuemmolDisp(prmData.LowerLimit)

            End If

            '表グラフ
            If prmData.UpperLimit - prmData.LowerLimit > 0 Then
                ' The value is mapped linearly into the graph span: lower maps to 8.5 and upper
                ' maps to 8.5 + 115 = 123.5. For example, with lower 100, upper 200 and measured
                ' 150: (50 / 100) × 115 + 8.5 = 66.
                Dim val As Double = ((prmData.MeasValue - prmData.LowerLimit) / (prmData.UpperLimit - prmData.LowerLimit) * (125 - 10)) + 8.5
                lblGraph.SetValue(Canvas.LeftProperty, val)
                ' Any value below the lower limit lands under 8.5, e.g. measured 90 gives -3, so
                ' the marker is replaced by the under-range label. Only results past 125 switch to
                ' the over-range label, so values just above the upper limit still show the
                ' marker.
                If val < 8.5 Then
                    lblMinOver.Visibility = Windows.Visibility.Visible
                    lblGraph.Visibility = Windows.Visibility.Collapsed
                ElseIf val > 125 Then
                    lblMaxOver.Visibility = Windows.Visibility.Visible
                    lblGraph.Visibility = Windows.Visibility.Collapsed
                End If
            Else
                ' A zero or inverted limit range would divide by zero or give no span, so no
                ' marker is drawn.
                lblGraph.Visibility = Windows.Visibility.Collapsed
            End If
            '部署
            If mclsInfPOCTMasterRec.ByotoUseKbn = "1" Then
                ' Ward names are looked up only when the master's ByotoUseKbn is "1"; otherwise
                ' the column stays blank.
                lblByoto.Content = mclsInfPoctByotoDao.GetByotoNamebyByotoId(prmData.ByotoId)
            Else
                lblByoto.Content = String.Empty
            End If


            '測定者名
            lblMeasUserName.Content = Left(mclsMeasUserDao.GetMeasUserName(prmData.MeasUserid), 15)
            'QC測定種別
            lblContMark.Content = Common.DataQcRpt001Dao.GetContMarkName(prmData.ContMark)
            'Hi-Lo
            lblHlflg.Content = Common.DataQcRpt001Dao.GetHiLoFlgName(prmData.HlFlg)
            '試薬ロット番号
            lblReagentLotno.Content = Left(prmData.ReagentLotno, 7)
            '試薬期限
            lblRegentExpryDate.Content = Common.Text.GetDateByDigit8(prmData.RegentExpryDate)
            'PASS/FAIL
            lblQcPass.Content = Common.DataQcRpt001Dao.GetQCPassName(prmData.QcPass)
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.ActionLogEntry, CLASS_NAME, EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Canvas取得処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getcanvas() As Canvas
        Try
            ' A WPF element can have only one parent. Clearing Content detaches rowCanvas from
            ' this control, so the caller can add it to a page. Without this step, adding it would
            ' throw.
            Me.Content = Nothing

            Return rowCanvas
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.ActionLogEntry, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(prmMeasUserDao As Common.DataMeasUserDao, prmInfPoctByotoDao As Common.InfPoctByotoDao, prmDataInfPOCTMasterRec As Common.DataInfPOCTMasterDao.Record, _
                   prmInfPoctMeterLocationDao As Common.InfPoctMeterLocationDao, prmMasterRec As Common.DataMasterDao.DataMaster)
        ' The designer-generated layout is built first, and then the passed-in collaborators are
        ' stored for SetPrm.
        Try

            '   この呼び出しは、デザイナで必要です。
            InitializeComponent()
            '   InitializeComponent() 呼び出しの後で初期化を追加します。
            mclsMeasUserDao = prmMeasUserDao
            mclsInfPoctByotoDao = prmInfPoctByotoDao
            mclsInfPOCTMasterRec = prmDataInfPOCTMasterRec
            mclsInfPoctMeterLocationDao = prmInfPoctMeterLocationDao
            MasterRec = prmMasterRec
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.ActionLogEntry, CLASS_NAME, EventLogEntryType.Error, ex.Message)

        End Try
    End Sub

End Class
