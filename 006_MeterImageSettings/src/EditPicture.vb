' Builds a custom meter image. The user opens an image file, chooses a region of it and overlays a
' message, then saves the result as a PNG in ModuleDemo.ImageSaveDirectory. The region comes from
' one of three sources: the whole image, the fixed-size frame PicDispArea (moved by dragging or by
' the arrow buttons), or a rectangle dragged with the mouse. PictureBox1 holds the working image.
' RngeSet, FreeRngSet and SetSagveImg2 copy pixels from it into picSaveImg and picSaveimg2, and
' the Paint handlers of those two boxes draw the message and its translucent backing on top. The
' radio buttons pick which preview is visible, and saving renders that preview into a bitmap the
' size of PicDispArea. Text, font, colours, position, offsets and opacity are read from
' My.Settings in Load and written back on save, and the caller reads GetSaveFilePath after a
' DialogResult of OK.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO

Public Class EditPicture

#Region "メンバー"

    '保存先ファイル名フルパス
    Private _SaveFilePath As String


    '表示状態
    Private Enum EditMode
        ''' <summary>
        ''' Whole image is used and mouse selection on PictureBox1 is off.
        ''' </summary>
        Normal
        ''' <summary>
        ''' Mouse drag on PictureBox1 selects the region (SetEditmode sets IsEdit to True only for
        ''' this mode).
        ''' </summary>
        Free
        ''' <summary>
        ''' The frame PicDispArea is shown over the image and its position defines the region.
        ''' </summary>
        meterSize
    End Enum
    ''' <summary>
    ''' Written only by SetEditmode; the zoom, rotate and background-colour handlers read it to
    ''' decide which region rebuild to rerun.
    ''' </summary>
    Private _Mode As EditMode

    '余白幅
    Const spacing As Integer = 3

    ' アルバム情報を格納したList
    Private _AlbumList As List(Of String)


#End Region

#Region "プロパティ"

    ''' <summary>
    ''' Returns the full path written by the last confirmed save; it stays Nothing if the form
    ''' closed without saving.
    ''' </summary>
    Public Function GetSaveFilePath() As String
        Return _SaveFilePath
    End Function

