' View model that turns a loaded BGQCUnit into a sorted observable list of QCCalcData rows, plus
' header text and PASS/NG counts. Assigning DataUnit drives the whole rebuild through
' ConvertPoctDataUnit, in four steps. It clears the list and copies the header values. Then, for
' each detail, it looks up ward, machine and operator data, formats IDs, time and glucose, derives
' the mark and error flags, and hooks row change events. Last, it sorts. Only DataUnit and
' QcDataList raise PropertyChanged; the header and count properties change without notifying
' anyone.
Imports System.Collections.ObjectModel
Imports LogLib
Imports POCTMng.Common

Public Class QCDataModel
    Inherits ViewModel

    Const CLASS_NAME As String = "QCDataModel"

#Region "** field **"
    Private DataQcDao As POCTMng.Common.DataQCDataDao
    Private MasterDao As POCTMng.Common.DataMasterDao
    ''' <summary>
    ''' Starts as an empty unit, so the getter never returns Nothing before the first assignment.
    ''' </summary>
    Private _DataUnit As New POCTQCDao.BGQCUnit
    Private _QcDataList As New ObservableCollection(Of POCTMng.QCCalcData)
#End Region


#Region "** プロパティ **"

    ''' <summary>
    ''' The order is store, rebuild, notify. Listeners are therefore told only after the list and
    ''' counts already match the new unit. Assigning Nothing clears the list, then fails while
    ''' reading the serial number; the error is logged, and the counts keep their old values.
    ''' </summary>
    Public Property DataUnit() As POCTQCDao.BGQCUnit
        Set(ByVal value As POCTQCDao.BGQCUnit)
            _DataUnit = value

            ConvertPoctDataUnit(value)

            RaisePropertyChanged("DataUnit")
        End Set
        Get
            Return _DataUnit
        End Get
    End Property

    Public Property QcDataList() As ObservableCollection(Of POCTMng.QCCalcData)
        Set(ByVal value As ObservableCollection(Of POCTMng.QCCalcData))
            ' Replacing the collection redirects later rebuilds, because ConvertPoctDataUnit fills
            ' whichever collection was assigned last.
            _QcDataList = value
            RaisePropertyChanged("QcDataList")
        End Set
        Get
            Return _QcDataList
        End Get
    End Property

    Private _ProductCode As String
    Public Property ProductCode() As String
        Set(ByVal value As String)
            _ProductCode = value
        End Set
        Get
            Return _ProductCode
        End Get
    End Property

    Private _SerialNo As String
    Public Property SerialNo() As String
        Set(ByVal value As String)
            _SerialNo = value
        End Set
        Get
            Return _SerialNo
        End Get
    End Property

    Private _SoftVersion As String
    Public Property SoftVersion() As String
        Set(ByVal value As String)
            _SoftVersion = value
        End Set
        Get
            Return _SoftVersion
        End Get
    End Property

    Private _TotalCount As Integer
    Public Property TotalCount() As Integer
        Set(ByVal value As Integer)
            ' Includes every detail row, so PassCount plus NGCount can be smaller: rows whose pass
            ' mark is neither 0 nor 1 are counted in neither.
            _TotalCount = value
        End Set
        Get
            Return _TotalCount
        End Get
    End Property

    Private _PassCount As Integer
    Public Property PassCount() As Integer
        Set(ByVal value As Integer)
            _PassCount = value
        End Set
        Get
            Return _PassCount
        End Get
    End Property

    Private _NGCount As Integer
    Public Property NGCount() As Integer
        Set(ByVal value As Integer)
            _NGCount = value
        End Set
        Get
            Return _NGCount
        End Get
    End Property
#End Region

    Private POCTCom As POCTCommon

#Region "** コンストラクタ **"

    ''' <summary>
    ''' コンストラクター
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Master data is loaded once here. Every row conversion then reads its first record to
        ' choose the glucose unit, so at least one master record must exist.
        MasterDao = New DataMasterDao
        MasterDao.Load()

        DataQcDao = New DataQCDataDao

        POCTCom = New POCTCommon

    End Sub

