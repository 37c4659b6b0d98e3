' Renders one order record as a printable report row. The caller builds it with a patient DAO,
' which is used only to look up names. It then calls SetPrm to fill the labels and finally
' getcanvas to detach the row canvas for the print preview. Every method logs and swallows its own
' exceptions.
Imports System.Windows
Imports System.Windows.Controls
Imports LogLib.LogWriter

''' <summary>
''' R011Row.xaml の相互作用ロジック
''' </summary>
Partial Public Class R011Row
    Inherits UserControl
    Private Const CLASS_NAME As String = "R011Row"

    ''' <summary>
    ''' Assigned only in the constructor; SetPrm needs it for name lookup, so a Nothing DAO makes
    ''' SetPrm fail and log.
    ''' </summary>
    Private mclsPatientDao As Common.DataPatientDao
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(ByVal prmPatientDao As Common.DataPatientDao)

        Try
            ' この呼び出しはデザイナーで必要です。
            InitializeComponent()

            '患者情報マスタDAO
            mclsPatientDao = prmPatientDao

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Unc03001, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' 印刷データの表示設定
    ''' </summary>
    ''' <param name="prmIdx">行Index</param>
    ''' <param name="prmData">データ</param>
    Public Sub SetPrm(ByVal prmIdx As Integer, ByVal prmData As Common.DataOrderRpt001Dao.Record)
        ' A failure partway, such as CInt on a non-numeric field, leaves the earlier labels filled
        ' and the later ones unchanged.
        Try
            rowCanvas.Background = Media.Brushes.Transparent

            txtNo.Content = prmIdx
            txtOrderNo.Content = prmData.OrderNo
            txtOrderDate.Content = Common.Text.GetDateByDigit8(prmData.OrderDate)
            ' The patient name set below is cut to 15 characters by Left; shorter names pass
            ' through as they are.
            txtPatientId.Content = prmData.PatientId
            '・患者情報マスタ.氏名
            txtPatientName.Content = Left(mclsPatientDao.GetPatientName(prmData.PatientId), 15)
            '・オーダー記録.オーダー時間帯は空文字か0の場合、NSを表記
            If prmData.OrderTz = "" Or prmData.OrderTz = "0" Then
                ' The time zone is shown as NS when empty or "0"; otherwise, for example, "2" is
                ' converted by CInt and looked up as ID 2.
                txtTimeZone.Content = "NS"
            Else
                '・それ以外の場合、時間帯マスタ.時間帯名称を表記
                txtTimeZone.Content = Common.DataTimeZoneDao.GetTimezoneNameByID(CInt(prmData.OrderTz))
            End If
            txtOrderStatus.Content = Common.Text.GetOrderFlgName(CInt(prmData.OrderStatus))
            txtRegistKbn.Content = Common.Text.GetOrderEntryTypeName(CInt(prmData.RegistKbn))
            txtLastAccessDateTime.Content = Common.Text.GetDateTimeByDigit14(prmData.LastAccessDatetime)
            txtCompleteStatus.Content = Common.Text.GetOrderCompleteStatusName(CInt(prmData.CompleteStatus))
            txtCompleteDatetime.Content = Common.Text.GetDateTimeByDigit14(prmData.CompleteDatetime)
            ' Status 3 gets a gray background, and other statuses reset it, so a reused row keeps
            ' no stale colour.
            If prmData.OrderStatus = 3 Then
                stpLine.Background = Media.Brushes.LightGray
            Else
                stpLine.Background = Media.Brushes.Transparent
            End If

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Unc03001, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' データCanvasを返却
    ''' </summary>
    ''' <returns>データcanvas</returns>
    Public Function getcanvas() As Canvas
        ' Clearing Content first detaches rowCanvas so it can be given a new parent in the
        ' preview.
        Try
            'データcanvasをスタックパネルから削除
            Me.Content = Nothing
            '印刷用プレビューに追加するためデータcanvasを返す
            Return rowCanvas
        Catch ex As Exception
            WriteActionLog(OccuerdPointID.Unc03001, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            ' Callers get Nothing on failure and must check before adding it.
            Return Nothing
        End Try
    End Function
End Class
