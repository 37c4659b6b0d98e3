' Shows a window listing the history records of one order, identified by the order number and
' order date given to the constructor. On load it creates the data access objects over the shared
' database object and places itself at coordinates taken from MainForm. It then fills the grid:
' SetData queries the history by that key into SetList, and LoadData sizes the grid to the list
' and writes one row per record, turning stored codes into display names. Errors while filling the
' grid are logged and shown, but the window stays open; other load errors close it.
Imports System.Data.OleDb
Imports CALRITIX.Common

Public Class FormSubDataOrderRireki

#Region "クラス定数"
    Public Const CLASS_NAME As String = "FormSubDataOrderRireki"
#End Region


#Region "クラス変数"
    Private _db As DBCommon
    Private MeasUserDao As DataMeasUserDao
    Private PatientDao As DataPatientDao
#End Region


#Region "リスト用変数"
    ''' <summary>
    ''' Holds the records from the last SetData call; LoadData reads it for both the grid row count
    ''' and every cell value.
    ''' </summary>
    Private SetList As List(Of DataOrderRirekiDao.Record)
#End Region


    ''' <summary>
    ''' DAOの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private DataOrderRirekiDao As DataOrderRirekiDao
    ''' <summary>
    ''' OrderNo and OrderDate are the lookup key, fixed at construction and passed unchanged to
    ''' LoadbyKey.
    ''' </summary>
    Private OrderNo As String
    Private OrderDate As String

#Region "初期化処理"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prmdb As DBCommon, ByVal prmOrderNo As String, ByVal prmOrderDate As String)

        InitializeComponent()
        _db = prmdb

        OrderNo = prmOrderNo
        OrderDate = prmOrderDate

    End Sub


    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub List_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' LoadData catches its own exceptions, so this handler only sees failures from DBConnect
        ' or from placing the window.
        Try

            ' カーソルを待機状態にする
            Cursor.Current = Cursors.WaitCursor

            ' データベースの初期化
            Call DBConnect()

            '開始位置を明示的に指定
            With Me
                ' Location is only honoured when StartPosition is Manual, so this must be set for
                ' the MainForm coordinates to take effect.
                .StartPosition = FormStartPosition.Manual
                .Location = New Point(CInt(MainForm.GetWindowsLocationX()), CInt(MainForm.GetWindowsLocationY()))
            End With


            '------------------------------------------------
            ' 表示項目を設定します
            '------------------------------------------------

            'リスト設定
            Call LoadData()

            '------------------------------------------------
            ' フォーカスを設定します
            '------------------------------------------------

            '閉じるボタンにフォーカス
            btnClose.Focus()

        Catch ex As Exception
            Call OutputLog(CLASS_NAME, "List_Load", 1, ex.Message)
            MsgBox("Error occurred when displaying request history. Unable to connect database. Check database and network.", MsgBoxStyle.SystemModal + MsgBoxStyle.Critical, "Error")
            Close()
        Finally

            ' カーソルを元に戻す
            Cursor.Current = Cursors.Default

        End Try

    End Sub

    ''' <summary>
    ''' データベースの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DBConnect()
        '　利用者情報アクセスオブジェクト
        MeasUserDao = New DataMeasUserDao(_db)
        PatientDao = New DataPatientDao(_db)
        ' All three DAOs share the same _db; LoadData uses PatientDao and DataOrderRirekiDao, so
        ' DBConnect must run first.
        DataOrderRirekiDao = New DataOrderRirekiDao(_db)
    End Sub
#End Region



#Region "データ取得"

    Private Sub SetData()

        ' リスト取得
        DataOrderRirekiDao.LoadbyKey(OrderNo, OrderDate)
        ' GetAll returns what the preceding LoadbyKey loaded, so the two calls must stay in this
        ' order; three records give the label text "3 ".
        SetList = DataOrderRirekiDao.GetAll()
        lblDataCount2.Text = SetList.Count & " "

    End Sub
#End Region

