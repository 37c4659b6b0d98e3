' Closes the graph form and switches between the full set of graphs and one enlarged graph. Escape
' closes the form directly, while the label acting as a close button swaps its images through
' press, hover and normal states and frees both picture images before closing. Double-clicking the
' graph picture finds which graph rectangle in _sGraphPosList holds the stored point (_mouseX,
' _mouseY), then draws that graph enlarged and swaps the panel for the display picture.
' Double-clicking the enlarged picture swaps back. The stored coordinates must already hold the
' click point when the double-click fires.
Imports LogLib.LogWriter

Partial Public Class FrmQCGraph
    Inherits System.Windows.Forms.Form

    Private Const CLASS_NAME As String = "FrmQCGraph"

    ''' <summary>
    ''' When this is 1, double-clicking the graph does not enlarge it.
    ''' </summary>
    Private _graphNum As Integer                       ' 表示するグラフの数
    Private _mouseX As Integer                         ' 表示するグラフ(Form内で)のX座標
    Private _mouseY As Integer                         ' 表示するグラフ(Form内で)のY座標
    ''' <summary>
    ''' Each row is one graph's rectangle: column 0 is left, 1 is top, 2 is right and 3 is bottom,
    ''' matching the containment test in PicGraph_DoubleClick.
    ''' </summary>
    Private _sGraphPosList As Single(,)                ' 表示するグラフの範囲座標リスト

    Friend WithEvents PicGraph As System.Windows.Forms.PictureBox
    Friend WithEvents PnlGraph As System.Windows.Forms.Panel
    Friend WithEvents PicGraphDisp As System.Windows.Forms.PictureBox
    Friend WithEvents lblBtnPrint As System.Windows.Forms.Label
    Friend WithEvents ChkGraphExp As System.Windows.Forms.CheckBox
    Friend WithEvents lblBtnClose As System.Windows.Forms.Label

    ''' <summary>
    ''' キーが押された場合の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmQCGraph_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' ボタン(閉じる)を押す(マウスダウン)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnClose_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnClose.MouseDown
        lblBtnClose.Image = My.Resources.btnPress
    End Sub

    ''' <summary>
    ''' ボタン(閉じる)をフォーカスする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnClose_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnClose.MouseEnter
        lblBtnClose.Image = My.Resources.btnOn
    End Sub

    ''' <summary>
    ''' ボタン(閉じる)のフォーカスをはずす
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBtnClose.MouseLeave
        lblBtnClose.Image = My.Resources.btnNormal
    End Sub

    ''' <summary>
    ''' ボタン(閉じる)を押す(マウスアップ)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblBtnClose_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBtnClose.MouseUp
        lblBtnClose.Image = My.Resources.btnNormal
        ' MouseUp still reaches the label when the button is released elsewhere, so the form
        ' closes only if the cursor is still over the label; dragging off cancels the close.
        If lblBtnClose.ClientRectangle.Contains(lblBtnClose.PointToClient(System.Windows.Forms.Cursor.Position)) Then
            Try
                ' If no image is loaded, Dispose throws and the Try skips the reset, so closing
                ' goes ahead either way.
                PicGraph.Image.Dispose()
                PicGraph.Image = Nothing
            Catch ex As Exception
            End Try
            Try
                PicGraphDisp.Image.Dispose()
                PicGraphDisp.Image = Nothing
            Catch ex As Exception
            End Try

            ' The picture size, visibility and scrolling go back to the multi-graph layout before
            ' the form closes.
            PicGraph.Width = PnlGraph.Width
            PicGraph.Height = PnlGraph.Height
            PicGraphDisp.Visible = False
            PnlGraph.Visible = True
            PnlGraph.AutoScroll = False
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' 拡大したグラフをダブルクリックする処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PicGraphDisp_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicGraphDisp.DoubleClick

        ' The print button is shown again because enlarging hides it.
        PnlGraph.Visible = True
        PicGraphDisp.Visible = False
        Me.lblBtnPrint.Visible = True       ' ボタン(印刷)を表示
    End Sub

    ''' <summary>
    ''' グラフをダブルクリックする処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PicGraph_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicGraph.DoubleClick
        '　1999.11.09 1グラフの場合拡大しない
        If _graphNum = 1 Then Exit Sub


        ' This stays 0 unless a rectangle matches, so bFound, not this value, decides whether to
        ' enlarge.
        Dim iOnGraphNo As Integer       ' ダブルクリックされた範囲
        Dim bFound As Boolean = False   ' ダブルクリックされたグラフが見つかったか
        Try
            ' Rows are checked in index order with inclusive bounds, and the first match wins. For
            ' rows (0,0,100,50) and (100,0,200,50), a point at x=100, y=20 lies on the shared edge
            ' and picks row 0.
            For lLoopI = 0 To _sGraphPosList.GetLength(0) - 1
                If _sGraphPosList(lLoopI, 0) <= _mouseX And _
                   _sGraphPosList(lLoopI, 2) >= _mouseX And _
                   _sGraphPosList(lLoopI, 1) <= _mouseY And _
                   _sGraphPosList(lLoopI, 3) >= _mouseY Then
                    ' //ダブルクリックされたグラフのスタートポイントがクリックポイントより小さいく、エンドポイントより大きい場合

                    iOnGraphNo = lLoopI
                    bFound = True
                    Exit For

                End If
            Next

        Catch ex As Exception
            WriteActionLog(OccuerdPointID.KNOWN_ERROR, CLASS_NAME, EventLogEntryType.Error, ex.Message)
            OutputLog(CLASS_NAME, "PicGraph_DoubleClick", OccuerdPointID.KNOWN_ERROR, ex.Message)
        End Try

        ' If no rectangle holds the point or the search threw, the view stays unchanged.
        If Not bFound Then Exit Sub

        Me.lblBtnPrint.Visible = False       'ボタン(印刷)を非表示

        ' The checkbox decides which drawing routine renders the chosen graph enlarged.
        If ChkGraphExp.Checked = False Then ' //従来グラフの場合
            ShowGraphFull(iOnGraphNo)
        Else                                ' //ランクグラフの場合
            ShowGraphExpFull(iOnGraphNo)
        End If

        PnlGraph.Visible = False
        PicGraphDisp.Visible = True
    End Sub
End Class
