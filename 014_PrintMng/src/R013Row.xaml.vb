' Builds one row of a report: SetPrm fills each column from a ReportDataList entry, and getcanvas
' then detaches the filled canvas so it can be placed elsewhere. The two records given to the
' constructor are kept for every later SetPrm call. MasterRec.UnitFlg decides how the averages,
' SDs and CVs are formatted, and ByotoUseKbn decides whether ByotoName is shown. Each method logs
' any exception under CLASS_NAME instead of throwing it.
Imports System.Windows.Controls
Imports System.Windows.Media
Imports LogLib.LogWriter
Imports PrintMng.Common


Partial Public Class R013Row
    Inherits UserControl

    '################################################################################
    '    定数定義
    '################################################################################
    Private Const CLASS_NAME As String = "R013Row"              'クラス名　

    ''' <summary>
    ''' SetPrm reads ByotoUseKbn from this record.
    ''' </summary>
    Private mclsInfPOCTMasterRec As DataInfPOCTMasterDao.Record
    ''' <summary>
    ''' SetPrm reads UnitFlg from this record.
    ''' </summary>
    Private MasterRec As DataMasterDao.DataMaster

    '********************************************************************************
    ' <SUMMARY>
    ' セット
    ' </SUMMARY>
    ' <PARAM name="prmIdx">行番号</PARAM>
    '********************************************************************************
    Public Sub SetPrm(ByVal prmIdx As Integer, ByVal prmData As R013Report.ReportDataList)

        ' An exception here, for example a record that was never given, is logged. Labels set
        ' before it keep their values, so the row can be partly filled.
        Try

            ' The row is reset to a transparent background each time it is filled.
            rowCanvas.Background = Brushes.Transparent

            txtNo.Content = prmIdx

            '出力データセット
            txtSerialNo.Content = prmData.Serial_No
            txtMachineName.Content = prmData.Machine_Name

            ' Each value is first shown as the raw value. For Avg, SD and CV it is overwritten
            ' below unless UnitFlg is "1"; the Count values always stay raw.
            txtReagentTypeLowCount.Content = prmData.Reagent_L_Count
            txtReagentTypeLowAvg.Content = prmData.Reagent_L_Avg
            txtReagentTypeLowSD.Content = prmData.Reagent_L_SD
            txtReagentTypeLowCV.Content = prmData.Reagent_L_CV
            txtReagentTypeNormalCount.Content = prmData.Reagent_N_Count
            txtReagentTypeNormalAvg.Content = prmData.Reagent_N_Avg
            txtReagentTypeNormalSD.Content = prmData.Reagent_N_SD
            txtReagentTypeNormalCV.Content = prmData.Reagent_N_CV
            txtReagentTypeHighCount.Content = prmData.Reagent_H_Count
            txtReagentTypeHighAvg.Content = prmData.Reagent_H_Avg
            txtReagentTypeHighSD.Content = prmData.Reagent_H_SD
            txtReagentTypeHighCV.Content = prmData.Reagent_H_CV

            ' Any UnitFlg other than "1" rounds Avg, SD and CV to one decimal place with "f1", so
            ' 5.26 shows as "5.3". With "1" the raw values set above are kept.
            If MasterRec.UnitFlg <> "1" Then
                txtReagentTypeLowAvg.Content = prmData.Reagent_L_Avg.ToString("f1")
                txtReagentTypeLowSD.Content = prmData.Reagent_L_SD.ToString("f1")
                txtReagentTypeLowCV.Content = prmData.Reagent_L_CV.ToString("f1")
                txtReagentTypeNormalAvg.Content = prmData.Reagent_N_Avg.ToString("f1")
                txtReagentTypeNormalSD.Content = prmData.Reagent_N_SD.ToString("f1")
                txtReagentTypeNormalCV.Content = prmData.Reagent_N_CV.ToString("f1")
                txtReagentTypeHighAvg.Content = prmData.Reagent_H_Avg.ToString("f1")
                txtReagentTypeHighSD.Content = prmData.Reagent_H_SD.ToString("f1")
                txtReagentTypeHighCV.Content = prmData.Reagent_H_CV.ToString("f1")
            End If

            '病棟使用時設定
            If mclsInfPOCTMasterRec.ByotoUseKbn = "1" Then
                ' ByotoName is shown only when ByotoUseKbn is exactly "1"; any other value blanks
                ' the column.
                txtByoto.Content = prmData.ByotoName
            Else
                txtByoto.Content = String.Empty
            End If

        Catch ex As Exception

            '例外が発生した時の処理
            WriteActionLog(OccuerdPointID.Exception, CLASS_NAME _
                           , EventLogEntryType.Error _
                           , ex.Message())

        End Try

    End Sub

    '********************************************************************************
    ' <SUMMARY>
    ' canvasを返す
    ' </SUMMARY>
    '********************************************************************************
    Public Function getcanvas() As Canvas
        Try

            ' A WPF element can have only one parent, so rowCanvas is removed from this control
            ' first. This must happen before the caller adds the canvas to another container, and
            ' afterwards this control shows nothing.
            Me.Content = Nothing

            Return rowCanvas

        Catch ex As Exception

            '例外が発生した時の処理
            WriteActionLog(OccuerdPointID.Exception, CLASS_NAME _
                           , EventLogEntryType.Error _
                           , ex.Message())

            ' On failure the caller gets Nothing and has to check for it.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The two records are only stored here; they are first read when SetPrm runs.
    ''' </summary>
    Public Sub New(ByVal prmDataInfPOCTMasterRec As DataInfPOCTMasterDao.Record,
                   ByVal prmMasterRec As DataMasterDao.DataMaster)
        Try
            '---表示系-----------------------------------------
            'この呼び出しはデザイナで必要です。
            InitializeComponent()

            mclsInfPOCTMasterRec = prmDataInfPOCTMasterRec
            MasterRec = prmMasterRec

        Catch ex As Exception

            '例外が発生した時の処理
            WriteActionLog(OccuerdPointID.Exception, CLASS_NAME _
                           , EventLogEntryType.Error _
                           , ex.Message())
        End Try
    End Sub

End Class