#End Region


#Region "** プライベート関数 **"


    ''' <summary>
    ''' POCT QCユニットの内容をWPFデータへ変換する
    ''' </summary>
    ''' <param name="prmUnit">データ変換を行う元データ</param>
    ''' <remarks></remarks>
    Private Sub ConvertPoctDataUnit(ByVal prmUnit As POCTQCDao.BGQCUnit)

        ' Any exception stops the loop. Rows already added stay in the list, unsorted, because
        ' SortPoctData is skipped.
        Try
            '// QC計算リスト初期化
            _QcDataList.Clear()

            '' 基本情報設定
            SerialNo = Microsoft.VisualBasic.Right(prmUnit.SirialNo, 12) '// ST番号
            SoftVersion = prmUnit.SoftVer '// ソフトバージョン
            ProductCode = prmUnit.ProductCode '// 製品コード

            '// 件数設定
            PassCount = 0
            NGCount = 0
            TotalCount = prmUnit.DataList.Count

            '// 明細データ登録
            For nortLoopCnt As Integer = 0 To prmUnit.DataList.Count - 1

                ' 要素取得
                Dim RefInfo As POCTQCDao.BGQCUnit.BGQCDetail = prmUnit.DataList(nortLoopCnt)
                Dim newData As POCTMng.QCCalcData = New POCTMng.QCCalcData

                With newData
                    ' 病棟情報をDBから取得
                    Dim ByotoCode As String = String.Empty
                    Dim MachineName As String = String.Empty
                    Dim CalcName As String = String.Empty
                    ' The lookup uses the shortened serial, not the full SirialNo that
                    ' GetRegistData stores. The three outputs start empty, and whatever the call
                    ' leaves in them is copied to the row.
                    DataQcDao.SetQCData(SerialNo, RefInfo.CalcDateValue.ToString("yyyyMMdd"), RefInfo.CalcTimeValue, ByotoCode, MachineName, CalcName)
                    .ByotoCode = ByotoCode
                    .MachineName = MachineName
                    .CalcName = CalcName

                    .CalcId = RefInfo.CalcUserId
                    .CalcDate = RefInfo.CalcDateValue.ToString("yyyy/MM/dd") '// 測定日
                    '// 測定者ID（数字のみ）表示処理
                    .CalcId = POCTCom.GetNoreadIdText(.CalcId, 15)

                    ' A second formatting pass is made only when the first result is blank or all
                    ' spaces; it uses that result's own length instead of 15.
                    If Microsoft.VisualBasic.Trim(.CalcId) = String.Empty Then
                        .CalcId = POCTCom.GetNoreadIdText(.CalcId, .CalcId.Length)
                    End If

                    ' Only the first four characters (hour and minute) are formatted; Left returns
                    ' the whole value if it is shorter.
                    .CalcTime = Common.Text.GetFormatTime(CStr(Microsoft.VisualBasic.Left(RefInfo.CalcTimeValue, 4))) '// 測定時間

                    .CalcGlucose = CInt(RefInfo.GlucoseValue)  ' 元データの単位が(mg/dL)

                    '// 血糖値 表示(mg/dL or mmol/L)
                    If MasterDao.GetRecord(0).UnitFlg = "1" Then '// 1:mg/dL 0:mmol
                        ' A master unit flag of "1" shows whole mg/dL, so 120 displays as "120".
                        ' Any other flag converts the raw text to mmol/L.
                        .CalcGlucose_Disp = .CalcGlucose.ToString("f0")
                    Else
                        .CalcGlucose_Disp = Common.MathCalc.GetTransValuemmolDisp(RefInfo.GlucoseValue) '// mmol/L
                    End If

                    .SerialNo = SerialNo
                    .LotNo = RefInfo.SenserLotNo '// ロットNo
                    '// ロットNo（数字のみ）表示処理
                    .LotNo = POCTCom.GetNoreadIdText(.LotNo, 7)

                    .IsNGData = False
                    .DecisionForeColorIndex = 0


                    ' QCPass is text compared with an Integer, so VB converts it numerically: "00"
                    ' counts as PASS, and non-numeric text throws, which ends the rebuild.
                    If RefInfo.QCPass = QCConstants.QC_PASS_KBN_PASS Then
                        PassCount = PassCount + 1
                    ElseIf RefInfo.QCPass = QCConstants.QC_PASS_KBN_NG Then
                        NGCount = NGCount + 1
                        .IsNGData = True
                        .DecisionForeColorIndex = 1
                    End If

                    .Decision = POCTQCDao.GetQCPassName(RefInfo.QCPass)
                    .IsErrData = False
                    ' The Hi/Lo code is matched as exact text, so "01" is not treated as Hi. A Hi
                    ' or Lo row clears IsNGData, but NGCount and the red colour index set just
                    ' above remain.
                    Select Case RefInfo.HiLo
                        Case "1"
                            .HLDiv = ExSMBG.Hinkai.GetHLFlgName("H")
                            .IsErrData = True
                            .IsNGData = False
                        Case "2"
                            .HLDiv = ExSMBG.Hinkai.GetHLFlgName("L")
                            .IsErrData = True
                            .IsNGData = False
                        Case Else
                            .HLDiv = ""
                    End Select

                    ' Later checks override earlier ones, so a temporary error wins over delete,
                    ' and delete wins over control. Delete mark "9" is not checked and leaves the
                    ' mark at Normal or Control.
                    Dim dataMark As Structures.MarkDiv = Structures.MarkDiv.Normal
                    If RefInfo.ControlMark = "1" Then dataMark = Structures.MarkDiv.Control
                    If RefInfo.DeleteMark = "1" Then
                        dataMark = Structures.MarkDiv.[Delete]
                        .IsErrData = True
                        .IsNGData = False
                    End If
                    If RefInfo.TempErrMark = "1" Then
                        dataMark = Structures.MarkDiv.TmpErr
                        .IsErrData = True
                        .IsNGData = False
                    End If
                    .MarkDivName = ExSMBG.Hinkai.GetDivNameShort(dataMark) '// データ種別名称

                    ' The text control type is converted to Integer for the lookup; non-numeric
                    ' text throws.
                    .Concentration = POCTQCDao.GetReagentTypeName(RefInfo.ControlType)

                End With

                ' //データ追加
                AddHandler newData.PropertyChanged, AddressOf EventSend
                _QcDataList.Add(newData)

            Next

            ' 病棟、シリアル番号、測定日、測定時刻の昇順でソート
            SortPoctData()


        Catch ex As Exception
            ' ロガークラスを呼び出す
            LogWriter.WriteActionLog(LogWriter.OccuerdPointID.RogFormFnc, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try


    End Sub

    ''' <summary>
    ''' Sorts the rows by ward, serial, date and time, all compared as strings; the date text
    ''' yyyy/MM/dd therefore sorts in calendar order. ToArray copies the rows first, because the
    ''' query only runs during the loop below, after Clear has emptied the source. The ordering is
    ''' stable, so rows with equal keys keep their file order.
    ''' </summary>
    Private Sub SortPoctData()

        ' 病棟、シリアル番号、測定日、測定時刻の昇順にソート
        Dim wToSort = From wData In QcDataList.ToArray _
                      Select wData _
                      Order By wData.ByotoCode, wData.SerialNo, wData.CalcDate, wData.CalcTime

        _QcDataList.Clear()
        For Each itm In wToSort
            _QcDataList.Add(CType(itm, POCTMng.QCCalcData))
        Next

    End Sub
#End Region

    ''' <summary>
    ''' 各項目の変更通知処理
    ''' </summary>
    ''' <remarks>親ウィンドウに変更を通知する</remarks>
    Private Sub EventSend()
        ' Takes no event arguments, and fires for any change on any row, telling the owner that
        ' the list content changed.
        Me.RaisePropertyChanged("QcDataList")
    End Sub

End Class