#End Region

    Public Sub New()
        ' この呼び出しはデザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        System.Diagnostics.Debug.WriteLine(picSaveImg.Width & ":" & Width)
        ' Making the frame a child of PictureBox1 puts its Left/Top in PictureBox1's client
        ' coordinates, which RngeSet uses directly as pixel offsets into the image.
        PicDispArea.Parent = PictureBox1
        System.Diagnostics.Debug.WriteLine(picSaveImg.Width & ":" & Width)


    End Sub

    Private Sub EditPicture_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'モード初期化
        _Mode = EditMode.Normal
        System.Diagnostics.Debug.WriteLine(picSaveImg.Width & ":" & Width)
        ' Runs while txtFilePath is still empty, so the editing panels start disabled until a file
        ' is opened.
        initControl()
        System.Diagnostics.Debug.WriteLine(picSaveImg.Width & ":" & Width)


        ' アルバム情報表示処理（コントロール初期化含む）
        ListView()


        ' The nine positions are added in grid order; the Paint handlers compare the selected text
        ' against these same constants, so the strings must match exactly.
        CmbImgEditPosition.Items.Add(MyConstants.IMG_POSITION_01_LEFT_TOP)
        CmbImgEditPosition.Items.Add(MyConstants.IMG_POSITION_02_CENTER_TOP)
        CmbImgEditPosition.Items.Add(MyConstants.IMG_POSITION_03_RIGHT_TOP)

        CmbImgEditPosition.Items.Add(MyConstants.IMG_POSITION_04_LEFT_CENTER)
        CmbImgEditPosition.Items.Add(MyConstants.IMG_POSITION_05_CENTER)
        CmbImgEditPosition.Items.Add(MyConstants.IMG_POSITION_06_RIGHT_CENTER)

        CmbImgEditPosition.Items.Add(MyConstants.IMG_POSITION_07_LEFT_BOTTOM)
        CmbImgEditPosition.Items.Add(MyConstants.IMG_POSITION_08_CENTER_BOTTOM)
        CmbImgEditPosition.Items.Add(MyConstants.IMG_POSITION_09_RIGHT_BOTTOM)

        txtMessageSet.Text = My.Settings.IMG_EDIT_TEXT_16Bit
        ' The font setting is a comma-separated string of name, size, style and colour, the same
        ' layout btnSaveImage_Click writes; for example a value like Name,12,1,#FFFFFF gives
        ' 12-point bold text, the third field being the integer value of FontStyle.
        txtMessageSet.Font = New System.Drawing.Font(My.Settings.IMG_EDIT_FONT_16Bit.Split(",")(0), CType(My.Settings.IMG_EDIT_FONT_16Bit.Split(",")(1), Single), CType(My.Settings.IMG_EDIT_FONT_16Bit.Split(",")(2), FontStyle))

        '色設定
        PnlImgEditFontColor.BackColor = ColorTranslator.FromHtml(My.Settings.IMG_EDIT_FONT_16Bit.Split(",")(3))
        ' The background colour goes to both the swatch panel and the preview boxes, so any area
        ' of a preview not covered by image pixels shows it.
        PnlImgEditBackColor.BackColor = ColorTranslator.FromHtml(My.Settings.IMG_EDIT_BACKGROUND_COLOR)
        PnlImgEditFontBackColor.BackColor = ColorTranslator.FromHtml(My.Settings.IMG_EDIT_TEXT_BACKGROUND_COLOR)
        picSaveImg.BackColor = ColorTranslator.FromHtml(My.Settings.IMG_EDIT_BACKGROUND_COLOR)
        picSaveimg2.BackColor = ColorTranslator.FromHtml(My.Settings.IMG_EDIT_BACKGROUND_COLOR)

        ' Setting SelectedItem raises SelectedIndexChanged, which resets FontX and FontY to 0; the
        ' saved offsets are therefore restored only after this line.
        CmbImgEditPosition.SelectedItem = My.Settings.IMG_EDIT_POSITION
        ' The stored value is used as the alpha of the text backing; it must lie within the
        ' TrackBar's Minimum to Maximum or the assignment throws.
        TrackBar1.Value = My.Settings.IMG_EDIT_TRANSPARENT
        FontX = My.Settings.IMG_EDIT_POS_X
        FontY = My.Settings.IMG_EDIT_POS_Y


        System.Diagnostics.Debug.WriteLine(picSaveImg.Width & ":" & Width)
        ' The meter type selects one of two height settings, and all five controls get the same
        ' height so the frame, both previews and the scratch box stay aligned; widths come from
        ' the designer.
        If My.Settings.METER_TYPE = MyConstants.METER_TYPE_GT1830 Then

            PicDispArea.Height = My.Settings.IMG_HEIGHT_16Bit
            Panel7.Height = My.Settings.IMG_HEIGHT_16Bit
            picSaveImg.Height = My.Settings.IMG_HEIGHT_16Bit
            picSaveimg2.Height = My.Settings.IMG_HEIGHT_16Bit
            picSaveDummy.Height = My.Settings.IMG_HEIGHT_16Bit
        Else
            PicDispArea.Height = My.Settings.IMG_HEIGHT2_16Bit
            Panel7.Height = My.Settings.IMG_HEIGHT2_16Bit
            picSaveImg.Height = My.Settings.IMG_HEIGHT2_16Bit
            picSaveimg2.Height = My.Settings.IMG_HEIGHT2_16Bit
            picSaveDummy.Height = My.Settings.IMG_HEIGHT2_16Bit
        End If
    End Sub
    ''' <summary>
    ''' コントロール状態の初期化
    ''' </summary>
    Private Sub initControl()
        ' Only when no file has been chosen are the panels disabled; the list stays usable either
        ' way.
        If txtFilePath.Text.Equals("") Then
            pnlImageCon.Enabled = False
            pnlImgEdit.Enabled = False
            EditPicEnabled(False)
        End If
        lstImg.Enabled = True
    End Sub


    ''' <summary>
    ''' コントロール状態の初期化
    ''' </summary>
    Private Sub editControl()
        ' Called right after a file is opened: mouse selection stays off until Free mode is
        ' chosen, and save and text controls stay disabled until a region has been produced.
        IsEdit = False
        pnlImageCon.Enabled = True
        pnlImgEdit.Enabled = True
        EditPicEnabled(False)
        lblMessage.Text = "画像の編集方法を選択して下さい"
        lblMessage.Visible = True
    End Sub
    ''' <summary>
    ''' コントロール状態の初期化
    ''' </summary>
    Private Sub saveControl()
        ' Called once a region exists, enabling save and every text-format control.
        pnlImageCon.Enabled = True
        pnlImgEdit.Enabled = True
        EditPicEnabled(True)
    End Sub

    ''' <summary>
    ''' Toggles the save button, preview choice and all message-format controls together.
    ''' </summary>
    Private Sub EditPicEnabled(ByVal bEnabled As Boolean)
        btnSaveImage.Enabled = bEnabled
        rdoStreach.Enabled = bEnabled
        rdoRetunImg.Enabled = bEnabled

        BtnImgEditBackColor.Enabled = bEnabled
        btnFontSet.Enabled = bEnabled
        BtnImgEditFontColor.Enabled = bEnabled
        BtnImgEditFontBackColor.Enabled = bEnabled
        CmbImgEditPosition.Enabled = bEnabled
        pnlFontMove.Enabled = bEnabled
        TrackBar1.Enabled = bEnabled
        txtMessageSet.Enabled = bEnabled

    End Sub

    ''' <summary>
    ''' アルバム情報リストビュー・詳細表示処理
    ''' </summary>
    Private Sub ListView()
        ' アルバム情報取得
        GetAlbumInfo()

        ' アルバム情報表示処理（コントロール初期化含む）
        SetAlbumInfo()
    End Sub

    ''' <summary>
    ''' アルバム情報取得
    ''' </summary>
    Private Sub GetAlbumInfo()

        ' Rebuilt on every call; its indices match the lstImg items because SetAlbumInfo adds one
        ' item per entry in the same order, and btnDeleteImg_Click relies on that.
        _AlbumList = New List(Of String)

        Dim d As String = ModuleDemo.ImageSaveDirectory
        ' Only PNG files directly in the save directory are listed, in the order
        ' Directory.GetFiles returns them.
        Dim files As String() = Directory.GetFiles(d, "*.png")
        For Each f As String In files
            _AlbumList.Add(f)
        Next
    End Sub

    Private Sub SetAlbumInfo()

        ' リストビュークリア
        lstImg.Items.Clear()
        lstImg.ScrollAlwaysVisible = True
        ' Owner drawing with variable height makes the list raise MeasureItem and DrawItem for
        ' each item.
        lstImg.DrawMode = DrawMode.OwnerDrawVariable
        Dim bmp As Bitmap
        Dim resizeImage As Bitmap
        Dim stream As FileStream
        Dim canvas As Graphics

        ' アルバム情報の数でループ
        For i As Integer = 0 To _AlbumList.Count - 1

            ' Every thumbnail has the fixed size ImgListWidthDisp by ImgListHeightDisp, and the
            ' source is stretched to it without keeping its aspect ratio.
            resizeImage = New Bitmap(ModuleDemo.ImgListWidthDisp, ModuleDemo.ImgListHeightDisp)
            ' netframewrok 2.0url:http://codezine.jp/article/detail/68 より
            stream = File.OpenRead(_AlbumList.Item(i))
            ' The decoded bitmap is drawn into resizeImage and then disposed, and the stream is
            ' closed, so the list keeps only small copies and holds no handle on the files after
            ' the loop.
            bmp = CType(Bitmap.FromStream(stream), Bitmap) 'rectange1のデータ
            stream.Close()
            canvas = Graphics.FromImage(resizeImage)
            canvas.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            canvas.DrawImage(bmp, 0, 0, ModuleDemo.ImgListWidthDisp, ModuleDemo.ImgListHeightDisp)
            bmp.Dispose()
            canvas.Dispose()
            ' リストビューにアイテム追加
            lstImg.Items.Add(resizeImage)
        Next
    End Sub

    ''' <summary>
    ''' Centres each thumbnail in its item; for example an item 100 wide with an 80-wide image
    ''' starts drawing at Bounds.X + 10, and the \ integer division drops odd half pixels.
    ''' </summary>
    Private Sub ListBox1_DrawItem(ByVal sender As Object, _
                                            ByVal e As System.Windows.Forms.DrawItemEventArgs) _
                                        Handles lstImg.DrawItem

        ' スクロール等要素外の時は落とす
        If e.Index = -1 Then
            ' Index -1 is raised for an empty list area and has no item to read.
            Return
        End If

        ' 項目の背景を描画する
        e.DrawBackground()

        ' 描画する画像
        Dim img As Image = CType(lstImg.Items(e.Index), Image)
        ' 要素の中央に描画する。
        e.Graphics.DrawImage(img, e.Bounds.X + _
                                  (e.Bounds.Width - img.Width) \ 2, _
                             e.Bounds.Y + _
                             (e.Bounds.Height - img.Height) \ 2)

        ' フォーカスのある項目には、フォーカス四角を描画する
        e.DrawFocusRectangle()

    End Sub

    ''' <summary>
    ''' Item height is image height plus 6, so with the centring in DrawItem a 60-pixel thumbnail
    ''' gets a 66-pixel item with 3 pixels above and below.
    ''' </summary>
    Private Sub ListBox1_MeasureItem(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MeasureItemEventArgs) _
        Handles lstImg.MeasureItem


        '■描画する画像の高さに６足して要素の高さとする
        Dim img As Image = CType(lstImg.Items(e.Index), Image)
        e.ItemHeight = img.Height + 6
    End Sub