#Region "データ取得"

    ''' <summary>
    ''' データの読み込み
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadData()

        Try

            ' カーソルを待機状態にする
            Cursor.Current = Cursors.WaitCursor

            ' Layout stays suspended while rows are filled, and the Finally block resumes it even
            ' when an error occurs.
            Me.SuspendLayout()
            Dim OldUserID As String = String.Empty
            Dim changeColor As Boolean = False
            Dim changeCellLock As Boolean = False

            SetData()

            ' 行数をセット
            dgList.RowCount = SetList.Count

            '-----------------------------------------------------------------------------
            ' リスト部分にデータをセットする
            '-----------------------------------------------------------------------------

            Dim wk_MsttimezoneId As Integer

            Dim i As Integer
            ' An empty list makes this loop run zero times, leaving a grid with no rows.
            For i = 0 To SetList.Count - 1

                With dgList

                    .Item(colOrderNo.Name, i).Value = SetList(i).OrderNo
                    .Item(colOrderDate.Name, i).Value = Common.Text.GetDateByDigit8(SetList(i).OrderDate)

                    .Item(colPatientId.Name, i).Value = SetList(i).PatientId
                    .Item(colPatientNm.Name, i).Value = PatientDao.GetPatientName(SetList(i).PatientId)


                    ' An empty or "0" time zone is shown as "NS"; otherwise it is read as an ID,
                    ' so "2" becomes 2 and is looked up by DataTimeZoneDao. A non-numeric value
                    ' makes CInt throw.
                    If SetList(i).OrderTz = "" Or SetList(i).OrderTz = "0" Then
                        .Item(colTimezone.Name, i).Value = "NS"
                    Else

                        wk_MsttimezoneId = CInt(SetList(i).OrderTz)
                        .Item(colTimezone.Name, i).Value = DataTimeZoneDao.GetTimezoneNameByID(wk_MsttimezoneId)

                    End If

                    ' Each status code goes through CInt before its name is looked up. A
                    ' non-numeric value throws here; since RowCount is already set, the remaining
                    ' rows stay empty.
                    .Item(colOrderStatus.Name, i).Value = Common.Text.GetOrderFlgName(CInt(SetList(i).OrderStatus))
                    .Item(colRegistKbn.Name, i).Value = Common.Text.GetOrderEntryTypeName(CInt(SetList(i).RegistKbn))
                    .Item(colCompleteStatus.Name, i).Value = Common.Text.GetOrderCompleteStatusName(CInt(SetList(i).CompleteStatus))


                    .Item(colLastAccessDatetime.Name, i).Value = Common.Text.GetFormatYMDTime(SetList(i).LastAccessDatetime)
                    .Item(colCompleteDatetime.Name, i).Value = Common.Text.GetFormatYMDTime(SetList(i).CompleteDatetime)

                End With
            Next

        Catch ex As Exception
            ' The message is both logged and shown to the user, but the form is not closed, unlike
            ' the load handler.
            Call OutputLog(CLASS_NAME, "LoadData", 1, "Error occurred when obtaining request history." + ex.Message)
            MsgBox("Error occurred when obtaining request history." + ex.Message, MsgBoxStyle.SystemModal + MsgBoxStyle.Critical, "Error")
        Finally
            Me.ResumeLayout()
            Me.Refresh()
            ' カーソルを元に戻す
            Cursor.Current = Cursors.Default
        End Try

    End Sub
#End Region

#Region "ボタン処理"
    ''' <summary>
    ''' 閉じる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        '画面を閉じる
        Close()
    End Sub


    ''' <summary>
    ''' The four mouse handlers swap the button image: pressed on MouseDown, hover on MouseMove, and
    ''' normal on MouseUp or MouseLeave.
    ''' </summary>
    Private Sub btnClose_MouseDown(sender As Object, e As MouseEventArgs) Handles btnClose.MouseDown
        btnClose.Image = My.Resources.btnPress
    End Sub


    Private Sub btnClose_MouseLeave(sender As Object, e As EventArgs) Handles btnClose.MouseLeave
        btnClose.Image = My.Resources.btnNormal
    End Sub


    Private Sub btnClose_MouseMove(sender As Object, e As MouseEventArgs) Handles btnClose.MouseMove
        btnClose.Image = My.Resources.btnOn
    End Sub


    Private Sub btnClose_MouseUp(sender As Object, e As MouseEventArgs) Handles btnClose.MouseUp
        btnClose.Image = My.Resources.btnNormal
    End Sub

#End Region

End Class
