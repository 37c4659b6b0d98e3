' Lets the user prepare two images for a meter and record them in the WORK_METER_IMAGE table: a
' custom picture scaled into a fixed-size 24bpp bitmap, and a name image drawn from entered text
' with a chosen font, colours and position. Load connects to the database and builds the controls
' from My.Settings. The picture buttons go through Set16BitImage, and the name-image button
' renders mBmp4Bit and saves its settings. The send button checks the choices with CheckALL,
' converts the name image with SaveImage4Bit, then writes one row through RegistDB and closes. The
' close handlers use IsNomalEnd to decide whether to confirm and whether to empty the work table.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports MeterImageSettings.MyCommon

Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "定数定義"
    Private Const SOURCE_NAME As String = "FrmMain.vb"


#End Region

#Region "グローバル変数定義"

    Public mMyDevicePathName As String
    Public mSyoriKbn As Integer
    ''' <summary>
    ''' Scaled custom picture shown in Pic16Bit and owned by this form; it is disposed before each
    ''' replacement and again when the form closes.
    ''' </summary>
    Private mBmp16Bit As Bitmap = Nothing
    ''' <summary>
    ''' Name image drawn by Btn4BitSetting_Click; SaveImage4Bit writes it to disk and
    ''' GetImageData4Bit takes its width and height from it.
    ''' </summary>
    Private mBmp4Bit As Bitmap = Nothing
    ''' <summary>
    ''' Full path of the copy kept in the custom-image folder, or empty when no picture is loaded;
    ''' this is the path RegistDB stores.
    ''' </summary>
    Private mImgPath16Bit As String = ""
    ''' <summary>
    ''' Set by SaveImage4Bit to the path of the PNG it wrote, not the GIF it converts to.
    ''' </summary>
    Private mImgPath4Bit As String = ""
    Private mDataPath As String = ""

    Private mSokuteiDataNum As Integer = 0

    ''' <summary>
    ''' Palette and per-pixel index data taken from the converter after SaveImage4Bit succeeds;
    ''' GetImageData4Bit packs both into one buffer.
    ''' </summary>
    Private mImgPalette4Bit As Imaging.ColorPalette
    Private mImgBitData() As Byte

    ''' <summary>
    ''' Set from the converter; when True the send button asks the user before it goes on.
    ''' </summary>
    Private mImgLowQuality As Boolean
    Private mAryDataList As ArrayList  '連続取得時に使用

    'スレッド関連
    Private mThreadEndFlg As Boolean = False

    Private mACTION As String = "" 'データIO指示部分

    Private mADDRESS_TOKEN As String = "" 'メモリのアドレス（17バイトか）
    Private mDATA() As Byte = Nothing
    Private mIMG_TYPE As Integer
    Private mACTION_NUM As Integer 'MCUに確認するデータの件数
    Private mNowActionNum As Integer

    Private mMessage As String

    Private mDb As Common.DBCommon
    ''' <summary>
    ''' Becomes True only after a successful registration, so that FormClosing skips its prompt and
    ''' FormClosed keeps the row just written.
    ''' </summary>
    Private IsNomalEnd As Boolean = False


    Private _savefilePath As String = ""

#End Region