#Region "フィールド"
    ''' <summary>
    ''' Loads the file into PictureBox1, discarding any zoom or rotation; txtFilePath keeps the
    ''' absolute path that btnPicReturn_Click and the save naming rely on.
    ''' </summary>
    Private Sub DispImage(ByVal filePath As String)
        PictureBox1.ImageLocation = filePath
        txtFilePath.Text = Path.GetFullPath(filePath)

    End Sub
    '選択開始位置
    Dim sPos As MouseEventArgs
    ''' <summary>
    ''' sPos is where the drag began and ePos the last position seen by MouseMove; FreeRngSet builds
    ''' its rectangle from these two.
    ''' </summary>
    Dim ePos As MouseEventArgs
    ''' <summary>
    ''' Gate for the PictureBox1 mouse handlers; only Free mode turns it on.
    ''' </summary>
    Dim IsEdit As Boolean = False
#End Region
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown

        If Not IsEdit Then Return
        '左クリック
        If e.Button = MouseButtons.Left Then
            ' Both ends start at the press point, so a click without movement gives a zero-size
            ' rectangle that FreeRngSet rejects.
            sPos = e
            ePos = e
        End If
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseMove

        If Not IsEdit Then Return
        If e.Button = MouseButtons.Left Then

            Dim g As Graphics = PictureBox1.CreateGraphics
            Dim p As New Pen(Color.Black, 1)
            p.DashStyle = Drawing2D.DashStyle.Dash
            '前回描画分を消去します
            PictureBox1.Refresh()
            ' Draws with the previous ePos before updating it, so the outline trails the cursor by
            ' one move event.
            g.DrawRectangle(p, sPos.X, sPos.Y, ePos.X - sPos.X, ePos.Y - sPos.Y)
            ePos = e
            g.Dispose()
        End If

    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseUp
        If Not IsEdit Then Return
        If e.Button = MouseButtons.Left Then
            ' The selection uses the ePos recorded by the last MouseMove, not the release
            ' position.
            FreeRngSet()
        End If
    End Sub

    Private Sub btnCutImage_Click(sender As System.Object, e As System.EventArgs)
        RngeSet()
    End Sub

    ''' <summary>
    ''' Copies the pixels under the frame into picSaveImg at the frame's size; for example a frame
    ''' at (5,5) of 200x100 takes source columns 5 to 204 and rows 5 to 104. picSaveimg2 then shares
    ''' the same image object.
    ''' </summary>
    Private Sub RngeSet()
        Dim rRng As New Rectangle(PicDispArea.Left, PicDispArea.Top, PicDispArea.Width, PicDispArea.Height)
        ' Works on a copy, so the source image can later be replaced or disposed by the zoom
        ' handlers.
        Dim bmp As New Bitmap(PictureBox1.Image)
        ' 変換後描画先画像
        With picSaveImg
            .Image = New Bitmap(PicDispArea.Width, PicDispArea.Height)
            ' AutoSize sizes picSaveImg to the bitmap, which equals the frame size.
            .SizeMode = PictureBoxSizeMode.AutoSize
            ' netframewrok 2.0url:http://codezine.jp/article/detail/68 より
            Dim canvas As Graphics = Graphics.FromImage(.Image)
            ' Clearing with the chosen background colour means any part of the frame lying outside
            ' the image shows that colour.
            canvas.Clear(PnlImgEditBackColor.BackColor)
            canvas.DrawImage(bmp, 0, 0, rRng, GraphicsUnit.Pixel)
            ' The bitmap already has the frame's size, so createThumbnail scales by 1 and returns
            ' a same-size copy drawn at 0,0.
            resizePic()

            bmp.Dispose()
            canvas.Dispose()

            '保存用プレビューイメージの設定
            picSaveimg2.Image = picSaveImg.Image

        End With
    End Sub
    ''' <summary>
    ''' Finishes a mouse selection: it redraws the final outline, cuts that rectangle from the image
    ''' into picSaveImg, builds the filled version in picSaveimg2 and enables saving.
    ''' </summary>
    Private Sub FreeRngSet()
        ' Clears the rubber-band drawing, then draws the final rectangle once so it stays visible
        ' until the next repaint.
        PictureBox1.Refresh()

        Dim g As Graphics = PictureBox1.CreateGraphics
        Dim p As New Pen(Color.Black, 1)
        p.DashStyle = Drawing2D.DashStyle.Dash
        g.DrawRectangle(p, sPos.X, sPos.Y, ePos.X - sPos.X, ePos.Y - sPos.Y)
        g.Dispose()

        Dim rFreeRng As Rectangle = New Rectangle(sPos.X, sPos.Y, ePos.X - sPos.X, ePos.Y - sPos.Y)
        ' The region must reach at least 2 pixels right and down from the start; dragging up or
        ' left gives a negative size and nothing is cut. For example, start (10,10) and end
        ' (11,50) gives width 1 and returns.
        If ePos.X - sPos.X < 2 Or ePos.Y - sPos.Y < 2 Then Return

        Dim bmp As New Bitmap(PictureBox1.Image)
        ' 変換後描画先画像
        With picSaveImg
            .Image = New Bitmap(ePos.X - sPos.X, ePos.Y - sPos.Y)
            ' Zoom shows the cut region scaled to the box with its aspect ratio kept, without
            ' letterboxing baked into the bitmap.
            .SizeMode = PictureBoxSizeMode.Zoom

            ' netframewrok 2.0url:http://codezine.jp/article/detail/68 より
            Dim canvas As Graphics = Graphics.FromImage(.Image)
            canvas.Clear(PnlImgEditBackColor.BackColor)
            canvas.DrawImage(bmp, 0, 0, rFreeRng, GraphicsUnit.Pixel)

            bmp.Dispose()
            canvas.Dispose()

            ' Produces the cover-filled version of the same region for the stretch preview.
            SetSagveImg2(sPos.X, sPos.Y, ePos.X - sPos.X, ePos.Y - sPos.Y)

            saveControl()
        End With
    End Sub

    ''' <summary>
    ''' Replaces picSaveImg.Image with a letterboxed copy sized to the frame.
    ''' </summary>
    Private Sub resizePic()
        'リサイズ先の大きさを決める変数
        Dim w As Integer = PicDispArea.Width
        Dim h As Integer = PicDispArea.Height

        'サムネイルの生成
        Dim tmb As Image = createThumbnail(picSaveImg.Image, PicDispArea.Width, PicDispArea.Height)
        picSaveImg.Image = tmb
        picSaveImg.Refresh()

    End Sub

    ''' <summary>
    ''' Uses the whole image as the region; picSaveImg is given the same Image object as
    ''' PictureBox1, not a copy.
    ''' </summary>
    Private Sub btnAllRange_Click(sender As System.Object, e As System.EventArgs) Handles btnAllRange.Click
        SetEditmode(EditMode.Normal)
        PictureBox1.Refresh()
        'リサイズ先の大きさを決める変数
        With picSaveImg
            .SizeMode = PictureBoxSizeMode.Zoom
            Dim w As Integer = PicDispArea.Width
            Dim h As Integer = PicDispArea.Height
            .BackColor = PnlImgEditBackColor.BackColor

            ' Because the object is shared, the zoom handlers check for it before disposing the
            ' old image, and a rotation also turns this preview.
            .Image = PictureBox1.Image
            SetSagveImg2(0, 0, PictureBox1.Width, PictureBox1.Height)
            saveControl()
        End With
    End Sub
    ''' <summary>
    ''' Scales the region so it covers the whole frame in both directions while keeping its ratio,
    ''' then crops the overflow evenly from both sides. The region is first copied unscaled into
    ''' picSaveDummy, then resized, and the centred frame-sized window is drawn into picSaveimg2.
    ''' </summary>
    Private Sub SetSagveImg2(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)

        Dim scbrw As Single
        Dim scbrh As Single
        Dim sctmw As Single
        Dim ar_scale As Single = PicDispArea.Width / PicDispArea.Height
        ' VB's / is floating division; FreeRngSet only calls this with at least 2 pixels in each
        ' direction.
        Dim ar_photo As Single = width / height
        Dim scaleA As Single
        Dim tmw As Single
        Dim tmh As Single


        Dim ofsx As Single
        Dim ofsy As Single


        ' Example with a 200x100 frame (ratio 2) and a 400x100 region (ratio 4): scaleA = 200/4 =
        ' 50, sctmw = 100/50 = 2, tmw = 400, tmh = 100, ofsx = (400-200)/2 = 100, so the middle
        ' 200 columns are kept.
        If ar_scale < ar_photo Then
            scbrw = PicDispArea.Width
            scaleA = PicDispArea.Width / ar_photo
            sctmw = PicDispArea.Height / scaleA
            tmw = scbrw * sctmw
            tmh = PicDispArea.Height
            ofsx = (tmw - PicDispArea.Width) / 2
            ofsy = 0
        Else
            ' Example with a 200x100 frame and a 100x100 region (ratio 1): scbrw = 100, sctmw =
            ' 200/100 = 2, tmw = 200, tmh = 200, ofsy = (200-100)/2 = 50, so rows 50 to 149 are
            ' kept.
            scbrw = PicDispArea.Height * ar_photo
            scaleA = PicDispArea.Height
            sctmw = PicDispArea.Width / scbrw
            tmw = PicDispArea.Width
            tmh = scaleA * sctmw
            ofsx = 0
            ofsy = (tmh - PicDispArea.Height) / 2
        End If

        Dim rng As Rectangle = New Rectangle(x, y, width, height)

        ' The copy lets the unscaled region be cut without touching PictureBox1's image.
        Dim bmp As New Bitmap(PictureBox1.Image)
        ' PictureBoxのサイズに変更したサムネイルを表示する

        ' 変換後描画先画像
        picSaveDummy.Image = New Bitmap(width, height)


        ' netframewrok 2.0url:http://codezine.jp/article/detail/68 より
        Dim canvas As Graphics = Graphics.FromImage(picSaveDummy.Image)
        canvas.Clear(PnlImgEditBackColor.BackColor)
        canvas.DrawImage(bmp, 0, 0, rng, GraphicsUnit.Pixel)
        bmp.Dispose()
        canvas.Dispose()

        ' リサイズ用
        Dim Rect As Rectangle
        ' The Single offsets and target sizes are converted to Integer with rounding here and in
        ' the Bitmap(Image, width, height) call, which stretches picSaveDummy's image to tmw by
        ' tmh.
        Rect = New Rectangle(ofsx, ofsy, PicDispArea.Width, PicDispArea.Height)

        ' サムネイル作成
        Dim bmp2 As Bitmap = New Bitmap(picSaveDummy.Image, tmw, tmh)
        ' PictureBoxのサイズに変更したサムネイルを表示する
        picSaveimg2.Image = New Bitmap(PicDispArea.Width, PicDispArea.Height)

        ' netframewrok 2.0url:http://codezine.jp/article/detail/68 より
        Dim canvas2 As Graphics = Graphics.FromImage(picSaveimg2.Image)
        canvas2.Clear(PnlImgEditBackColor.BackColor)
        ' Copies only the centred window, starting at the offset, into picSaveimg2 at 0,0.
        canvas2.DrawImage(bmp2, 0, 0, Rect, GraphicsUnit.Pixel)

        ' リソースの解放
        bmp2.Dispose()
        canvas2.Dispose()

    End Sub
    ''' <summary>
    ''' Switches to frame mode, resets the frame to (5,5) in PictureBox1 coordinates and cuts the
    ''' region under it.
    ''' </summary>
    Private Sub btnCutRng_Click(sender As System.Object, e As System.EventArgs) Handles btnCutRng.Click
        SetEditmode(EditMode.meterSize)
        saveControl()
        PicDispArea.Left = 5
        PicDispArea.Top = 5
        RngeSet()

    End Sub

    ''' <summary>
    ''' Clears all three previews and disables saving until a mouse drag finishes a new region.
    ''' </summary>
    Private Sub btnRngeSelf_Click(sender As System.Object, e As System.EventArgs) Handles btnRngeSelf.Click
        picSaveImg.Image = Nothing
        picSaveimg2.Image = Nothing
        picSaveDummy.Image = Nothing
        EditPicEnabled(False)
        SetEditmode(EditMode.Free)
    End Sub
    ''' <summary>
    ''' Each mode sets the mouse gate, the visibility of the frame and arrow panel, and the hint
    ''' message together, then records the mode.
    ''' </summary>
    Private Sub SetEditmode(ByVal prmMode As EditMode)
        Select Case prmMode
            Case EditMode.Normal
                IsEdit = False
                pnlControl.Visible = False
                PicDispArea.Visible = False
                lblMessage.Visible = False
            Case EditMode.Free
                IsEdit = True
                pnlControl.Visible = False
                PicDispArea.Visible = False
                lblMessage.Text = "カスタム画面に設定したい範囲をマウスで指定して下さい"
                lblMessage.Visible = True
            Case EditMode.meterSize
                ' Erases any outline left from a free selection.
                PictureBox1.Refresh()

                IsEdit = False
                pnlControl.Visible = True
                PicDispArea.Visible = True
                lblMessage.Text = "画像内のフレームを移動させて、カスタム画面に設定したい範囲を指定して下さい"
                lblMessage.Visible = True
        End Select
        _Mode = prmMode

    End Sub

    ''' <summary>
    ''' Enlarges by 10 percent from the control's current size, for example 400x300 to 440x330;
    ''' AutoSize then grows PictureBox1 to the new image. Repeated steps resample each time, and
    ''' btnPicReturn_Click reloads the file to get the original pixels back.
    ''' </summary>
    Private Sub btnExpansion_Click(sender As System.Object, e As System.EventArgs) Handles btnExpansion.Click
        PictureBox1.SizeMode = PictureBoxSizeMode.AutoSize
        Dim sImg As Image = PictureBox1.Image
        ' 変換後描画先画像
        Dim dImg As Bitmap = New Bitmap(CInt(PictureBox1.Width * 1.1), CInt(PictureBox1.Height * 1.1))
        ' netframewrok 2.0url:http://codezine.jp/article/detail/68 より
        Dim canvas As Graphics = Graphics.FromImage(dImg)
        canvas.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        canvas.DrawImage(sImg, 0, 0, dImg.Width, dImg.Height)
        ' If the preview shares the old image (after btnAllRange_Click), it is repointed before
        ' disposal so it never paints a disposed image.
        If picSaveImg.Image Is sImg Then picSaveImg.Image = dImg
        sImg.Dispose()
        canvas.Dispose()
        PictureBox1.Image = dImg
        ' The frame keeps its coordinates, so it now covers different pixels and the region is cut
        ' again.
        If _Mode = EditMode.meterSize Then RngeSet()

    End Sub

    ''' <summary>
    ''' Shrinks by 10 percent with CInt rounding, for example 400x300 to 360x270, and 333 to 300
    ''' because 299.7 rounds up.
    ''' </summary>
    Private Sub btnReduce_Click(sender As System.Object, e As System.EventArgs) Handles btnReduce.Click
        PictureBox1.SizeMode = PictureBoxSizeMode.AutoSize
        Dim sImg As Image = PictureBox1.Image
        ' 変換後描画先画像
        Dim dImg As Bitmap = New Bitmap(CInt(PictureBox1.Width * 0.9), CInt(PictureBox1.Height * 0.9))
        ' netframewrok 2.0url:http://codezine.jp/article/detail/68 より
        Dim canvas As Graphics = Graphics.FromImage(dImg)
        canvas.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        canvas.DrawImage(sImg, 0, 0, dImg.Width, dImg.Height)

        If picSaveImg.Image Is sImg Then picSaveImg.Image = dImg
        sImg.Dispose()
        canvas.Dispose()
        PictureBox1.Image = dImg
        If _Mode = EditMode.meterSize Then RngeSet()
    End Sub

    ''' <summary>
    ''' Reloads the original file, discarding every zoom and rotation step.
    ''' </summary>
    Private Sub btnPicReturn_Click(sender As System.Object, e As System.EventArgs) Handles btnPicReturn.Click
        DispImage(txtFilePath.Text)

    End Sub

    Private Sub btnRotation_Click(sender As System.Object, e As System.EventArgs) Handles btnRotation.Click
        With PictureBox1
            ' RotateFlip changes the image in place, so a preview sharing this object turns too.
            .Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
            .Refresh()
        End With

        ' Only frame mode recuts automatically; free and whole-image regions are left as they
        ' were.
        If _Mode = EditMode.meterSize Then RngeSet()
    End Sub

#Region "サムネイル生成関数"
    ''' <summary>
    '''生成関数
    ''' </summary>
    Private Function createThumbnail(ByVal image As Image, ByVal w As Integer, ByVal h As Integer) As Image

        ' 生成するサムネイル用BitmapオブジェクトとGraphicsオブジェクトの用意
        Dim b As New Bitmap(w, h)
        ' Fits the image inside w by h keeping its ratio, centred over black rather than the
        ' chosen background colour.
        Dim g As Graphics = Graphics.FromImage(b)
        g.FillRectangle(New SolidBrush(Color.Black), 0, 0, w, h)

        ' 描画領域にあわせて描画画像をリサイズ
        Dim scaleX As Double = w / image.Width
        Dim scaleY As Double = h / image.Height
        ' The smaller ratio wins; for example a 400x100 image into 200x100 gives scale 0.5, a
        ' 200x50 tile and a vertical offset of (100-50)\2 = 25.
        Dim scale As Double = Math.Min(scaleX, scaleY)
        Dim tileWidth As Integer = CInt(image.Width * scale)
        Dim tileHeight As Integer = CInt(image.Height * scale)
        g.DrawImage(image, (w - tileWidth) \ 2, (h - tileHeight) \ 2, tileWidth, tileHeight)

        ' 後片付け
        g.Dispose()

        ' 生成したサムネイルを返す
        Return b
    End Function
