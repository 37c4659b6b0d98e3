' A Windows form that deletes stored meter data, either for one meter serial number or for all
' meters. On load it opens one database connection and builds six DAOs that all share it. It then
' fills the serial combo box from the POCT device DAO and adds an "All" entry at the end. The
' delete button checks that a choice was made and asks for confirmation. It then calls either the
' unfiltered delete or the per-serial delete on each of the six DAOs, adding up their counts so
' that a -1 from any of them gives a failure message. A successful delete rebuilds the combo box,
' and disposing the form releases the DAOs and the connection.
Imports CALRITIX.Common.MyCommon
Imports CALRITIX.Common.ApplicationProperty

Public Class MSSubFormAllDeleteMeterData

#Region "クラス内定数宣言"
    Private Const CLASS_NAME As String = "MSSubFormAllDeleteMeterData"     'クラス名
    ''' <summary>
    ''' Added as the last combo item; DeleteAllMeasData compares the combo text with this value to
    ''' choose the unfiltered deletes instead of the per-serial ones.
    ''' </summary>
    Private Const ALL_DATA As String = "All"
#End Region

#Region "メンバー変数宣言"
    ''' <summary>
    ''' Single connection handed to every DAO constructor; it is opened in Load and disposed in
    ''' Disposed, so it lives as long as the form.
    ''' </summary>
    Private _db As Common.DBCommon

    Private mclsDataPOCTDeviceDao As Common.DataPOCTDeviceDao                'DAO:POCT装置
    Private mclsDataQCDataDao As Common.DataQCDataDao                        'DAO:QC
    Private mclsDataInfPoctMeterLocationDao As Common.DataInfPoctMeterLocationDao                        'DAO:保存情報
    Private mclsDataPoctIdRenewalInfDaoDao As Common.DataPoctIdRenewalInfDao  'DAO:POCT_IDなどの管理
    Private mclsDataMeterPoctPnameDao As Common.DataMeterPoctPnameDao        'DAO:メータ装置POCT Panel
    Private mclsDataMeterPoctUnameDao As Common.DataMeterPoctUnameDao        'DAO:メータ装置POCT User

#End Region

