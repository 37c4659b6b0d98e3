' Builds one printed data row per meter. The constructor stores the DAO objects and master record
' once, and SetPrm uses them to fill the row number, ward name, machine name, serial number, an
' error count and six import counts for the given record. getcanvas detaches the filled canvas so
' the caller can place it on a page. The two date helpers turn a timestamp into the previous day's
' end or the previous month's start. SetPrm and getcanvas log failures through LogWriter, while
' the date helpers return an empty string instead.
Imports System.Windows.Controls
Imports System.Windows.Media
Imports LogLib
Imports PrintMng.Common
Imports PrintMng.Common.Text


''' <summary>
'''  データ行　UserControl
''' </summary>
''' <remarks></remarks>
Public Partial Class R005Row
    Inherits UserControl

#Region "定数･変数定義"

    ''' <summary>クラス名(エラーログ出力用)</summary>
    Private Const CLASS_NAME As String = "R005Row"

    ''' <summary>
    ''' Set only by the constructor and reused on every SetPrm call.
    ''' </summary>
    Private mclsDataHinkaiDao As DataHinkaiDao
    Private mclsInfPoctErrorLogDao As InfPoctErrorLogDao
    Private mclsInfPoctByotoDao As InfPoctByotoDao
    Private mclsInfPOCTMasterRec As DataInfPOCTMasterDao.Record
    Private mclsInfPoctMeterLocationDao As InfPoctMeterLocationDao

#End Region


#Region "データ設定処理"

    ''' <summary>
    ''' ユーザーコントロールへのデータ設定処理
    ''' </summary>
    ''' <param name="prmIdx"></param>
    Public Sub SetPrm(ByVal prmIdx As Integer, ByVal prmData As DataMeterRpt001Dao.DataMeterRpt001)

        ' An exception here is logged and swallowed, so labels filled before the failure keep
        ' their values and the rest stay as they were.
        Try

            '背景の色をリセット
            rowCanvas.Background = Brushes.Transparent

            '連番
            lblNo.Content = prmIdx

            '病棟名
            '病棟名利用=1
            If mclsInfPOCTMasterRec.ByotoUseKbn = "1" Then
                ' The ward name is looked up by ByotoId only when the master flag ByotoUseKbn
                ' equals "1"; any other value leaves the label blank.
                lblByoto.Content = mclsInfPoctByotoDao.GetByotoNamebyByotoId(prmData.ByotoId)
            Else
                lblByoto.Content = String.Empty
            End If


            '機器名称　メーター設定マスタ
            lblMachineName.Content = mclsInfPoctMeterLocationDao.GetMachineName(prmData.SerialNo)

            'メーターNo
            lblSerialNo.Content = prmData.SerialNo

            '異常数
            Dim prmErrorCount As Integer = 0

            '取込数の取得
            Dim prmCountA As Integer = 0   '測定回数　
            ' Each counter starts at 0, and the labels below show whatever these locals hold after
            ' the two count calls return.
            Dim prmCountB As Integer = 0   '血糖値
            Dim prmCountC As Integer = 0   'メーターNo
            Dim prmCountD As Integer = 0   'USER
            Dim prmCountE As Integer = 0   '検体
            Dim prmCountF As Integer = 0   'OP

            '期間外の測定の除外は行わない

            '異常数の取得
            GetErrorDataCount(mclsInfPoctErrorLogDao, prmData.SerialNo, prmErrorCount)

            '取込数の取得
            GetDataCount(mclsDataHinkaiDao, prmData.SerialNo, prmCountA, prmCountB, prmCountC, prmCountD, prmCountE, prmCountF)

            '異常数の設定
            lblErrorCount1.Content = prmErrorCount

            '取込数の設定
            lblCount1.Content = prmCountA
            ' lblCount1 to lblCount6 receive counters A to F in the same order in which the header
            ' fills its totals from SetCount indexes 0 to 5.
            lblCount2.Content = prmCountB
            lblCount3.Content = prmCountC
            lblCount4.Content = prmCountD
            lblCount5.Content = prmCountE
            lblCount6.Content = prmCountF

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Program, CLASS_NAME, EventLogEntryType.Error, ex.Message)

        End Try

    End Sub

#End Region

#Region "日付取得処理"
    ''' <summary>
    ''' 日付取得処理
    ''' </summary>
    ''' <returns>終了日付</returns>
    ''' <remarks></remarks>
    Public Function getEndDateDate(ByVal prmStartDate As String) As String

        Const METHOD_NAME As String = "getEndDateDate"


        Try

            Dim precTime As String = "235959"

            ' Steps back one day and appends 235959. For example, if GetFormatDateTime yields a
            ' date of 2024/03/01, the result is "20240229235959".
            getEndDateDate = Format(DateAdd(DateInterval.Day, -1, CDate(Common.Text.GetFormatDateTime(prmStartDate ))), "yyyyMMdd") & precTime

        Catch ex As Exception

            ' Unparsable input or any other exception yields String.Empty, without logging.
            getEndDateDate = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' ページめくりで次のページの開始日時を設定します。
    ''' </summary>
    ''' <param name="prmEndDate">終了日時</param>
    ''' <returns>開始日時</returns>
    ''' <remarks></remarks>
    Public Function getStartDate(prmEndDate As String) As String

        Const METHOD_NAME As String = "getStartDate"

        Try

            Dim precTime As String = "000000"

            ' Steps back one calendar month and appends 000000. DateAdd clamps to the month's last
            ' day, so an end date of 2024/03/31 gives "20240229000000".
            getStartDate = Format(DateAdd(DateInterval.Month, -1, CDate(Common.Text.GetFormatDateTime(prmEndDate))), "yyyyMMdd") & precTime

        Catch ex As Exception

            ' Any failure yields String.Empty, without logging.
            getStartDate = String.Empty
        End Try
    End Function
#End Region


#Region "キャンバス取得処理"

    ''' <summary>
    ''' キャンバス取得処理
    ''' </summary>
    ''' <returns>キャンパス</returns>
    ''' <remarks></remarks>
    Public Function getcanvas() As Canvas

        Try

            ' A WPF element can have only one parent, so the canvas is removed from this control
            ' before the caller adds it elsewhere; after this the control itself shows nothing.
            Me.Content = Nothing
            Return rowCanvas

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Program, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            ' Callers get Nothing when detaching fails and must handle it.
            Return Nothing

        End Try

    End Function

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmDataHinkaiDao As DataHinkaiDao, _
                   ByVal prmInfPoctErrorLogDao As InfPoctErrorLogDao, _
                   ByVal prmInfPoctByotoDao As InfPoctByotoDao, _
                   ByVal prmDataInfPOCTMasterRec As DataInfPOCTMasterDao.Record, _
                   ByVal prmInfPoctMeterLocationDao As InfPoctMeterLocationDao)

        Try

            ' InitializeComponent creates the labels and canvas, so it must run before SetPrm or
            ' getcanvas touches them.
            Me.InitializeComponent()

            mclsDataHinkaiDao = prmDataHinkaiDao
            mclsInfPoctErrorLogDao = prmInfPoctErrorLogDao
            mclsInfPoctByotoDao = prmInfPoctByotoDao
            mclsInfPOCTMasterRec = prmDataInfPOCTMasterRec
            mclsInfPoctMeterLocationDao = prmInfPoctMeterLocationDao

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.Program, CLASS_NAME, EventLogEntryType.Error, ex.Message)

        End Try

    End Sub

#End Region

End Class
