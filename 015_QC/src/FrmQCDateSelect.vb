' Lets the user pick the start and end of an extraction period and passes the result to FrmQCMain.
' A caller stores the dates through SetDate before the form loads, and Load converts them for
' display in the two date pickers. Image labels act as OK and Cancel buttons. OK reads the pickers
' back and requires the start not to be after the end and the end to fall within six months of the
' start, less one day. It then passes the dates and a true update flag to FrmQCMain and closes.
' Cancel passes a false flag, and both paths copy the flag into the public _dataUpdateFlg.
Imports LogLib
Imports QC.Common
Imports QC.Common.MSGB

''' <summary>
''' 日付選択画面クラス
''' </summary>
''' <remarks></remarks>
Public Class FrmQCDateSelect

    ' クラス名
    Private Const CLASS_NAME As String = "FrmQCDateSelect"

    ' 選択開始日付
    Public _startDate As String

    ' 選択終了日付
    Public _endDate As String

    ' データ更新フラグ
    Public _dataUpdateFlg As Boolean

    ''' <summary>
    ''' 引数に渡されたパラメータ(抽出日)のセット
    ''' </summary>
    ''' <param name="strStrDate"></param>
    ''' <param name="strEndDate"></param>
    ''' <remarks></remarks>
    Public Sub SetDate(ByVal strStrDate As String _
                     , ByVal strEndDate As String)

        ' 抽出開始日
        _startDate = strStrDate

        ' 抽出終了日
        _endDate = strEndDate

    End Sub

    ''' <summary>
    ''' FormLoadイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmQCDateSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both pickers are filled inside one Try. If converting _startDate throws, neither picker
        ' is set; if only _endDate fails, the start picker keeps its new value.
        Try
            ' 画面に引き渡された抽出日時を表示
            DtpStrDate.Text = QCCommon.DateConvert(_startDate, True)
            DtpEndDate.Text = QCCommon.DateConvert(_endDate, True)
        Catch ex As Exception
            ' A failure is logged twice, once to the action log and once through
            ' QCCommon.OutputLog, and no message is shown. The form still opens with whatever
            ' values the pickers already held.
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.FUNCTION_SMALL, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            Call QCCommon.OutputLog(CLASS_NAME, "FrmQCDateSelect_Load", LogWriter.OccuerdPointID.FUNCTION_SMALL, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' KeyUpイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmQCDateSelect_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

    End Sub

    ''' <summary>
    ''' 「OK」ボタン クリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' <remarks>
        ' この機能は運活チェックシートから使われていない
        ' 日付選択後ボタンクリックによる更新処理のみ使用する
        ' </remarks>

        Try

            ' 開始日付を取得
            _startDate = QCCommon.DateReConvert(DtpStrDate.Text)

            ' 終了日付を取得
            _endDate = QCCommon.DateReConvert(DtpEndDate.Text)

            ' 開始日が終了日を超えていた場合
            If DateDiff(DateInterval.Day, DateTime.Parse(QCCommon.DateConvert(_startDate, True)), DateTime.Parse(QCCommon.DateConvert(_endDate, True))) < 0 Then

                ' メッセージを表示する
                MSGB.ShowWarningMSGBox("Set start date to the date before end date.", Nothing)

                ' 処理を抜ける
                Exit Sub

            End If

            ' 開始日から6ヶ月後の前日の日付を求める
            Dim objDate As String = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 6, DateTime.Parse(QCCommon.DateConvert(_startDate, True)))).ToString("yyyy/MM/dd")

            'チェックシートの抽出は開始日から6か月まで
            ' 期間が6ヶ月より大きかった場合
            If DateDiff(DateInterval.Day, DateTime.Parse(QCCommon.DateConvert(_endDate, True)), DateTime.Parse(objDate)) < 0 Then

                ' メッセージを表示する
                MSGB.ShowWarningMSGBox("Set the specified period to be within 6 months.", Nothing)

                ' 処理を抜ける
                Exit Sub

            End If

            ' The main form gets the dates only after both checks pass, so a rejected range never
            ' reaches it. However, this form's _startDate and _endDate were already overwritten
            ' from the pickers above.
            FrmQCMain.SetDate(_startDate, _endDate)
            FrmQCMain.SetUpdateFlg(True)

            ' 更新フラグを立てる
            _dataUpdateFlg = True

            ' 画面を閉じる
            Me.Close()

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.FUNCTION_SMALL, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            Call QCCommon.OutputLog(CLASS_NAME, "BtnOK_Click", LogWriter.OccuerdPointID.FUNCTION_SMALL, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' 「キャンセル」ボタン クリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            ' Clears the main form's update flag without calling SetDate, so no new dates are
            ' passed on.
            FrmQCMain.SetUpdateFlg(False)

            ' 更新フラグにFalseを設定
            _dataUpdateFlg = False

            ' 画面を閉じる
            Me.Close()

        Catch ex As Exception
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.FUNCTION_SMALL, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            Call QCCommon.OutputLog(CLASS_NAME, "BtnCancel_Click", LogWriter.OccuerdPointID.FUNCTION_SMALL, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The label swaps between pressed, hover and normal images to look like a button; pressing
    ''' shows the pressed image.
    ''' </summary>
    Private Sub lblBtnCancel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnCancel.MouseDown
        lblBtnCancel.Image = My.Resources.btnPress
    End Sub

    Private Sub lblBtnCancel_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBtnCancel.MouseEnter
        lblBtnCancel.Image = My.Resources.btnOn
    End Sub

    ''' <summary>
    ''' Leaving restores the normal image even while the mouse button is still held.
    ''' </summary>
    Private Sub lblBtnCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnCancel.MouseLeave
        lblBtnCancel.Image = My.Resources.btnNormal
    End Sub

    Private Sub lblBtnCancel_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnCancel.MouseUp
        lblBtnCancel.Image = My.Resources.btnNormal

        ' Cursor.Position is in screen coordinates, hence PointToClient. The release counts as a
        ' click only if the cursor is still over the label, so dragging off before releasing
        ' cancels the action.
        If lblBtnCancel.ClientRectangle.Contains(lblBtnCancel.PointToClient(Cursor.Position)) Then

            ' Same effect as BtnCancel_Click: the update flag becomes False and the form closes.
            FrmQCMain.SetUpdateFlg(False)

            ' データ更新フラグに値を設定
            _dataUpdateFlg = False

            ' 画面を閉じる
            Me.Close()

        End If
    End Sub

    ''' <summary>
    ''' The OK label uses the same image sequence and release check as the cancel label.
    ''' </summary>
    Private Sub lblBtnOk_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnOk.MouseDown
        lblBtnOk.Image = My.Resources.btnPress
    End Sub

    Private Sub lblBtnOk_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBtnOk.MouseEnter
        lblBtnOk.Image = My.Resources.btnOn
    End Sub

    Private Sub lblBtnOk_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnOk.MouseLeave
        lblBtnOk.Image = My.Resources.btnNormal
    End Sub

    Private Sub lblBtnOk_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnOk.MouseUp
        lblBtnOk.Image = My.Resources.btnNormal

        If lblBtnOk.ClientRectangle.Contains(lblBtnOk.PointToClient(Cursor.Position)) Then
            Call PicBtnOK_MouseUp()
        End If
    End Sub

    ''' <summary>
    ''' Validates and commits the chosen range. Both checks count whole days with DateDiff, where a
    ''' negative result means the second date lies before the first, so a same-day range passes. The
    ''' limit is the start plus six months minus one day: a start on day 15 of month 1 allows an end
    ''' up to day 14 of month 7. DateAdd clamps to the last day of a shorter month, so a start on
    ''' the 31st of August gives the last day of February minus one.
    ''' </summary>
    Private Sub PicBtnOK_MouseUp()
        Try

            ' 開始日付を取得
            _startDate = QCCommon.DateReConvert(DtpStrDate.Text)

            ' 終了日付を取得
            _endDate = QCCommon.DateReConvert(DtpEndDate.Text)

            ' 開始日が終了日を超えていた場合
            If DateDiff(DateInterval.Day, DateTime.Parse(QCCommon.DateConvert(_startDate, True)), DateTime.Parse(QCCommon.DateConvert(_endDate, True))) < 0 Then

                ' メッセージを表示する
                MSGB.ShowWarningMSGBox("Set start date to the date before end date.", Nothing)

                ' 処理を抜ける
                Exit Sub

            End If

            ' 開始日から6ヶ月後の前日の日付を求める
            Dim objDate As String = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 6, DateTime.Parse(QCCommon.DateConvert(_startDate, True)))).ToString("yyyy/MM/dd")

            'チェックシートの抽出は開始日から6か月まで
            ' 期間が6ヶ月より大きかった場合
            If DateDiff(DateInterval.Day, DateTime.Parse(QCCommon.DateConvert(_endDate, True)), DateTime.Parse(objDate)) < 0 Then

                ' メッセージを表示する
                MSGB.ShowWarningMSGBox("Set the specified period to be within 6 months.", Nothing)

                ' 処理を抜ける
                Exit Sub

            End If

            ' SetDate runs before SetUpdateFlg(True), so the main form already holds the new range
            ' when its flag is raised.
            FrmQCMain.SetDate(_startDate, _endDate)
            FrmQCMain.SetUpdateFlg(True)

            ' 更新フラグを立てる
            _dataUpdateFlg = True

            ' 画面を閉じる
            Me.Close()

        Catch ex As Exception
            ' Unlike the other handlers, this one also shows the exception text. Me.Close was not
            ' reached, so the dialog stays open for another try.
            Call LogWriter.WriteActionLog(LogWriter.OccuerdPointID.FUNCTION_SMALL, CLASS_NAME, System.Diagnostics.EventLogEntryType.Error, ex.Message)
            Call QCCommon.OutputLog(CLASS_NAME, "PicBtnOK_MouseUp", LogWriter.OccuerdPointID.FUNCTION_SMALL, ex.Message)
            MSGB.ShowWarningMSGBox("Error:" & ex.Message, Nothing)
        End Try
    End Sub

End Class