#Region "フォームイベント"

    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MSSubFormAllDeleteMeterData_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' The connection is created, configured and connected before any DAO is built, since
            ' each DAO receives this same _db instance.
            _db = New Common.DBCommon
            _db.SetMdb("") '' READ ONYのDBオープン（保存サーバー以外）
            _db.ConnectNew()

            'DAOインスタンス生成
            mclsDataPOCTDeviceDao = New Common.DataPOCTDeviceDao(_db)
            mclsDataQCDataDao = New Common.DataQCDataDao(_db)
            mclsDataInfPoctMeterLocationDao = New Common.DataInfPoctMeterLocationDao(_db)

            mclsDataPoctIdRenewalInfDaoDao = New Common.DataPoctIdRenewalInfDao(_db)
            mclsDataMeterPoctPnameDao = New Common.DataMeterPoctPnameDao(_db)
            mclsDataMeterPoctUnameDao = New Common.DataMeterPoctUnameDao(_db)

            'イベント
            SetcmbSerial()
            ' SetcmbSerial catches and reports its own errors, so a failure while filling the list
            ' does not reach the Catch below and the form still opens.
            cmbSerial.Focus()

        Catch ex As Exception
            MsgBox("MSSubFormAllDeleteMeterData_Load Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' フォーム破棄時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MSSubFormAllDeleteMeterData_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        Try
            mclsDataPOCTDeviceDao = Nothing
            mclsDataQCDataDao = Nothing
            mclsDataInfPoctMeterLocationDao = Nothing
            mclsDataPoctIdRenewalInfDaoDao = Nothing
            mclsDataMeterPoctPnameDao = Nothing
            mclsDataMeterPoctUnameDao = Nothing

            ' The DAO references are cleared first and the shared connection is disposed last; if
            ' Load failed before _db was assigned, this call raises and the Catch shows the
            ' message.
            _db.Dispose()
            _db = Nothing
        Catch ex As Exception
            MsgBox("MSSubFormAllDeleteMeterData_Disposed Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub


#End Region

#Region "ボタンイベント"

    ''' <summary>
    ''' 削除ボタン押下時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            ' InputCheck has already shown its own prompt when nothing is selected, so this only
            ' needs to stop.
            If Not InputCheck() Then
                Exit Sub
            End If
            ' Any result other than OK, including Cancel or closing the box, aborts before
            ' anything is deleted.
            If MsgBox("Delete meter data." & vbCrLf & "Data cannot be restored once deleted. Are you sure to delete? ", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                Exit Sub
            End If
            DeleteAllMeasData()

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "btnDelete_Click", 1, "Delete error" & ex.Message)
            MsgBox("btnDelete_Click Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' 閉じるボタン押下時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            'フォームを閉じる
            Me.Close()
        Catch ex As Exception
            MsgBox("btnClose_Click Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

#End Region

#Region "カーソル・フォーカスイベント"

    '削除ボタン
    Private Sub btnDelete_MouseDown(sender As Object, e As MouseEventArgs) Handles btnDelete.MouseDown
        ' Delete button image states: pressed on mouse down or keyboard focus, hover while the
        ' mouse moves over it, and normal on release, mouse leave or focus loss.
        btnDelete.Image = My.Resources.btnPress
    End Sub
    Private Sub btnDelete_MouseLeave(sender As Object, e As EventArgs) Handles btnDelete.MouseLeave
        btnDelete.Image = My.Resources.btnNormal
    End Sub
    Private Sub btnDelete_MouseMove(sender As Object, e As MouseEventArgs) Handles btnDelete.MouseMove
        btnDelete.Image = My.Resources.btnOn
    End Sub
    Private Sub btnDelete_MouseUp(sender As Object, e As MouseEventArgs) Handles btnDelete.MouseUp
        btnDelete.Image = My.Resources.btnNormal
    End Sub
    Private Sub btnDelete_Enter(sender As Object, e As EventArgs) Handles btnDelete.Enter
        btnDelete.Image = My.Resources.btnPress
    End Sub
    Private Sub btnDelete_Leave(sender As Object, e As EventArgs) Handles btnDelete.Leave
        btnDelete.Image = My.Resources.btnNormal
    End Sub

    'クローズボタン
    Private Sub btnClose_MouseDown(sender As Object, e As MouseEventArgs) Handles btnClose.MouseDown
        ' The Close button uses the same three images with the same triggers as the Delete button.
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
    Private Sub btnClose_Enter(sender As Object, e As EventArgs) Handles btnClose.Enter
        btnClose.Image = My.Resources.btnPress
    End Sub
    Private Sub btnClose_Leave(sender As Object, e As EventArgs) Handles btnClose.Leave
        btnClose.Image = My.Resources.btnNormal
    End Sub

#End Region

#Region "Private関数"

    ''' <summary>Serialのコンボボックス生成</summary>
    ''' <remarks></remarks>
    Private Sub SetcmbSerial()
        Try
            ' The list is cleared first because this method also runs after each successful
            ' delete, and the old items would otherwise stay in the list.
            cmbSerial.Items.Clear()

            'メータからPOCT固有IDを取得してDAOに展開
            mclsDataPOCTDeviceDao.load()

            Dim resList As List(Of Common.DataPOCTDeviceDao.Record)
            ' One combo item is added per device record in the order GetAll returns them; the list
            ' holds only "All" when there are no records.
            resList = mclsDataPOCTDeviceDao.GetAll()

            For i As Integer = 0 To resList.Count - 1
                cmbSerial.Items.Add(resList.Item(i).SerialNo)
            Next

            'Allを表示
            cmbSerial.Items.Add(ALL_DATA)

            ' No item is preselected, so InputCheck makes the user choose explicitly, and after a
            ' delete the previous choice is cleared.
            cmbSerial.SelectedIndex = -1

        Catch ex As Exception
            MsgBox("SetcmbSerial Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InputCheck() As Boolean
        Dim ret As Boolean = False
        Try
            '入力されていない
            If cmbSerial.SelectedIndex = -1 Then
                MsgBox("Select " & lblSerial.Text & ".")
                Return ret
            End If
            ret = True
        Catch ex As Exception
            ' An exception here returns False without a message, so the click ends with nothing
            ' deleted.
            Return False
        End Try
        Return ret
    End Function

    ''' <summary>測定データ削除</summary>
    ''' <remarks>データを削除する</remarks>
    Private Sub DeleteAllMeasData()

        Try
            Dim sumDeleteCount As Long = 0
            Dim iDeleteCount As Long = 0
            ' The serial text is read once and passed to all six per-serial deletes, so every
            ' table is filtered by the same value.
            Dim strSerial As String = cmbSerial.Text

            'Allが選択されていたら全てのデータを削除
            If cmbSerial.Text = ALL_DATA Then
                ' All six DAOs are called in a fixed order, and each call runs even after an
                ' earlier one returns -1, because the total is only checked once all six have run.
                iDeleteCount = mclsDataPOCTDeviceDao.DeleteData()
                sumDeleteCount = AddDeleteCount(sumDeleteCount, iDeleteCount)
                iDeleteCount = mclsDataQCDataDao.DeleteData()
                sumDeleteCount = AddDeleteCount(sumDeleteCount, iDeleteCount)
                iDeleteCount = mclsDataInfPoctMeterLocationDao.DeleteData()
                sumDeleteCount = AddDeleteCount(sumDeleteCount, iDeleteCount)
                iDeleteCount = mclsDataPoctIdRenewalInfDaoDao.DeleteData()
                sumDeleteCount = AddDeleteCount(sumDeleteCount, iDeleteCount)
                iDeleteCount = mclsDataMeterPoctPnameDao.DeleteData()
                sumDeleteCount = AddDeleteCount(sumDeleteCount, iDeleteCount)
                iDeleteCount = mclsDataMeterPoctUnameDao.DeleteData()
                sumDeleteCount = AddDeleteCount(sumDeleteCount, iDeleteCount)
            Else
                ' The same six DAOs are called in the same order, each limited to the selected
                ' serial.
                iDeleteCount = mclsDataPOCTDeviceDao.DeleteDatabySerial(strSerial)
                sumDeleteCount = AddDeleteCount(sumDeleteCount, iDeleteCount)
                iDeleteCount = mclsDataQCDataDao.DeleteDatabySerial(strSerial)
                sumDeleteCount = AddDeleteCount(sumDeleteCount, iDeleteCount)
                iDeleteCount = mclsDataInfPoctMeterLocationDao.DeleteDatabySerial(strSerial)
                sumDeleteCount = AddDeleteCount(sumDeleteCount, iDeleteCount)
                iDeleteCount = mclsDataPoctIdRenewalInfDaoDao.DeleteDatabySerial(strSerial)
                sumDeleteCount = AddDeleteCount(sumDeleteCount, iDeleteCount)
                iDeleteCount = mclsDataMeterPoctPnameDao.DeleteDatabySerial(strSerial)
                sumDeleteCount = AddDeleteCount(sumDeleteCount, iDeleteCount)
                iDeleteCount = mclsDataMeterPoctUnameDao.DeleteDatabySerial(strSerial)
                sumDeleteCount = AddDeleteCount(sumDeleteCount, iDeleteCount)
            End If

            ' A -1 from any of the six deletes keeps the total at -1, so any failure gives the
            ' failure message. For example, counts 3,0,0,0,0,-1 give -1.
            If sumDeleteCount = -1 Then
                MsgBox("Unable to process delete.")
                Return
            ElseIf sumDeleteCount = 0 Then
                ' Zero means each of the six calls returned 0, for example counts 0,0,0,0,0,0; the
                ' combo box is then left unchanged.
                MsgBox("Data to delete does not exist.")
                Return
            End If

            ' Only a positive total reaches this point, and only then is the serial list reloaded
            ' from the device DAO and the selection cleared.
            MsgBox("Meter data is deleted.")

            'コンボボックスを作り直し
            SetcmbSerial()

        Catch ex As Exception
            MyCommon.OutputLog(CLASS_NAME, "DeleteAllMeasData", 1, "Delete error" & ex.Message)
            MsgBox("DeleteAllMeasData Error:" & ex.Message, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one table's delete count to the total. A -1 (a failed delete) in either keeps the
    ''' total at -1.
    ''' </summary>
    Private Shared Function AddDeleteCount(ByVal sumDeleteCount As Long, ByVal iDeleteCount As Long) As Long
        ' For example, a total of 5 plus a count of 2 gives 7, while a total of -1 plus a count of
        ' 4 stays at -1, so one failure fixes the result for all later tables.
        If iDeleteCount = -1 OrElse sumDeleteCount = -1 Then Return -1
        Return sumDeleteCount + iDeleteCount
    End Function

#End Region

End Class
