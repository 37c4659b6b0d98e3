' Fills one page header for the report: SetPrm writes the page number, the total page count, the
' print time, the record's serial number, and either the ward name for the record's patient or a
' fixed notice. The constructor must store the ward DAO and the POCT master record first, because
' SetPrm reads both of them. SetPrm also fixes Height and Width.
Imports System.Windows
Imports System.Windows.Controls

Public Class R002ReportHeader
    Inherits System.Windows.Controls.UserControl

#Region "定数定義"

    ''' <summary>クラス名</summary>
    Private Const CLASS_NAME As String = "R002ReportHeader"

#End Region '定数定義

#Region "フィールド定義"
    ''' <summary>
    ''' Supplied by the constructor and only read in SetPrm.
    ''' </summary>
    Private mclsInfPoctByotoDao As Common.InfPoctByotoDao
    Private mclsInfPOCTMasterRec As Common.DataInfPOCTMasterDao.Record

#End Region

    ''' <summary>初期処理</summary>
    ''' <remarks></remarks>
    Public Sub SetPrm(ByVal prmPageCount As String, ByVal prmAllPageCount As String,
                      ByVal prmData As Common.DataPoctRpt001Dao.DataPoctRpt001)
        Try
            'コントロールをセット
            lblPage.Content = prmPageCount
            lblAllPage.Content = prmAllPageCount
            ' The time is taken when each page's header is filled, so pages built across a
            ' clock-second boundary can show different times.
            lblDate.Content = Now.ToString("yyyy/MM/dd HH:mm:ss")
            lblSerialNo.Content = ": " & prmData.SerialNo
            'Byoto名（患者IDを渡す）
            '病棟設定Offの時は一覧印刷時、鍵マークにてON/OFF状態が確認できるためByoto表示無し
            If mclsInfPOCTMasterRec.ByotoUseKbn = "1" Then        '使用時
                lblByoto.Content = ": " & mclsInfPoctByotoDao.GetByotoName(prmData.PatientId)
            Else
                lblByoto.Content = ": Ward settings are OFF"
            End If

            ' Set here because the XAML Height is Auto (NaN when read), and R002Report uses Height
            ' and Width to place the column heading and size the footer. If an earlier line
            ' throws, the Catch block sets them instead.
            Me.Height = 100
            Me.Width = 1053

        Catch ex As Exception
            Me.Height = 100
            Me.Width = 1053
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DEBUG01, _
                                            CLASS_NAME, _
                                            EventLogEntryType.Error, _
                                            ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' InitializeComponent creates the labels that SetPrm later writes to, so it must run before
    ''' SetPrm is called.
    ''' </summary>
    Public Sub New(ByVal prmInfPoctByotoDao As Common.InfPoctByotoDao,
                    ByVal prmDataInfPOCTMasterRec As Common.DataInfPOCTMasterDao.Record)

        ' この呼び出しは、InitializeComponent メソッドに必要です。
        Try
            InitializeComponent()

            '管理していないデータをメンバークラスに配置
            mclsInfPoctByotoDao = prmInfPoctByotoDao
            mclsInfPOCTMasterRec = prmDataInfPOCTMasterRec

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(LogLib.LogWriter.OccuerdPointID.DEBUG01, _
                                            CLASS_NAME, _
                                            EventLogEntryType.Error, _
                                            ex.Message)
        End Try

    End Sub


End Class
