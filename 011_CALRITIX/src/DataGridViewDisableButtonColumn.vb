''' <summary>
''' 使用可否を切り替えられるボタン列（一覧画面の「詳細」「削除」「再送」ボタン）
''' </summary>
Public Class DataGridViewDisableButtonColumn
    Inherits DataGridViewButtonColumn

    Public Sub New()
        ' With this template, every cell the column creates is a DataGridViewDisableButtonCell, so
        ' callers can cast a cell to it and set Enabled.
        Me.CellTemplate = New DataGridViewDisableButtonCell()
    End Sub

End Class

''' <summary>
''' 使用可否を切り替えられるボタンセル（Enabled = False のとき使用不可のボタンを描画する）
''' </summary>
''' <remarks>クリックイベントは使用不可でも発生するため、呼び出し側で Enabled を確認する。</remarks>
Public Class DataGridViewDisableButtonCell
    Inherits DataGridViewButtonCell

    ''' <summary>
    ''' New cells start enabled and are drawn as normal buttons.
    ''' </summary>
    Private enabledValue As Boolean = True

    Public Property Enabled() As Boolean
        Get
            Return enabledValue
        End Get
        Set(ByVal value As Boolean)
            enabledValue = value
        End Set
    End Property

    ' 行の追加時に複製されるセルへ Enabled を引き継ぐ
    Public Overrides Function Clone() As Object
        ' The base Clone makes a new cell of this type but does not copy this field, so without
        ' this line, cells cloned for new rows would always come back enabled.
        Dim cell As DataGridViewDisableButtonCell = CType(MyBase.Clone(), DataGridViewDisableButtonCell)
        cell.Enabled = Me.Enabled
        Return cell
    End Function

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, _
        ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal elementState As DataGridViewElementStates, _
        ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, _
        ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, _
        ByVal paintParts As DataGridViewPaintParts)

        If enabledValue Then
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, _
                         errorText, cellStyle, advancedBorderStyle, paintParts)
            Exit Sub
        End If

        ' 使用不可：背景・枠線を描き、灰色のボタンと文字を描く
        If (paintParts And DataGridViewPaintParts.Background) = DataGridViewPaintParts.Background Then
            ' The background and border are drawn only when paintParts asks for them, as the base
            ' painter does.
            Using cellBackground As New SolidBrush(cellStyle.BackColor)
                graphics.FillRectangle(cellBackground, cellBounds)
            End Using
        End If

        If (paintParts And DataGridViewPaintParts.Border) = DataGridViewPaintParts.Border Then
            PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)
        End If

        ' The button is drawn inside the borders: X and Y move in by the left and top widths, and
        ' Width and Height shrink by the right and bottom widths. For example, an 80x24 cell at
        ' (0,0) with 1-pixel borders gives a button at (1,1) that is 79x23.
        Dim buttonArea As Rectangle = cellBounds
        Dim buttonAdjustment As Rectangle = Me.BorderWidths(advancedBorderStyle)
        buttonArea.X += buttonAdjustment.X
        buttonArea.Y += buttonAdjustment.Y
        buttonArea.Height -= buttonAdjustment.Height
        buttonArea.Width -= buttonAdjustment.Width
        ButtonRenderer.DrawButton(graphics, buttonArea, VisualStyles.PushButtonState.Disabled)

        If TypeOf Me.FormattedValue Is String Then
            ' Text is drawn only for a string value, in the grid's font rather than the cell
            ' style's font, and in gray so it reads as unavailable.
            TextRenderer.DrawText(graphics, CStr(Me.FormattedValue), Me.DataGridView.Font, buttonArea, SystemColors.GrayText)
        End If
    End Sub

End Class
