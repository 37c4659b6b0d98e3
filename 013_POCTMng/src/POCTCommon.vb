' Holds the shared logic behind the glucose-measurement screens. The constructor caches the
' master, POCT-master and environment records for this machine, and most instance methods branch
' on those cached flags, so an instance must be built before use and sees master changes only when
' it is recreated. Measurement rows go through name and status resolution
' (GetPatientNameStatusUpd, GetUserNameStatusUpd), then edit-button classification
' (GetEditBtnType, GetEditBtnTypeOrder), then the SetAlert methods; IsAutoOpenForConfirm,
' IsErrorBGDataUnitOrder and the confirmation dialogs later read the resulting flags. Shared
' fields CommonDataUnit and DisplayMode carry the working data set between modal views, and each
' view's DataContext is read back after it closes. The remaining members register placeholder
' patient and measurer records (filled from the chart database when linking is on), queue
' auto-print rows, normalise IDs and append to per-day warning logs.
Imports System.Windows
Imports System.Windows.Media
Imports System.Collections.ObjectModel
Imports POCTMng.Common
Imports POCTMng.POCTDataDao
Imports LogLib.LogWriter
Imports OrderRegist

''' <summary>
''' Instance members depend on the records loaded in New, while the Shared members (CommonDataUnit,
''' DisplayMode, the colour and log helpers) are usable without an instance and keep their values
''' across every POCTCommon created in the process.
''' </summary>
Public Class POCTCommon

#Region "属性"

    ''' <summary>
    ''' Passed as the source name to every WriteActionLog call in the Catch blocks below, so log
    ''' entries from this class can be told apart.
    ''' </summary>
    Private Const CLASS_NAME As String = "POCTCommon"
    Public Const POCTMng_Title As String = "POCTMng"
    ''' <summary>
    ''' These three constants and SVNG_DATA_MSG hold identical text, so a display name equal to one
    ''' of them equals all of them; the status methods and GetForeColorIndex compare names against
    ''' this text as a status marker, not as a real name.
    ''' </summary>
    Public Const NO_PATIENT_ID_MSG As String = "SV not registered data"
    Public Const NO_USER_ID_MSG As String = "SV not registered data"
    ''' <summary>
    ''' Returned by GetUserName for an unread measurer ID and used by the status methods as the
    ''' unread marker; SetAlertSameMeasDatetime ignores rows whose patient name equals it.
    ''' </summary>
    Public Const NO_DATA_MSG As String = "Unread data"
    Public Const SVNG_DATA_MSG As String = "SV not registered data"
    Public Const DEF_INIT_USER_ID As String = "BRIDETEC"
    ''' <summary>
    ''' Placeholder names written into newly registered patient and measurer records when the chart
    ''' database supplies nothing better.
    ''' </summary>
    Public Const NO_USER_NAME As String = "Not registered"
    Public Const NO_USER_KANANAME As String = "Not registered"
    Public Const LOG_SAVE_MONTH_INIT As String = "3"
    Public Const SPLIT_CHAR As String = "・"
    ''' <summary>
    ''' Length limits for ID and name fields; the value 15 also appears as a literal in
    ''' GetIdMaxLength's default and in the three unread-ID checks near the end.
    ''' </summary>
    Public Const LOT_MAX_LEN As Integer = 7
    Public Const ORDER_ID_MAX_LEN As Integer = 15
    Public Const USER_ID_MAX_LEN As Integer = 15
    Public Const USER_KANANAME_MAX_LEN As Integer = 50
    Public Const USER_NAME_MAX_LEN As Integer = 50
    Public Const PATIENT_ID_MAX_LEN As Integer = 15
    Public Const PATIENT_KANANAME_MAX_LEN As Integer = 50
    Public Const PATIENT_NAME_MAX_LEN As Integer = 50
    ''' <summary>
    ''' User-facing texts that go with the IsAlertSameMeasDatetime, IsAlertHighValueOver,
    ''' IsAlertLowValueUnder, IsAlertSameOrder, IsAlertComplateOrder and IsAlertOtherMeasDate flags
    ''' set further down.
    ''' </summary>
    Public Const AlertMessageCon As String = "Measurement data with the same patient and date exists."
    Public Const AlertMessageHighValueOver As String = "Blood glucose data is More than high value(0)."
    Public Const AlertMessageLowValueUnder As String = "Blood glucose data is Less than low value(0)."
    Public Const AlertMessageSameOrder As String = "Data with the same request number exists."
    Public Const AlertMessageComplateOrder As String = "This is completed request number data."
    Public Const AlertMessageOtherMeasDate As String = "The request number data has different execution date and measurement date."
    Private Messager As New KeyMessage
    ''' <summary>
    ''' Passed into the constructor of every data view opened here, so all dialogs share one display
    ''' mode.
    ''' </summary>
    Public Shared DisplayMode As POCTMng.Common.DataInfDisplayModeDao.InfDisplayMode
    ''' <summary>
    ''' The working measurement set shared by the views: each Open method puts it in a dialog's
    ''' DataContext and reads the DataContext back after ShowDialog, and ConfirmNGDataOpen and
    ''' IsExistsFutureData iterate it directly.
    ''' </summary>
    Public Shared CommonDataUnit As POCTDataDao.BGDataUnit
    Public Shared CommonDatFileType As Integer
    Public Shared IsUpdateMeasUserFlg As Boolean
    ''' <summary>
    ''' Written by SetIsOrderNoregistKarteSendOn in every constructor call; being Shared, it holds
    ''' whatever the most recently constructed instance read.
    ''' </summary>
    Public Shared IsOrderNoregistKarteSendOn As Boolean

#End Region

#Region "内部変数"

    ''' <summary>
    ''' Kept open for the life of the instance (not in a Using block) because IsHighValue,
    ''' IsLowValue and GetNormalPrintStartDate call into it after construction.
    ''' </summary>
    Private clsDataMasterDao As POCTMng.Common.DataMasterDao
    ''' <summary>
    ''' First row of the general master; it drives bar-code (order) mode, chart linking, ID zero
    ''' padding, the no-read fill character and the default time-zone boundaries.
    ''' </summary>
    Private MasterRec As POCTMng.Common.DataMasterDao.DataMaster
    ''' <summary>
    ''' First row of the POCT master; it holds the "1"/"0" switches for measurer and patient
    ''' authentication, name checks and each alert type, plus the initial user ID.
    ''' </summary>
    Private POCTMasterRec As POCTMng.Common.DataInfPOCTMasterDao.Record

    ''' <summary>
    ''' Result-table access used for the existence checks by measurement key and by order key, for
    ''' the cause/lot update and for the last-measurement lookup.
    ''' </summary>
    Private HinkaiDao As POCTMng.Common.DataHinkaiDao

#Region "初期化実行"
    ''' <summary>
    ''' Reused across calls; GetNormalPrintStartDate relies on whatever patient this DAO last
    ''' loaded, and RegistPatientInfo and PatientInfoUpdate overwrite its records.
    ''' </summary>
    Private _PatientDao As POCTMng.Common.DataPatientDao                          '瘤者情報
    Private _MeasUserDao As POCTMng.Common.DataInfMeasUserDao                     '測定者情報
#End Region

    ''' <summary>
    ''' Environment row for this machine name; only AllDownLoad2 is read from it here.
    ''' </summary>
    Private DataEnvironmentRec As POCTMng.Common.DataEnvironmentDao.DataEnvironment
    ''' <summary>
    ''' POCT environment row for this machine; AutoPrint reads its AutoPrintFlg.
    ''' </summary>
    Private InfPoctEnvRec As POCTMng.Common.InfPoctEnvironmentDao.DataInfPoctEnv
    ''' <summary>
    ''' Print-queue DAO; AutoPrint takes the group number from it and inserts one row per printed
    ''' measurement.
    ''' </summary>
    Private mclsDataPoctRpt001Dao As POCTMng.Common.DataPoctRpt001Dao
    ''' <summary>
    ''' Recent-measurer list per ward, maintained by UpdateReserveMeasUser.
    ''' </summary>
    Private mPoctReserveMeasUserDao As POCTMng.Common.PoctReserveMeasUserDao
    Private mInfPoctTermLocationDao As POCTMng.Common.InfPoctTermLocationDao
    ''' <summary>
    ''' Order lookups used by the completed-order and other-date alerts and by the IsExistsOrderId
    ''' overloads.
    ''' </summary>
    Private mDataOrderDao As POCTMng.Common.DataOrderDao
    Private _TimeZoneDao As POCTMng.Common.DataTimeZoneDao
    Private _InfPoctSendTermDao As POCTMng.Common.InfPoctSendTermDao

#End Region

#Region "コンストラクタ"

    ''' --- <summary>
    ''' Sub New
    ''' </summary>
    ''' <remarks>コンストラクタ</remarks>
    Public Sub New()
        ' The master tables are read once here; instance methods use the cached copies, so master
        ' edits made afterwards are not seen until a new POCTCommon is constructed.
        Me.clsDataMasterDao = New POCTMng.Common.DataMasterDao()
        clsDataMasterDao.Load()
        ' Only the first master row is used; every later MasterRec read depends on that row.
        Me.MasterRec = clsDataMasterDao.GetRecord(0)

        ' The DAO is disposed once the first row has been copied out, so POCTMasterRec is a
        ' snapshot, not a live view.
        Using clsDao = New POCTMng.Common.DataInfPOCTMasterDao()
            clsDao.load()
            Me.POCTMasterRec = clsDao.GetRecord(0)
        End Using

        Me.HinkaiDao = New POCTMng.Common.DataHinkaiDao()

        ' Environment settings are keyed by Environment.MachineName, so each workstation reads its
        ' own row.
        Using Dao = New POCTMng.Common.DataEnvironmentDao()
            Dao.LoadByTermId(Environment.MachineName)
            DataEnvironmentRec = Dao.GetRecord(0)
        End Using

        Me._PatientDao = New POCTMng.Common.DataPatientDao

        ' Same per-machine key as above, applied to the POCT environment table; only the first
        ' returned row is kept.
        Using Dao = New POCTMng.Common.InfPoctEnvironmentDao()
            Dao.Loadbyp(Environment.MachineName)
            Me.InfPoctEnvRec = Dao.DataInfPoctEnvs(0)
        End Using

        ' These DAOs are created without loading anything; each method that uses them loads what
        ' it needs.
        Me.mclsDataPoctRpt001Dao = New POCTMng.Common.DataPoctRpt001Dao
        Me.mPoctReserveMeasUserDao = New POCTMng.Common.PoctReserveMeasUserDao
        Me.mInfPoctTermLocationDao = New POCTMng.Common.InfPoctTermLocationDao
        Me.mDataOrderDao = New POCTMng.Common.DataOrderDao()
        Me._TimeZoneDao = New POCTMng.Common.DataTimeZoneDao

        '項目の初期化を行う
        _MeasUserDao = New POCTMng.Common.DataInfMeasUserDao

        ' Refreshes the shared IsOrderNoregistKarteSendOn flag; this runs after the DAO fields
        ' above are set and before the send-term DAO is created.
        Me.SetIsOrderNoregistKarteSendOn()

        Me._InfPoctSendTermDao = New POCTMng.Common.InfPoctSendTermDao()
    End Sub

#End Region

    ''' <summary>
    ''' Two-stage lookup: the header query by serial, date, time and glucose runs first, and the
    ''' detail query that also matches the sequence number runs only when the header exists, so a
    ''' missing header answers without the second query.
    ''' </summary>
    Public Function IsExistsKeyDataHinkai(prmSerial As String, prmDate As Date, prmTime As String, prmSeq As String, prmGlucose As String) As String
        Dim IsExists As Boolean = False

        '抽出日付をdatatime型から8桁文字列に変換
        Dim DateValue As String = prmDate.ToString("yyyyMMdd")

        IsExists = HinkaiDao.IsExistsHinkaiBykey(prmSerial, DateValue, prmTime, prmGlucose)
        If IsExists = True Then
            'clsDataHinkaiDao.dbHinkaiを検索してデータが無ければFalse返す
            IsExists = HinkaiDao.IsExistsDetailHinkaiBykey(prmSerial, DateValue, prmTime, prmSeq, prmGlucose)
        End If

        Return IsExists

    End Function
    ''' <summary>
    ''' Overload for callers that already hold the eight-digit date string; the value goes to the
    ''' DAO unchanged, so it must already be in yyyyMMdd form.
    ''' </summary>
    Public Function IsExistsKeyDataHinkai(prmSerial As String, prmDate As String, prmTime As String, prmSeq As String, prmGlucose As String) As String
        Dim IsExists As Boolean = False
        IsExists = HinkaiDao.IsExistsHinkaiBykey(prmSerial, prmDate, prmTime, prmGlucose)
        If IsExists = True Then
            'clsDataHinkaiDao.dbHinkaiを検索してデータが無ければFalse返す
            IsExists = HinkaiDao.IsExistsDetailHinkaiBykey(prmSerial, prmDate, prmTime, prmSeq, prmGlucose)
        End If

        Return IsExists

    End Function

    ''' <summary>
    ''' With both cause and lot empty there is nothing to write, and True is returned so callers
    ''' treat it as a successful no-op; otherwise the date is formatted to yyyyMMdd and the row is
    ''' updated by its full key including sequence.
    ''' </summary>
    Public Function UpdateKeyDataHinkai(prmSerial As String, prmDate As Date, prmTime As String, prmSeq As String, prmGlucose As String, prmCause As String, prmLotNo As String) As Boolean
        Dim result As Boolean = False
        If prmCause = String.Empty AndAlso prmLotNo = String.Empty Then
            Return True
        End If
        '抽出日付をdatatime型から8桁文字列に変換
        Dim DateValue As String = prmDate.ToString("yyyyMMdd")

        result = HinkaiDao.UpdateHinkaiBykey(prmSerial, DateValue, prmTime, prmSeq, prmGlucose, prmCause, prmLotNo)

        Return result
    End Function
    ''' <summary>
    ''' Same no-op rule as UpdateKeyDataHinkai, but the date string is passed through as is and must
    ''' already be eight digits.
    ''' </summary>
    Public Function UpdateCauseLotNoinDataHinkai(prmSerial As String, prmDate As String, prmTime As String, prmSeq As String, prmGlucose As String, prmCause As String, prmLotNo As String) As Boolean
        Dim result As Boolean = False
        If prmCause = String.Empty AndAlso prmLotNo = String.Empty Then
            Return True
        End If

        result = HinkaiDao.UpdateHinkaiBykey(prmSerial, prmDate, prmTime, prmSeq, prmGlucose, prmCause, prmLotNo)

        Return result
    End Function

    ''' <summary>
    ''' The view opens only when IsCheckbeforeViewOpen allows it; CommonDataUnit is read back from
    ''' DataContext after the modal dialog, so a unit the dialog replaced becomes the new shared
    ''' set.
    ''' </summary>
    Public Sub PoctViewOpen()

        If IsCheckbeforeViewOpen() Then
            Dim PoctData As New POCTDataView(DisplayMode)
            With PoctData
                .DataContext = CommonDataUnit
                .ShowDialog()
                CommonDataUnit = .DataContext
            End With
        End If

    End Sub

    ''' <summary>
    ''' 予約測定データ一覧画面起動
    ''' </summary>
    Public Sub PoctReserveViewOpen()
        ' BarCordId "1" selects the order-based reservation view; any other value opens the plain
        ' reservation view, and both write their DataContext back to CommonDataUnit.
        If MasterRec.BarCordId = "1" Then
            ' 血糖測定記録(オーダー)
            Dim PoctData As New OrderReserveDataView(DisplayMode)
            With PoctData
                .DataContext = CommonDataUnit
                .ShowDialog()
                CommonDataUnit = .DataContext
            End With
        Else
            ' 血糖測定記録
            Dim PoctData As New POCTReserveDataView(DisplayMode)
            With PoctData
                .DataContext = CommonDataUnit
                .ShowDialog()
                CommonDataUnit = .DataContext
            End With
        End If

    End Sub

    ''' ---<summary>
    ''' QCデータ画面起動
    ''' </summary>
    ''' ---<remarks></remarks>
    Public Sub QcDataViewOpen(ByVal tmpUnit As POCTMng.POCTQCDao.BGQCUnit)

        ' QC data are passed in rather than taken from CommonDataUnit, and the DataContext is not
        ' read back after the dialog.
        Dim Qc_Data As New QCDataView(DisplayMode)
        With Qc_Data
            .DataContext = tmpUnit
            .ShowDialog()
        End With

    End Sub

    ''' ---<summary>
    ''' 要確認データオープン
    ''' </summary>
    ''' ---<remarks></remarks>
    Public Sub ConfirmNGDataOpen()

        ' Two passes over the list: the first counts the rows IsShowBGDataDetail selects so each
        ' dialog can show "current of total", and the second shows one modal ConfirmNGData per
        ' selected row in list order.
        Dim CurrentCount As Integer = 0
        Dim ToTalCount As Integer = 0
        For i = 0 To CommonDataUnit.DataList.Count - 1
            With CommonDataUnit.DataList.Item(i)

                If IsShowBGDataDetail(CommonDataUnit.DataList.Item(i)) = True Then
                    ToTalCount += 1
                End If

            End With
        Next

        For i = 0 To CommonDataUnit.DataList.Count - 1
            With CommonDataUnit.DataList.Item(i)

                If IsShowBGDataDetail(CommonDataUnit.DataList.Item(i)) = True Then
                    Dim clsNGDataView As New ConfirmNGData
                    ' CurrentCount goes up only for rows actually shown, so with three selected
                    ' rows the dialogs read 1/3, 2/3 and 3/3 even if unselected rows sit between
                    ' them.
                    clsNGDataView.CurrentCount = CurrentCount + 1
                    clsNGDataView.ToTalCount = ToTalCount
                    clsNGDataView.BGDataUnitDetail = CommonDataUnit.DataList.Item(i)
                    clsNGDataView.Load()
                    clsNGDataView.ShowDialog()

                    ' ウィンドウを閉じて終了の場合は終了
                    If clsNGDataView.IsFormClose = True Then
                        Exit For
                    End If

                    ' The dialog's possibly edited detail replaces the list entry, so later
                    ' readers of CommonDataUnit see the confirmed values.
                    CommonDataUnit.DataList.Item(i) = clsNGDataView.BGDataUnitDetail
                    CurrentCount += 1
                End If

            End With
        Next

    End Sub
    ''' <summary>
    ''' Decides whether a row needs manual confirmation: a measurer status NG qualifies when either
    ''' measurer authentication or measurer name check is on; NG_OK qualifies only with the name
    ''' check on; a patient status NG or NG_OK qualifies only with the patient name check on and
    ''' outside bar-code mode. Either side qualifying returns True.
    ''' </summary>
    Private Function IsShowBGDataDetail(ByVal prmDataList As POCTDataDao.BGDataUnit.BGDataDetail) As Boolean
        Dim ret As Boolean = False

        Select Case prmDataList.MeasUserAuthType
            Case Structures.POCTAuthType.NG
                If POCTMasterRec.MeasUserAuthKbn <> "0" OrElse POCTMasterRec.MeasNameCheckKbn <> "0" Then
                    ret = True
                End If
            Case Structures.POCTAuthType.NG_OK
                If POCTMasterRec.MeasNameCheckKbn = "1" Then
                    ret = True
                End If
        End Select

        Select Case prmDataList.PatientAuthType
            Case Structures.POCTAuthType.NG, Structures.POCTAuthType.NG_OK
                If POCTMasterRec.PatientNameCheckKbn = "1" AndAlso MasterRec.BarCordId <> "1" Then
                    ret = True
                End If
        End Select


        Return ret
    End Function
    ''' <summary>
    ''' Answers True as soon as one row would be shown by IsShowBGDataDetail; an empty list returns
    ''' False.
    ''' </summary>
    Public Function IsNGData(ByVal prmPoctDataDao As POCTDataDao) As Boolean
        Dim ret As Boolean = False

        For i = 0 To prmPoctDataDao.GetData().DataList.Count - 1
            With prmPoctDataDao.GetData().DataList.Item(i)

                If IsShowBGDataDetail(prmPoctDataDao.GetData().DataList.Item(i)) = True Then
                    ret = True
                    Exit For
                End If

            End With
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Reads the environment row cached in New, so a setting changed later is not seen by this
    ''' instance.
    ''' </summary>
    Public Function IsAllDownLoad2() As Boolean
        Return DataEnvironmentRec.AllDownLoad2 = "1"
    End Function


    ''' <summary>
    ''' Resolves the patient name and moves the status along: OK with no name found becomes OK_NG
    ''' with the not-registered text; NO returns the unread text unless a name exists and
    ''' prmisReload is True, which promotes it to OK; NG or NG_OK with a name found becomes NG_OK,
    ''' or OK on reload, and with no name keeps its status and returns the not-registered text.
    ''' </summary>
    Public Function GetPatientNameStatusUpd(ByVal prmPatientId As String, ByRef prmStatus As Structures.POCTAuthType, Optional prmisReload As Boolean = False) As String
        Dim result As String = String.Empty
        Dim tmpPatientID As String = Trim(prmPatientId)

        ' GetPatientName pads the ID again; PadLeft leaves a string already at the target length
        ' unchanged, so the second pass has no further effect.
        tmpPatientID = GetZeroEntryPatientId(tmpPatientID)

        result = GetPatientName(tmpPatientID)

        Select Case prmStatus
            Case Structures.POCTAuthType.OK
                If result = String.Empty Then
                    result = SVNG_DATA_MSG
                    prmStatus = Structures.POCTAuthType.OK_NG
                End If
            Case Structures.POCTAuthType.NO
                Select Case result
                    ' The unread text counts the same as "no name" here, so a NO row whose lookup
                    ' produced the unread marker stays NO.
                    Case String.Empty, NO_DATA_MSG
                        result = NO_DATA_MSG
                    Case Else
                        If prmisReload = True Then
                            prmStatus = Structures.POCTAuthType.OK
                        Else
                            result = NO_DATA_MSG
                        End If
                End Select
            Case Else   'Structures.POCTAuthType.NG Structures.POCTAuthType.NG_OK
                If result <> String.Empty Then
                    prmStatus = Structures.POCTAuthType.NG_OK
                    If prmisReload = True Then
                        prmStatus = Structures.POCTAuthType.OK
                    End If
                Else
                    result = SVNG_DATA_MSG

                End If
        End Select
        Return result
    End Function
    ''' <summary>
    ''' Measurer counterpart of GetPatientNameStatusUpd. The ID is ByRef because the NO status with
    ''' measurer authentication off replaces both the ID and the returned name with the initial user
    ''' ID and sets OK; with authentication on, a NO row keeps the looked-up value and moves to OK
    ''' only on reload when a real name was found.
    ''' </summary>
    Public Function GetUserNameStatusUpd(ByRef prmMeasUserId As String, ByRef prmStatus As Structures.POCTAuthType, Optional prmisReload As Boolean = False) As String

        Dim result As String = String.Empty
        Dim tmpUserId As String = Trim(prmMeasUserId)

        result = GetUserName(tmpUserId)

        Select Case prmStatus
            Case Structures.POCTAuthType.OK
                If result = String.Empty Then
                    result = SVNG_DATA_MSG
                    prmStatus = Structures.POCTAuthType.OK_NG
                End If
            Case Structures.POCTAuthType.NO
                If POCTMasterRec.MeasUserAuthKbn = "1" Then
                    Select Case result
                        ' An empty name or the unread marker leaves both status and result
                        ' untouched, so the caller gets exactly what GetUserName returned.
                        Case String.Empty, NO_DATA_MSG
                        Case Else
                            If prmisReload = True Then
                                prmStatus = Structures.POCTAuthType.OK
                            End If
                    End Select
                Else
                    result = POCTMasterRec.InitUserId
                    prmMeasUserId = result
                    prmStatus = Structures.POCTAuthType.OK
                End If

            Case Else   'Structures.POCTAuthType.NG Structures.POCTAuthType.NG_OK
                If result <> String.Empty Then
                    prmStatus = Structures.POCTAuthType.NG_OK
                    If prmisReload = True Then
                        prmStatus = Structures.POCTAuthType.OK
                    End If
                Else
                    result = SVNG_DATA_MSG
                End If
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Counts rows whose measurer status is NO; nothing else about a row affects the count.
    ''' </summary>
    Public Function GetUserAuthNOCount(ByVal prmPoctDataDao As POCTDataDao) As Integer
        Dim result As Integer = 0

        For i = 0 To prmPoctDataDao.GetData().DataList.Count - 1
            With prmPoctDataDao.GetData().DataList.Item(i)

                If .MeasUserAuthType = Structures.POCTAuthType.NO Then
                    result += 1
                End If

            End With
        Next

        Return result
    End Function


    ' 複数の異常値があった場合にも、一覧に色を付ける
    ''' <summary>
    ''' 異常個所の数から、異常の種類を返却する処理
    ''' </summary>
    ''' <param name="prmPoctDataDao"></param>
    ''' <returns>0:異常なし、1:データにマイナス1以外がある、2:HILOフラグが設定されている、3:両方すべてある</returns>
    Public Function GetNotNormalDataCount(ByVal prmPoctDataDao As POCTDataDao.BGDataUnit) As Integer
        ' Both flags are sticky across the loop, and their sum encodes the mix: 1 means some row
        ' has a control, delete or temperature-error mark, 2 means some row has an H or L flag, 3
        ' means both occur. For example, one deleted row plus a different row flagged "H" gives 1
        ' + 2 = 3.
        Dim MarkFlag As Integer = 0
        Dim HiLoFlag As Integer = 0

        For i = 0 To prmPoctDataDao.DataList.Count - 1
            With prmPoctDataDao.DataList.Item(i)

                Select Case .Mark
                    Case POCTMng.Structures.MarkDiv.Control, POCTMng.Structures.MarkDiv.Delete, POCTMng.Structures.MarkDiv.TmpErr
                        MarkFlag = 1
                End Select

                Select Case .HiLoDiv
                    Case "H", "L"
                        HiLoFlag = 2

                End Select

            End With
        Next

        Return (MarkFlag + HiLoFlag)
    End Function

    ''' <summary>
    ''' True only when no row breaks any rule; each row that breaks a rule gets IsAddPoctUnregist
    ''' set to True, and this method never resets that flag to False. The mark, Hi/Lo and measurer
    ''' NG/OK_NG checks read the cached POCTMasterRec, while the measurer NO and patient NG_OK
    ''' checks read the record passed in.
    ''' </summary>
    Public Function IsAutoOpenForConfirm(ByRef refPoctDataDao As POCTDataDao.BGDataUnit, ByVal prmPOCTMasterRec As POCTMng.Common.DataInfPOCTMasterDao.Record) As Boolean
        Dim ret As Boolean = False
        Dim ErrorCount As Integer = 0

        ' ErrorCount can rise several times for one row; only whether it stays at zero matters for
        ' the result.
        For i = 0 To refPoctDataDao.DataList.Count - 1
            With refPoctDataDao.DataList.Item(i)

                Select Case .Mark
                    Case POCTMng.Structures.MarkDiv.Control, POCTMng.Structures.MarkDiv.Delete, POCTMng.Structures.MarkDiv.TmpErr
                        If POCTMasterRec.AbnormalDataAlert = "1" Then
                            ErrorCount += 1
                            .IsAddPoctUnregist = True

                        End If
                End Select

                Select Case .HiLoDiv
                    Case "H", "L"
                        If POCTMasterRec.HiloDataAlert = "1" Then
                            ErrorCount += 1
                            .IsAddPoctUnregist = True
                        End If
                End Select

                Select Case .MeasUserAuthType
                    Case Structures.POCTAuthType.NG, Structures.POCTAuthType.OK_NG
                        If POCTMasterRec.MeasUserAuthKbn = "1" Then
                            ErrorCount += 1
                            .IsAddPoctUnregist = True
                        End If
                    Case Structures.POCTAuthType.NO
                        If prmPOCTMasterRec.MeasUserAuthKbn = "1" Then
                            ErrorCount += 1
                            .IsAddPoctUnregist = True
                        End If
                End Select
                ' Patient statuses NG, OK_NG and NO count whatever the switches say; NG_OK counts
                ' only when the passed record has the patient name check on, and OK never counts.
                Select Case .PatientAuthType
                    Case Structures.POCTAuthType.NG, Structures.POCTAuthType.OK_NG
                        ErrorCount += 1
                        .IsAddPoctUnregist = True
                    Case Structures.POCTAuthType.NG_OK
                        If prmPOCTMasterRec.PatientNameCheckKbn = "1" Then
                            ErrorCount += 1
                            .IsAddPoctUnregist = True
                        End If
                    Case Structures.POCTAuthType.NO
                        ErrorCount += 1
                        .IsAddPoctUnregist = True
                End Select
                ' The three alert flags are read as they stand, so SetAlertSameMeasDatetime,
                ' SetAlertHighValueOver and SetAlertLowValueUnder (or UpdateMeasUserFlg) must have
                ' run first for them to count.
                If .IsAlertSameMeasDatetime Then
                    ErrorCount += 1
                    .IsAddPoctUnregist = True
                End If
                If .IsAlertHighValueOver Then
                    ErrorCount += 1
                    .IsAddPoctUnregist = True
                End If
                If .IsAlertLowValueUnder Then
                    ErrorCount += 1
                    .IsAddPoctUnregist = True
                End If
            End With
        Next
        If ErrorCount = 0 Then
            ret = True
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Only with chart linking on: it loads this machine's chart connection settings, connects, and
    ''' asks the chart measurer table for the name if that table exists. The Finally disconnects
    ''' even when the query throws, and the exception still reaches the caller; with linking off, or
    ''' no table, the result is empty.
    ''' </summary>
    Private Function GetKarteUserNameby(prmId As String) As String
        Dim ret As String = String.Empty

        If MasterRec.PatientInfoLink = "1" Then
            Using InfKarteOptionDao = New POCTMng.Common.DataInfKarteOptionDao()
                InfKarteOptionDao.LoadByTemId(Environment.MachineName)
                Dim DBCommonKarte As New POCTMng.Common.DBCommonKarte()
                Try
                    DBCommonKarte.Connect(InfKarteOptionDao.GetRecord())
                    Using dao = New POCTMng.Common.DataKartePatientInfMeasUserDao(DBCommonKarte)
                        If dao.isExistTable = True Then
                            ret = dao.GetMeasUserNameby(prmId)
                        End If
                    End Using
                Finally
                    DBCommonKarte.Disconnect()
                End Try
            End Using
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Chart-side patient lookup using the chart table name from the connection settings; the first
    ''' matching record's kanji name is returned, or an empty string when none match or linking is
    ''' off.
    ''' </summary>
    Private Function GetPatientNamebyKarte(prmId As String) As String
        Dim ret As String = String.Empty

        If MasterRec.PatientInfoLink = "1" Then
            Using InfKarteOptionDao = New POCTMng.Common.DataInfKarteOptionDao()
                InfKarteOptionDao.LoadByTemId(Environment.MachineName)
                Dim DBCommonKarte As New POCTMng.Common.DBCommonKarte()
                Try
                    DBCommonKarte.Connect(InfKarteOptionDao.GetRecord())
                    Using dao = New POCTMng.Common.DataKartePatientDao(DBCommonKarte, InfKarteOptionDao.GetRecord().KnjTblName)
                        dao.LoadByPatientId(prmId)
                        If dao.GetRecordCount() > 0 Then
                            ret = dao.GetRecord(0).NameKanji
                        End If
                    End Using
                Finally
                    DBCommonKarte.Disconnect()
                End Try
            End Using
        End If

        Return ret
    End Function

    ''' <summary>
    ''' A zone ID equal to 0 means "not yet assigned": the patient's zones are loaded, seeded in
    ''' memory from the master defaults through SetRecord when the patient has none, and the
    ''' measurement time is mapped to a zone index; any other ID is converted to an integer and used
    ''' as is.
    ''' </summary>
    Private Function GetTimeZoneID(ByVal prmTimeZoneId As String, ByVal prmPatientId As String, ByVal prmCalcTimeValue As String) As Integer
        Dim ret As Integer = 0
        If prmTimeZoneId = 0 Then
            Using clsDataTimeZoneDao = New POCTMng.Common.DataTimeZoneDao()
                clsDataTimeZoneDao.LoadByPatientId(prmPatientId)
                If clsDataTimeZoneDao.GetReordCount() = 0 Then
                    Dim tmpTimeZone As DataTimeZoneDao.TimeZone = GetInitTimeZone(prmPatientId)

                    Dim List As New List(Of DataTimeZoneDao.TimeZone)
                    List.Add(tmpTimeZone)
                    clsDataTimeZoneDao.SetRecord(List)
                End If
                ret = clsDataTimeZoneDao.GetTimeZoneIdx(prmCalcTimeValue)
            End Using
        Else
            ret = CInt(prmTimeZoneId)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Combines patient and measurer statuses into the edit-button state. The patient status sets a
    ''' base value and the measurer status can raise it to NG or Unread: for example, patient OK
    ''' with measurer NO gives Unread when measurer authentication is on, otherwise UnreadOK.
    ''' Patient NO yields Unread whatever the measurer status is.
    ''' </summary>
    Public Function GetEditBtnType(ByVal prmPatientAuthType As Structures.POCTAuthType, ByVal prmMeasUserAuthType As Structures.POCTAuthType) As Structures.EditBtnType
        Dim result As Structures.EditBtnType
        Select Case prmPatientAuthType
            Case Structures.POCTAuthType.OK
                Select Case prmMeasUserAuthType
                    Case Structures.POCTAuthType.OK
                        result = Structures.EditBtnType.None
                    Case Structures.POCTAuthType.NG
                        result = Structures.EditBtnType.NG
                    Case Structures.POCTAuthType.NG_OK, Structures.POCTAuthType.OK_NG
                        result = Structures.EditBtnType.UnreadOK
                        If POCTMasterRec.MeasNameCheckKbn = "1" Then
                            result = Structures.EditBtnType.NG
                        End If
                    Case Structures.POCTAuthType.NO
                        If POCTMasterRec.MeasUserAuthKbn = "1" Then
                            result = Structures.EditBtnType.Unread
                        Else
                            result = Structures.EditBtnType.UnreadOK
                        End If
                End Select
            ' For a patient status of NG the button stays NG unless the measurer is NO with
            ' authentication on, which switches it to Unread.
            Case Structures.POCTAuthType.NG
                result = Structures.EditBtnType.NG
                Select Case prmMeasUserAuthType
                    Case Structures.POCTAuthType.NO
                        If POCTMasterRec.MeasUserAuthKbn = "1" Then
                            result = Structures.EditBtnType.Unread
                        End If
                End Select
            Case Structures.POCTAuthType.OK_NG
                result = Structures.EditBtnType.UnreadOK
                If POCTMasterRec.PatientNameCheckKbn = "1" Then
                    result = Structures.EditBtnType.NG
                End If
                Select Case prmMeasUserAuthType
                    Case Structures.POCTAuthType.NG
                        result = Structures.EditBtnType.NG
                    Case Structures.POCTAuthType.OK_NG, Structures.POCTAuthType.NG_OK
                        If POCTMasterRec.MeasNameCheckKbn = "1" Then
                            result = Structures.EditBtnType.NG
                        End If
                    Case Structures.POCTAuthType.NO
                        If POCTMasterRec.MeasUserAuthKbn = "1" Then
                            result = Structures.EditBtnType.Unread
                        End If
                End Select
            ' With the patient at NG_OK, a measurer status of NG_OK is listed but sets nothing, so
            ' the patient-derived value (UnreadOK, or NG with the patient name check on) stands.
            Case Structures.POCTAuthType.NG_OK
                result = Structures.EditBtnType.UnreadOK
                If POCTMasterRec.PatientNameCheckKbn = "1" Then
                    result = Structures.EditBtnType.NG
                End If
                Select Case prmMeasUserAuthType
                    Case Structures.POCTAuthType.NG
                        result = Structures.EditBtnType.NG
                    Case Structures.POCTAuthType.OK_NG
                        If POCTMasterRec.MeasNameCheckKbn = "1" Then
                            result = Structures.EditBtnType.NG
                        End If
                    Case Structures.POCTAuthType.NG_OK
                    Case Structures.POCTAuthType.NO
                        If POCTMasterRec.MeasUserAuthKbn = "1" Then
                            result = Structures.EditBtnType.Unread
                        End If
                End Select
            Case Structures.POCTAuthType.NO
                result = Structures.EditBtnType.Unread
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Builds one default time-zone row from the master's eight boundary values; the Zone01–Zone08
    ''' mapping must stay identical to GetTimezoneInfo, since both produce a patient's default
    ''' zones.
    ''' </summary>
    Public Function GetInitTimeZone(ByVal prmPatientId As String) As DataTimeZoneDao.TimeZone
        Dim ret As DataTimeZoneDao.TimeZone = New DataTimeZoneDao.TimeZone

        ret.PatientID = prmPatientId
        ret.Zone01 = MasterRec.TzTime1_0
        ret.Zone02 = MasterRec.TzTime2_0
        ret.Zone03 = MasterRec.TzTime1_1
        ret.Zone04 = MasterRec.TzTime2_1
        ret.Zone05 = MasterRec.TzTime1_2
        ret.Zone06 = MasterRec.TzTime2_2
        ret.Zone07 = MasterRec.TzTime1_3
        ret.Zone08 = MasterRec.TzTime1_4

        Return ret

    End Function

    ''' <summary>
    ''' Main-database lookup with a fresh DAO; returns the first record's kanji name or an empty
    ''' string when the patient is unknown.
    ''' </summary>
    Private Function GetPatientNamebyMainDB(ByVal prmPatientId As String) As String
        Dim result As String = String.Empty
        Using Dao = New POCTMng.Common.DataPatientDao()
            Dao.LoadByPatientId(prmPatientId)
            If Dao.GetRecordCount > 0 Then
                result = Dao.GetRecord(0).NameKanji
            End If
        End Using
        Return result
    End Function

#Region "患者名取得"

    ''' --- <summary>
    ''' 患者名取得
    ''' </summary>
    ''' --- <param name="prmPatientId"></param>
    ''' --- <returns></returns>
    ''' --- <remarks></remarks>
    Public Function GetPatientName(ByVal prmPatientId As String) As String

        ' Order of lookup: the trimmed and zero-padded ID goes to the main database first, and the
        ' chart database is asked only when that returns nothing; an empty result means neither
        ' source knows the patient.
        Dim result As String = String.Empty
        Dim tmpPatientID As String = Trim(prmPatientId)
        tmpPatientID = GetZeroEntryPatientId(tmpPatientID)
        result = GetPatientNamebyMainDB(tmpPatientID)
        If result = String.Empty Then
            result = GetPatientNamebyKarte(tmpPatientID)
        End If
        Return result
    End Function

#End Region

#Region "測定ユーザー名取得"

    ''' --- <summary>
    ''' 測定ユーザー名取得
    ''' </summary>
    ''' --- <param name="prmMeasUserId"></param>
    ''' --- <returns></returns>
    ''' --- <remarks></remarks>
    Public Function GetUserNameExSMBG(ByVal prmMeasUserId As String) As String

        ' Lighter variant of GetUserName: an empty ID yields empty, the initial user ID returns
        ' itself as its name, and the only further source is the main measurer table, with no
        ' unread check and no chart fallback.
        Dim result As String = String.Empty
        Dim tmpPatientID As String = Trim(prmMeasUserId)

        If tmpPatientID = String.Empty Then
            Return result
        End If

        If tmpPatientID = POCTMasterRec.InitUserId Then
            result = POCTMasterRec.InitUserId
            Return result
        End If
        Using clsDao = New POCTMng.Common.DataInfMeasUserDao()
            result = clsDao.GetMeasUserNameby(tmpPatientID)
        End Using
        Return result

    End Function

    ''' --- <summary>
    ''' 測定ユーザー名取得
    ''' </summary>
    ''' --- <param name="prmMeasUserId"></param>
    ''' --- <returns></returns>
    ''' --- <remarks></remarks>
    Public Function GetUserName(ByVal prmMeasUserId As String) As String

        ' Checks run in order: empty ID gives empty; the initial user ID returns itself as its
        ' name; an ID matching the unread pattern gives the unread text; then the main measurer
        ' table and, if that is empty, the chart database.
        Dim result As String = String.Empty
        Dim tmpUserID As String = Trim(prmMeasUserId)

        If tmpUserID = String.Empty Then
            Return result
        End If

        If tmpUserID = POCTMasterRec.InitUserId Then
            result = POCTMasterRec.InitUserId
            Return result
        End If

        ' The untrimmed ID is passed here, but IsUserIdNoread trims it itself, so surrounding
        ' spaces do not affect the match.
        If IsUserIdNoread(prmMeasUserId) = True Then
            result = NO_DATA_MSG
            Return result
        End If

        Using clsDao = New POCTMng.Common.DataInfMeasUserDao()
            result = clsDao.GetMeasUserNameby(tmpUserID)
            If result = String.Empty Then
                result = GetKarteUserNameby(tmpUserID)
            End If
        End Using

        Return result

    End Function

#End Region

#Region "【一般】原因名のチェック処理"
    ''' <summary>
    ''' Returns "" for an empty or "0" cause ID. Otherwise it looks up the cause name under fixed
    ''' key "0000", the H/L class derived from the glucose value and the cause ID, and falls back to
    ''' the cause ID text when no row matches; for example glucose 90 is classed "L" before the
    ''' lookup.
    ''' </summary>
    Public Shared Function GetCauseName(ByVal prmGlucose As Integer, ByVal prmCauseId As String) As String

        Dim result As String = ""

        If prmCauseId = "" Or prmCauseId = "0" Then
            Return result
        End If

        '*** 値のセット ***
        Dim strHLDiv As String
        Dim strCauseId As String

        'File="InfCause.mdb" Table="INF_CAUSE"
        ' ALERTデータに対する原因名取得処理修正
        strHLDiv = GetHLDiv(prmGlucose)

        strCauseId = prmCauseId

        Using clsDataInfCauseDao = New POCTMng.Common.DataInfCauseDao()

            clsDataInfCauseDao.Load()
            '条件にあう項目数の設定
            Dim ClsDataInfCause As POCTMng.Common.DataInfCauseDao.InfCause = clsDataInfCauseDao.GetRecordByKey("0000", strHLDiv, strCauseId)

            If Not IsNothing(ClsDataInfCause) Then
                result = ClsDataInfCause.CauseName
            Else
                result = prmCauseId
            End If
        End Using

        Return result

    End Function
#End Region


#Region "【一般】HL値取得処理"
    ''' <summary>
    ''' Fixed thresholds: 100 or below gives "L", 120 or above gives "H", and 101–119 gives an empty
    ''' string, so 100 → "L", 119 → "", 120 → "H".
    ''' </summary>
    Public Shared Function GetHLDiv(ByVal prmGlucose As Integer) As String

        Dim strHL As String

        If IsNothing(prmGlucose) = True Then
            Return ""
        End If

        If prmGlucose <= 100 Then
            strHL = "L"
        ElseIf prmGlucose >= 120 Then
            strHL = "H"
        Else
            strHL = ""

        End If

        Return strHL


    End Function
#End Region


#Region "【一般】指定桁数の未読文字列取得処理"

    ''' <summary>
    ''' Only text made entirely of exactly MaxLength spaces is replaced with MaxLength no-read
    ''' characters; with MaxLength 3, "   " becomes three fill characters, while "" or " " comes
    ''' back unchanged. StrDup repeats only the first character of NoReadIdText.
    ''' </summary>
    Public Function GetNoreadIdText(ByVal strText As String, ByVal MaxLength As Integer) As String

        Dim BufString As String = strText

        If Trim(strText) = String.Empty AndAlso strText = StrDup(MaxLength, " ") Then
            BufString = StrDup(MaxLength, MasterRec.NoReadIdText)
        End If

        Return BufString

    End Function
    ''' <summary>
    ''' Builds the unread pattern MaxLength characters long from the cached master; the three
    ''' unread-ID checks compare IDs against this.
    ''' </summary>
    Public Function GetNoreadText(ByVal MaxLength As Integer) As String
        Dim BufString As String = StrDup(MaxLength, MasterRec.NoReadIdText)

        Return BufString

    End Function
    ''' <summary>
    ''' Shared form of GetNoreadText that reloads the master on every call, for callers that have no
    ''' POCTCommon instance.
    ''' </summary>
    Public Shared Function GetRepNoReadIdText(ByVal MaxLength As Integer) As String
        Dim result As String

        Using clsDataMasterDao = New POCTMng.Common.DataMasterDao()
            clsDataMasterDao.Load()

            result = StrDup(MaxLength, clsDataMasterDao.GetRecord(0).NoReadIdText)
        End Using

        Return result

    End Function


#End Region

#Region "【一般】時間帯別Highデータチェック処理"

    ''' <summary>
    ''' The patient's own threshold for the resolved time zone is used when the patient has a config
    ''' row, otherwise the master's; the threshold comes back through HighValue for display. The
    ''' comparison is inclusive, so with a threshold of 180 a glucose value of 180 counts as high.
    ''' </summary>
    Public Function IsHighValue(ByVal prmPatientId As String, ByVal prmGlucose As Integer, ByVal prmTimeZoneId As String, ByVal prmCalcTimeValue As String, ByRef HighValue As String) As String
        Dim ret As Boolean = False
        Dim TimeZoneId As Integer = 0

        TimeZoneId = GetTimeZoneID(prmTimeZoneId, prmPatientId, prmCalcTimeValue)

        Using clsDataConfigDao = New POCTMng.Common.DataConfigDao()
            clsDataConfigDao.LoadByPatientId(prmPatientId)
            If clsDataConfigDao.GetRecordCount = 0 Then
                HighValue = clsDataMasterDao.GetTimeZoneHighValue(TimeZoneId)
            Else
                HighValue = clsDataConfigDao.GetTimeZoneHightValue(TimeZoneId)
            End If

            If prmGlucose >= HighValue Then
                ret = True
            End If
        End Using

        Return ret
    End Function
#End Region

#Region "【一般】時間帯別Lowデータチェック処理"

    ''' <summary>
    ''' Mirror of IsHighValue with an inclusive lower bound: with a threshold of 70, a value of 70
    ''' counts as low; LowValue returns the threshold that was applied.
    ''' </summary>
    Public Function IsLowValue(ByVal prmPatientId As String, ByVal prmGlucose As Integer, ByVal prmTimeZoneId As String, ByVal prmCalcTimeValue As String, ByRef LowValue As String) As String
        Dim ret As Boolean = False
        Dim TimeZoneId As Integer = 0

        TimeZoneId = GetTimeZoneID(prmTimeZoneId, prmPatientId, prmCalcTimeValue)

        Using clsDataConfigDao = New POCTMng.Common.DataConfigDao()

            clsDataConfigDao.LoadByPatientId(prmPatientId)
            If clsDataConfigDao.GetRecordCount = 0 Then
                LowValue = clsDataMasterDao.GetTimeZoneLowValue(TimeZoneId)
            Else
                LowValue = clsDataConfigDao.GetTimeZoneLowValue(TimeZoneId)
            End If

            If prmGlucose <= LowValue Then
                ret = True
            End If
        End Using

        Return ret
    End Function
#End Region

#Region "未登録データリストのフォアカラー"
    ''' <summary>
    ''' Maps a display name to a colour index: the not-registered text gives 1 and the unread text
    ''' gives 2, other names give 0, and a deleted row gives 5 whatever its name.
    ''' </summary>
    Public Shared Function GetForeColorIndex(ByVal prmName As String, ByVal prmIsDelete As Boolean) As Integer

        Dim result As Integer = 0

        Select Case prmName
            Case SVNG_DATA_MSG
                result = 1  ' Colors.Purple
            Case NO_DATA_MSG
                result = 2  ' Colors.Red
            Case SVNG_DATA_MSG
                result = 3  ' Colors.Blue
            Case SVNG_DATA_MSG
                result = 4  ' Colors.Blue

        End Select
        If prmIsDelete = True Then
            result = 5
        End If

        Return result
    End Function

    ''' <summary>
    ''' Stops at the first row that falls past the allowed future window; a list that is Nothing, or
    ''' empty, gives False.
    ''' </summary>
    Public Shared Function IsExistsFutureData(ByVal prmPOCTMasterRec As POCTMng.Common.DataInfPOCTMasterDao.Record) As Boolean
        Dim result As Boolean = False

        If CommonDataUnit.DataList Is Nothing Then
            Return result
        End If

        For i = 0 To CommonDataUnit.DataList.Count - 1
            With CommonDataUnit.DataList(i)

                If GetForeColorFutureDateIndex(.CalcDateValue, .CalcTimeValue, .IsDelete, prmPOCTMasterRec) = 1 Then
                    result = True
                    Exit For
                End If

            End With
        Next


        Return result
    End Function
    ''' <summary>
    ''' Compares text, not dates: yyyyMMdd plus the time string against now plus FutureMinute
    ''' formatted as yyyyMMddHHmm, which orders correctly only when prmTime is a four-digit HHmm.
    ''' For example, with FutureMinute 10 at 09:55, a same-day time "1006" sorts above "…1005" and
    ''' gives 1. The future test is made first, so a deleted future row still gives 1, not 5.
    ''' </summary>
    Public Shared Function GetForeColorFutureDateIndex(ByVal prmDate As DateTime, ByVal prmTime As String, ByVal prmIsDelete As Boolean, ByVal prmPOCTMasterRec As POCTMng.Common.DataInfPOCTMasterDao.Record) As Integer
        Dim result As Integer = 0

        If Common.Text.GetDateYMD(prmDate) & prmTime > Now.AddMinutes(prmPOCTMasterRec.FutureMinute).ToString("yyyyMMddHHmm") Then
            result = 1  ' Colors.Blue
        ElseIf prmIsDelete = True Then
            result = 5
        End If

        Return result
    End Function
    ''' <summary>
    ''' Runs only when the high alert switch is on, and only ever sets the flag to True; a row
    ''' flagged by an earlier call stays flagged even if its value is no longer high.
    ''' </summary>
    Public Sub SetAlertHighValueOver(ByRef rs As POCTDataDao.BGDataUnit.BGDataDetail)
        With rs
            If POCTMasterRec.AlertHighValueOver = "1" Then
                Dim HighValue As String = String.Empty

                If IsHighValue(.PatientId, .GlucoseValue, .TimeZoneId, .CalcTimeValue, HighValue) = True Then
                    .IsAlertHighValueOver = True
                    .AlertHighValue = HighValue
                End If

            End If
        End With
    End Sub
    ''' <summary>
    ''' Same pattern as SetAlertHighValueOver for the low bound: only switches the flag on and
    ''' records the threshold that was applied.
    ''' </summary>
    Public Sub SetAlertLowValueUnder(ByRef rs As POCTDataDao.BGDataUnit.BGDataDetail)
        With rs
            If POCTMasterRec.AlertLowValueUnder = "1" Then
                Dim LowValue As String = String.Empty

                If IsLowValue(.PatientId, .GlucoseValue, .TimeZoneId, .CalcTimeValue, LowValue) = True Then
                    .IsAlertLowValueUnder = True
                    .AlertLowValue = LowValue
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Deletion is allowed by default and withdrawn only for rows in the future window, using the
    ''' cached POCT master's FutureMinute.
    ''' </summary>
    Public Sub SetIsDeleteEnabled(ByRef rs As POCTDataDao.BGDataUnit.BGDataDetail)
        With rs
            .IsDeleteEnabled = True
            If GetForeColorFutureDateIndex(.CalcDateValue, .CalcTimeValue, .IsDelete, POCTMasterRec) = 1 Then
                .IsDeleteEnabled = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' All flags are cleared first, so the result reflects only the current list. Then, for each
    ''' row, the query counts rows with the same patient, date and time whose patient name is not
    ''' the unread text; the row itself is among them, so two or more means a real duplicate. Two
    ''' named rows at the same patient and time are both flagged, but if one of them carries the
    ''' unread name neither is. Cost grows with the square of the row count.
    ''' </summary>
    Public Sub SetAlertSameMeasDatetime(ByRef rs As POCTDataDao.BGDataUnit)

        If POCTMasterRec.AlertSameMeasDatetime = "1" Then
            For i = 0 To rs.DataList.Count - 1
                rs.DataList(i).IsAlertSameMeasDatetime = False
            Next
            For i = 0 To rs.DataList.Count - 1

                Dim val As POCTDataDao.BGDataUnit.BGDataDetail = rs.DataList(i)
                Dim ResultList = From pdl In rs.DataList _
                    Where pdl.PatientId = val.PatientId AndAlso pdl.CalcDateValue = val.CalcDateValue AndAlso pdl.CalcTimeValue = val.CalcTimeValue AndAlso pdl.PatientName <> NO_DATA_MSG _
                    Select pdl
                If ResultList.Count >= 2 Then
                    val.IsAlertSameMeasDatetime = True
                End If
            Next
        End If

    End Sub
#End Region

#Region "データユニットの[測定者マスタ存在フラグ]更新処理"
    ''' <summary>
    ''' For each row not already at EditBtnType OK, the measurer is rechecked against the master (or
    ''' accepted as blank by IsUserIdOk), and then the patient against _PatientDao. When one side
    ''' turns OK and the other side is not NG, NG_OK or NO, the button moves to OK unless it is
    ''' None. The measurer check comes first, so the patient block sees the updated measurer status.
    ''' </summary>
    Public Sub UpdateMeasUserFlg(ByRef DataUnit As POCTDataDao.BGDataUnit)

        Dim IsExists As Boolean = False
        Using clsDataInfMeasUserDao As POCTMng.Common.DataInfMeasUserDao = New POCTMng.Common.DataInfMeasUserDao

        ' データリスト全件数分ループし、
        ' 測定者マスタに登録されているか否か(True/False)をデータユニットにセットする
        For i = 0 To DataUnit.DataList.Count - 1

            With DataUnit.DataList.Item(i)
                If .EditBtnType <> Structures.EditBtnType.OK Then

                    If clsDataInfMeasUserDao.IsExistsMeasUserNameby(.CalcUserId) = True OrElse
                        IsUserIdOk(.CalcUserId) = True Then
                        .MeasUserAuthType = Structures.POCTAuthType.OK
                        .MeasUserName = clsDataInfMeasUserDao.GetMeasUserNameby(.CalcUserId)
                        If .PatientAuthType = Structures.POCTAuthType.NG OrElse
                            .PatientAuthType = Structures.POCTAuthType.NG_OK OrElse
                            .PatientAuthType = Structures.POCTAuthType.NO Then
                        Else
                            If .EditBtnType <> Structures.EditBtnType.None Then
                                .EditBtnType = Structures.EditBtnType.OK
                            End If
                        End If
                    End If
                    If _PatientDao.IsExsitsPatient(.PatientId) = True Then
                        .PatientAuthType = Structures.POCTAuthType.OK
                        .PatientName = _PatientDao.GetPatientName(.PatientId)
                        If .MeasUserAuthType = Structures.POCTAuthType.NG OrElse
                            .MeasUserAuthType = Structures.POCTAuthType.NG_OK OrElse
                            .MeasUserAuthType = Structures.POCTAuthType.NO Then
                        Else
                            If .EditBtnType <> Structures.EditBtnType.None Then
                                .EditBtnType = Structures.EditBtnType.OK
                            End If
                        End If
                    End If
                End If
            End With

            ' The high and low alerts are evaluated for every row, including rows skipped above
            ' because they were already OK.
            Me.SetAlertHighValueOver(DataUnit.DataList.Item(i))
            Me.SetAlertLowValueUnder(DataUnit.DataList.Item(i))

        Next
        End Using

        ' Runs after the loop because it compares rows with each other and needs every row's
        ' patient name settled first.
        SetAlertSameMeasDatetime(DataUnit)

    End Sub
#End Region

    ''' <summary>
    ''' Looks the order up by number. Only when an order date comes back are PatientId (from the
    ''' buffer passed to the DAO) and OrderDate (converted from eight digits) written to the caller,
    ''' so on a miss both ByRef values keep what the caller had.
    ''' </summary>
    Public Sub GetOrderDataFromBarCord(ByVal prmOrderID As String, ByRef PatientId As String, ByVal prmOrderDate As String, ByRef OrderDate As String)

        Using clsDao = New POCTMng.Common.DataOrderDao()
            Dim OrderDateBuf As String
            Dim PatientIdBuf As String = PatientId
            OrderDateBuf = clsDao.GetOrderDatebyOrderNo(prmOrderID, PatientIdBuf)
            If OrderDateBuf <> "" Then
                PatientId = PatientIdBuf
                OrderDate = Common.Text.GetDateByDigit8(OrderDateBuf)
            End If
        End Using

    End Sub

#Region "空白への補填文字列を取得する"
    ''' <summary>
    ''' Falls back to a single space when the master defines no no-read character.
    ''' </summary>
    Private Function GetIdPadStr() As String
        Dim result As String = " "
        If MasterRec.NoReadIdText <> "" Then
            result = MasterRec.NoReadIdText
        End If
        Return result
    End Function
#End Region

#Region "桁数設定値を取得する"
    ''' <summary>
    ''' An empty or "0" setting means "not configured" and gives the default width of 15.
    ''' </summary>
    Private Function GetIdMaxLength() As Integer
        Dim result As Integer = 15
        If MasterRec.IdMaxLength <> "" And MasterRec.IdMaxLength <> "0" Then
            result = CInt(MasterRec.IdMaxLength)
        End If
        Return result
    End Function
#End Region

#Region "先頭ゼロ補填処理"
    ''' <summary>
    ''' Pads only when IdMaxLength is a positive number and zero-padding entry is "1"; with
    ''' IdMaxLength "8", "1234" becomes "00001234", and an ID already eight or more characters long
    ''' is left unchanged.
    ''' </summary>
    Function GetZeroEntryPatientId(ByVal PatientId) As String

        Dim prmPatientId As String = PatientId

        ' マスタの設定値が１以外（１以外：IDの先頭コードを登録しないマスタ設定）ならば通過する
        If MasterRec.IdMaxLength <> "" AndAlso CDbl(MasterRec.IdMaxLength) > 0 And MasterRec.IdZeroPaddingEntry = "1" Then

            ' 読み込んだ値をマスタの設定値分の桁数にし、先頭をゼロパディングする
            prmPatientId = prmPatientId.ToString.PadLeft(CInt(MasterRec.IdMaxLength), "0")

        End If

        Return prmPatientId

    End Function
#End Region

    ''' <summary>
    ''' True when the key character is in the whitelist from GetCheckChar; InStr returns 0 for a
    ''' character that is absent.
    ''' </summary>
    Public Shared Function CheckChar(ByVal prmKeyChar As Char) As Boolean
        Dim cChk As String

        cChk = GetCheckChar()

        If InStr(cChk, CStr(prmKeyChar)) = 0 Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Rebuilt on every call: space and long-vowel mark, half-width digits, letters and symbols,
    ''' then full-width digits, letters and symbols, with each apostrophe form placed last in its
    ''' group as the inline comments require.
    ''' </summary>
    Private Shared Function GetCheckChar() As String

        Dim strChar As String = ""

        strChar = strChar & " ｰ"                                            'スペース、長音

        'ストリングに追加されている文字を大文字、小文字混在で入れてください。
        strChar = strChar & "0123456789"                                    '半角数字
        strChar = strChar & "abcdefghijklmnopqrstuvwxyz"                    '半角小文字英字
        strChar = strChar & "ABCDEFGHIJKLMNOPQRSTUVWXYZ"                    '半角大文字英字
        strChar = strChar & "!#$%&()*+,-./:;<=>?@[\]^_~{|}"            '半角記号　”'”は除く 
        strChar = strChar & "'"                                             '一番最後に"'" という文字を入れる

        strChar = strChar & "０１２３４５６７８９"                          '全角数字
        strChar = strChar & "ａｂｃｄｅｆｇｈｉｊｋｌｍｎｏｐｑｒｓｔｕｖｗｘｙｚ"    '全角小文字英字
        strChar = strChar & "ＡＢＣＤＥＦＧＨＩＪＫＬＭＮＯＰＱＲＳＴＵＶＷＸＹＺ"    '全角大文字英字

        strChar = strChar & "！＃＄％＆()＊＋、－．／:；＜＝＞？＠「￥」～＾＿｛｜｝。「」・"      '全角記号　”’”は除く
        strChar = strChar & "’"                                             '一番最後に"’" という文字を入れる

        Return (strChar)

    End Function

    ''' <summary>
    ''' Does nothing unless auto print is on for this machine. Every non-deleted row is inserted
    ''' under one group number with a running DataSeq, and then the print executable is launched
    ''' once for the whole group.
    ''' </summary>
    Public Sub AutoPrint(ByVal prmPoctDataList As ObservableCollection(Of POCTCalcData))
        If InfPoctEnvRec.AutoPrintFlg <> "1" Then
            Return
        End If

        ' The group number is whatever GetMaxGroupSeqby returns, used unchanged for every row of
        ' this batch and as the print argument.
        Dim GroupSeq As Integer = CInt(mclsDataPoctRpt001Dao.GetMaxGroupSeqby)
        Dim DataSeq As Integer = 0
        For i As Integer = 0 To prmPoctDataList.Count - 1
            Dim tmpDataPoctRpt001 As POCTMng.Common.DataPoctRpt001Dao.DataPoctRpt001 = New POCTMng.Common.DataPoctRpt001Dao.DataPoctRpt001()

            With prmPoctDataList(i)
                '*** 削除する場合は対象にならない ***
                If .IsDelete = True Then
                    ' Skipping before the increment keeps DataSeq contiguous: with three rows
                    ' where the middle one is deleted, the inserted rows get DataSeq 0 and 1.
                    Continue For
                End If

                '*** レコード設定 ***
                tmpDataPoctRpt001.TermId = Environment.MachineName
                tmpDataPoctRpt001.GroupSeq = CStr(GroupSeq)
                tmpDataPoctRpt001.DataSeq = CStr(DataSeq)
                tmpDataPoctRpt001.SerialNo = .SerialNo
                tmpDataPoctRpt001.MeasSeq = .CalcSeq
                tmpDataPoctRpt001.PatientId = .PatientId
                tmpDataPoctRpt001.MeasDay = Common.Text.GetDateYMD(.CalcDate)
                tmpDataPoctRpt001.MeasTime = Common.Text.GetConvertTimeToString(.CalcTime)
                tmpDataPoctRpt001.SaveTz = .TimeZoneId
                tmpDataPoctRpt001.Glucose = CStr(.CalcGlucose)
                tmpDataPoctRpt001.HlFlg = .HLDiv
                tmpDataPoctRpt001.Mark = CStr(.Mark)
                tmpDataPoctRpt001.CauseFlg = .CauseId
                tmpDataPoctRpt001.MeasUserid = .CalcId

                tmpDataPoctRpt001.SensorLotno = .LotNo
                tmpDataPoctRpt001.SendTargetFlg = CStr(.IsSend)
                ' The host-send flag follows IsSend: "0" for rows meant to be sent and "9" for the
                ' rest.
                If .IsSend = True Then
                    tmpDataPoctRpt001.HostsendFlg = CStr(0)
                Else
                    tmpDataPoctRpt001.HostsendFlg = CStr(9)
                End If

            End With

            DataSeq += 1

            '*** データベースに挿入処理実行 ***
            mclsDataPoctRpt001Dao.Insert(tmpDataPoctRpt001)

        Next

        ' Accessの場合、指定しないとレコードが見つからない 
        If My.Application.DB.GetDBType.ToUpper = "ACCESS" Then
            System.Threading.Thread.Sleep(2000)
        End If

        ' DataSeq is still 0 when the list was empty or every row was deleted, so no print is
        ' launched for an empty group.
        If DataSeq <= 0 Then
            Return
        End If

        Dim FileName As String = "PrintMng.exe"

        ' The rows have already been inserted when the executable turns out to be missing; the
        ' user is told and no print runs.
        If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory + FileName) = False Then
            MSGB.ShowInfoMSGBox(System.AppDomain.CurrentDomain.BaseDirectory + FileName & " does not exist.")
            Return
        End If

        Dim StartInfo As New System.Diagnostics.ProcessStartInfo
        StartInfo.FileName = (System.AppDomain.CurrentDomain.BaseDirectory + FileName)
        StartInfo.UseShellExecute = True
        ' Arguments are "D", the group number and the fixed report code "R002", separated by
        ' spaces.
        StartInfo.Arguments = "D" & " " & GroupSeq & " " & "R002"
        System.Diagnostics.Process.Start(StartInfo)

    End Sub

    ''' <summary>
    ''' Keeps this ward's recent-measurer list. It returns early when ward use is off, this machine
    ''' has no location row, the ward ID is negative, or the ID is the initial user. Otherwise an
    ''' unseen measurer is inserted, and when 100 or more entries already exist the entry in
    ''' Records(0) is deleted first.
    ''' </summary>
    Public Sub UpdateReserveMeasUser(ByVal prmMeasUserId As String)

        If POCTMasterRec.ByotoUseKbn <> "1" Then
            Return
        End If

        mInfPoctTermLocationDao.Loadbyp(Environment.MachineName)
        If mInfPoctTermLocationDao.RecordCount = 0 Then
            Return
        End If
        Dim InfPoctTermLocationRec As POCTMng.Common.InfPoctTermLocationDao.Record = mInfPoctTermLocationDao.Records(0)

        'マイナス値の場合は処理しない
        If InfPoctTermLocationRec.ByotoId < 0 Then
            Return
        End If

        '初期ユーザーであればおわり
        If prmMeasUserId = GetInitUserId() Then
            Return
        End If
        mPoctReserveMeasUserDao.Loadbyp(InfPoctTermLocationRec.ByotoId)
        Dim isInsert As Boolean = False
        If mPoctReserveMeasUserDao.RecordCount() > 0 Then
            If mPoctReserveMeasUserDao.IsExists(InfPoctTermLocationRec.ByotoId, prmMeasUserId) = False Then
                isInsert = True
            End If
            'データが100件の場合、古いデータを1件削除する(今入れるのが101件目になるため)
            If isInsert = True Then
                ' The cap applies only when an insert is about to happen, so a measurer already on
                ' the list never causes a deletion.
                If mPoctReserveMeasUserDao.RecordCount >= 100 Then
                    mPoctReserveMeasUserDao.deleteOldRegistDatebyByoto(mPoctReserveMeasUserDao.Records(0))
                End If
            End If
        Else
            isInsert = True
        End If
        If isInsert = True Then
            Dim PoctReserveMeasUser As POCTMng.Common.PoctReserveMeasUserDao.Record = New POCTMng.Common.PoctReserveMeasUserDao.Record()
            PoctReserveMeasUser.ByotoId = InfPoctTermLocationRec.ByotoId
            PoctReserveMeasUser.UserId = prmMeasUserId
            ' The registration date uses the "Date8" format from the application resources, the
            ' same format used for patient dates in PatientInfoUpdate.
            PoctReserveMeasUser.RegistDate = Now.ToString(My.Application.Resources("Date8"))
            mPoctReserveMeasUserDao.Insert(PoctReserveMeasUser)
        End If

    End Sub

    ''' <summary>
    ''' Normalises a read patient ID to the configured width when that is enabled: shorter IDs are
    ''' left-padded with zeros and longer ones keep their rightmost digits, and then leading zeros
    ''' may be stripped. With width 6, "1234" → "001234" and "12345678" → "345678"; with zero
    ''' removal on, "001234" → "1234", and an ID made only of zeros becomes empty.
    ''' </summary>
    Public Function getConvPatientIdDigit(ByVal prmPatientId As String) As String

        Dim tmpPatientId As String = prmPatientId   'パラメータより戻り値を設定（変換する必要がない場合戻す）
        If POCTMasterRec.ReadPatientIdDigitUse <> "1" Then 'ユーザーマスタが変換しないになっている場合、パラメータより値を戻す
            Return tmpPatientId
        End If

        If prmPatientId.Length = 0 Then                     'ユーザーマスタが変換しない、または空文字だったら処理中断
            Return tmpPatientId
        End If

        If POCTMasterRec.ReadPatientIdDigit > tmpPatientId.Length() Then  'パラメータの長さがユーザーマスタの指定桁数より短い
            tmpPatientId = tmpPatientId.ToString.PadLeft(CInt(POCTMasterRec.ReadPatientIdDigit), "0")

        ElseIf POCTMasterRec.ReadPatientIdDigit < tmpPatientId.Length() Then  'パラメータの長さがユーザーマスタの指定桁数より長い
            tmpPatientId = Right(tmpPatientId, CInt(POCTMasterRec.ReadPatientIdDigit))      'パラメータの値をユーザーマスタの指定桁数分で右の文字列をからする

        End If

        If POCTMasterRec.ReadPatientIdPaddingDel = "1" Then             'ユーザーマスタ側に0を削除するが1の場合、0削除処理する
            tmpPatientId = tmpPatientId.TrimStart("0")                  '左詰めの0を削除する
        End If

        Return tmpPatientId

    End Function


    ''' <summary>
    ''' Same width rule as getConvPatientIdDigit for measurer IDs, except that the initial user ID
    ''' is returned untouched so it keeps matching POCTMasterRec.InitUserId.
    ''' </summary>
    Public Function getConvMeasIdDigit(ByVal prmMeasUserId As String) As String

        Dim tmpMeasUserId As String = prmMeasUserId               'パラメータより戻り値を設定（変換する必要がない場合戻す）
        If POCTMasterRec.ReadMeasIdDigitUse <> "1" Then           'ユーザーマスタが変換しないになっている場合、パラメータより値を戻す
            Return tmpMeasUserId
        End If

        If prmMeasUserId.Length = 0 Then                     'ユーザーマスタが変換しない、または空文字だったら処理中断
            Return tmpMeasUserId
        End If

        If tmpMeasUserId = GetInitUserId() Then
            Return tmpMeasUserId
        End If

        If POCTMasterRec.ReadMeasIdDigit > tmpMeasUserId.Length() Then  'パラメータの長さがユーザーマスタの指定桁数より短い
            tmpMeasUserId = tmpMeasUserId.ToString.PadLeft(CInt(POCTMasterRec.ReadMeasIdDigit), "0")
        ElseIf POCTMasterRec.ReadMeasIdDigit < tmpMeasUserId.Length() Then  'パラメータの長さがユーザーマスタの指定桁数より長い
            tmpMeasUserId = Right(tmpMeasUserId, CInt(POCTMasterRec.ReadMeasIdDigit))      'パラメータの値をユーザーマスタの指定桁数分で右の文字列をからする
        End If

        If POCTMasterRec.ReadMeasIdPaddingDel = "1" Then             'ユーザーマスタ側に0を削除するが1の場合、0削除処理する
            tmpMeasUserId = tmpMeasUserId.TrimStart("0")                  '左詰めの0を削除する
        End If

        Return tmpMeasUserId

    End Function

    ''' --- <summary>
    ''' マスタとしてささない測定者の情報を測定者マスタに登録する
    ''' </summary>
    ''' --- <param name="prmLastAccessDatetime"></param>
    ''' --- <returns></returns>
    ''' --- <remarks></remarks>
    Public Function RegistByUserId(ByVal prmUserID As String, ByVal prmLastAccessDatetime As String) As Boolean

        Dim ret As Boolean = False

        Try

            '★測定データに設定されているが、マスタに登録されていないデータをマスタに出力する
            If _MeasUserDao.IsExistsMeasUserNameby(prmUserID) = False Then
                Dim rcdmeasuser As POCTMng.Common.DataInfMeasUserDao.Record = New POCTMng.Common.DataInfMeasUserDao.Record

                rcdmeasuser.UserId = prmUserID                          '測定者ID
                rcdmeasuser.UserName = NO_USER_NAME                    '測定者名
                rcdmeasuser.UserKananame = NO_USER_KANANAME            '測定者かな名
                rcdmeasuser.UseStartDate = "00000000"                   '使用開始年月日
                rcdmeasuser.UseEndDate = "99999999"                     '使用終了年月日
                rcdmeasuser.UserType = ""                               '測定者区分
                rcdmeasuser.UpdateDate = Now.ToString("yyyyMMdd")       '更新日時
                rcdmeasuser.LastAccessDatetime = prmLastAccessDatetime              '最終アクセス日時

                '【一般】カルテ連携する の場合
                If MasterRec.PatientInfoLink = "1" Then
                    Using InfKarteOptionDao As New POCTMng.Common.DataInfKarteOptionDao()
                    InfKarteOptionDao.LoadByTemId(Environment.MachineName)
                    Dim DBCommonKarte As New POCTMng.Common.DBCommonKarte()
                    Try
                        DBCommonKarte.Connect(InfKarteOptionDao.GetRecord())
                        Using dao = New POCTMng.Common.DataKartePatientInfMeasUserDao(DBCommonKarte)
                            If dao.isExistTable = True Then
                                ' The name returned here is not used; the record count and fields
                                ' read next come from dao after this call.
                                dao.GetMeasUserNameby(prmUserID)

                                If dao.GetRecordCount > 0 Then

                                    rcdmeasuser.UserId = prmUserID                                      '測定者ID
                                    rcdmeasuser.UserName = dao.GetRecord(0).UserName                        '測定者名
                                    rcdmeasuser.UserKananame = dao.GetRecord(0).UserKananame                '測定者かな名
                                    rcdmeasuser.UseStartDate = dao.GetRecord(0).UseStartDate                '使用開始年月日
                                    rcdmeasuser.UseEndDate = dao.GetRecord(0).UseEndDate                    '使用終了年月日
                                    rcdmeasuser.UserType = dao.GetRecord(0).UserType                        '測定者区分

                                End If
                            End If
                        End Using
                    Finally
                        DBCommonKarte.Disconnect()
                    End Try
                    End Using
                End If

                _MeasUserDao.SetRecord(rcdmeasuser)
                ret = _MeasUserDao.Regist()

                If ret = False Then
                    Return False
                End If
            Else
                Return True
            End If
            Return ret

        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            Return False

        End Try

    End Function


    ''' --- <summary>
    ''' マスタとしてささない測定者の情報を測定者マスタに登録/更新する
    ''' </summary>
    ''' --- <param name="prmLastAccessDatetime"></param>
    ''' --- <returns></returns>
    ''' --- <remarks></remarks>
    Public Function RegistUpdByUserId(ByVal prmUserID As String, ByVal prmLastAccessDatetime As String) As Boolean

        Dim ret As Boolean = False

        Try
            '★測定データに設定されているが、マスタに登録されていないデータをマスタに出力する
            Dim rcdmeasuser As POCTMng.Common.DataInfMeasUserDao.Record = New POCTMng.Common.DataInfMeasUserDao.Record

            rcdmeasuser.UserId = prmUserID                          '測定者ID
            rcdmeasuser.UserName = NO_USER_NAME                    '測定者名
            rcdmeasuser.UserKananame = NO_USER_KANANAME            '測定者かな名
            rcdmeasuser.UseStartDate = "00000000"                   '使用開始年月日
            rcdmeasuser.UseEndDate = "99999999"                     '使用終了年月日
            rcdmeasuser.UserType = ""                               '測定者区分
            rcdmeasuser.UpdateDate = Now.ToString("yyyyMMdd")       '更新日時
            rcdmeasuser.LastAccessDatetime = prmLastAccessDatetime              '最終アクセス日時

            If prmUserID = POCTMasterRec.InitUserId Then

                rcdmeasuser.UserName = POCTMasterRec.InitUserId  '初期ユーザー用

            End If


            ' リザルトテーブル上の最新レコードを持つ測定者マスタのレコードを取得する
            Using clsDao = New POCTMng.Common.DataInfMeasUserDao()
                clsDao.Loadby(prmUserID)
                If clsDao.GetDataCount > 0 Then

                    ' 測定者マスタ更新レコードに値をセット
                    ' ユーザーID(主キー)は検索条件と同様の為セットする必要なし
                    With clsDao.GetRecord(0)

                        rcdmeasuser.UserId = prmUserID
                        rcdmeasuser.UserName = .UserName
                        rcdmeasuser.UserKananame = .UserKananame
                        rcdmeasuser.UseStartDate = .UseStartDate
                        rcdmeasuser.UseEndDate = .UseEndDate
                        rcdmeasuser.UserType = .UserType
                        ' An empty access time keeps the stored one, so a plain refresh does not
                        ' erase the last access record.
                        If prmLastAccessDatetime = String.Empty Then
                            rcdmeasuser.LastAccessDatetime = .LastAccessDatetime

                        End If
                    End With

                End If
            End Using

            '【一般】カルテ連携する の場合
            If MasterRec.PatientInfoLink = "1" Then
                Using InfKarteOptionDao As New POCTMng.Common.DataInfKarteOptionDao()
                InfKarteOptionDao.LoadByTemId(Environment.MachineName)
                Dim DBCommonKarte As New POCTMng.Common.DBCommonKarte()
                Try
                    DBCommonKarte.Connect(InfKarteOptionDao.GetRecord())
                    Using dao = New POCTMng.Common.DataKartePatientInfMeasUserDao(DBCommonKarte)
                        If dao.isExistTable = True Then
                            dao.GetMeasUserNameby(prmUserID)
                            If dao.GetRecordCount > 0 Then
                                With dao.GetRecord(0)

                                    rcdmeasuser.UserId = prmUserID                      '測定者ID
                                    rcdmeasuser.UserName = .UserName                        '測定者名
                                    rcdmeasuser.UserKananame = .UserKananame                '測定者かな名
                                    rcdmeasuser.UseStartDate = .UseStartDate                '使用開始年月日
                                    rcdmeasuser.UseEndDate = .UseEndDate                    '使用終了年月日
                                    rcdmeasuser.UserType = .UserType                        '測定者区分

                                End With
                            End If
                        End If
                    End Using
                Catch ex As Exception

                    LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
                    Common.Log.AddErrLog(ex, "")
                    Return False

                Finally
                    DBCommonKarte.Disconnect()
                End Try
                End Using
            End If

            _MeasUserDao.SetRecord(rcdmeasuser)
            Return _MeasUserDao.Regist()

        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            Return False

        End Try

    End Function

    '患者登録されていないデータを取り込み時に自動登録する
#Region "PatientDao"
    ''' <summary>
    ''' Placeholder patient record, overwritten field by field from the first chart record when
    ''' chart linking is on and the patient is found there; LastAccessDateTime is set only in that
    ''' found case.
    ''' </summary>
    Private Function GetPatientInfo(ByVal prmPatientId As String) As DataPatientDao.DataPatient
        Dim ret As DataPatientDao.DataPatient = New DataPatientDao.DataPatient

        ret.PatientID = prmPatientId
        ret.PatientNm = NO_USER_NAME
        ret.NameKana = NO_USER_KANANAME
        ret.NameKanji = NO_USER_NAME
        ret.SaveDateTime = POCTMng.Common.Text.GetNow_yyyyMMddHHmmss()
        ret.CardSerial = "0"
        ret.MeterCode = ""

        'カルテ連携するの場合
        If MasterRec.PatientInfoLink = "1" Then
            Using clsInfKarteOptionDao As New POCTMng.Common.DataInfKarteOptionDao()
            clsInfKarteOptionDao.LoadByTemId(Environment.MachineName)

            Dim mstrKnjDbPath As String = clsInfKarteOptionDao.GetRecord.KnjDbPath
            Dim mstrKnjTblName As String = clsInfKarteOptionDao.GetRecord.KnjTblName

            Dim m_clsDBCommonKarte As POCTMng.Common.DBCommonKarte = New POCTMng.Common.DBCommonKarte()
            Try
                ''カルテのDB接続
                m_clsDBCommonKarte.Connect(clsInfKarteOptionDao.GetRecord())

                Using clsDao = New POCTMng.Common.DataKartePatientDao(m_clsDBCommonKarte, mstrKnjTblName)
                    '瘤者IDに一致するデータを取得する
                    clsDao.LoadByPatientId(prmPatientId)

                    If clsDao.GetRecordCount = 0 Then
                    Else
                        ret.PatientNm = clsDao.GetRecord(0).NameKanji
                        ret.NameKana = clsDao.GetRecord(0).NameKana
                        ret.NameKanji = clsDao.GetRecord(0).NameKanji
                        ret.Seibetu = clsDao.GetRecord(0).Seibetu
                        ret.Birthday = clsDao.GetRecord(0).Birthday
                        ret.NyuinDate = clsDao.GetRecord(0).NyuinDate
                        ret.TaiinDate = clsDao.GetRecord(0).TaiinDate
                        ret.ByotoCode = clsDao.GetRecord(0).ByotoCode
                        ret.RoomNo = clsDao.GetRecord(0).RoomNo
                        ret.LastAccessDateTime = ret.SaveDateTime

                    End If
                End Using
            Finally
                m_clsDBCommonKarte.Disconnect()
            End Try
            End Using


        End If

        Return ret

    End Function
#End Region

#Region "ConfigDao"
    ''' <summary>
    ''' One default config row for the patient: fixed seven-character day-group masks, all three
    ''' normal maxima copied from NormalMax1 and all three minima from NormalMin1, so per-slot
    ''' master values other than the first are not used here.
    ''' </summary>
    Public Function GetConfigInfo(ByVal prmPatientID As String) As List(Of POCTMng.Common.DataConfigDao.DataConfig)
        Dim ret As List(Of DataConfigDao.DataConfig) = New List(Of DataConfigDao.DataConfig)

        '【一般】のマスタをDataConfigにコピー
        With MasterRec

            Dim Record As DataConfigDao.DataConfig = New DataConfigDao.DataConfig

            With Record
                .PatientID = prmPatientID

                .DispYoubiGr1 = "1111100"
                .DispYoubiGr2 = "0000011"

                .NormalMax1 = MasterRec.NormalMax1
                .NormalMax2 = MasterRec.NormalMax1
                .NormalMax3 = MasterRec.NormalMax1
                .NormalMin1 = MasterRec.NormalMin1
                .NormalMin2 = MasterRec.NormalMin1
                .NormalMin3 = MasterRec.NormalMin1
                .NormalSyokugo = "0"
            End With

            ret.Add(Record)

        End With

        Return ret
    End Function

#End Region

#Region "TimeZoneDao"
    ''' <summary>
    ''' Produces the same eight-zone mapping as GetInitTimeZone, wrapped in a list for SetRecord;
    ''' the two must stay aligned.
    ''' </summary>
    Public Function GetTimezoneInfo(ByVal prmPatientID As String) As List(Of DataTimeZoneDao.TimeZone)
        Dim ret As List(Of DataTimeZoneDao.TimeZone) = New List(Of DataTimeZoneDao.TimeZone)

        With MasterRec

            Dim Record As DataTimeZoneDao.TimeZone = New DataTimeZoneDao.TimeZone()

            Record.PatientID = prmPatientID
            Record.Zone01 = .TzTime1_0
            Record.Zone02 = .TzTime2_0
            Record.Zone03 = .TzTime1_1
            Record.Zone04 = .TzTime2_1
            Record.Zone05 = .TzTime1_2
            Record.Zone06 = .TzTime2_2
            Record.Zone07 = .TzTime1_3
            Record.Zone08 = .TzTime1_4

            ret.Add(Record)

        End With

        Return ret
    End Function

#End Region

#Region "RegistPatientInfo"
    ''' <summary>
    ''' An unread patient ID is not registered and counts as success. Otherwise the patient, config
    ''' and time-zone defaults are registered in that order; an exception at any step is logged and
    ''' gives False, and this method does not roll back steps that already ran.
    ''' </summary>
    Public Function RegistPatientInfo(ByVal prmPatientID As String, ByVal prmLastAccessDateTime As String) As Boolean

        Dim ret As Boolean = False

        Try
            If IsPatientIdNoread(prmPatientID) = True Then
                Return True
            End If

            'Patientに瘤者ID含めデフォルト値をRegist
            Dim listPatient As List(Of DataPatientDao.DataPatient) = New List(Of DataPatientDao.DataPatient)
            listPatient.Add(GetPatientInfo(prmPatientID))
            _PatientDao.SetRecord(listPatient)
            _PatientDao.SetLastAccessDateTime(prmLastAccessDateTime)
            _PatientDao.Regist()

            'Configに瘤者ID含めデフォルト値をRegist
            Using clsDao = New POCTMng.Common.DataConfigDao

                Dim ListDefaultConfig As List(Of POCTMng.Common.DataConfigDao.DataConfig) = GetConfigInfo(prmPatientID)

                clsDao.SetRecord(ListDefaultConfig)
                clsDao.Regist()
            End Using

            'TimeZoneに瘤者ID含めデフォルト値をRegist
            Dim ListDefaultTimezone As List(Of POCTMng.Common.DataTimeZoneDao.TimeZone) = GetTimezoneInfo(prmPatientID)
            _TimeZoneDao.SetRecord(ListDefaultTimezone)
            _TimeZoneDao.Regist()

            ret = True

        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            Return False

        End Try

        Return ret

    End Function
#End Region

#Region "GetNormalPrintStartDate"
    Public Function GetNormalPrintStartDate(ByRef _StartDate As String, ByRef _EndDate As String, ByVal prmPatientID As String) As String
        Dim result As String = ""
        Dim tmpTermDiv As Structures.TermDiv
        Dim PatientRec As POCTMng.Common.DataPatientDao.DataPatient

        ' Any analysis-period setting other than "9" derives the start from the end date (eight
        ' digits, converted to a Date) through the master DAO; "9" uses the patient's last meter
        ' date, or the caller's start date when none is recorded.
        If MasterRec.KaisekiKikan <> "9" Then
            result = clsDataMasterDao.GetStartDateByKaisekiKikan(CDate(Common.Text.GetDateByDigit8(_EndDate))).ToString(My.Application.Resources("Date8"))
        Else
            tmpTermDiv = Structures.TermDiv.Day
            ' The patient DAO is loaded only when it is empty or holds another patient, so a
            ' record it already holds for this patient is used as it is.
            If _PatientDao.GetRecordCount = 0 OrElse _PatientDao.GetRecord(0).PatientID <> prmPatientID Then
                _PatientDao.LoadByPatientId(prmPatientID)
            End If
            PatientRec = _PatientDao.GetRecord(0)
            If PatientRec.LastMeterDate <> "" Then
                result = PatientRec.LastMeterDate
            Else
                result = _StartDate
            End If
        End If

        Return result
    End Function
#End Region

#Region "PatientInfoUpdate"
    ''' <summary>
    ''' When the patient exists, it fills in the last-measurement fields, saves them and records a
    ''' visit; an unknown patient changes nothing and still returns True. Any exception is logged
    ''' and gives False.
    ''' </summary>
    Public Function PatientInfoUpdate(ByVal prmPatientID As String, ByVal FirstCalcDate As String, ByVal LastCalcDate As String, ByVal LastCalcTime As String, ByVal LastCalcSeq As String) As Boolean

        Dim ret As Boolean = False
        Try
            _PatientDao.LoadByPatientId(prmPatientID)

            If _PatientDao.GetRecordCount > 0 Then

                Dim listPatient As List(Of DataPatientDao.DataPatient) = New List(Of DataPatientDao.DataPatient)

                '最終計測日、終了日時
                listPatient.Add(_PatientDao.GetRecord(0))
                listPatient(0).LastMeterCode = "PG7320"                     ' Poctの機器コードはPG7320固定
                ' The prior last-measurement date from the result table takes into account the
                ' master's switches for including temperature-error, control and deleted data.
                Dim PriorCalcdate As String = Me.HinkaiDao.GetLastCalcData(listPatient.Item(0).PatientID, MasterRec.TempErrUseFlg, MasterRec.ControlUseFlg, MasterRec.DeleteUseFlg)

                ' Plain string comparison, so it orders correctly only while both values use the
                ' same fixed-width date format; the stored value is raised, never lowered.
                If listPatient(0).LastMeasDate < PriorCalcdate Then
                    listPatient(0).LastMeasDate = PriorCalcdate
                End If

                ' The incoming dates are parsed with CDate and re-emitted in the resource "Date8"
                ' format, so the caller may pass any format CDate accepts.
                listPatient(0).LastMeasStDate = CDate(FirstCalcDate).ToString(My.Application.Resources("Date8"))    '計測開始年月日
                listPatient(0).LastMeterDate = CDate(LastCalcDate).ToString(My.Application.Resources("Date8"))     '最終測定日
                listPatient(0).LastMeterTime = POCTMng.Common.Text.GetConvertTimeToString(LastCalcTime)         '最終測定時刻
                listPatient(0).LastMeasSeq = LastCalcSeq           '最終測定追番
                _PatientDao.SetRecord(listPatient)
                _PatientDao.Update()

                Using clsDao = New VisitHistMng
                    clsDao.RegistVisit(listPatient(0).PatientID)
                End Using

            End If

            ret = True

        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            Return False

        End Try

        Return ret

    End Function
#End Region

    Public Shared Sub WindowClose()
        ' SingleOrDefault gives Nothing when no window of the application is active, and in that
        ' case nothing is closed.
        Dim MainWin As System.Windows.Window = System.Windows.Application.Current.Windows.OfType(Of System.Windows.Window)().SingleOrDefault(AddressOf IsActiveWindow)
        ' アクティブな画面を閉じる
        If MainWin IsNot Nothing Then
            MainWin.Close()
        End If
    End Sub

    ''' <summary>
    ''' アクティブな画面か
    ''' </summary>
    ''' <remarks>A method, not a lambda: the class's shared lambda cache would then hold a WPF type, and none of
    ''' POCTCommon's queries could load where WPF can't (the tests under Mono).</remarks>
    Private Shared Function IsActiveWindow(ByVal w As System.Windows.Window) As Boolean
        Return w.IsActive
    End Function

    ''' <summary>
    ''' Normalises both "" and "0" to "0", the value that GetTimeZoneID treats as "not assigned".
    ''' </summary>
    Public Shared Function SetTimeZoneId(ByVal prmTimeZone As String) As String

        If prmTimeZone = "" Or prmTimeZone = "0" Then
            Return CStr(0)
        End If

        Return prmTimeZone

    End Function
    ''' <summary>
    ''' Zone "0" shows the resource name for "no zone"; any other value is converted to an integer
    ''' and resolved to its short name.
    ''' </summary>
    Public Shared Function SetTimeZoneName(ByVal prmTimeZone As String) As String

        If prmTimeZone = "0" Then
            Return CStr(My.Application.Resources("Tz0Name"))
        End If

        Return POCTMng.Common.DataTimeZoneDao.GetTimezoneShortNameByID(CInt(prmTimeZone))

    End Function

    ''' <summary>
    ''' Opens the patient search window on the trimmed ID and writes back the chosen ID and name
    ''' only when the ID changed; an unchanged ID leaves the caller's name as it was.
    ''' </summary>
    Public Sub SearchPatientUser(ByRef PatientId As String, ByRef PatientName As String)
        Dim strPatientId As String = Trim(PatientId)
        ' 患者検索画面へ移動する
        Dim ken_disp As New PatientSearch.MainWindow()
        ken_disp.Display(strPatientId)

        If strPatientId <> ken_disp.PatientId Then
            PatientId = ken_disp.PatientId
            PatientName = ken_disp.PatientName
        End If

    End Sub

    ''' <summary>
    ''' After the registration window, a changed ID updates both ID and name, while the same ID with
    ''' a changed name updates only the name.
    ''' </summary>
    Public Sub RegistPatientUser(ByRef PatientId As String, ByRef PatientName As String)

        Dim strPatientId As String = Trim(PatientId)
        Dim strPatientName As String = PatientName
        ' 患者登録画面へ移動する
        Dim reg_disp As New PatientRegist.MainWindow()
        reg_disp.Display(strPatientId)

        If strPatientId <> reg_disp.PatientId Then
            PatientId = reg_disp.PatientId
            PatientName = reg_disp.PatientName
        ElseIf strPatientName <> reg_disp.PatientName Then
            PatientName = reg_disp.PatientName
        End If


    End Sub

    ''' <summary>
    ''' Wraps the cached initial user ID so that a failure reading it gives "" instead of an
    ''' exception; getConvMeasIdDigit and UpdateReserveMeasUser compare IDs against this value.
    ''' </summary>
    Public Function GetInitUserId() As String
        Dim ret As String
        Try
            ret = POCTMasterRec.InitUserId

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            ret = ""
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' True only when measurer authentication is off and the ID is blank, so a blank measurer is
    ''' accepted only in that mode; UpdateMeasUserFlg uses it to promote such rows to OK.
    ''' </summary>
    Public Function IsUserIdOk(ByVal prmUserId As String) As Boolean
        Dim ret As Boolean

        Try
            If POCTMasterRec.MeasUserAuthKbn <> "1" Then
                If Trim(prmUserId) = "" Then
                    ret = True
                    Return ret
                End If

            End If
            ret = False

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            ret = False
        End Try
        Return ret
    End Function

#Region "NGメニュー実行可否チェック"


    ''' <summary>
    ''' The NG menu is offered only when both measurer authentication and measurer name check are
    ''' "1".
    ''' </summary>
    Public Function IsCheckNGData() As Boolean

        Try
            ' パラメーター(初期化)
            Dim ret As Boolean = False

            '*****NGメニューチェック処理開始*****
            If POCTMasterRec.MeasUserAuthKbn = "1" AndAlso POCTMasterRec.MeasNameCheckKbn = "1" Then
                ret = True
            End If

            Return ret

        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            Return False

        End Try

    End Function

#End Region

    Public Function IsPatientNameCheckKbn() As Boolean

        Try
            ' パラメーター(初期化)
            Dim ret As Boolean = False

            If POCTMasterRec.PatientNameCheckKbn = "1" Then
                ret = True
            End If

            Return ret

        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            Return False

        End Try
    End Function

    ''' --- <summary>
    ''' INF_POCT_SENDTERMにデータを登録する
    ''' </summary>
    ''' --- <param name="prmProductCode"></param>
    ''' --- <param name="prmSerialNo"></param>
    ''' --- <param name="prmMeasDay"></param>
    ''' --- <param name="prmMeasTime"></param>
    ''' --- <param name="prmMeasSeq"></param>
    ''' --- <returns></returns>
    ''' --- <remarks></remarks>
    Public Function RegistInfPoctSendTermRec(ByVal prmProductCode As String, ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String) As Boolean

        Dim ret As Boolean = False

        Try

            Dim clsDataInfPoctSendTermRec As POCTMng.Common.InfPoctSendTermDao.Record = New POCTMng.Common.InfPoctSendTermDao.Record

            clsDataInfPoctSendTermRec.TypeCode = prmProductCode                                 '機器コード
            clsDataInfPoctSendTermRec.SerialNo = prmSerialNo                                    '機器連番
            clsDataInfPoctSendTermRec.MeasDay = prmMeasDay                                      '測定年月日
            clsDataInfPoctSendTermRec.MeasTime = prmMeasTime                                    '測定時刻
            clsDataInfPoctSendTermRec.MeasSeq = prmMeasSeq                                      '測定追番
            clsDataInfPoctSendTermRec.TermId = Environment.MachineName                          '装置ID
            clsDataInfPoctSendTermRec.RegistDate = Now.ToString("yyyyMMddHHmmss")               '登録日時
            clsDataInfPoctSendTermRec.UpdateDate = clsDataInfPoctSendTermRec.RegistDate         '更新日時

            ret = _InfPoctSendTermDao.Regist(clsDataInfPoctSendTermRec)

        Catch ex As Exception

            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")

        End Try

        Return ret

    End Function
    ''' <summary>
    ''' Overwrites each row's flag (unlike the high/low setters, which only switch it on), so rows
    ''' that no longer share an order number are cleared; the comparison makes the cost grow with
    ''' the square of the row count.
    ''' </summary>
    Public Sub SetAlertSameOrder(ByRef rs As POCTDataDao.BGDataUnit)

        If POCTMasterRec.AlertSameOrder = "1" Then
            For i = 0 To rs.DataList.Count - 1
                With rs.DataList(i)
                    .IsAlertSameOrder = IsExistsAlertSameOrder(rs, .OrderNo)
                End With
            Next
        End If

    End Sub
    ''' <summary>
    ''' The count includes the row itself, so more than one match means a duplicate; unread order
    ''' numbers never count. Two rows with the same readable number are both flagged, while two
    ''' blank or unread rows are not.
    ''' </summary>
    Private Function IsExistsAlertSameOrder(ByVal prmBGDataDetail As POCTDataDao.BGDataUnit, ByVal prmOrderNo As String) As Boolean
        Dim result As Boolean = False
        Dim SameOrderCount As Integer = 0

        If POCTMasterRec.AlertSameOrder = "1" Then
            For i = 0 To prmBGDataDetail.DataList.Count - 1
                With prmBGDataDetail.DataList(i)
                    If .OrderNo = prmOrderNo AndAlso IsOrderNoNoread(prmOrderNo) = False Then
                        SameOrderCount += 1
                    End If
                End With
            Next

            If SameOrderCount > 1 Then
                result = True
            End If

        End If

        Return result
    End Function

    Public Sub SetAlertComplateOrder(ByRef rs As POCTDataDao.BGDataUnit.BGDataDetail)
        With rs
            .IsAlertComplateOrder = IsExistsAlertComplateOrder(.OrderNo, .OrderDate, .CalcDateValue, .CalcTimeValue, .GlucoseValue)
        End With
    End Sub
    ''' <summary>
    ''' With the alert on, it normalises the dates and time, then asks the order table how this
    ''' number and date were entered. For the two "completed" entry kinds it raises the alert unless
    ''' the result table already holds this measurement under the order key, in which case the
    ''' measurement is the one that completed the order and the early Exit returns False.
    ''' </summary>
    Public Function IsExistsAlertComplateOrder(ByVal prmOrderNo As String, ByVal prmOrderDate As String, ByVal prmCalcDateValue As String, ByVal prmCalcTimeValue As String, ByVal prmGlucoseValue As String) As Boolean
        Dim ret As Boolean = False
        If POCTMasterRec.AlertComplateOrder = "1" Then
            prmOrderDate = Common.Text.GetDateFormat8By10(prmOrderDate)
            prmCalcDateValue = Common.Text.GetDateFormat8By10(prmCalcDateValue)

            '時刻を1桁の場合、0を補填する
            If prmCalcTimeValue.Length = 5 Then
                prmCalcTimeValue = Common.Text.GetConvertTimeToString(prmCalcTimeValue)
            End If

            Select Case mDataOrderDao.GetOrderEntryDiv(prmOrderNo, prmOrderDate)
                Case POCTMng.Common.DataOrderDao.OrderEntryDiv.OrderNoDate_Complete_OK,
                        POCTMng.Common.DataOrderDao.OrderEntryDiv.OrderNo_Complete_NG_Nai

                    If HinkaiDao.IsExistsHinkaiByOrderkey(prmOrderNo, prmCalcDateValue, prmCalcTimeValue, prmGlucoseValue) = True Then
                        Exit Function
                    End If

                    ret = True

            End Select
        End If

        Return ret
    End Function
    Public Sub SetAlertOtherMeasDate(ByRef rs As POCTDataDao.BGDataUnit.BGDataDetail)

        With rs
            .IsAlertOtherMeasDate = IsExistsAlertOtherMeasDate(.OrderNo, .OrderDate, .CalcDateValue)
        End With

    End Sub

    ''' <summary>
    ''' Decides on the order entry kind: a match on order number alone (either NG variant) raises
    ''' the alert at once; a number-and-date match compares the measurement date's yyyyMMdd with the
    ''' eight-digit order date; any other kind gives no alert.
    ''' </summary>
    Public Function IsExistsAlertOtherMeasDate(ByVal prmOrderNo As String, ByVal prmOrderDate As String, ByVal prmCalcDateValue As String) As Boolean

        Dim ret As Boolean = False

        If POCTMasterRec.AlertOtherMeasDate = "1" Then

            Select Case mDataOrderDao.GetOrderEntryDiv(prmOrderNo, prmOrderDate)
                Case POCTMng.Common.DataOrderDao.OrderEntryDiv.OrderNo_Complete_NG_Nai,
                     POCTMng.Common.DataOrderDao.OrderEntryDiv.OrderNo_Complete_NG_Aru
                    '測定日付が変わったから日付アラートだけなる
                    ret = True
                    Exit Function

                Case POCTMng.Common.DataOrderDao.OrderEntryDiv.OrderNoDate_Complete_NG,
                        POCTMng.Common.DataOrderDao.OrderEntryDiv.OrderNoDate_Complete_OK

                    '日付は一緒だから測定日付はDetail取得ように
                Case Else
                    Exit Function
            End Select
            '測定日付が違うと日付アラートがなる
            If Common.Text.GetDateYMD(CDate(prmCalcDateValue)) <> Common.Text.GetDateFormat8By10(prmOrderDate) Then
                ret = True
            End If

        End If

        Return ret

    End Function
    ''' <summary>
    ''' Reads the order-unregistered chart-send setting into the shared flag; a missing "1" or any
    ''' exception leaves it False.
    ''' </summary>
    Private Sub SetIsOrderNoregistKarteSendOn()

        Try
            Using clsDataInfPOCTMasterDao As POCTMng.Common.DataInfPOCTMasterDao = New POCTMng.Common.DataInfPOCTMasterDao()
                If clsDataInfPOCTMasterDao.GetOrderNoregistKarteSend() = "1" Then
                    IsOrderNoregistKarteSendOn = True
                    Exit Sub
                End If
            End Using
            IsOrderNoregistKarteSendOn = False

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
            IsOrderNoregistKarteSendOn = False
        End Try

    End Sub
    ''' <summary>
    ''' Order-mode counterpart of IsAutoOpenForConfirm: rows count through IsErrorBGDataUnitOrder
    ''' and the measurer status only, and patient status plays no part. It returns True only when no
    ''' row counted.
    ''' </summary>
    Public Function IsAutoOpenForConfirmOrder(ByRef refPoctDataDao As POCTDataDao.BGDataUnit, ByVal prmPOCTMasterRec As POCTMng.Common.DataInfPOCTMasterDao.Record) As Boolean
        Dim ret As Boolean = False
        Dim ErrorCount As Integer = 0

        For i = 0 To refPoctDataDao.DataList.Count - 1
            With refPoctDataDao.DataList(i)

                If IsErrorBGDataUnitOrder(refPoctDataDao.DataList(i)) = True Then
                    ErrorCount += 1
                    .IsAddPoctUnregist = True
                End If

                Select Case .MeasUserAuthType
                    Case Structures.POCTAuthType.NG, Structures.POCTAuthType.OK_NG
                        If POCTMasterRec.MeasUserAuthKbn = "1" Then
                            ErrorCount += 1
                            .IsAddPoctUnregist = True
                        End If
                    Case Structures.POCTAuthType.NO
                        If prmPOCTMasterRec.MeasUserAuthKbn = "1" Then
                            ErrorCount += 1
                            .IsAddPoctUnregist = True
                        End If
                End Select
            End With
        Next
        If ErrorCount = 0 Then
            ret = True
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Any mark, Hi/Lo, alert-flag or order-unread condition makes the row an error. The final
    ''' check overrides all of them, so a measurement already stored in the result table under its
    ''' order key is never an error.
    ''' </summary>
    Public Function IsErrorBGDataUnitOrder(ByVal prmBGDataDetail As POCTDataDao.BGDataUnit.BGDataDetail) As Boolean
        Dim ret As Boolean = False

        With prmBGDataDetail
            Select Case .Mark
                Case POCTMng.Structures.MarkDiv.Control, POCTMng.Structures.MarkDiv.Delete, POCTMng.Structures.MarkDiv.TmpErr
                    If POCTMasterRec.AbnormalDataAlert = "1" Then
                        ret = True
                    End If
            End Select

            Select Case .HiLoDiv
                Case "H", "L"
                    If POCTMasterRec.HiloDataAlert = "1" Then
                        ret = True
                    End If
            End Select
            If .IsAlertSameMeasDatetime Then
                ret = True
            End If
            If .IsAlertHighValueOver Then
                ret = True
            End If
            If .IsAlertLowValueUnder Then
                ret = True
            End If
            If .IsAlertSameOrder Then
                ret = True
            End If
            If .IsAlertComplateOrder Then
                ret = True
            End If
            If .IsAlertOtherMeasDate Then
                ret = True
            End If
            If .OrderUnreadFlg = 1 Then
                ret = True
            End If
            ' This runs last on purpose: if it ran earlier, a later True assignment would undo it.
            If IsExistsKeyDataHinkaiOrder(.OrderNo, .CalcDateValue, .CalcTimeValue, .GlucoseValue) = True Then
                ret = False
            End If


        End With

        Return ret
    End Function
    ''' <summary>
    ''' Order-mode version of PoctViewOpen with the same pre-open check and DataContext write-back.
    ''' </summary>
    Public Sub OrderViewOpen()

        If IsCheckbeforeViewOpen() Then
            Dim dataView As New OrderDataView(DisplayMode)
            With dataView
                .DataContext = CommonDataUnit
                .ShowDialog()
                CommonDataUnit = .DataContext
            End With
        End If

    End Sub

    ''' <summary>
    ''' Future-dated data are handled first and skip the abnormal-data check. Otherwise
    ''' GetNotNormalDataCount's 1/2/3 code is matched against the abnormal and Hi/Lo alert switches,
    ''' and when a matching switch is on, opening depends on the user's answer to the warning.
    ''' </summary>
    Private Function IsCheckbeforeViewOpen()
        Dim result As Boolean = False
        Dim IsResultNoType As Boolean = False
        If IsExistsFutureData(POCTMasterRec) = True Then
            If MsgBox("Data with future measurement date is included.", MsgBoxStyle.SystemModal, My.Application.Resources("POCTMngTitle")) = vbOK Then
                result = True
            End If
        Else
            Select Case GetNotNormalDataCount(CommonDataUnit)
                Case 1
                    If POCTMasterRec.AbnormalDataAlert = "1" Then
                        IsResultNoType = True
                    Else
                        result = True
                    End If
                Case 2

                    If POCTMasterRec.HiloDataAlert = "1" Then
                        IsResultNoType = True
                    Else
                        result = True
                    End If
                Case 3

                    If POCTMasterRec.AbnormalDataAlert = "1" OrElse POCTMasterRec.HiloDataAlert = "1" Then    '0:送信しない 1:送信する
                        IsResultNoType = True
                    Else
                        result = True
                    End If
                Case Else
                    '全て送信するならIf文閉じる
                    result = True

            End Select

            If IsResultNoType = True Then
                If MsgBox("EHR contains data that is not automatically sent" & vbCrLf _
                          & "(abnormal temperature, delete, control data, etc)." & vbCrLf _
                          & "When it needs to be sent to EHR, check the target data manually.", MsgBoxStyle.SystemModal, My.Application.Resources("POCTMngTitle")) = vbOK Then

                    result = True

                End If
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' An unread order gives Unread before anything else. Otherwise the measurer status decides: OK
    ''' gives OrderNG when the order was not found and None when it was. Here OK_NG escalates to NG
    ''' on MeasUserAuthKbn, whereas GetEditBtnType uses MeasNameCheckKbn for that status.
    ''' </summary>
    Public Function GetEditBtnTypeOrder(ByVal prmMeasUserAuthType As Structures.POCTAuthType, ByVal prmOrderUnreadFlg As POCTMng.Structures.OrderUnreadDiv, ByVal prmIsExistsOrderNo As Boolean) As Structures.EditBtnType
        Dim result As Structures.EditBtnType
        If prmOrderUnreadFlg = Structures.OrderUnreadDiv.Unread Then
            result = Structures.EditBtnType.Unread
            Return result
        End If
        If prmIsExistsOrderNo = False Then
            Select Case prmMeasUserAuthType
                Case Structures.POCTAuthType.OK
                    result = Structures.EditBtnType.OrderNG
                Case Structures.POCTAuthType.NG
                    result = Structures.EditBtnType.NG
                Case Structures.POCTAuthType.OK_NG
                    result = Structures.EditBtnType.UnreadOK
                    If POCTMasterRec.MeasUserAuthKbn = "1" Then
                        result = Structures.EditBtnType.NG
                    End If
                Case Structures.POCTAuthType.NG_OK
                    If POCTMasterRec.MeasNameCheckKbn = "1" Then
                        result = Structures.EditBtnType.NG
                    Else
                        result = Structures.EditBtnType.UnreadOK
                    End If
                Case Structures.POCTAuthType.NO
                    If POCTMasterRec.MeasUserAuthKbn = "1" Then
                        result = Structures.EditBtnType.Unread
                    Else
                        result = Structures.EditBtnType.UnreadOK
                    End If
            End Select
        Else
            Select Case prmMeasUserAuthType
                Case Structures.POCTAuthType.OK
                    result = Structures.EditBtnType.None
                Case Structures.POCTAuthType.NG
                    result = Structures.EditBtnType.NG
                Case Structures.POCTAuthType.OK_NG
                    result = Structures.EditBtnType.UnreadOK
                    If POCTMasterRec.MeasUserAuthKbn = "1" Then
                        result = Structures.EditBtnType.NG
                    End If
                Case Structures.POCTAuthType.NG_OK
                    result = Structures.EditBtnType.UnreadOK
                    If POCTMasterRec.MeasNameCheckKbn = "1" Then
                        result = Structures.EditBtnType.NG

                    End If
                Case Structures.POCTAuthType.NO
                    If POCTMasterRec.MeasUserAuthKbn = "1" Then
                        result = Structures.EditBtnType.Unread
                    Else
                        result = Structures.EditBtnType.UnreadOK
                    End If
            End Select
        End If
        Return result
    End Function

    Public Sub SetEditBtnType(ByVal prmOrderUnreadFlg As POCTMng.Structures.OrderUnreadDiv, ByRef refBGDataDetail As POCTDataDao.BGDataUnit.BGDataDetail)
        With refBGDataDetail
            ' OrderDate is passed as both input and output; when the lookup finds nothing it keeps
            ' its previous value, and that value alone then decides IsExistsOrderNo.
            GetOrderDataFromBarCord(.OrderNo, .PatientId, .OrderDate, .OrderDate)
            .IsExistsOrderNo = False
            If .OrderDate <> String.Empty Then
                .IsExistsOrderNo = True
            End If
            ' A Nothing zone ID is set to 0 so that the integer conversion for the zone name
            ' succeeds.
            If .TimeZoneId Is Nothing Then
                .TimeZoneId = 0
            End If
            .TimeZoneName = Common.Text.GetTimezoneAllNameByID(CInt(.TimeZoneId))
            .EditBtnType = GetEditBtnTypeOrder(.MeasUserAuthType, .OrderUnreadFlg, .IsExistsOrderNo)
        End With

    End Sub
    ''' <summary>
    ''' Sets IsSend on every row and counts the rows still selected for re-saving. Marked rows are
    ''' never sent and H/L rows are sent only with Hi/Lo chart send on. Either kind drops out of the
    ''' count when its alert switch is on or delete-division mode is used; a deleted row with the
    ''' abnormal alert off and delete mode off is unsent but still counted.
    ''' </summary>
    Public Function GetReSaveCount(ByRef refPoctDataList As ObservableCollection(Of OrderCalcData), ByVal prmIsUsePoctDeleteKbn As Boolean) As Integer
        Dim result As Integer = 0
        Dim IsSelectForReSave As Boolean = False
        For i = 0 To refPoctDataList.Count - 1
            With refPoctDataList(i)
                .IsSend = True
                IsSelectForReSave = True
                Select Case .Mark
                    Case Structures.MarkDiv.Control, Structures.MarkDiv.Delete, Structures.MarkDiv.TmpErr
                        .IsSend = False
                        If POCTMasterRec.AbnormalDataAlert = "1" Then
                            IsSelectForReSave = False
                        End If

                        If prmIsUsePoctDeleteKbn Then
                            '送信対象をPOCTデータ削除区分
                            IsSelectForReSave = False
                        End If
                End Select

                Select Case .HLDiv
                    Case "H", "L"
                        If POCTMasterRec.HiloDataKarteSend <> "1" Then
                            .IsSend = False
                        End If
                        If POCTMasterRec.HiloDataAlert = "1" Then
                            IsSelectForReSave = False
                        End If

                        If prmIsUsePoctDeleteKbn Then
                            '送信対象をPOCTデータ削除区分
                            IsSelectForReSave = False
                        End If
                End Select

                If IsSelectForReSave = True Then
                    result += 1
                End If
            End With

        Next

        Return result
    End Function

    ''' <summary>
    ''' Single-stage order-key check with the Date reduced to yyyyMMdd; used by
    ''' IsErrorBGDataUnitOrder to exempt rows already stored.
    ''' </summary>
    Private Function IsExistsKeyDataHinkaiOrder(prmOrderNo As String, prmDate As Date, prmTime As String, prmGlucose As String) As String
        Dim IsExists As Boolean = False
        Dim DateValue As String = prmDate.ToString("yyyyMMdd")
        IsExists = HinkaiDao.IsExistsHinkaiByOrderkey(prmOrderNo, DateValue, prmTime, prmGlucose)
        Return IsExists

    End Function
    ''' <summary>
    ''' Order mode ignores the incoming status and sets only OK (name found) or OK_NG (not found,
    ''' with the not-registered text).
    ''' </summary>
    Public Function GetPatientNameStatusUpdOrder(ByVal prmPatientId As String, ByRef prmStatus As Structures.POCTAuthType) As String
        Dim result As String = String.Empty
        Dim tmpPatientID As String = Trim(prmPatientId)
        tmpPatientID = GetZeroEntryPatientId(tmpPatientID)
        result = GetPatientName(tmpPatientID)
        If result = String.Empty Then
            result = SVNG_DATA_MSG
            prmStatus = Structures.POCTAuthType.OK_NG
        Else
            prmStatus = Structures.POCTAuthType.OK
        End If
        Return result
    End Function
    ''' <summary>
    ''' Looks the order up with an empty patient filter; a found date means the order exists, and an
    ''' exception is logged and gives False.
    ''' </summary>
    Public Function IsExistsOrderId(ByVal prmOrderId As String) As Boolean
        Dim ret As Boolean = False
        Dim OrderDate As String
        Try
            OrderDate = mDataOrderDao.GetOrderDatebyOrderNo(prmOrderId, "")
            If OrderDate = "" Then
                ret = False
            Else
                ret = True
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' The lookup runs only for rows flagged Unread; any other flag returns False without a query.
    ''' </summary>
    Public Function IsExistsOrderId(ByVal prmOrderUnreadFlg As POCTMng.Structures.OrderUnreadDiv, ByVal prmOrderId As String) As Boolean
        Dim ret As Boolean = False
        Dim OrderDate As String
        Try
            If prmOrderUnreadFlg = Structures.OrderUnreadDiv.Unread Then
                OrderDate = mDataOrderDao.GetOrderDatebyOrderNo(prmOrderId, "")
                If OrderDate = "" Then
                    ret = False
                Else
                    ret = True
                End If
            End If
        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Returns the order date as the DAO gives it, or "" when the lookup throws.
    ''' </summary>
    Public Function GetOrderDatebyOrderId(ByVal prmOrderId As String) As String
        Dim ret As String = ""
        Dim OrderDate As String
        Try
            OrderDate = mDataOrderDao.GetOrderDatebyOrderNo(prmOrderId, "")
            ret = OrderDate

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Unread when the trimmed number is blank, equals the no-read pattern at the untrimmed length,
    ''' or equals the 15-character pattern. The patient and user variants below size the first
    ''' pattern by the trimmed length instead.
    ''' </summary>
    Public Function IsOrderNoNoread(ByVal prmOrderNo As String) As Boolean
        Dim ret As Boolean = False

        Try
            Dim tmpUserID As String = Trim(prmOrderNo)
            If tmpUserID = String.Empty Then
                ret = True
            End If

            If tmpUserID = GetNoreadText(prmOrderNo.Length) Then
                ret = True
            End If
            If tmpUserID = GetNoreadText(15) Then
                ret = True
            End If

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try

        Return ret

    End Function
    ''' <summary>
    ''' Unread when the trimmed ID is blank, consists entirely of the no-read character at its own
    ''' length, or equals the 15-character pattern; RegistPatientInfo skips registration for such
    ''' IDs.
    ''' </summary>
    Public Function IsPatientIdNoread(ByVal prmPatientId As String) As Boolean
        Dim ret As Boolean = False

        Try
            Dim tmpUserID As String = Trim(prmPatientId)
            If tmpUserID = String.Empty Then
                ret = True
            End If

            If tmpUserID = GetNoreadText(tmpUserID.Length) Then
                ret = True
            End If
            If tmpUserID = GetNoreadText(15) Then
                ret = True
            End If

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try

        Return ret

    End Function
    ''' <summary>
    ''' Same three tests as IsPatientIdNoread, applied to measurer IDs; GetUserName returns the
    ''' unread text when this matches.
    ''' </summary>
    Public Function IsUserIdNoread(ByVal prmUserId As String) As Boolean
        Dim ret As Boolean = False

        Try
            Dim tmpUserID As String = Trim(prmUserId)
            If tmpUserID = String.Empty Then
                ret = True
            End If

            If tmpUserID = GetNoreadText(tmpUserID.Length) Then
                ret = True
            End If
            If tmpUserID = GetNoreadText(15) Then
                ret = True
            End If

        Catch ex As Exception
            LogLib.LogWriter.WriteActionLog(OccuerdPointID.Other, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            Common.Log.AddErrLog(ex, "")
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Appends one timestamped line to PoctLog\yyyy\Warn_dd.log under the application folder. Files
    ''' are named by day of month only, so each one is reused every month; before writing, a file
    ''' whose first line does not start with today's date is emptied. On Error Resume Next from that
    ''' point on means file errors do not reach the caller.
    ''' </summary>
    Public Shared Sub Output_LocalWarnLogMsg(ByVal strText As String)

        'ログ出力
        '-----------------------------------------------------------------

        'ログ出力先
        Dim FolderPath As String = AppDomain.CurrentDomain.BaseDirectory & "PoctLog\"
        'ログ内容(エラー情報)
        Dim fileText As String = "[" & Format(Now(), "yyyy/MM/dd HH:mm:ss") & "]" & Space(1) & strText


        'フォルダが存在しない場合フォルダ生成
        If Not System.IO.Directory.Exists(FolderPath) Then
            System.IO.Directory.CreateDirectory(FolderPath)
        End If

        '年号ディレクトリ
        Dim RegistDateTime As Date = Now
        ' The year subfolder is added after the root exists; Dir is asked for it without the
        ' trailing backslash, and it is created when missing.
        FolderPath &= RegistDateTime.ToString("yyyy") & "\"

        ''Dir関数を使ってフォルダが存在しているか確認
        If Trim(Dir(Left(FolderPath, Len(FolderPath) - 1), FileAttribute.Directory)) = String.Empty Then
            'ディレクトリ生成
            MkDir(Left(FolderPath, Len(FolderPath) - 1))
        End If

        Dim strFilename As String

        On Error Resume Next
        '日付ファイル名
        '----------------------------------------------------------
        strFilename = FolderPath & "Warn_" & RegistDateTime.ToString("dd") & ".log"

        If My.Computer.FileSystem.FileExists(strFilename) = True Then

            Dim lines() As String
            lines = System.IO.File.ReadAllLines(strFilename)

            ' The first eleven characters of a line are "[" plus yyyy/MM/dd, the same prefix that
            ' fileText starts with, so this detects a file left from an earlier month or year.
            If Left(lines(0), 11) <> "[" & Format(Now(), "yyyy/MM/dd") Then

                Dim sw As New System.IO.StreamWriter(strFilename, False, System.Text.Encoding.UTF8)
                sw.Close()

            End If
        End If

        ' Opened in append mode, so several warnings on the same day accumulate in one file.
        Dim sw1 As New System.IO.StreamWriter(strFilename, True, System.Text.Encoding.UTF8)

        'log.txtファイルに追記する
        sw1.WriteLine(fileText)

        'ファイルを閉じる
        sw1.Close()

        'ログ出力終了
        '-----------------------------------------------------------------

    End Sub

#Region "オーダーが無いログ"
    ''' <summary>
    ''' Logs an order number and date that were not found when a row was added to the
    ''' order-unregistered table, as NAME = value pairs.
    ''' </summary>
    Public Shared Sub Output_LocalWarnLogMsg_NoOrderNo(ByVal prmOrderNo As String, ByVal prmOrderDate As String)
        Dim message As String = String.Empty

        message = "Add the request number does not exist for the DATA_ORDER_UNREGIST table:"
        message &= "ORDER_NO = " & prmOrderNo & ","
        message &= "ORDER_DATE = " & prmOrderDate

        Output_LocalWarnLogMsg(message)

    End Sub
#End Region

#Region "オーダーデータ削除ログ"
    ''' <summary>
    ''' Records every field of an order row being deleted, comma-separated as NAME = value, so the
    ''' data can be reconstructed from the warning log.
    ''' </summary>
    Public Shared Sub Output_LocalWarnLogMsg_DelOrderData(ByVal prmData As OrderCalcData)
        Dim message As String = String.Empty

        message = "Deleting order data:"
        message &= "ORDER_NO = " & prmData.OrderNo & ","
        message &= "ORDER_DATE = " & prmData.OrderDate & ","
        message &= "PATIENT_ID = " & prmData.PatientId & ","
        message &= "MEAS_USERID = " & prmData.CalcId & ","
        message &= "MEAS_DAY = " & prmData.CalcDate & ","
        message &= "MEAS_TIME = " & prmData.CalcTime & ","
        message &= "GLUCOSE = " & prmData.CalcGlucose & ","
        message &= "MARK = " & prmData.Mark & ","
        message &= "CAUSE_FLG = " & prmData.CauseId & ","
        message &= "HL_FLG = " & prmData.HLDiv & ","
        message &= "MEAS_TZ = " & prmData.TimeZoneId & ","
        message &= "SENSOR_LOTNO = " & prmData.LotNo & ","
        message &= "MEAS_SEQ = " & prmData.CalcSeq & ","
        message &= "SERIAL_NO = " & prmData.SerialNo

        Output_LocalWarnLogMsg(message)

    End Sub
#End Region

#Region "予約保留データ削除ログ"
    ''' <summary>
    ''' Same field layout as the order-deletion log, for pending reservation rows removed by the
    ''' user.
    ''' </summary>
    Public Shared Sub Output_LocalWarnLogMsg_DelOrderReserveData(ByVal prmData As OrderReserveCalcData)
        Dim message As String = String.Empty

        message = "Request pending data deleted:"
        message &= "ORDER_NO = " & prmData.OrderNo & ","
        message &= "ORDER_DATE = " & prmData.OrderDate & ","
        message &= "PATIENT_ID = " & prmData.PatientId & ","
        message &= "MEAS_USERID = " & prmData.CalcId & ","
        message &= "MEAS_DAY = " & prmData.CalcDate & ","
        message &= "MEAS_TIME = " & prmData.CalcTime & ","
        message &= "GLUCOSE = " & prmData.CalcGlucose & ","
        message &= "MARK = " & prmData.Mark & ","
        message &= "CAUSE_FLG = " & prmData.CauseId & ","
        message &= "HL_FLG = " & prmData.HLDiv & ","
        message &= "MEAS_TZ = " & prmData.TimeZoneId & ","
        message &= "SENSOR_LOTNO = " & prmData.LotNo & ","
        message &= "MEAS_SEQ = " & prmData.CalcSeq & ","
        message &= "SERIAL_NO = " & prmData.SerialNo

        Output_LocalWarnLogMsg(message)

    End Sub
#End Region

#Region "オーダー自動溜めデータ削除ログ"
    ''' <summary>
    ''' Auto-deletion variant that reads the BGDataDetail field names and takes the serial number as
    ''' a separate argument because the detail does not supply it here.
    ''' </summary>
    Public Shared Sub Output_LocalWarnLogMsg_DelOrderAutoData(ByVal prmData As POCTDataDao.BGDataUnit.BGDataDetail, ByVal prmSerialNo As String)
        Dim message As String = String.Empty

        message = "Auto-deletion request data:"
        message &= "ORDER_NO = " & prmData.OrderNo & ","
        message &= "ORDER_DATE = " & prmData.OrderDate & ","
        message &= "PATIENT_ID = " & prmData.PatientId & ","
        message &= "MEAS_USERID = " & prmData.CalcUserId & ","
        message &= "MEAS_DAY = " & prmData.CalcDateValue & ","
        message &= "MEAS_TIME = " & prmData.CalcTimeValue & ","
        message &= "GLUCOSE = " & prmData.GlucoseValue & ","
        message &= "MARK = " & prmData.Mark & ","
        message &= "CAUSE_FLG = " & prmData.CauseId & ","
        message &= "HL_FLG = " & prmData.HiLoDiv & ","
        message &= "MEAS_TZ = " & prmData.TimeZoneId & ","
        message &= "SENSOR_LOTNO = " & prmData.LotNo & ","
        message &= "MEAS_SEQ = " & prmData.CalcSeqNo & ","
        message &= "SERIAL_NO = " & prmSerialNo
        Output_LocalWarnLogMsg(message)

    End Sub
#End Region

#Region "予約保留データ削除：DATA_HINKAI"
    ''' <summary>
    ''' Logs a pending reservation row removed because the same measurement already exists in
    ''' DATA_HINKAI.
    ''' </summary>
    Public Shared Sub Output_LocalWarnLogMsg_DelOrderAutoDataHinkai(ByVal prmData As OrderReserveCalcData)
        Dim message As String = String.Empty

        message = "Request pending data deleted due to DATA_HINKAI:"
        message &= "ORDER_NO = " & prmData.OrderNo & ","
        message &= "ORDER_DATE = " & prmData.OrderDate & ","
        message &= "PATIENT_ID = " & prmData.PatientId & ","
        message &= "MEAS_USERID = " & prmData.CalcId & ","
        message &= "MEAS_DAY = " & prmData.CalcDate & ","
        message &= "MEAS_TIME = " & prmData.CalcTime & ","
        message &= "GLUCOSE = " & prmData.CalcGlucose & ","
        message &= "MARK = " & prmData.Mark & ","
        message &= "CAUSE_FLG = " & prmData.CauseId & ","
        message &= "HL_FLG = " & prmData.HLDiv & ","
        message &= "MEAS_TZ = " & prmData.TimeZoneId & ","
        message &= "SENSOR_LOTNO = " & prmData.LotNo & ","
        message &= "MEAS_SEQ = " & prmData.CalcSeq & ","
        message &= "SERIAL_NO = " & prmData.SerialNo

        Output_LocalWarnLogMsg(message)

    End Sub
#End Region

#Region "DATA_POCT_UNREGISTの更新データログ"
    ''' <summary>
    ''' Logs the full pending-table record after an update, using the table's own field names.
    ''' </summary>
    Public Shared Sub Output_LocalWarnLogMsg_UnregistUpdateData(ByVal prmData As POCTMng.Common.DataPoctUnRegistDao.Record)
        Dim message As String = String.Empty

        message = "Pending(DATA_POCT_UNREGIST)updated data:"
        message &= "ORDER_NO = " & prmData.OrderNo & ","
        message &= "SERIAL_NO = " & prmData.SerialNo & ","
        message &= "PATIENT_ID = " & prmData.PatientId & ","
        message &= "MEAS_USERID = " & prmData.MeasUserid & ","
        message &= "MEAS_DAY = " & prmData.MeasDay & ","
        message &= "MEAS_TIME = " & prmData.MeasTime & ","
        message &= "GLUCOSE = " & prmData.Glucose & ","
        message &= "MARK = " & prmData.Mark & ","
        message &= "CAUSE_FLG = " & prmData.CauseFlg & ","
        message &= "HL_FLG = " & prmData.HlFlg & ","
        message &= "MEAS_TZ = " & prmData.MeasTz & ","
        message &= "SENSOR_LOTNO = " & prmData.SensorLotno & ","
        message &= "MEAS_SEQ = " & prmData.MeasSeq & ","
        message &= "SERIAL_NO = " & prmData.SerialNo

        Output_LocalWarnLogMsg(message)

    End Sub
#End Region

#Region "DATA_POCT_UNREGISTの同じデータをDATA_HINKAIに追加したらDATA_POCT_UNREGIST削除ログ"
    ''' <summary>
    ''' Logs a pending row removed after the same measurement was stored in DATA_HINKAI, keyed by
    ''' patient and tagged with this machine name.
    ''' </summary>
    Public Shared Sub Output_LocalWarnLogMsg_DeleteSameDatainDataHinkai(ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGlucose As String _
                        , ByVal prmPatientId As String, ByVal prmMeasUserid As String)
        Dim message As String = String.Empty

        message = "Removed DATA_POCT_UNREGIST from DATA_HINKAI in the same data:"
        message &= "SERIAL_NO = " & prmSerialNo & ","
        message &= "MEAS_DAY = " & prmMeasDay & ","
        message &= "MEAS_TIME = " & prmMeasTime & ","
        message &= "GLUCOSE = " & prmGlucose & ","
        message &= "MEAS_SEQ = " & prmMeasSeq & ","
        message &= "SERIAL_NO = " & prmSerialNo & ","
        message &= "PATIENT_ID = " & prmPatientId & ","
        message &= "MEAS_USERID = " & prmMeasUserid & ","
        message &= "TERM_ID = " & Environment.MachineName

        Output_LocalWarnLogMsg(message)

    End Sub
#End Region

#Region "DATA_POCT_UNREGISTの同じデータをDATA_HINKAIに追加したらDATA_POCT_UNREGIST削除ログ(オーダー)"
    ''' <summary>
    ''' Order-mode version of the previous log, identifying the row by order number instead of
    ''' patient ID.
    ''' </summary>
    Public Shared Sub Output_LocalWarnLogMsg_DeleteSameDatainDataHinkaiOrder(ByVal prmSerialNo As String, ByVal prmMeasDay As String, ByVal prmMeasTime As String, ByVal prmMeasSeq As String, ByVal prmGlucose As String _
                        , ByVal prmOrderNo As String, ByVal prmMeasUserid As String)
        Dim message As String = String.Empty

        message = "Removed DATA_POCT_UNREGIST from DATA_HINKAI in the same data:"
        message &= "SERIAL_NO = " & prmSerialNo & ","
        message &= "MEAS_DAY = " & prmMeasDay & ","
        message &= "MEAS_TIME = " & prmMeasTime & ","
        message &= "GLUCOSE = " & prmGlucose & ","
        message &= "MEAS_SEQ = " & prmMeasSeq & ","
        message &= "SERIAL_NO = " & prmSerialNo & ","
        message &= "ORDER_NO = " & prmOrderNo & ","
        message &= "MEAS_USERID = " & prmMeasUserid & ","
        message &= "TERM_ID = " & Environment.MachineName

        Output_LocalWarnLogMsg(message)

    End Sub
#End Region

#Region "オーダー溜まりログ"
    ''' <summary>
    ''' Logs that the order number already exists together with its date and patient, written just
    ''' before a DATA_HINKAI_LOG entry is added.
    ''' </summary>
    Public Shared Sub Output_LocalWarnLogMsg_ExistsSameOrder(ByVal prmOrderNo As String, ByVal prmOrderDate As String, ByVal prmParientId As String)
        Dim message As String = String.Empty

        message = "There is the request number. Add a DATA_HINKAI_LOG log:"
        message &= "ORDER_NO = " & prmOrderNo & ","
        message &= "ORDER_DATE = " & prmOrderDate & ","
        message &= "PATIENT_ID = " & prmParientId

        Output_LocalWarnLogMsg(message)

    End Sub
#End Region

End Class