#Region "フォームイベント"


    ''' <summary>
    ''' Disposes both bitmaps, then, unless registration finished, deletes every row of
    ''' WORK_METER_IMAGE in its own transaction; a failed delete is rolled back and the form still
    ''' closes without a message.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '終了時の処理
        Dim sql As String
        Dim nowComputerName As String

        ' The wait cursor is set for the cleanup, and the Finally puts the previous cursor back
        ' even when a step throws.
        Dim bakCur As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            If Not IsNothing(mBmp16Bit) Then
                mBmp16Bit.Dispose()
                mBmp16Bit = Nothing
            End If
            If Not IsNothing(mBmp4Bit) Then
                mBmp4Bit.Dispose()
                mBmp4Bit = Nothing
            End If
            If Not IsNomalEnd Then
                mDb.BeginTransaction()
                nowComputerName = System.Environment.MachineName
                Try
                    'データ削除
                    sql = "DELETE FROM WORK_METER_IMAGE"
                    mDb.ExecuteSQL(sql)
                    mDb.CommitTransaction()
                Catch ex As Exception
                    mDb.RollbackTransaction()
                    '本来はここに行ってはいけない
                End Try
            End If
        Finally
            '通常のカーソルに戻す
            System.Windows.Forms.Cursor.Current = bakCur
        End Try
    End Sub

    ''' <summary>
    ''' After a normal registration the form closes at once; otherwise answering No cancels the
    ''' close, so FormClosed and its table cleanup do not run.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If IsNomalEnd Then
            Return
        End If
        If MessageBox.Show("終了してもよろしいですか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
            '終了処理中断
            e.Cancel = True
        End If
    End Sub

    '初期処理
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Msg As String

        Try

            ' Controls are built from settings first; the database connection comes after, and it
            ' is first used when the form is sent or closed.
            InitComponent() 'コントロール初期表示処理
            mDb = New Common.DBCommon
            mDb.Connect()
            mSyoriKbn = MyConstants.SYORI_KBN_NONE
            ' The saved meter type picks the radio button and the preview height; setting Checked
            ' can also raise the CheckedChanged handlers at the end of the class, which set the
            ' same heights and save METER_TYPE again.
            If My.Settings.METER_TYPE = MyConstants.METER_TYPE_GT1830 Then
                RdoMeterType1830.Checked = True
                RdoMeterType1840.Checked = False
                Pnl16BitPreview.Height = My.Settings.IMG_HEIGHT_16Bit
                Pic16Bit.Height = My.Settings.IMG_HEIGHT_16Bit
            Else
                RdoMeterType1830.Checked = False
                RdoMeterType1840.Checked = True
                Pnl16BitPreview.Height = My.Settings.IMG_HEIGHT2_16Bit
                Pic16Bit.Height = My.Settings.IMG_HEIGHT2_16Bit
            End If

        Catch ex As Exception
            Msg = "[M-1]メイン画面表示処理で予期せぬエラーが発生しました。" & vbCrLf & ex.Message
            MsgBox(Msg, MsgBoxStyle.Critical, "エラー")
            ' A failure here leaves no usable screen, so the program is ended after the message.
            System.Windows.Forms.Application.Exit()
        End Try

    End Sub
#End Region

    Private Sub InitComponent()
        'カスタム画像エリア設定
        InitComponent16BitImg()   '２４ビット　カラー画像
        '名前画像エリア設定
        InitComponent4BitImg()    '２４ビット　インデックスカラー
    End Sub

#Region "カスタム画面、名前画面初期処理"
    ''' <summary>
    ''' Pic16Bit is sized before Set16BitImage runs, because that method builds its bitmap at the
    ''' picture box's current width and height.
    ''' </summary>
    Private Sub InitComponent16BitImg()
        Pic16Bit.Image = Nothing
        Pic16Bit.Width = My.Settings.IMG_WIDTH_16Bit
        Pic16Bit.Height = My.Settings.IMG_HEIGHT_16Bit

        Set16BitImage()
        ' Item 0 means endless display and item n means n seconds, giving 61 entries; the value
        ' sent is taken from NumericUpDown1, not from this list.
        Cmb16BitDispTime.Items.Add("エンドレス")
        For i As Integer = 1 To 60
            Cmb16BitDispTime.Items.Add(i & " 秒")
        Next
        Cmb16BitDispTime.SelectedIndex = 0
        ' DISP_TIME_KBN 0 selects endless display and any other value selects timed display; the
        ' numeric box gets the saved DISP_TIME in both cases but is enabled only when timed.
        If My.Settings.DISP_TIME_KBN = 0 Then
            RdoDispEndless.Checked = True
            RdoDispTime.Checked = False
            NumericUpDown1.Enabled = False
            NumericUpDown1.Value = My.Settings.DISP_TIME
        Else
            RdoDispEndless.Checked = False
            RdoDispTime.Checked = True
            NumericUpDown1.Enabled = True
            NumericUpDown1.Value = My.Settings.DISP_TIME
        End If
    End Sub

    Private Sub InitComponent4BitImg()

        Try
            Pic4Bit.Image = Nothing
            Pic4Bit.Width = My.Settings.IMG_WIDTH_4Bit
            Pic4Bit.Height = My.Settings.IMG_HEIGHT_4Bit
            Txt4BitName.Text = My.Settings.IMG_NAME_TEXT_4Bit
            ' IMG_NAME_FONT_4Bit holds four comma-separated fields, name, size, numeric style and
            ' #RRGGBB colour, written in that order by Btn4BitSetting_Click; for example
            ' "name,12,1,#FFFFFF" gives a 12 pt font with style value 1 and white text.
            Txt4BitFont.Font = New Font(My.Settings.IMG_NAME_FONT_4Bit.Split(",")(0), CType(My.Settings.IMG_NAME_FONT_4Bit.Split(",")(1), Single), CType(My.Settings.IMG_NAME_FONT_4Bit.Split(",")(2), FontStyle))
            ' The text box shows the same fields for reading, with "pt" after the size and the
            ' style given by GetFontStyleName, such as "name,12pt,<style>,#FFFFFF".
            Txt4BitFont.Text = My.Settings.IMG_NAME_FONT_4Bit.Split(",")(0) & "," & My.Settings.IMG_NAME_FONT_4Bit.Split(",")(1) & "pt," & GetFontStyleName(My.Settings.IMG_NAME_FONT_4Bit.Split(",")(2)) & "," & My.Settings.IMG_NAME_FONT_4Bit.Split(",")(3)
            Txt4BitFont.ForeColor = System.Drawing.ColorTranslator.FromHtml(My.Settings.IMG_NAME_FONT_4Bit.Split(",")(3))
            Pnl4BitFontColor.BackColor = System.Drawing.ColorTranslator.FromHtml(My.Settings.IMG_NAME_FONT_4Bit.Split(",")(3))
            ' A text colour whose three channels are all 192 or more counts as light and gets a
            ' black background, and any other colour gets silver; #FFFFFF gives black, while
            ' #808080 gives silver because 128 And &HC0 is 128.
            If (Txt4BitFont.ForeColor.R And &HC0) = &HC0 And (Txt4BitFont.ForeColor.G And &HC0) = &HC0 And (Txt4BitFont.ForeColor.B And &HC0) = &HC0 Then
                Txt4BitFont.BackColor = Color.Black
            Else
                Txt4BitFont.BackColor = Color.Silver
            End If

            ' The nine position texts are matched word for word in Btn4BitSetting_Click, so
            ' changing one here means changing it there too; if parsing the font above throws,
            ' this list is never filled.
            Cmb4BitPosition.Items.Add("上端左寄せ")
            Cmb4BitPosition.Items.Add("上端中央寄せ")
            Cmb4BitPosition.Items.Add("上端右寄せ")
            Cmb4BitPosition.Items.Add("中段左寄せ")
            Cmb4BitPosition.Items.Add("中段中央寄せ")
            Cmb4BitPosition.Items.Add("中段右寄せ")
            Cmb4BitPosition.Items.Add("下段左寄せ")
            Cmb4BitPosition.Items.Add("下段中央寄せ")
            Cmb4BitPosition.Items.Add("下段右寄せ")
            ' Selecting by the saved text picks the matching item; a saved value that is not among
            ' the nine leaves the selection unchanged.
            Cmb4BitPosition.SelectedItem = My.Settings.IMG_NAME_POSITION_4Bit
            Pnl4BitBackColor.BackColor = System.Drawing.ColorTranslator.FromHtml(My.Settings.IMG_BACKGROUND_COLOR_4Bit)

        Catch ex As Exception
            Dim Msg As String
            Msg = "[M-20]名前画像の初期設定でエラーが発生ました。" & vbCrLf & ex.Message
            MsgBox(Msg, MsgBoxStyle.Critical, "エラー")
        End Try
    End Sub
#End Region

#Region "１６ビットカラー画像初期処理"
    Private Sub Btn16BitPicSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn16BitPicSelect.Click
        '
        'カスタム画面の選択処理
        '
        Dim OFD As New OpenFileDialog

        ' The <%APP_PATH%> placeholder in the folder settings is replaced with the application's
        ' startup folder wherever these paths are used.
        OFD.InitialDirectory = My.Settings.IMG_PATH_16Bit.Replace("<%APP_PATH%>", Application.StartupPath)
        OFD.Filter = "画像ファイル(*.png;*.gif;*.jpg;*.jpeg;*.bmp)|*.png;*.gif;*.jpg;*.jpeg;*.bmp|すべてのファイル(*.*)|*.*"
        OFD.Title = "カスタム画面の選択"

        If OFD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            'カスタム画面を設定する
            Set16BitImage(OFD.FileName)
        End If
    End Sub

    ''' <summary>
    ''' With no path given, the first file in the custom-image folder whose path contains
    ''' DEFAULT_IMG_NAME is used, which is the file Btn16BitPicDef_Click keeps; if none matches,
    ''' strPath stays empty and File.Exists sends the code to the branch that clears the picture.
    ''' </summary>
    Private Sub Set16BitImage(Optional ByVal strPath As String = "")

        Dim fis As FileStream
        Dim i As Integer
        Dim bmp As Bitmap
        Dim g As Graphics
        Dim pic16BitName As String
        Dim bitExt As String
        Dim newpath As String
        Dim Msg As String

        If Not IsNothing(mBmp16Bit) Then
            mBmp16Bit.Dispose()
            mBmp16Bit = Nothing
        End If
        Try
            Dim workdir As String = My.Settings.IMG_PATH_16Bit.Replace("<%APP_PATH%>", Application.StartupPath)
            'ファイル名を部分指定で取ろうかしら。
            If strPath.Equals("") Then
                Dim fileNames() As String
                fileNames = IO.Directory.GetFiles(workdir)
                If Not IsNothing(fileNames) Then
                    For i = 0 To fileNames.Length - 1
                        If fileNames(i).IndexOf(MyConstants.DEFAULT_IMG_NAME) > 0 Then
                            strPath = fileNames(i)
                            Exit For
                        End If
                    Next
                End If
            End If
            If File.Exists(strPath) Then
                ' The source is drawn scaled to the picture box's size with bicubic interpolation,
                ' so mBmp16Bit always matches the preview size whatever the source size.
                mBmp16Bit = New Bitmap(Pic16Bit.Width, Pic16Bit.Height, Imaging.PixelFormat.Format24bppRgb)
                ' Extension and base name are lowercased; for "C:\Pics\Logo.PNG" bitExt is "png"
                ' and newpath is "logo". A file name without a dot makes the Substring below
                ' throw, which ends in the M-21 message.
                bitExt = LCase(strPath.Substring(strPath.LastIndexOf(".") + 1))
                pic16BitName = LCase(Path.GetFileName(strPath))
                newpath = LCase(pic16BitName.Substring(0, pic16BitName.LastIndexOf(".")))

                ' The stream is closed as soon as the image is drawn, so the source file stays
                ' free to be replaced or deleted, for example by Btn16BitPicDef_Click.
                fis = File.OpenRead(strPath)
                Try
                    bmp = Bitmap.FromStream(fis)
                    g = Graphics.FromImage(mBmp16Bit)
                    'スムージング　補間補正
                    g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                    g.DrawImage(bmp, 0, 0, Pic16Bit.Width, Pic16Bit.Height)
                    bmp.Dispose()
                    g.Dispose()
                Finally
                    fis.Close()
                End Try
                Pic16Bit.Image = mBmp16Bit

                ' The scaled bitmap is saved into the custom-image folder under the lowercased
                ' name, so a picture chosen elsewhere gets a local copy; a file already there with
                ' that name is not overwritten and is used as it is.
                pic16BitName = Path.GetFullPath(workdir & "\" & newpath & "." & bitExt)
                If Not File.Exists(pic16BitName) Then
                    mBmp16Bit.Save(pic16BitName, GetImageFormat(bitExt))
                End If
                mImgPath16Bit = pic16BitName
                Chk16BitEntry.Checked = True
            Else
                '画像ファイル（通常は有り得ない: AppData.configファイルを直接編集された場合を除く）
                Pic16Bit.Image = Nothing
                mImgPath16Bit = ""
                Chk16BitEntry.Checked = False
            End If

        Catch ex As Exception
            ' Any failure leaves the form with no custom image: preview, bitmap, path and entry
            ' check are all cleared together.
            Pic16Bit.Image = Nothing
            If Not IsNothing(mBmp16Bit) Then
                mBmp16Bit.Dispose()
                mBmp16Bit = Nothing
            End If
            mImgPath16Bit = ""
            Chk16BitEntry.Checked = False
            Msg = "[M-21]カスタム画面ファイルの読み込みに失敗しました。" & vbCrLf & ex.Message
            MsgBox(Msg, MsgBoxStyle.Critical, "エラー")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current bitmap under DEFAULT_IMG_NAME followed by the current extension, then
    ''' deletes every other file in the folder whose path contains DEFAULT_IMG_NAME, so a single
    ''' default remains for Set16BitImage to find at the next start.
    ''' </summary>
    Private Sub Btn16BitPicDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn16BitPicDef.Click
        'デフォルト画像に設定
        Dim Msg As String
        Dim fis As FileStream
        Dim bmp As Bitmap
        Dim bitExt As String
        Dim newpath As String
        Dim filenames() As String
        Dim i As Integer

        Try
            If Not IsNothing(Pic16Bit.Image) Then
                '現在登録はイメージファイルからとなりますので、それを残すようにします。
                fis = File.OpenRead(mImgPath16Bit)
                bmp = Bitmap.FromStream(fis)
                fis.Close()
                newpath = My.Settings.IMG_PATH_16Bit.Replace("<%APP_PATH%>", Application.StartupPath) & "\" & MyConstants.DEFAULT_IMG_NAME
                bitExt = LCase(mImgPath16Bit.Substring(mImgPath16Bit.LastIndexOf(".") + 1))
                ' GetFullPath is applied to the new name and to the listed files alike, so the
                ' exact string compare below can recognise the file just written and spare it.
                newpath = Path.GetFullPath(newpath & bitExt)
                mBmp16Bit.Save(newpath, GetImageFormat(bitExt))
                filenames = IO.Directory.GetFiles(Path.GetFullPath(My.Settings.IMG_PATH_16Bit.Replace("<%APP_PATH%>", Application.StartupPath)))
                If Not IsNothing(filenames) Then
                    For i = 0 To filenames.Length - 1
                        If filenames(i).IndexOf(MyConstants.DEFAULT_IMG_NAME) > 0 Then
                            If newpath.Equals(filenames(i)) Then
                                '今回残るファイル
                            Else
                                '古いファイル
                                IO.File.Delete(filenames(i))
                            End If
                        End If
                    Next
                End If
                MsgBox("初期画像への登録を行いました。", MsgBoxStyle.Information, "メッセージ")
            Else
                MsgBox("画像ファイルを選択してください。", MsgBoxStyle.Information, "メッセージ")
            End If
        Catch ex As Exception
            Msg = "[M-22]カスタム画面の初期画像登録に失敗しました。" & vbCrLf & ex.Message
            MsgBox(Msg, MsgBoxStyle.Critical, "エラー")
        End Try
    End Sub

    Private Sub Btn16BitPicEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn16BitPicEdit.Click
        Dim strFilePath As String

        ' The edit dialog gives back the path of the file it saved, which is loaded like a picture
        ' chosen from disk.
        If EditPicture.ShowDialog = Windows.Forms.DialogResult.OK Then
            strFilePath = EditPicture.GetSaveFilePath
            Set16BitImage(strFilePath)
        End If
    End Sub

#End Region

#Region "名前画像処理"

    Private Sub Btn4BitFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn4BitFont.Click
        Dim fd As FontDialog
        Dim Msg As String

        Try
            fd = New FontDialog
            fd.Font = Txt4BitFont.Font              '初期選択するフォント
            fd.Color = Txt4BitFont.ForeColor        '初期選択する色
            ' Sizes are limited to 8 to 18 points, and the colour is not chosen here: the text
            ' keeps the colour of Pnl4BitFontColor.
            fd.MaxSize = 18                         '最大フォントサイズ
            fd.MinSize = 8                          '最小フォントサイズ
            fd.FontMustExist = True                 '存在しないフォントを使用時に警告
            fd.AllowVerticalFonts = True             '縦書きのフォントも表示する
            fd.ShowColor = False                     '色を設定できるようにする
            fd.ShowEffects = False                   '取り消し線などの効果を設定できるようにする
            fd.FixedPitchOnly = False               '等幅フォントのみを表示する
            fd.AllowVectorFonts = False

            If fd.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                Txt4BitFont.Font = New Font(fd.Font.Name, fd.Font.Size, fd.Font.Style)
                Txt4BitFont.ForeColor = Pnl4BitFontColor.BackColor
                ' The display text is rebuilt in the same layout as at load, with the colour
                ' written as two hex digits per channel.
                Txt4BitFont.Text = fd.Font.Name & "," & fd.Font.Size & "pt," & GetFontStyleName(fd.Font.Style) & "," & String.Format("#{0:X2}{1:X2}{2:X2}", Pnl4BitFontColor.BackColor.R, Pnl4BitFontColor.BackColor.G, Pnl4BitFontColor.BackColor.B)
                ' Same light-colour rule as at load for choosing a black or silver background
                ' behind the text.
                If (fd.Color.R And &HC0) = &HC0 And (fd.Color.G And &HC0) = &HC0 And (fd.Color.B And &HC0) = &HC0 Then
                    Txt4BitFont.BackColor = Color.Black
                Else
                    Txt4BitFont.BackColor = Color.Silver
                End If
            End If
        Catch ex As Exception
            Msg = "[M-23]フォントの設定に失敗しました。" & vbCrLf & ex.Message
            MsgBox(Msg, MsgBoxStyle.Critical, "エラー")
        End Try
    End Sub
    Private Sub Btn4BitFontColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn4BitFontColor.Click
        'フォント色の設定
        Dim CD As ColorDialog

        CD = New ColorDialog
        CD.Color = Pnl4BitFontColor.BackColor   '初期選択する色
        CD.AllowFullOpen = True
        CD.SolidColorOnly = False
        CD.CustomColors = {51, 102, 153, 204, 13056, 13107, 13158, 13209, 13260, 26112, 26163, 26214, 26265, 26316, 39168, 39219}
        If CD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The chosen colour goes to the panel and to the text colour; R=255, G=128, B=0 is
            ' written as "#FF8000".
            Pnl4BitFontColor.BackColor = CD.Color
            Txt4BitFont.ForeColor = Pnl4BitFontColor.BackColor
            Txt4BitFont.Text = Txt4BitFont.Font.Name & "," & Txt4BitFont.Font.Size & "pt," & GetFontStyleName(Txt4BitFont.Font.Style) & "," & String.Format("#{0:X2}{1:X2}{2:X2}", Pnl4BitFontColor.BackColor.R, Pnl4BitFontColor.BackColor.G, Pnl4BitFontColor.BackColor.B)
            If (Txt4BitFont.ForeColor.R And &HC0) = &HC0 And (Txt4BitFont.ForeColor.G And &HC0) = &HC0 And (Txt4BitFont.ForeColor.B And &HC0) = &HC0 Then
                Txt4BitFont.BackColor = Color.Black
            Else
                Txt4BitFont.BackColor = Color.Silver
            End If
        End If
    End Sub

    Private Sub Btn4BitBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn4BitBackColor.Click
        '背景色の設定
        Dim CD As ColorDialog

        CD = New ColorDialog
        CD.Color = Pnl4BitBackColor.BackColor   '初期選択する色
        CD.AllowFullOpen = True
        CD.SolidColorOnly = False
        CD.CustomColors = {51, 102, 153, 204, 13056, 13107, 13158, 13209, 13260, 26112, 26163, 26214, 26265, 26316, 39168, 39219}
        If CD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Only the panel changes here; the name image gets the new background at the next
            ' Btn4BitSetting_Click.
            Pnl4BitBackColor.BackColor = CD.Color
        End If
    End Sub

    ''' <summary>
    ''' Renders the name image from the text, font, colours and position, shows it and saves all of
    ''' those settings; the result goes into mBmp4Bit, which SaveImage4Bit converts when the data is
    ''' sent.
    ''' </summary>
    Private Sub Btn4BitSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn4BitSetting.Click
        '名前画像の設定
        Dim mbrush As System.Drawing.SolidBrush
        Dim mfont As System.Drawing.Font
        Dim firstPointY As Single
        Dim g As Graphics
        Dim FormatedText As String
        Dim formatOfText As StringFormat
        Dim textLineHight As Single
        Dim firstTextHight As Single
        Dim secondTextHight As Single
        Dim secondTextLeft As Single
        Dim firstDrawingSize As SizeF
        Dim secondDrawingSize As SizeF
        Dim vQuan1 As Single
        Dim vQuan2 As Single
        Dim vSouce() As String
        Dim txtFontSize As Single
        Dim i As Integer
        Dim j As Integer
        Dim Msg As String
        Dim strSplitWork() As String

        Try
            If Not IsNothing(mBmp4Bit) Then
                mBmp4Bit.Dispose()
                mBmp4Bit = Nothing
            End If
            mBmp4Bit = New Bitmap(My.Settings.IMG_WIDTH_4Bit, My.Settings.IMG_HEIGHT_4Bit, Imaging.PixelFormat.Format24bppRgb)
            ' The font size is scaled by bitmap width over picture box width; both are set from
            ' IMG_WIDTH_4Bit at start, so the ratio is normally 1, and a picture box twice as wide
            ' would turn 12 pt into 6 pt.
            txtFontSize = Txt4BitFont.Font.Size / (Pic4Bit.Width / mBmp4Bit.Width)
            g = Graphics.FromImage(mBmp4Bit)
            mfont = New Font(Txt4BitFont.Font.Name, txtFontSize, Txt4BitFont.Font.Style)
            mbrush = New SolidBrush(Txt4BitFont.ForeColor)
            formatOfText = New StringFormat
            firstPointY = 0
            secondTextHight = 0
            secondTextLeft = 0
            firstTextHight = 0
            textLineHight = 0
            vQuan1 = 0
            vQuan2 = 0
            formatOfText.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            vQuan2 = My.Settings.IMG_NAME_MARGIN_TOP_4Bit + My.Settings.IMG_NAME_MARGIN_BOTTOM_4Bit
            ' vQuan1 is the width the side margins take up; text is measured and adjusted against
            ' the image width minus this amount.
            vQuan1 = My.Settings.IMG_NAME_MARGIN_LEFT_4Bit + My.Settings.IMG_NAME_MARGIN_RIGHT_4Bit

            '一旦塗りつぶす
            g.Clear(Pnl4BitBackColor.BackColor)

            FormatedText = ""
            ' CRLF and LF line ends both split the entered lines.
            vSouce = Txt4BitName.Text.Replace(vbCrLf, vbLf).Split(vbLf)

            For j = 0 To vSouce.Length - 1
                If j > 0 Then
                    FormatedText = FormatedText & vbCrLf & AdjustImageString(vSouce(j), g, mfont, My.Settings.IMG_WIDTH_4Bit - vQuan1)
                Else
                    FormatedText = AdjustImageString(vSouce(j), g, mfont, My.Settings.IMG_WIDTH_4Bit - vQuan1)
                End If
            Next j

            strSplitWork = FormatedText.Split(vbCr)

            For i = 0 To strSplitWork.Length - 1
                'まず空白がやたら入るので切ります。
                strSplitWork(i) = strSplitWork(i).Replace(vbLf, "")
                strSplitWork(i) = strSplitWork(i).Replace(vbCr, "")
                strSplitWork(i) = strSplitWork(i).Replace(vbCrLf, "")
                strSplitWork(i) = strSplitWork(i).Replace(vbCrLf, "")

                '文字列のサイズを測定します。
                firstDrawingSize = g.MeasureString(strSplitWork(i), mfont, My.Settings.IMG_WIDTH_4Bit - vQuan1, formatOfText)
                ' firstTextHight sums the measured height of every line for vertical placement,
                ' and textLineHight keeps the first line's height as the fixed step between lines.
                firstTextHight = firstTextHight + firstDrawingSize.Height
                If i = 0 Then
                    textLineHight = firstDrawingSize.Height
                End If
            Next i

            ' Top items start at the top margin, middle items centre the summed height, and
            ' anything else is treated as bottom; with a height of 64, text totalling 40 and a
            ' bottom margin of 4, the start is 12 for middle and 20 for bottom.
            If Cmb4BitPosition.SelectedItem.ToString.Equals("上端左寄せ") Or Cmb4BitPosition.SelectedItem.ToString.Equals("上端中央寄せ") Or Cmb4BitPosition.SelectedItem.ToString.Equals("上端右寄せ") Then
                firstPointY = My.Settings.IMG_NAME_MARGIN_TOP_4Bit
            ElseIf Cmb4BitPosition.SelectedItem.ToString.Equals("中段左寄せ") Or Cmb4BitPosition.SelectedItem.ToString.Equals("中段中央寄せ") Or Cmb4BitPosition.SelectedItem.ToString.Equals("中段右寄せ") Then
                firstPointY = (My.Settings.IMG_HEIGHT_4Bit - firstTextHight) / 2
            Else
                firstPointY = My.Settings.IMG_HEIGHT_4Bit - firstTextHight - My.Settings.IMG_NAME_MARGIN_BOTTOM_4Bit
            End If

            For i = 0 To strSplitWork.Length - 1
                secondDrawingSize = g.MeasureString(strSplitWork(i), mfont, My.Settings.IMG_WIDTH_4Bit, formatOfText)
                ' Line i starts at firstPointY plus i times the first line's height plus
                ' IMG_NAME_LINE_HEIGHT_4Bit; the summed height used above does not include these
                ' extra gaps.
                secondTextHight = firstPointY + (i * textLineHight) + (i * My.Settings.IMG_NAME_LINE_HEIGHT_4Bit)
                If Cmb4BitPosition.SelectedItem.ToString.Equals("上端左寄せ") Or Cmb4BitPosition.SelectedItem.ToString.Equals("中段左寄せ") Or Cmb4BitPosition.SelectedItem.ToString.Equals("下段左寄せ") Then
                    secondTextLeft = My.Settings.IMG_NAME_MARGIN_LEFT_4Bit
                ElseIf Cmb4BitPosition.SelectedItem.ToString.Equals("上端中央寄せ") Or Cmb4BitPosition.SelectedItem.ToString.Equals("中段中央寄せ") Or Cmb4BitPosition.SelectedItem.ToString.Equals("下段中央寄せ") Then
                    ' Horizontal placement uses the full image width; with width 128, text width
                    ' 60 and right margin 4, centred text starts at 34 and right-aligned text at
                    ' 64.
                    secondTextLeft = ((My.Settings.IMG_WIDTH_4Bit - secondDrawingSize.Width) / 2)
                Else
                    secondTextLeft = My.Settings.IMG_WIDTH_4Bit - secondDrawingSize.Width - My.Settings.IMG_NAME_MARGIN_RIGHT_4Bit
                End If
                g.DrawString(strSplitWork(i), mfont, mbrush, secondTextLeft, secondTextHight)
            Next

            ' The four margin strips are painted over with the background after the text is drawn,
            ' so any text running into a margin is cut off; the rectangles that reach past the
            ' bitmap edge are clipped by the drawing surface.
            g.FillRectangle(New SolidBrush(Pnl4BitBackColor.BackColor), New Rectangle(0, 0, mBmp4Bit.Width, My.Settings.IMG_NAME_MARGIN_TOP_4Bit))
            g.FillRectangle(New SolidBrush(Pnl4BitBackColor.BackColor), New Rectangle(0, 0, My.Settings.IMG_NAME_MARGIN_LEFT_4Bit, mBmp4Bit.Height))
            g.FillRectangle(New SolidBrush(Pnl4BitBackColor.BackColor), New Rectangle(mBmp4Bit.Width - My.Settings.IMG_NAME_MARGIN_RIGHT_4Bit, 0, mBmp4Bit.Width, mBmp4Bit.Height))
            g.FillRectangle(New SolidBrush(Pnl4BitBackColor.BackColor), New Rectangle(0, mBmp4Bit.Height - My.Settings.IMG_NAME_MARGIN_BOTTOM_4Bit, mBmp4Bit.Width, mBmp4Bit.Height))
            g.Dispose()
            Pic4Bit.Image = mBmp4Bit
            Chk4BitEntry.Checked = True

            My.Settings.IMG_NAME_TEXT_4Bit = Txt4BitName.Text
            My.Settings.IMG_NAME_POSITION_4Bit = Cmb4BitPosition.SelectedItem.ToString
            ' The style is stored as its numeric value without "pt", which is the form
            ' InitComponent4BitImg parses back into a Font at the next start.
            My.Settings.IMG_NAME_FONT_4Bit = Txt4BitFont.Font.Name & "," & Txt4BitFont.Font.Size & "," & Txt4BitFont.Font.Style & "," & String.Format("#{0:X2}{1:X2}{2:X2}", Txt4BitFont.ForeColor.R, Txt4BitFont.ForeColor.G, Txt4BitFont.ForeColor.B)
            My.Settings.IMG_BACKGROUND_COLOR_4Bit = String.Format("#{0:X2}{1:X2}{2:X2}", Pnl4BitBackColor.BackColor.R, Pnl4BitBackColor.BackColor.G, Pnl4BitBackColor.BackColor.B)

            My.Settings.Save()

        Catch ex As Exception
            Msg = "[M-23]名前画像更新処理でエラーが発生しました。" & vbCrLf & ex.Message
            MsgBox(Msg, MsgBoxStyle.Critical, "エラー")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Shows a message and returns False if a checked image has no bitmap, or if neither image is
    ''' checked; an exception also gives False.
    ''' </summary>
    Private Function CheckALL() As Boolean
        '終了時にエラーが無いこと、をチェックする
        Dim ret As Boolean

        Try
            '名前画像名の登録チェック
            If Chk16BitEntry.Checked And IsNothing(mBmp16Bit) Then
                MsgBox("カスタム画像の設定ができていません。", MsgBoxStyle.Information, "確認")
                Return False
            End If
            If Chk4BitEntry.Checked And IsNothing(mBmp4Bit) Then
                MsgBox("名前画像の設定ができていません。", MsgBoxStyle.Information, "確認")
                Return False
            End If
            If Chk16BitEntry.Checked = False AndAlso Chk4BitEntry.Checked = False Then
                MsgBox("いずれかの画像を登録対象に設定して下さい。", MsgBoxStyle.Information, "確認")
                Return False
            End If
            ret = True
        Catch ex As Exception
            ret = False
        End Try
        Return ret
    End Function
#Region "画像登録処理"
    Private Sub Btn16BitSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDataSend.Click

        Dim bakCur As Cursor
        Dim strPath16Bit As String
        Dim strPath4Bit As String
        Dim strLight16BitDispTime As String
        Dim ret As Boolean

        ' Nothing is written unless CheckALL passes and the user confirms.
        If CheckALL() = False Then
            Return
        End If

        If MessageBox.Show("画像データを登録します。よろしいですか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
            Return
        End If

        bakCur = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        Try
            strPath16Bit = ""
            strLight16BitDispTime = ""
            strPath4Bit = ""

            '名前画像登録
            If Chk4BitEntry.Checked Then
                ret = SaveImage4Bit()
                If Not ret Then
                    MsgBox("名前画像の変換に失敗しました。", MsgBoxStyle.Critical, "エラー")
                    Return
                End If
                If mImgLowQuality Then
                    If MessageBox.Show("この名前画像の色設定では正しく表示できない可能性があります。" & vbCrLf & "このまま続けてよろしいですか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                        Return
                    End If
                End If
                strPath4Bit = mImgPath4Bit
            End If
            '表示秒数を作る
            Dim tmpLight16BitDispTime As String = ""
            'カスタム画像登録
            If Chk16BitEntry.Checked Then
                tmpLight16BitDispTime = Cmb16BitDispTime.SelectedItem.ToString
                Try
                    ' Endless display sends "0"; timed display sends the numeric value, and both
                    ' choices are saved to settings; if this block throws, "0" is sent.
                    If RdoDispEndless.Checked = True Then
                        tmpLight16BitDispTime = "0"
                        My.Settings.DISP_TIME_KBN = 0
                    Else
                        tmpLight16BitDispTime = NumericUpDown1.Value
                        My.Settings.DISP_TIME_KBN = 1
                    End If
                    My.Settings.DISP_TIME = NumericUpDown1.Value
                    My.Settings.Save()
                Catch e1 As Exception
                    tmpLight16BitDispTime = "0"
                End Try
                strPath16Bit = mImgPath16Bit
                ' The time is padded to two characters: "5" becomes "05", "0" becomes "00" and
                ' "60" stays "60". An image that is not checked is sent as an empty path and, for
                ' the custom image, an empty time.
                strLight16BitDispTime = tmpLight16BitDispTime.PadLeft(2, "0")
            End If
            ret = RegistDB(strPath16Bit, strLight16BitDispTime, strPath4Bit)
            If Not ret Then
                Return
            End If

            MessageBox.Show("画像データを登録しました", "確認", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ' IsNomalEnd is set before Close so the closing handlers neither ask again nor delete
            ' the row just written; the Return statements above also run the Finally that restores
            ' the cursor.
            IsNomalEnd = True
            Close()

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        Finally
            Cursor.Current = bakCur
        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Replaces the whole contents of WORK_METER_IMAGE with one row in a single transaction: the
    ''' machine name as TERM_ID, both image paths, the display time and a 14-digit yyyyMMddHHmmss
    ''' timestamp. On failure it rolls back, shows the message and returns False.
    ''' </summary>
    Private Function RegistDB( _
        ByVal prmCustImagePath As String, _
        ByVal prmCustomDispTime As String, _
        ByVal prmNameImagePath As String _
    ) As Boolean

        Dim sql As String
        Dim nowComputerName As String

        mDb.BeginTransaction()
        nowComputerName = System.Environment.MachineName
        Try
            'データ削除
            sql = "DELETE FROM WORK_METER_IMAGE"
            mDb.ExecuteSQL(sql)
            'INSERT
            sql = "INSERT INTO WORK_METER_IMAGE( "
            sql = sql & " TERM_ID"
            sql = sql & " ,CUSTOM_IMAGE_PATH"
            sql = sql & ",CUSTOM_DISP_TIME"
            sql = sql & ",NAME_IMAGE_PATH"
            sql = sql & ",REGIST_DATE"
            sql = sql & " ) VALUES ( "
            sql = sql & " '" & nowComputerName & "'"
            ' Single quotes in the values are doubled so they stay inside the SQL string literal;
            ' "a'b" is written as 'a''b'.
            sql = sql & ",'" & Replace(prmCustImagePath, "'", "''") & "'"
            sql = sql & ",'" & Replace(prmCustomDispTime, "'", "''") & "'"
            sql = sql & ",'" & Replace(prmNameImagePath, "'", "''") & "'"
            sql = sql & ",'" & Now.ToString("yyyyMMddHHmmss") & "'"
            sql = sql & " ) "
            mDb.ExecuteSQL(sql)
            mDb.CommitTransaction()
        Catch ex As Exception
            mDb.RollbackTransaction()
            MsgBox("画像データの登録に失敗しました。" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "エラー")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Closing the main form ends the program and raises FormClosing and FormClosed, so the
    ''' confirmation and the work-table cleanup apply here too (Mono's Application.Exit skips
    ''' FormClosed).
    ''' </summary>
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        '終了時の処理
        Close()
    End Sub

    ''' <summary>
    ''' A positive count is stored and gives True; zero or a negative count resets mACTION_NUM to 0
    ''' and gives False.
    ''' </summary>
    Private Function SetActionNum(ByVal nNum As Integer) As Boolean
        '次に実行する命令の数を設定する
        '設定
        Try
            If nNum > 0 Then
                mACTION_NUM = nNum
                Return True
            Else
                mACTION_NUM = 0
                Return False
            End If
        Catch ex As Exception
            mACTION_NUM = 0
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resets all the data-IO command fields at once, including the current action counter.
    ''' </summary>
    Private Sub ClearAction()
        mACTION = ""
        mADDRESS_TOKEN = ""
        mDATA = Nothing
        mIMG_TYPE = 0
        mACTION_NUM = 0
        mNowActionNum = 0
    End Sub

#Region "画像データ追加"
    ''' <summary>
    ''' Packs the custom bitmap, resized to the configured size, into RGB565 with two bytes per
    ''' pixel, high byte first, row by row; the buffer length is width times height times two. It
    ''' returns Nothing when there is no bitmap or a step throws.
    ''' </summary>
    Private Function GetImageData16Bit() As Byte()
        Dim data() As Byte
        Dim w16Bit As Bitmap
        Dim r As Integer
        Dim g As Integer
        Dim b As Integer
        Dim data16Bit As Integer
        Dim x16 As Integer
        Dim y16 As Integer
        Try
            If Not IsNothing(mBmp16Bit) Then
                data = New Byte(My.Settings.IMG_WIDTH_16Bit * My.Settings.IMG_HEIGHT_16Bit * 2 - 1) {}
                w16Bit = New Bitmap(mBmp16Bit, My.Settings.IMG_WIDTH_16Bit, My.Settings.IMG_HEIGHT_16Bit)
                For y16 = 0 To My.Settings.IMG_HEIGHT_16Bit - 1
                    For x16 = 0 To My.Settings.IMG_WIDTH_16Bit - 1
                        '赤12345   緑123456   青12345 
                        r = w16Bit.GetPixel(x16, y16).R
                        g = w16Bit.GetPixel(x16, y16).G
                        b = w16Bit.GetPixel(x16, y16).B

                        r = r >> 3
                        g = g >> 2
                        b = b >> 3
                        ' Worked value: pixel (255,128,0) gives r=31, g=32 and b=0, so the word is
                        ' 31<<11 Or 32<<5, which is &HFC00, stored as FC then 00.
                        data16Bit = (r << 11) Or (g << 5) Or b
                        ' The 16-bit word is written as 16 binary digits; the first eight give the
                        ' high byte and the last eight the low byte.
                        data(x16 * 2 + y16 * My.Settings.IMG_WIDTH_16Bit * 2) = Convert.ToInt32(Convert.ToString(data16Bit, 2).PadLeft(16, "0").Substring(0, 8), 2)
                        data(x16 * 2 + 1 + y16 * My.Settings.IMG_WIDTH_16Bit * 2) = Convert.ToInt32(Convert.ToString(data16Bit, 2).PadLeft(16, "0").Substring(8, 8), 2)
                    Next x16
                Next y16
                Return data
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

#End Region

#Region "名前画像を4bitへ変換"

    ''' <summary>
    ''' Writes mBmp4Bit as "&lt;timestamp&gt;_w.png" in the name-image folder and asks MyBitmap to
    ''' produce "&lt;timestamp&gt;.gif" from it. On success it keeps the PNG path, the palette, the
    ''' per-pixel data and the low-quality flag from the converter. With no bitmap it returns False
    ''' without a message, and the caller shows its own.
    ''' </summary>
    Private Function SaveImage4Bit() As Boolean
        '名前画像を4bitBitmapに変換する
        Dim myBitmap As MyBitmap
        Dim rtn As Boolean
        Dim strImagePath As String
        Dim strImagePathGif As String
        Dim strImagePathPng As String
        Try
            If Not IsNothing(mBmp4Bit) Then
                myBitmap = New MyBitmap
                strImagePath = DateTime.Now.ToString("yyyyMMddHHmmss")
                strImagePathPng = Path.GetFullPath(My.Settings.IMG_PATH_4Bit.Replace("<%APP_PATH%>", Application.StartupPath) & "\" & strImagePath & "_w.png")
                mBmp4Bit.Save(strImagePathPng, Imaging.ImageFormat.Png)

                strImagePathGif = Path.GetFullPath(My.Settings.IMG_PATH_4Bit.Replace("<%APP_PATH%>", Application.StartupPath) & "\" & strImagePath & ".gif")
                rtn = myBitmap.Create4bppIndexedGifBy24RGB(strImagePathPng, strImagePathGif)
                If Not rtn Then
                    MsgBox("[M-30]名前画像のインデックスカラー画像変換処理でエラーが発生しました。" & vbCrLf & myBitmap.Message, MsgBoxStyle.Critical, "エラー")
                    Return False
                End If
                mImgPath4Bit = strImagePathPng
                mImgPalette4Bit = myBitmap.GetPalette()
                mImgBitData = myBitmap.GetBitData
                mImgLowQuality = myBitmap.GetLowQuality

                myBitmap = Nothing

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("[M-30]名前画像4bpp変換処理で予期せぬエラーが発生しました。" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "エラー")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds one buffer: first the pixel data at two pixels per byte, then each palette colour as
    ''' two RGB565 bytes; a 128x64 image with 16 palette entries gives 4096 + 32 = 4128 bytes. It
    ''' returns Nothing if the PNG path no longer exists or a step throws.
    ''' </summary>
    Private Function GetImageData4Bit() As Byte()
        Dim data() As Byte
        Dim color4Bit As Integer
        Dim i As Integer
        Dim r As Integer
        Dim g As Integer
        Dim b As Integer

        Try
            If IO.File.Exists(mImgPath4Bit) Then
                ReDim data(mImgPalette4Bit.Entries.Length * 2 + ((mBmp4Bit.Width * mBmp4Bit.Height) / 2) - 1)

                '4bitデータ
                For i = 0 To mImgBitData.Length - 1 Step 2
                    ' Each pair of pixel indexes becomes one byte, the second pixel in the high
                    ' nibble and the first in the low; indexes 3 and 10 make the string "&Ha3",
                    ' which VB's string-to-number conversion reads as hexadecimal &HA3.
                    data((i / 2)) = "&H" & Convert.ToString(mImgBitData(i + 1), 16) & Convert.ToString(mImgBitData(i), 16)
                Next i

                For i = 0 To mImgPalette4Bit.Entries.Length - 1
                    r = mImgPalette4Bit.Entries(i).R
                    g = mImgPalette4Bit.Entries(i).G
                    b = mImgPalette4Bit.Entries(i).B

                    r >>= 3
                    g >>= 2
                    b >>= 3
                    color4Bit = (r << 11) Or (g << 5) Or b

                    ' Unlike the custom image, palette words are stored low byte first;
                    ' (255,128,0) packs to &HFC00 and is written as 00 then FC.
                    data(mBmp4Bit.Width * mBmp4Bit.Height / 2 + i * 2) = Convert.ToInt32(Convert.ToString(color4Bit, 2).PadLeft(16, "0").Substring(8, 8), 2)
                    data(mBmp4Bit.Width * mBmp4Bit.Height / 2 + (i * 2 + 1)) = Convert.ToInt32(Convert.ToString(color4Bit, 2).PadLeft(16, "0").Substring(0, 8), 2)
                Next i
                Return data
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

#End Region


#Region "４bpp画像登録状況変更"

    Private Sub Chk16BitEntry_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk16BitEntry.CheckedChanged
        UpdateView()
    End Sub

    Private Sub Chk4BitEntry_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk4BitEntry.CheckedChanged
        UpdateView()
    End Sub

    ''' <summary>
    ''' The send button is usable only while at least one image is marked for registration.
    ''' </summary>
    Private Sub UpdateView()
        Try
            If Chk16BitEntry.Checked Or Chk4BitEntry.Checked Then
                BtnDataSend.Enabled = True
            Else
                BtnDataSend.Enabled = False
            End If

        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The seconds box is editable only in timed mode; choosing endless greys it out but keeps its
    ''' value.
    ''' </summary>
    Private Sub RdoDispTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RdoDispTime.CheckedChanged
        If RdoDispTime.Checked = True Then
            NumericUpDown1.Enabled = True
        Else
            NumericUpDown1.Enabled = False
        End If
    End Sub



    ''' <summary>
    ''' Switches the preview panel and the picture box to this meter type's height and saves the
    ''' choice at once; the other handler does the same using the second height setting.
    ''' </summary>
    Private Sub RdoMeterType1830_CheckedChanged(sender As Object, e As EventArgs) Handles RdoMeterType1830.CheckedChanged
        Pnl16BitPreview.Height = My.Settings.IMG_HEIGHT_16Bit
        Pic16Bit.Height = My.Settings.IMG_HEIGHT_16Bit
        My.Settings.METER_TYPE = MyConstants.METER_TYPE_GT1830
        My.Settings.Save()
    End Sub


    Private Sub RdoMeterType1840_CheckedChanged(sender As Object, e As EventArgs) Handles RdoMeterType1840.CheckedChanged
        Pnl16BitPreview.Height = My.Settings.IMG_HEIGHT2_16Bit
        Pic16Bit.Height = My.Settings.IMG_HEIGHT2_16Bit
        My.Settings.METER_TYPE = MyConstants.METER_TYPE_GT1840
        My.Settings.Save()
    End Sub
End Class
