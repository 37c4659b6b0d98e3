' Builds one printed report row for a blood-glucose measurement record. The constructor receives
' lookup objects and master records. SetPrm turns a record into label texts by resolving names,
' units, time zone, ward and cause through those objects, and getcanvas hands the filled canvas to
' a caller. The expected order is construct, SetPrm, then getcanvas, because getcanvas detaches
' the canvas from this control. Every method catches its own exceptions and writes them to the
' action log, so a failure shows up only as a partly filled or missing row.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports LogLib

''' <summary>
''' R001Rowの相互作用ロジック
''' </summary>
Partial Public Class R001Row

    ''' <summary>
    ''' Class name written into each action-log entry so errors from this row can be told apart.
    ''' </summary>
    Private Const CLASS_NAME As String = "R001Row"

    ''' <summary>
    ''' These lookup objects and records are set only by the constructor and never replaced; SetPrm
    ''' reads them, so a row built with a Nothing argument fails inside SetPrm and the error is
    ''' logged.
    ''' </summary>
    Dim mclsPatientDao As Common.DataPatientDao                     ' 患者マスタDaoクラス
    Dim mclsMeasUserDao As Common.DataMeasUserDao                   ' 測定者マスタDaoクラス
    Dim mclsInfCauseDao As Common.DataInfCauseDao                   ' 原因マスタDaoクラス
    Dim mclsInfPoctByotoDao As Common.InfPoctByotoDao               ' 部署マスタデータ作成クラス
    Dim mclsInfPOCTMasterRec As Common.DataInfPOCTMasterDao.Record  ' インターフェースマスタレコード
    Dim mclsHinkaiDao As Common.DataHinkaiDao                       ' 品管データ作成クラス
    ''' <summary>
    ''' Supplies the glucose unit flag and the input for zero-padding the patient ID before the name
    ''' lookup.
    ''' </summary>
    Dim MasterRec As Common.DataMasterDao.DataMaster                ' マスタ情報レコード

    ''' <summary>
    ''' 行に値を設定します
    ''' </summary>
    ''' <param name="prmIdx">行番号</param>
    ''' <param name="prmData">レポートデータ</param>
    ''' <param name="prmBarCordId">バーコードデータ</param>
    ''' <remarks></remarks>
    Public Sub SetPrm(ByVal prmIdx As Integer, _
                      ByVal prmData As Common.DataPoctRpt001Dao.DataPoctRpt001, _
                      ByVal prmBarCordId As String)
        Try
            ' Resets the canvas background at the start of each fill; stpLine1 and stpLine2 are
            ' not reset here, so only the Mark check below changes them.
            rowCanvas.Background = Brushes.Transparent

            ' 行番号
            txtNo.Content = prmIdx

            ' シリアル番号
            txtSerialNo.Content = prmData.SerialNo

            ' 患者ID
            txtPatientId.Content = prmData.PatientId

            ' ゼロ繰り上げされた患者ID
            Dim roundedUpPatientID As String = Common.Text.GetZeroEntryPatientId(prmData.PatientId, MasterRec)

            ' 患者名
            txtPatientName.Content = Left(mclsPatientDao.GetPatientName(roundedUpPatientID), 15)

            ' 測定日時
            txtMeasDay.Content = Common.Text.GetDateByDigit8(prmData.MeasDay) & " " & Common.Text.GetFormatTime(prmData.MeasTime)

            ' タイムゾーン
            Dim timeZone As Integer
            ' An empty or "0" save time zone is shown as NS without any lookup.
            If prmData.SaveTz = "" Or prmData.SaveTz = "0" Then
                txtTimeZone.Content = "NS"
            Else
                ' Implicit string-to-Integer conversion; a non-numeric value throws here, the
                ' Catch logs it, and every label after this point keeps its previous content.
                timeZone = prmData.SaveTz
                txtTimeZone.Content = Common.DataTimeZoneDao.GetTimezoneNameByID(timeZone)
            End If

            ' 血糖値
            If MasterRec.UnitFlg = "1" Then ' 血糖値単位 1:g/dl , 2:mmol/L 
                ' Value shown as stored, followed by a space; the else branch converts it for
                ' display first.
                txtGluocse.Content = prmData.Glucose & " "
            Else
                txtGluocse.Content = Common.MathCalc.GetTransValuemmolDisp(prmData.Glucose) & " "
            End If

            ' 送信区分
            If prmData.HostsendFlg <> String.Empty Then
                ' When the flag is empty the label is left untouched and keeps whatever it held
                ' before.
                txtHostsendflg.Content = ExSMBG.Hinkai.GetHostSendFlgName(prmData.HostsendFlg)
            End If

            ' 血糖値判定フラグ
            txtHlflg.Content = ExSMBG.Hinkai.GetHLFlgName(prmData.HlFlg)

            ' マーク
            txtMark.Content = ExSMBG.Hinkai.GetDivNameShort(prmData.Mark)

            ' Only deleted and selected marks repaint both line panels with the DeleteRow
            ' application resource; any other mark leaves their background as it was.
            Select Case prmData.Mark
                Case Structures.MarkDiv.data_del, Structures.MarkDiv.selected
                    stpLine1.Background = My.Application.Resources.Item("DeleteRow")
                    stpLine2.Background = My.Application.Resources.Item("DeleteRow")
            End Select

            ' 原因
            txtCauseflg.Content = mclsInfCauseDao.GetCauseName(prmData.SerialNo, prmData.Glucose, prmData.CauseFlg)

            ' 病棟
            If prmBarCordId = "1" Then
                ' バーコードから病棟を検索
                txtByoto.Content = mclsHinkaiDao.GetOrderNo(prmData.PatientId _
                                                           , prmData.MeasDay _
                                                           , prmData.MeasTime _
                                                           , prmData.MeasSeq _
                                                           , prmData.Glucose _
                                                           , prmData.SerialNo)
            Else
                ' Outside barcode mode, the ward comes from the POCT ward lookup only when the
                ' interface master enables it. That lookup uses the raw patient ID, not the
                ' zero-padded one used for the name.
                If mclsInfPOCTMasterRec.ByotoUseKbn = "1" Then
                    ' POCT_BYOTO
                    txtByoto.Content = mclsInfPoctByotoDao.GetByotoName(prmData.PatientId)
                Else
                    txtByoto.Content = String.Empty
                End If

            End If

            ' 測定者ID
            txtMeasUserId.Content = prmData.MeasUserid

            ' 測定者名
            txtMeasUserName.Content = Left(mclsMeasUserDao.GetMeasUserName(prmData.MeasUserid), 15)

            ' LOT No.
            txtLotNo.Content = prmData.SensorLotno

        Catch ex As Exception
            ' ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.METHOD_EXCEPTION _
                                     , CLASS_NAME _
                                     , EventLogEntryType.Error _
                                     , ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 行を返します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getcanvas() As Canvas
        ' A WPF element can have only one parent, so clearing Content detaches rowCanvas from this
        ' control and lets the caller add it to another panel; after this call the control itself
        ' shows nothing.
        Try

            '------------------------------------------------------------------------------
            '　他のコントロールに追加される為の処理 
            Me.Content = Nothing
            '------------------------------------------------------------------------------
            Return rowCanvas

        Catch ex As Exception
            ' ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.METHOD_EXCEPTION _
                                     , CLASS_NAME _
                                     , EventLogEntryType.Error _
                                     , ex.Message)

            ' Callers get Nothing on failure and must check for it before adding the row.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prmPatientDao">患者マスタ操作クラス</param>
    ''' <param name="prmMeasUserDao">測定者マスタ操作クラス</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmPatientDao As Common.DataPatientDao, _
                   ByVal prmMeasUserDao As Common.DataMeasUserDao, _
                   ByVal prmInfCauseDao As Common.DataInfCauseDao, _
                   ByVal prmInfPoctByotoDao As Common.InfPoctByotoDao, _
                   ByVal prmDataInfPOCTMasterRec As Common.DataInfPOCTMasterDao.Record, _
                   ByVal prmHinkaiDao As Common.DataHinkaiDao, _
                   ByVal prmMasterRec As Common.DataMasterDao.DataMaster)
        ' If InitializeComponent throws, the error is logged and the fields stay Nothing, so later
        ' SetPrm calls fail and are logged too.
        Try
            ' この呼び出しはデザイナーで必要です。
            InitializeComponent()

            mclsPatientDao = prmPatientDao
            mclsMeasUserDao = prmMeasUserDao
            mclsInfCauseDao = prmInfCauseDao
            mclsInfPoctByotoDao = prmInfPoctByotoDao
            mclsInfPOCTMasterRec = prmDataInfPOCTMasterRec
            mclsHinkaiDao = prmHinkaiDao
            MasterRec = prmMasterRec

        Catch ex As Exception
            ' ログ出力
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.METHOD_EXCEPTION _
                                     , CLASS_NAME _
                                     , EventLogEntryType.Error _
                                     , ex.Message)

        End Try
    End Sub

End Class