#End Region


    ''' <summary>
    ''' After a file is chosen, it is loaded and the controls move to the "choose a method" state;
    ''' cancelling changes nothing.
    ''' </summary>
    Private Sub btnFilePath_Click(sender As System.Object, e As System.EventArgs) Handles btnFilePath.Click
        Dim fic As New OpenFileDialog()
        fic.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        fic.Filter = "画像ファイル(*.png;*.gif;*.jpg;*.jpeg;*.bmp)|*.png;*.gif;*.jpg;*.jpeg;*.bmp|すべてのファイル(*.*)|*.*"
        fic.FilterIndex = 1
        fic.Title = "開くファイルを選択してください"
        fic.RestoreDirectory = True
        If fic.ShowDialog() = Windows.Forms.DialogResult.OK Then
            DispImage(fic.FileName)
            editControl()

        End If
    End Sub

    ''' <summary>
    ''' The arrow buttons move the frame one pixel in PictureBox1 coordinates and recut the region
    ''' each time.
    ''' </summary>
    Private Sub btnMoveRight_Click(sender As System.Object, e As System.EventArgs) Handles btnMoveRight.Click
        PicDispArea.Left += 1
        RngeSet()

    End Sub

    Private Sub btnMoveLeft_Click(sender As System.Object, e As System.EventArgs) Handles btnMoveLeft.Click
        PicDispArea.Left -= 1
        RngeSet()
    End Sub

    Private Sub btnMoveUp_Click(sender As System.Object, e As System.EventArgs) Handles btnMoveUp.Click
        PicDispArea.Top -= 1
        RngeSet()
    End Sub

    Private Sub btnMoveDown_Click(sender As System.Object, e As System.EventArgs) Handles btnMoveDown.Click
        PicDispArea.Top += 1
        RngeSet()
    End Sub

    ''' <summary>
    ''' Renders the visible preview with its text overlay into a bitmap the size of the frame,
    ''' writes it as a PNG, stores the settings, refreshes the list and closes the form with OK.
    ''' </summary>
    Private Sub btnSaveImage_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveImage.Click

        '選択画像が存在しない場合処理を中止
        If File.Exists(txtFilePath.Text) = False Then Return


        '実行確認メッセージ
        If MessageBox.Show("現在の設定で画像を保存します。よろしいですか？" _
            , "確認", _
            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
            Windows.Forms.DialogResult.Yes Then
            Dim ext As String = LCase(txtFilePath.Text.Substring(txtFilePath.Text.LastIndexOf(".") + 1))
            ' The output name is the lowercased base name of the source plus .png, so for example
            ' Photo.JPG becomes photo.png in the save directory, replacing a file already there
            ' with that name.
            Dim filename As String = LCase(Path.GetFileName(txtFilePath.Text))
            Dim filenamewoe As String = LCase(Path.GetFileNameWithoutExtension(filename))
            ' The clip rectangle for both branches is taken from picSaveImg's client area.
            Dim rect As Rectangle = picSaveImg.ClientRectangle
            '描画先とするImageオブジェクトを作成する
            Dim canvas As New Bitmap(PicDispArea.Width, PicDispArea.Height)

            '図を描くためのGraphicsオブジェクトを取得する
            Dim g As Graphics = Graphics.FromImage(canvas)
            ' Wrapping the off-screen Graphics lets the control's own background and Paint code
            ' draw into canvas instead of onto the screen.
            Dim pevent As PaintEventArgs = New PaintEventArgs(g, rect)


            ' Whichever preview the radio buttons made visible is the one saved.
            If picSaveImg.Visible Then
                ' InvokePaint runs the PictureBox's painting, which draws its image and raises its
                ' Paint event, so the message overlay is included in the file.
                Me.InvokePaintBackground(picSaveImg, pevent)
                Me.InvokePaint(picSaveImg, pevent)
            Else
                Me.InvokePaintBackground(picSaveimg2, pevent)
                Me.InvokePaint(picSaveimg2, pevent)
            End If


            ' Uses the name built earlier in the save directory.
            filename = Path.GetFullPath(ModuleDemo.ImageSaveDirectory & "\" & filenamewoe & ".png")

            'ImageオブジェクトのSaveメソッドにより、PNG形式で保存する
            canvas.Save(filename, ImageFormat.Png)

            ' The text offsets, opacity and position are persisted so that the next Load restores
            ' the same layout.
            My.Settings.IMG_EDIT_POS_X = FontX
            My.Settings.IMG_EDIT_POS_Y = FontY

            My.Settings.IMG_EDIT_TRANSPARENT = TrackBar1.Value
            My.Settings.IMG_EDIT_POSITION = CmbImgEditPosition.SelectedItem.ToString()

            My.Settings.IMG_EDIT_TEXT_16Bit = txtMessageSet.Text
            ' Written in the same name,size,style,#RRGGBB layout that Load splits; the colour
            ' loses its alpha, and the size is formatted with the current culture.
            My.Settings.IMG_EDIT_FONT_16Bit = txtMessageSet.Font.Name & "," & txtMessageSet.Font.Size & "," & CType(txtMessageSet.Font.Style, Integer) & "," & (String.Format("#{0:X2}{1:X2}{2:X2}", PnlImgEditFontColor.BackColor.R, PnlImgEditFontColor.BackColor.G, PnlImgEditFontColor.BackColor.B))
            My.Settings.IMG_EDIT_BACKGROUND_COLOR = (String.Format("#{0:X2}{1:X2}{2:X2}", PnlImgEditBackColor.BackColor.R, PnlImgEditBackColor.BackColor.G, PnlImgEditBackColor.BackColor.B))
            My.Settings.IMG_EDIT_TEXT_BACKGROUND_COLOR = (String.Format("#{0:X2}{1:X2}{2:X2}", PnlImgEditFontBackColor.BackColor.R, PnlImgEditFontBackColor.BackColor.G, PnlImgEditFontBackColor.BackColor.B))

            ' Rebuilds the album list so it includes the new file.
            lstImg.Items.Clear()
            ListView()
            _SaveFilePath = filename
            ' Setting OK tells the caller the save happened, and the caller can then read
            ' GetSaveFilePath.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Closes without changing _SaveFilePath.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the cover-filled picSaveimg2, which is then the one saved.
    ''' </summary>
    Private Sub rdoStreach_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoStreach.CheckedChanged
        picSaveImg.Visible = False
        picSaveimg2.Visible = True
    End Sub

    ''' <summary>
    ''' Shows picSaveImg, the region at its own proportions, which is then the one saved.
    ''' </summary>
    Private Sub rdoRetunImg_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoRetunImg.CheckedChanged
        picSaveImg.Visible = True
        picSaveimg2.Visible = False
    End Sub

    ''' <summary>
    ''' The selected list index is used directly as an index into _AlbumList, which holds entries in
    ''' the same order as the list items.
    ''' </summary>
    Private Sub btnDeleteImg_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteImg.Click
        'リスト未選択の場合は処理を中止
        If lstImg.SelectedIndex < 0 Then Return

        '警告メッセージ
        If MessageBox.Show("選択されている画像を削除します。よろしいですか？" _
            , "画像ファイル削除", _
         MessageBoxButtons.YesNo, MessageBoxIcon.Information, _
         MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
            Return
        End If
        '選択されているファイルを取得
        Dim selFile As String = _AlbumList.Item(lstImg.SelectedIndex)

        ' After the delete, ListView rebuilds both the path list and the items, so indices line up
        ' again and the selection is gone, which is why the delete button is disabled.
        System.IO.File.Delete(selFile)
        ListView()

        btnDeleteImg.Enabled = False
    End Sub

    ''' <summary>
    ''' Any selection enables deletion.
    ''' </summary>
    Private Sub lstImg_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstImg.SelectedIndexChanged
        btnDeleteImg.Enabled = True
    End Sub

    ''' <summary>
    ''' Repaints both previews so the overlay follows typing.
    ''' </summary>
    Private Sub txtSetmessage_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMessageSet.TextChanged
        picSaveImg.Refresh()
        picSaveimg2.Refresh()
    End Sub

    ''' <summary>
    ''' Draws the message over the preview image: it splits it into lines, passes each through
    ''' MyCommon.AdjustImageString with the frame width, measures the result, picks an anchor from
    ''' the nine positions, adds the FontX/FontY offsets and paints a translucent box and the text.
    ''' Any exception, for example when no position is selected, ends painting of the overlay
    ''' without a message.
    ''' </summary>
    Private Sub picSaveImg_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles picSaveImg.Paint
        Try

            ' A fresh Font and brush are built on each paint and released by Using.
            Using fnt As New System.Drawing.Font(txtMessageSet.Font.Name, txtMessageSet.Font.Size, txtMessageSet.Font.Style), fntBrush As System.Drawing.Brush = New SolidBrush(PnlImgEditFontColor.BackColor)
            Dim msg As String = txtMessageSet.Text
            '表示メッセージがある場合

            If msg.Equals("") = False Then

                '書式設定
                Using FMT As New StringFormat
                ' Trailing spaces are counted in the measured width, so right and centre placement
                ' include them.
                FMT.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                Dim g As Graphics = e.Graphics


                '改行文字で分割する
                Dim msgs() As String = msg.Replace(vbCrLf, vbLf).Split(vbLf)
                Dim fntX As Single = 0
                Dim fntY As Single = 0
                Dim resmsg As String = ""
                '文字列を文字数調整する
                For i As Integer = 0 To msgs.Length - 1

                    '改行文字を削除する
                    msgs(i) = msgs(i).Replace(vbLf, "")

                    ' After splitting on LF, a stray CR left in a line is removed too.
                    msgs(i) = msgs(i).Replace(vbCr, "")

                    ' Lines are adjusted one at a time and joined again with CRLF.
                    If i > 0 Then
                        resmsg = resmsg & vbCrLf & MyCommon.AdjustImageString(msgs(i), g, fnt, PicDispArea.Width)
                    Else
                        resmsg = MyCommon.AdjustImageString(msgs(i), g, fnt, PicDispArea.Width)
                    End If
                Next
                'バイト配列に変換
                Dim bARR As Byte() = System.Text.Encoding.UTF8.GetBytes(resmsg)

                ' The layout width is twice the frame width, so lines up to that width are
                ' measured without being wrapped.
                Dim mesSize As SizeF = g.MeasureString(resmsg, _
                                                       fnt, _
                                                       PicDispArea.Width * 2, FMT)
                ' Top row puts y at 0, middle row at (H - h)/2, and anything else at the bottom;
                ' for example a frame height of 100 and text height of 30 gives 35 for middle and
                ' 70 for bottom.
                If CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_01_LEFT_TOP) Or _
                          CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_02_CENTER_TOP) Or _
            CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_03_RIGHT_TOP) Then
                    fntY = 0F

                ElseIf CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_04_LEFT_CENTER) Or _
            CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_05_CENTER) Or _
            CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_06_RIGHT_CENTER) Then

                    ' Text taller than the frame gives a negative y, and the text is clipped top
                    ' and bottom.
                    fntY = (PicDispArea.Height - mesSize.Height) / 2
                Else

                    fntY = PicDispArea.Height - mesSize.Height
                End If

                If CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_01_LEFT_TOP) Or _
                                  CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_04_LEFT_CENTER) Or _
                                  CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_07_LEFT_BOTTOM) Then

                    fntX = 0F
                ElseIf CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_02_CENTER_TOP) Or _
            CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_05_CENTER) Or _
            CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_08_CENTER_BOTTOM) Then

                    ' Same rule horizontally: left gives 0, centre gives (W - w)/2 and right gives
                    ' W - w.
                    fntX = (PicDispArea.Width - mesSize.Width) / 2
                Else

                    fntX = PicDispArea.Width - mesSize.Width
                End If

                Dim d As Integer
                Try
                    ' The value is the alpha of the backing box, where 0 is invisible and 255
                    ' opaque; Color.FromArgb only accepts 0 to 255.
                    d = TrackBar1.Value
                Catch ex As Exception
                    d = 128
                End Try

                Dim FontBackBrash As SolidBrush = New SolidBrush(Color.FromArgb(d, PnlImgEditFontBackColor.BackColor))

                e.Graphics.CompositingQuality = CompositingQuality.GammaCorrected
                ' The Single and Double sums are rounded to Integer by the Rectangle constructor,
                ' while DrawString takes them as Single, so box and text can differ by under a
                ' pixel.
                e.Graphics.FillRectangle(FontBackBrash, New Rectangle(fntX + FontX, fntY + FontY, mesSize.Width, mesSize.Height))
                e.Graphics.DrawString(resmsg, _
                                      fnt, _
                                      fntBrush, fntX + FontX, fntY + FontY)

                FontBackBrash.Dispose()
                End Using
            End If
            End Using
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same overlay drawing as picSaveImg_Paint; both must change together so the two previews and
    ''' the saved file place the text alike.
    ''' </summary>
    Private Sub picSaveImg2_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles picSaveimg2.Paint
        Try
            Using fnt As System.Drawing.Font = New System.Drawing.Font(txtMessageSet.Font.Name, txtMessageSet.Font.Size, txtMessageSet.Font.Style), fntBrush As System.Drawing.Brush = New SolidBrush(PnlImgEditFontColor.BackColor)
            Dim msg As String = txtMessageSet.Text
            '表示メッセージがある場合

            If msg.Equals("") = False Then

                '書式設定
                Using FMT As New StringFormat
                FMT.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                Dim g As Graphics = e.Graphics


                '改行文字で分割する
                Dim msgs() As String = msg.Replace(vbCrLf, vbLf).Split(vbLf)
                Dim fntX As Single = 0
                Dim fntY As Single = 0
                Dim resmsg As String = ""


                '文字列を文字数調整する
                For i As Integer = 0 To msgs.Length - 1

                    '改行文字を削除する
                    msgs(i) = msgs(i).Replace(vbLf, "")

                    msgs(i) = msgs(i).Replace(vbCr, "")

                    If i > 0 Then
                        resmsg = resmsg & vbCrLf & MyCommon.AdjustImageString(msgs(i), g, fnt, PicDispArea.Width)
                    Else
                        resmsg = MyCommon.AdjustImageString(msgs(i), g, fnt, PicDispArea.Width)
                    End If
                Next
                'バイト配列に変換
                Dim bARR As Byte() = System.Text.Encoding.UTF8.GetBytes(resmsg)

                Dim mesSize As SizeF = g.MeasureString(resmsg, _
                                                       fnt, _
                                                       PicDispArea.Width * 2, FMT)
                If CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_01_LEFT_TOP) Or _
                          CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_02_CENTER_TOP) Or _
            CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_03_RIGHT_TOP) Then
                    fntY = 0F

                ElseIf CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_04_LEFT_CENTER) Or _
            CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_05_CENTER) Or _
            CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_06_RIGHT_CENTER) Then

                    fntY = (PicDispArea.Height - mesSize.Height) / 2
                Else

                    fntY = PicDispArea.Height - mesSize.Height
                End If

                If CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_01_LEFT_TOP) Or _
                                  CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_04_LEFT_CENTER) Or _
                                  CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_07_LEFT_BOTTOM) Then

                    fntX = 0F
                ElseIf CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_02_CENTER_TOP) Or _
            CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_05_CENTER) Or _
            CmbImgEditPosition.SelectedItem.ToString().Equals(MyConstants.IMG_POSITION_08_CENTER_BOTTOM) Then

                    fntX = (PicDispArea.Width - mesSize.Width) / 2
                Else

                    fntX = PicDispArea.Width - mesSize.Width
                End If
                Dim d As Integer
                Try
                    d = TrackBar1.Value
                Catch ex As Exception
                    d = 128
                End Try

                Dim FontBackBrash As SolidBrush = New SolidBrush(Color.FromArgb(d, PnlImgEditFontBackColor.BackColor))

                e.Graphics.CompositingQuality = CompositingQuality.GammaCorrected
                e.Graphics.FillRectangle(FontBackBrash, New Rectangle(fntX + FontX, fntY + FontY, mesSize.Width, mesSize.Height))
                e.Graphics.DrawString(resmsg, _
                                      fnt, _
                                      fntBrush, fntX + FontX, fntY + FontY)


                FontBackBrash.Dispose()
                End Using
            End If
            End Using
        Catch ex As Exception
        End Try

    End Sub

    Private Sub BtnImgEditFontColor_Click(sender As System.Object, e As System.EventArgs) Handles BtnImgEditFontColor.Click
        '新しいColorDialogのインスタンスを作成する
        Dim cdlg As New ColorDialog()
        '初期選択色を設定する
        cdlg.Color = PnlImgEditFontColor.BackColor

        'ユーザー定義の色を表示可能にする
        'デフォルトでTrueなので必要はない
        cdlg.AllowFullOpen = True
        'ユーザー定義の色を選択可能にする（Trueが初期値）
        'ユーザー定義の色が表示可能でないと意味がない
        cdlg.SolidColorOnly = False

        'ColorDialogに色のリストを設定する
        cdlg.CustomColors = New Integer() {&H33, &H66, &H99, &HCC, &H3300, &H3333, &H3366, &H3399, &H33CC, &H6600, &H6633, &H6666, &H6699, &H66CC, &H9900, &H9933}

        'ダイアログを表示する
        If cdlg.ShowDialog() = DialogResult.OK Then
            'OKボタンがクリックされると、選択された色で表示する
            PnlImgEditFontColor.BackColor = cdlg.Color

            ' Both previews repaint so the new text colour shows right away.
            picSaveImg.Refresh()
            picSaveimg2.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a font from 9 to 48 points without effects or colour; any exception is
    ''' reported in a message box.
    ''' </summary>
    Private Sub btnFontSet_Click(sender As System.Object, e As System.EventArgs) Handles btnFontSet.Click
        Try

            Dim fd As FontDialog = New FontDialog()

            'ダイアログが表示されたときに、メッセージ欄のフォントを選択する 
            fd.Font = txtMessageSet.Font
            'ダイアログから選択できる最大のポイント数を48に設定する
            fd.MaxSize = 48
            '最小ポイント数を9に設定する
            fd.MinSize = 9
            '存在しないフォントやスタイルが指定された時に警告を表示する
            fd.FontMustExist = True
            '@がついた縦書き用のフォントを表示する
            fd.AllowVerticalFonts = True
            '取り消し線などの効果や色を指定するチェックボックスを表示しない
            fd.ShowColor = False
            fd.ShowEffects = False
            '固定ピッチフォントだけでなく、すべてのフォントを選択できるようにする
            fd.FixedPitchOnly = False
            'ベクトルフォントの選択を許可しない
            fd.AllowVectorFonts = False

            If fd.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Return
            End If

            ' A new Font is built from the chosen name, size and style, so the text box does not
            ' keep the dialog's object.
            txtMessageSet.Font = New System.Drawing.Font(fd.Font.Name, fd.Font.Size, fd.Font.Style)

            picSaveImg.Refresh()
            picSaveimg2.Refresh()
        Catch ex As Exception
            MsgBox("[M-23]フォントの設定に失敗しました。" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "エラー")

        End Try
    End Sub

    ''' <summary>
    ''' Clears the message and its stored setting at once, without waiting for a save.
    ''' </summary>
    Private Sub btnFontClear_Click(sender As System.Object, e As System.EventArgs) Handles btnFontClear.Click
        txtMessageSet.Text = ""
        picSaveImg.Refresh()
        picSaveimg2.Refresh()
        My.Settings.IMG_EDIT_TEXT_16Bit = ""
    End Sub

    Private Sub btnFontLeft_Click(sender As System.Object, e As System.EventArgs) Handles btnFontLeft.Click
        ' Moves the text one pixel from its anchor; the offsets are reset whenever the position
        ' changes.
        FontX -= 1
        picSaveImg.Refresh()
        picSaveimg2.Refresh()
    End Sub
    ''' <summary>
    ''' Offsets added to the computed anchor in both Paint handlers; they are loaded in Load and
    ''' saved with the other settings.
    ''' </summary>
    Dim FontX As Double = 0
    Dim FontY As Double = 0


    Private Sub btnFontUp_Click(sender As System.Object, e As System.EventArgs) Handles btnFontUp.Click
        FontY -= 1
        picSaveImg.Refresh()
        picSaveimg2.Refresh()
    End Sub

    Private Sub btnFontDown_Click(sender As System.Object, e As System.EventArgs) Handles btnFontDown.Click
        FontY += 1
        picSaveImg.Refresh()
        picSaveimg2.Refresh()
    End Sub

    Private Sub btnFontRight_Click(sender As System.Object, e As System.EventArgs) Handles btnFontRight.Click
        FontX += 1
        picSaveImg.Refresh()
        picSaveimg2.Refresh()
    End Sub

    ''' <summary>
    ''' Applies the last drag delta, repaints the form to clear trails, recuts the region under the
    ''' frame and enables saving.
    ''' </summary>
    Private Sub PicDispArea_MouseUp(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles PicDispArea.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim ctrl As Control = CType(sender, Control)
            ctrl.Left += e.X - startX
            ctrl.Top += e.Y - startY
            ' Repaints the whole form so no trace of the moved frame is left.
            Me.Refresh()
            RngeSet()
            saveControl()
        End If
    End Sub
    ''' <summary>
    ''' e.X is relative to the frame, which has already moved, so adding the offset from the grab
    ''' point keeps that point under the cursor; for example a grab at (10,10) with the mouse at
    ''' (15,12) shifts the frame by (5,2).
    ''' </summary>
    Private Sub PicDispArea_MouseMove(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles PicDispArea.MouseMove
        If e.Button = MouseButtons.Left Then
            Dim ctrl As Control = CType(sender, Control)
            ctrl.Left += e.X - startX
            ctrl.Top += e.Y - startY
        End If
    End Sub
    ''' <summary>
    ''' Records where inside the frame the drag began.
    ''' </summary>
    Private Sub PicDispArea_MouseDown(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles PicDispArea.MouseDown
        If e.Button = MouseButtons.Left Then
            startX = e.X
            startY = e.Y
        End If
    End Sub
    ''' <summary>
    ''' Grab point inside PicDispArea, in the frame's own coordinates.
    ''' </summary>
    Dim startX As Integer
    Dim startY As Integer

    ''' <summary>
    ''' Applies a new background colour to the swatch and picSaveImg, then rebuilds the preview for
    ''' the current mode so areas outside the image take the new colour.
    ''' </summary>
    Private Sub BtnImgEditBackColor_Click(sender As System.Object, e As System.EventArgs) Handles BtnImgEditBackColor.Click
        '新しいColorDialogのインスタンスを作成する
        Dim cdlg As New ColorDialog()
        '初期選択色を設定する
        cdlg.Color = PnlImgEditBackColor.BackColor

        'ユーザー定義の色を表示可能にする
        'デフォルトでTrueなので必要はない
        cdlg.AllowFullOpen = True
        'ユーザー定義の色を選択可能にする（Trueが初期値）
        'ユーザー定義の色が表示可能でないと意味がない
        cdlg.SolidColorOnly = False

        'ColorDialogに色のリストを設定する
        cdlg.CustomColors = New Integer() {&H33, &H66, &H99, &HCC, &H3300, &H3333, &H3366, &H3399, &H33CC, &H6600, &H6633, &H6666, &H6699, &H66CC, &H9900, &H9933}

        'ダイアログを表示する
        If cdlg.ShowDialog() = DialogResult.OK Then
            'OKボタンがクリックされると、選択された色で表示する
            PnlImgEditBackColor.BackColor = cdlg.Color
            Dim wid As Integer = PicDispArea.Width
            Dim hei As Integer = PicDispArea.Height
            picSaveImg.BackColor = PnlImgEditBackColor.BackColor
            ' Points picSaveImg back at the working image; frame and free modes then replace it
            ' with a freshly cut region.
            picSaveImg.Image = PictureBox1.Image
            saveControl()

            If _Mode = EditMode.meterSize Then
                RngeSet()
            ElseIf _Mode = EditMode.Normal Then
                picSaveImg.Refresh()
            ElseIf _Mode = EditMode.Free Then
                ' Recuts the free selection using the stored sPos and ePos.
                FreeRngSet()

            End If
        End If

    End Sub

    Private Sub BtnImgEditFontBackColor_Click(sender As System.Object, e As System.EventArgs) Handles BtnImgEditFontBackColor.Click
        '新しいColorDialogのインスタンスを作成する
        Dim cdlg As New ColorDialog()
        '初期選択色を設定する
        cdlg.Color = PnlImgEditFontBackColor.BackColor

        'ユーザー定義の色を表示可能にする
        'デフォルトでTrueなので必要はない
        cdlg.AllowFullOpen = True
        'ユーザー定義の色を選択可能にする（Trueが初期値）
        'ユーザー定義の色が表示可能でないと意味がない
        cdlg.SolidColorOnly = False

        'ColorDialogに色のリストを設定する
        cdlg.CustomColors = New Integer() {&H33, &H66, &H99, &HCC, &H3300, &H3333, &H3366, &H3399, &H33CC, &H6600, &H6633, &H6666, &H6699, &H66CC, &H9900, &H9933}

        'ダイアログを表示する
        If cdlg.ShowDialog() = DialogResult.OK Then
            'OKボタンがクリックされると、選択された色で表示する
            PnlImgEditFontBackColor.BackColor = cdlg.Color
            ' Both previews repaint so the backing box shows the new colour.
            picSaveImg.Refresh()
            picSaveimg2.Refresh()
        End If
    End Sub

    Private Sub CmbImgEditPosition_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CmbImgEditPosition.SelectedIndexChanged
        ' Offsets are reset so manual nudges start from the new anchor; this is also why Load
        ' restores the saved offsets after choosing the position.
        FontX = 0
        FontY = 0
        picSaveImg.Refresh()
        picSaveimg2.Refresh()

    End Sub

    Private Sub TrackBar1_Scroll(sender As System.Object, e As System.EventArgs) Handles TrackBar1.Scroll
        ' The opacity change shows in both previews as the slider moves.
        picSaveImg.Refresh()
        picSaveimg2.Refresh()
    End Sub

End Class
