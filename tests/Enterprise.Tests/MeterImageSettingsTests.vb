Imports System.Configuration
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports MeterImageSettings

''' <summary>
''' 006_MeterImageSettings: its forms run under Xvfb on a test database, the image folders set to a
''' temporary folder; every message box is answered Yes (or OK) the way a user would.
''' </summary>
Public Class MeterImageSettingsTests
    Implements IDisposable

    ''' <summary>
    ''' One fixed folder is shared by all instances. Only the two image folders are emptied for each
    ''' test.
    ''' </summary>
    Private Shared ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "MeterImageSettingsTests")
    Private Shared ReadOnly Img16 As String = Path.Combine(Work, "img16")
    Private Shared ReadOnly Img4 As String = Path.Combine(Work, "img4")

    Private ReadOnly _answerer As New Answerer
    Private ReadOnly _photo As String

    Public Sub New()
        TestDb.Create()
        ' Deleting and recreating each folder gives every test empty image folders.
        For Each folder As String In {Img16, Img4}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
            Directory.CreateDirectory(folder)
        Next
        ' A first start: no settings saved by an earlier run (the test runner's user.config, kept as
        ' <local app data>/<company>/<runner exe>_<evidence>/<version>/user.config).
        Dim runner As String = Path.GetFileName(Environment.GetCommandLineArgs()(0))
        For Each company As String In Directory.GetDirectories(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData))
            For Each saved As String In Directory.GetDirectories(company, runner & "_*")
                Directory.Delete(saved, True)
            Next
        Next
        ' Reload after the deletion, so that the in-memory values fall back to the defaults before
        ' the test's own values are set.
        Settings.Reload()
        Settings("IMG_PATH_16Bit") = Img16
        Settings("IMG_PATH_4Bit") = Img4
        ' Meter type 1 gives the 176 × 198 size expected by the tests below.
        Settings("METER_TYPE") = 1
        ' The image the user picks: 400 x 300, a gradient with a circle.
        _photo = Path.Combine(Work, "Photo.PNG")
        Using bmp As New Bitmap(400, 300)
            Using g As Graphics = Graphics.FromImage(bmp)
                ' An angle of 90 degrees runs the gradient from top to bottom.
                Using brush As New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, 400, 300), Color.Orange, Color.Navy, 90.0F)
                    g.FillRectangle(brush, 0, 0, 400, 300)
                End Using
                g.FillEllipse(Brushes.Yellow, 140, 90, 120, 120)
            End Using
            bmp.Save(_photo, ImageFormat.Png)
        End Using
    End Sub

    <Fact>
    Public Sub CustomImage_SelectAndSetDefault_WritesMeterSizedPngs()
        ' An earlier default, shown at start and replaced by the new one.
        Using earlier As Image = Image.FromFile(_photo)
            ' A bitmap default in the 16-bit folder stands for one set earlier. Setting a new
            ' default is expected to remove it.
            earlier.Save(Path.Combine(Img16, "default.bmp"), ImageFormat.Bmp)
        End Using
        Using frm As FrmMain = Shown()
            ' What the file selection does once the dialog returns the picked file.
            Invoke(frm, "Set16BitImage", _photo)
            Dim copy As String = Path.Combine(Img16, "photo.png")
            ' The 400 × 300 photo is expected to be copied at the meter size of 176 × 198.
            AssertImage(copy, 176, 198)
            Assert.True(Find(Of CheckBox)(frm, "Chk16BitEntry").Checked)

            Find(Of Button)(frm, "Btn16BitPicDef").PerformClick()
            AssertImage(Path.Combine(Img16, "default.png"), 176, 198)
            Assert.False(File.Exists(Path.Combine(Img16, "default.bmp")))
            CloseForm(frm)
        End Using
        ' No box may carry that caption. The joined texts become the failure message.
        Assert.True(Not _answerer.Captions.Contains("エラー"), String.Join(" / ", _answerer.Texts))
    End Sub

    <Fact>
    Public Sub CustomImage_PickedFileNotAnImage_ClearsTheSelection()
        Dim notImage As String = Path.Combine(Work, "notes.txt")
        File.WriteAllText(notImage, "not a picture")
        Using frm As FrmMain = Shown()
            Invoke(frm, "Set16BitImage", _photo)
            ' A second pick that is not an image is expected to clear the selection made by the
            ' first.
            Invoke(frm, "Set16BitImage", notImage)
            Assert.False(Find(Of CheckBox)(frm, "Chk16BitEntry").Checked)
            Assert.Null(Find(Of PictureBox)(frm, "Pic16Bit").Image)
            CloseForm(frm)
        End Using
        Assert.Contains("エラー", _answerer.Captions)
    End Sub

    <Fact>
    Public Sub NameImage_TwoLines_RenderAndSave_WritesPngAndSixteenColourGif()
        Using frm As FrmMain = Shown()
            ' Typed on two lines: Mono's multi-line box ends a line with LF alone.
            Dim name As String = "Sato Hanako" & vbLf & "2F East"
            Find(Of TextBox)(frm, "Txt4BitName").Text = name
            Find(Of Button)(frm, "Btn4BitSetting").PerformClick()
            Dim preview As Image = Find(Of PictureBox)(frm, "Pic4Bit").Image
            Assert.Equal(New Size(176, 64), preview.Size)
            ' Two separate runs of dark pixel rows mean the two lines were drawn apart.
            Assert.Equal(2, TextLines(CType(preview, Bitmap)))
            Assert.Equal(name, Settings("IMG_NAME_TEXT_4Bit"))

            Assert.True(CBool(Invoke(frm, "SaveImage4Bit")))
            ' The PNG ends in _w. The GIF has the same stem without that suffix.
            Dim png As String = Directory.GetFiles(Img4, "*_w.png").Single()
            AssertImage(png, 176, 64)
            Dim gif As String = Directory.GetFiles(Img4, "*.gif").Single()
            Assert.Equal(Path.GetFileName(png).Replace("_w.png", ".gif"), Path.GetFileName(gif))
            AssertImage(gif, 176, 64)
            ' Sixteen colours at most: the text and the white background among them.
            Using bmp As New Bitmap(gif)
                Dim colours As New HashSet(Of Integer)
                For y As Integer = 0 To bmp.Height - 1
                    For x As Integer = 0 To bmp.Width - 1
                        colours.Add(bmp.GetPixel(x, y).ToArgb())
                    Next
                Next
                ' Each distinct ARGB value is counted over every pixel. A result between 2 and 16
                ' shows both text and background survived the reduction.
                Assert.InRange(colours.Count, 2, 16)
                Assert.Contains(Color.White.ToArgb(), colours)
            End Using
            CloseForm(frm)
        End Using
        Assert.True(Not _answerer.Captions.Contains("エラー"), String.Join(" / ", _answerer.Texts))
    End Sub

    <Fact>
    Public Sub EditPicture_CropZoomRotateMoveText_SavesPngThenListsAndDeletesIt()
        Dim saved As String
        Using edit As New EditPicture
            edit.Show()
            ' What the file button does once the dialog returns the picked file.
            Invoke(edit, "DispImage", _photo)
            Invoke(edit, "editControl")
            Dim picture As PictureBox = Find(Of PictureBox)(edit, "PictureBox1")
            ' Waits up to ten seconds for the loaded photo to replace the initial image.
            Pump(Function() picture.Image IsNot Nothing AndAlso picture.Image IsNot picture.InitialImage)
            Assert.Equal(New Size(400, 300), picture.Image.Size)

            Find(Of Button)(edit, "btnCutRng").PerformClick()
            Find(Of Button)(edit, "btnExpansion").PerformClick()
            ' The zoom step enlarges by a tenth: 400 × 300 becomes 440 × 330, and rotation then
            ' swaps this to 330 × 440.
            Assert.Equal(New Size(440, 330), picture.Image.Size)
            Find(Of Button)(edit, "btnRotation").PerformClick()
            Assert.Equal(New Size(330, 440), picture.Image.Size)
            Find(Of Button)(edit, "btnMoveRight").PerformClick()
            ' One move to the right is expected to leave the display area at Left 6.
            Assert.Equal(6, Find(Of PictureBox)(edit, "PicDispArea").Left)
            Find(Of TextBox)(edit, "txtMessageSet").Text = "Hello"
            Find(Of Button)(edit, "btnSaveImage").PerformClick()

            saved = edit.GetSaveFilePath()
            ' The save path is named after the source file, in lower case, in the 16-bit folder.
            Assert.Equal(Path.Combine(Img16, "photo.png"), saved)
            Assert.Equal(DialogResult.OK, edit.DialogResult)
            AssertImage(saved, 176, 198)
            Assert.Equal("Hello", Settings("IMG_EDIT_TEXT_16Bit"))
        End Using

        Using edit As New EditPicture
            edit.Show()
            Dim list As ListBox = Find(Of ListBox)(edit, "lstImg")
            ' A new editor lists the one PNG saved above.
            Assert.Equal(1, list.Items.Count)
            list.SelectedIndex = 0
            ' The click handler is called directly, with a null sender.
            Invoke(edit, "btnDeleteImg_Click", Nothing, EventArgs.Empty)
            Assert.False(File.Exists(saved))
            Assert.Equal(0, list.Items.Count)
            edit.Close()
        End Using
        ' Exactly two message boxes are expected over both editors.
        Assert.Equal(2, _answerer.Captions.Count)
    End Sub

    <Fact>
    Public Sub EditPicture_DragModeWaitsForASelection_AndZoomedWholeImageSaves()
        Using edit As New EditPicture
            edit.Show()
            Invoke(edit, "DispImage", _photo)
            Invoke(edit, "editControl")
            Dim picture As PictureBox = Find(Of PictureBox)(edit, "PictureBox1")
            Pump(Function() picture.Image IsNot Nothing AndAlso picture.Image IsNot picture.InitialImage)
            Dim save As Button = Find(Of Button)(edit, "btnSaveImage")
            Find(Of Button)(edit, "btnCutRng").PerformClick()
            ' In drag mode, save stays disabled until a range is selected.
            Find(Of Button)(edit, "btnRngeSelf").PerformClick()
            Assert.False(save.Enabled)

            ' Choosing the whole range makes saving possible again, even after zooming.
            Find(Of Button)(edit, "btnAllRange").PerformClick()
            Find(Of Button)(edit, "btnExpansion").PerformClick()
            save.PerformClick()
            Assert.Equal(DialogResult.OK, edit.DialogResult)
            AssertImage(edit.GetSaveFilePath(), 176, 198)
        End Using
    End Sub

    <Fact>
    Public Sub Register_WritesWorkRow_AndClosingWithoutRegisterEmptiesIt()
        Using frm As FrmMain = Shown()
            Invoke(frm, "Set16BitImage", _photo)
            Find(Of TextBox)(frm, "Txt4BitName").Text = "Yamada Taro"
            Find(Of Button)(frm, "Btn4BitSetting").PerformClick()
            Find(Of RadioButton)(frm, "RdoDispTime").Checked = True
            ' A display time of 5 is expected to be stored as the two-digit "05".
            Find(Of NumericUpDown)(frm, "NumericUpDown1").Value = 5
            Find(Of Button)(frm, "BtnDataSend").PerformClick()
            Assert.True(frm.IsDisposed OrElse Not frm.Visible)
        End Using

        ' Registering is expected to leave exactly one work row for this terminal.
        Dim row As DataRow = TestDb.Table("SELECT * FROM WORK_METER_IMAGE").Rows.Cast(Of DataRow)().Single()
        Assert.Equal(Environment.MachineName, row("TERM_ID"))
        Assert.Equal(Path.Combine(Img16, "photo.png"), row("CUSTOM_IMAGE_PATH"))
        Assert.Equal("05", row("CUSTOM_DISP_TIME"))
        Assert.Matches("_w\.png$", CStr(row("NAME_IMAGE_PATH")))
        Assert.True(File.Exists(CStr(row("NAME_IMAGE_PATH"))))
        Assert.Matches("^\d{14}$", CStr(row("REGIST_DATE")))
        ' The time radio button is stored as kind 1.
        Assert.Equal(1, Settings("DISP_TIME_KBN"))

        ' Opening and closing without registering is expected to empty the work table.
        Using frm As FrmMain = Shown()
            CloseForm(frm)
        End Using
        Assert.Equal(0L, TestDb.Scalar("SELECT COUNT(*) FROM WORK_METER_IMAGE"))
        Assert.True(Not _answerer.Captions.Contains("エラー"), String.Join(" / ", _answerer.Texts))
    End Sub

    <Fact>
    Public Sub MeterType_IsSavedAndSetsThePreviewHeight()
        Using frm As FrmMain = Shown()
            Dim preview As PictureBox = Find(Of PictureBox)(frm, "Pic16Bit")
            Assert.Equal(198, preview.Height)
            Find(Of RadioButton)(frm, "RdoMeterType1840").Checked = True
            ' The 1840 meter type raises the preview from 198 to 220. A pick made afterwards is
            ' sized to match.
            Assert.Equal(220, preview.Height)
            Invoke(frm, "Set16BitImage", _photo)
            AssertImage(Path.Combine(Img16, "photo.png"), 176, 220)
            CloseForm(frm)
        End Using
        ' Saved: read back from the settings file, and the settings no job sets keep their defaults.
        Settings.Reload()
        Assert.Equal(2, Settings("METER_TYPE"))
        Assert.Equal("#FFFFFF", Settings("IMG_EDIT_TEXT_BACKGROUND_COLOR"))
    End Sub

    <Fact>
    Public Sub MyBitmap_MissingSource_ReturnsFalseWithMessage()
        Dim converter As New MyBitmap
        ' A missing source is expected to give False, set a message, and write no GIF.
        Assert.False(converter.Create4bppIndexedGifBy24RGB(Path.Combine(Work, "none.png"), Path.Combine(Img4, "none.gif")))
        Assert.NotEmpty(converter.Message)
        Assert.False(File.Exists(Path.Combine(Img4, "none.gif")))
    End Sub

    <Fact>
    Public Sub NameImage_NarrowLine_AndCloseColours()
        ' The 2 × 1 bitmap gives a Graphics object to measure text with, and later holds the two
        ' red pixels.
        Using bmp As New Bitmap(2, 1), g As Graphics = Graphics.FromImage(bmp), f As New Font(FontFamily.GenericSansSerif, 20)
            ' A line narrower than one character puts each character on its own line.
            Assert.Equal("A" & vbNewLine & "B", MyCommon.AdjustImageString("AB", g, f, 1))
            ' Extremes a few steps of red apart near 255 still give a 16-colour GIF.
            bmp.SetPixel(0, 0, Color.FromArgb(246, 0, 0))
            ' Two reds only nine steps apart near the top of the range must still convert.
            bmp.SetPixel(1, 0, Color.FromArgb(255, 0, 0))
            Dim png As String = Path.Combine(Work, "red.png")
            bmp.Save(png, ImageFormat.Png)
            Dim converter As New MyBitmap
            Assert.True(converter.Create4bppIndexedGifBy24RGB(png, Path.Combine(Img4, "red.gif")), converter.Message)
            AssertImage(Path.Combine(Img4, "red.gif"), 2, 1)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _answerer.Dispose()
    End Sub

#Region "helpers"

    ''' <summary>The program's My.Settings (Friend in the part).</summary>
    Private Shared Function Settings() As ApplicationSettingsBase
        Dim type As Type = GetType(FrmMain).Assembly.GetType("MeterImageSettings.My.MySettings")
        ' My.MySettings is not public in the program's assembly, so its Default is taken by
        ' reflection.
        Return CType(type.GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
    End Function

    Private Shared Function Shown() As FrmMain
        Dim frm As New FrmMain
        frm.Show()
        ' Lets the messages queued by Show, including Load, run before the test goes on.
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Closes the way the close button does; the confirmation is answered Yes.</summary>
    Private Shared Sub CloseForm(ByVal frm As FrmMain)
        ' The close button asks for confirmation, and the answerer's timer replies Yes.
        Find(Of Button)(frm, "BtnClose").PerformClick()
        Application.DoEvents()
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal owner As Control, ByVal name As String) As T
        ' Searches child controls at every depth. Single throws if the name matches none or
        ' several.
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Function Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        ' The method is looked up by name alone, public or private. Invoke fails if none has that
        ' name.
        Dim method As MethodInfo = target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Return method.Invoke(target, args)
    End Function

    Private Shared Sub Pump(ByVal done As Func(Of Boolean))
        ' Polls every 20 ms for up to ten seconds. A timeout is not itself a failure, so the
        ' caller's next assertion reports it.
        Dim until As Date = Now.AddSeconds(10)
        While Not done() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Private Shared Sub AssertImage(ByVal file As String, ByVal width As Integer, ByVal height As Integer)
        Assert.True(IO.File.Exists(file), file)
        ' The file is read into memory first, so the Image holds no lock on it and later tests can
        ' delete or overwrite it.
        Using img As Image = Image.FromStream(New MemoryStream(IO.File.ReadAllBytes(file)))
            Assert.Equal(New Size(width, height), img.Size)
        End Using
    End Sub

    ''' <summary>Runs of pixel rows with dark pixels in them: the lines of text drawn.</summary>
    Private Shared Function TextLines(ByVal bmp As Bitmap) As Integer
        Dim lines As Integer = 0
        Dim inRun As Boolean = False
        For y As Integer = 0 To bmp.Height - 1
            Dim dark As Boolean = False
            For x As Integer = 0 To bmp.Width - 1
                ' A pixel counts as dark below half brightness. One dark pixel marks the whole
                ' row.
                If bmp.GetPixel(x, y).GetBrightness() < 0.5F Then dark = True
            Next
            ' Only a dark row after a light one starts a new line. For example, rows of light,
            ' dark, dark, light, dark count 2.
            If dark AndAlso Not inRun Then lines += 1
            inRun = dark
        Next
        Return lines
    End Function

    ''' <summary>Answers each message box Yes (OK where it has only that) and keeps its caption.</summary>
    Private NotInheritable Class Answerer
        Implements IDisposable
        Public ReadOnly Captions As New List(Of String)
        Public ReadOnly Texts As New List(Of String)
        Private ReadOnly _answered As New HashSet(Of Form)
        Private ReadOnly _timer As New Timer With {.Interval = 50}

        Public Sub New()
            AddHandler _timer.Tick, AddressOf Answer
            _timer.Start()
        End Sub

        Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
            For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                ' The set's Add returns False for a box already handled, so a closing box is not
                ' recorded twice.
                If box.GetType().Name = "MessageBoxForm" AndAlso _answered.Add(box) Then
                    Captions.Add(box.Text)
                    Texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(box)))
                    ' Setting the result closes the modal box and returns Yes to the code that
                    ' showed it.
                    box.DialogResult = DialogResult.Yes
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stops the ticks, so no later test's boxes are answered by this instance.
            _timer.Dispose()
        End Sub
    End Class

#End Region

End Class
